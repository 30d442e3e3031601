Imports System.Windows.Forms
Imports VTVBA100
Imports Xunit

Public Class FormulaBuilderTests

    <Fact>
    Public Sub ChecksTheFormulaAndHandsItToTheCallerOnOK()
        Dim oReceived As FormulaBuilderEventArgs = Nothing
        Using frm As New frmFormulaBuilder
            frm.Initialize("Edit", Editor.Enums.UserType.VTMaster)
            AddHandler frm.OKButtonClick, Sub(sender, e) oReceived = e
            frm.Show()

            frm.FormulaText = "Close >"
            CType(frm.Controls("cmdCheck"), Button).PerformClick()
            Assert.StartsWith("Formula: Line 1: ", frm.Controls("txtMessages").Text)
            frm.FormulaText = "Close > AVG(Close, 10)"
            CType(frm.Controls("cmdCheck"), Button).PerformClick()
            Assert.Equal("The formula compiled without errors.", frm.Controls("txtMessages").Text)

            CType(frm.Controls("cmdOK"), Button).PerformClick()
            Assert.Equal("Close > AVG(Close, 10)", oReceived.FormulaText)
            Assert.Equal("", oReceived.Symbol)
        End Using
    End Sub

End Class
