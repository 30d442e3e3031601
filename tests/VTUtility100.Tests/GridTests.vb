Imports System.Data
Imports System.IO
Imports C1.Win.C1TrueDBGrid
Imports VTUtility100

Public Class GridTests

    Private Function NewBoundGrid(ByVal oForm As Form) As C1TrueDBGrid
        Dim dt As New DataTable("Orders")
        dt.Columns.Add("Symbol", GetType(String))
        dt.Columns.Add("Price", GetType(Double))
        dt.Columns.Add("Step", GetType(Integer))
        dt.Rows.Add("IBM", 120.5, 0)
        dt.Rows.Add("MSFT", 310.0, 1)
        Dim oGrid As New C1TrueDBGrid
        oGrid.Name = "tdbOrders"
        oForm.Controls.Add(oGrid)
        oGrid.SetDataBinding(New DataView(dt), "", True)
        Return oGrid
    End Function

    <Fact>
    Public Sub SavedColumnWidthsOverrideTheDefaultsAndSelectRowIsReadFromSelectedRows()
        Dim sPath As String = Path.Combine(Path.GetTempPath(), "vtutility_grid_" & Guid.NewGuid().ToString("N") & ".otd")
        Dim oForm As New Form
        Try
            Dim oIni As New CIni(sPath, "INI")
            Dim oGrid As C1TrueDBGrid = NewBoundGrid(oForm)
            CGrid.LoadGrid(oIni, oGrid, New Integer() {115, 50, 0})
            Assert.Equal(115, oGrid.Splits(0).DisplayColumns(0).Width)
            Assert.False(oGrid.Splits(0).DisplayColumns("Step").Visible)

            Dim nRaised As Integer
            Dim oCGrid As New CGrid(oGrid, CGrid.enuMultiSelect.SingleSelect, True)
            AddHandler oCGrid.SelectionChanged, Sub() nRaised += 1
            oCGrid.SelectRow(1)
            Assert.Equal(1, nRaised)
            Assert.Equal(1, oGrid.SelectedRows.Count)
            Assert.Equal(1, oGrid.SelectedRows(0))

            oGrid.Splits(0).DisplayColumns(1).Width = 77
            CGrid.SaveGrid(oIni, oGrid)
            oIni.Dispose()

            oIni = New CIni(sPath, "INI")
            oGrid = NewBoundGrid(oForm)
            CGrid.LoadGrid(oIni, oGrid, New Integer() {115, 50, 60})
            Assert.Equal(77, oGrid.Splits(0).DisplayColumns(1).Width)
            Assert.False(oGrid.Splits(0).DisplayColumns("Step").Visible)
            oIni.Dispose()
        Finally
            oForm.Dispose()
            File.Delete(sPath)
        End Try
    End Sub

End Class
