Imports C1.Win.C1TrueDBGrid

''' <summary>
''' Row selection, saved column widths and cell checks for one True DBGrid. The caller binds the
''' grid's rows; CGrid keeps which rows are selected in the chosen mode, shows them in the grid's
''' SelectedRows (row indexes) and raises SelectionChanged when a click, a key or SelectRow changes
''' them. The shared members set up a grid and keep its column widths in a CIni, in the section of
''' the grid's name.
''' </summary>
Public Class CGrid

    Public Enum enuMultiSelect
        ''' <summary>One row at a time.</summary>
        None = 0
        SingleSelect = None
        ''' <summary>Each click adds the row to the selection or takes it out.</summary>
        MultiSimple = 1
        enuMultiSelectSimple = MultiSimple
        flxMultiSelect = enuMultiRange
        ''' <summary>A click selects one row; Ctrl+click adds or takes out a row, Shift+click takes the rows from the last one clicked.</summary>
        enuMultiRange = 2
        ''' <summary>The user's choices are ticked in the grid's check-box column; one row at a time is selected.</summary>
        cgCheckBox = 3
    End Enum

    Private Const INI_ITEM_COLUMN_WIDTH As String = "ColumnWidth"

    Public Event SelectionChanged()

    Private WithEvents moGrid As C1TrueDBGrid
    Private mnMultiSelect As enuMultiSelect
    Private mbPageOneRow As Boolean
    Private manSelected As New List(Of Integer)
    Private manNoSelectCols As New List(Of Integer)
    Private mnAnchorRow As Integer = -1

    ''' <summary>bReadOnly: the grid only lists its rows (the user edits no cell).</summary>
    Public Sub New(ByVal oGrid As C1TrueDBGrid, Optional ByVal nMultiSelect As enuMultiSelect = enuMultiSelect.None, Optional ByVal bReadOnly As Boolean = False)
        moGrid = oGrid
        mnMultiSelect = nMultiSelect
        If bReadOnly Then moGrid.AllowUpdate = False
    End Sub

    ''' <summary>True: Page Up and Page Down move the selection one row instead of one page.</summary>
    Public Property PageOneRow() As Boolean
        Get
            Return mbPageOneRow
        End Get
        Set(ByVal value As Boolean)
            mbPageOneRow = value
        End Set
    End Property

    ''' <summary>A click in this column (display index) leaves the selection as it is, e.g. a check-box column.</summary>
    Public Sub AddColToNoSelectList(ByVal nCol As Integer)
        If Not manNoSelectCols.Contains(nCol) Then manNoSelectCols.Add(nCol)
    End Sub

    ''' <summary>Makes nRow the one selected and current row (-1 or a row past the end: none) and raises SelectionChanged.</summary>
    Public Sub SelectRow(ByVal nRow As Integer)
        manSelected.Clear()
        If nRow >= 0 AndAlso nRow < moGrid.RowCount Then
            manSelected.Add(nRow)
            moGrid.Bookmark = nRow
            mnAnchorRow = nRow
        End If
        UpdateRowSelections(True)
    End Sub

    ''' <summary>Selects no row, without raising SelectionChanged.</summary>
    Public Sub ClearRowSelections()
        manSelected.Clear()
        mnAnchorRow = -1
        moGrid.SelectedRows.Clear()
    End Sub

    ''' <summary>Shows the kept selection in the grid (rows no longer there are dropped); raises SelectionChanged when bRaiseEvent.</summary>
    Public Sub UpdateRowSelections(ByVal bRaiseEvent As Boolean)
        manSelected.RemoveAll(Function(n) n >= moGrid.RowCount)
        moGrid.SelectedRows.Clear()
        For Each nRow As Integer In manSelected
            moGrid.SelectedRows.Add(nRow)
        Next
        If bRaiseEvent Then RaiseEvent SelectionChanged()
    End Sub

    Private Sub moGrid_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles moGrid.MouseUp
        Dim nRow As Integer = moGrid.RowContaining(e.Y)

        If e.Button <> MouseButtons.Left Then Exit Sub
        If nRow < 0 OrElse manNoSelectCols.Contains(moGrid.ColContaining(e.X)) Then
            ' The click changed nothing: the grid shows the kept selection again.
            UpdateRowSelections(False)
            Exit Sub
        End If

        Select Case mnMultiSelect
            Case enuMultiSelect.MultiSimple
                If Not manSelected.Remove(nRow) Then manSelected.Add(nRow)
            Case enuMultiSelect.enuMultiRange
                If (Control.ModifierKeys And Keys.Shift) = Keys.Shift AndAlso mnAnchorRow >= 0 Then
                    manSelected.Clear()
                    For n As Integer = Math.Min(mnAnchorRow, nRow) To Math.Max(mnAnchorRow, nRow)
                        manSelected.Add(n)
                    Next
                ElseIf (Control.ModifierKeys And Keys.Control) = Keys.Control Then
                    If Not manSelected.Remove(nRow) Then manSelected.Add(nRow)
                    mnAnchorRow = nRow
                Else
                    manSelected.Clear()
                    manSelected.Add(nRow)
                    mnAnchorRow = nRow
                End If
            Case Else
                manSelected.Clear()
                manSelected.Add(nRow)
        End Select
        manSelected.Sort()
        UpdateRowSelections(True)
    End Sub

    Private Sub moGrid_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles moGrid.KeyDown
        If Not mbPageOneRow Then Exit Sub
        If e.KeyCode = Keys.PageDown Then
            e.Handled = True
            If moGrid.Bookmark + 1 < moGrid.RowCount Then SelectRow(moGrid.Bookmark + 1)
        ElseIf e.KeyCode = Keys.PageUp Then
            e.Handled = True
            If moGrid.Bookmark > 0 Then SelectRow(moGrid.Bookmark - 1)
        End If
    End Sub

    Private Sub moGrid_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles moGrid.KeyUp
        Select Case e.KeyCode
            Case Keys.Up, Keys.Down, Keys.PageUp, Keys.PageDown, Keys.Home, Keys.End
                ' The arrow keys move the selection with the current row.
                If moGrid.Bookmark >= 0 AndAlso Not (manSelected.Count = 1 AndAlso manSelected(0) = moGrid.Bookmark) Then
                    SelectRow(moGrid.Bookmark)
                Else
                    UpdateRowSelections(False)
                End If
        End Select
    End Sub

    ''' <summary>The grid's base setup, before its layout is loaded: rows are neither added nor deleted in the grid.</summary>
    Public Shared Sub InitGrid(ByVal oGrid As C1TrueDBGrid)
        oGrid.AllowAddNew = False
        oGrid.AllowDelete = False
    End Sub

    ''' <summary>
    ''' Sets each column's width from oIni (section: the grid's name), or from anDefaultWidths (one per
    ''' column, in order; 0 hides the column) where oIni has none. Only columns the grid has are set.
    ''' </summary>
    Public Shared Sub LoadGrid(ByVal oIni As CIni, ByVal oGrid As C1TrueDBGrid, ByVal anDefaultWidths() As Integer)
        Dim oColumns As C1DisplayColumnCollection = oGrid.Splits(0).DisplayColumns
        Dim nDefault As Integer

        For n As Integer = 0 To oColumns.Count - 1
            If anDefaultWidths IsNot Nothing AndAlso n <= UBound(anDefaultWidths) Then
                nDefault = anDefaultWidths(n)
            Else
                nDefault = oColumns(n).Width
            End If
            oColumns(n).Width = oIni.LoadData(oGrid.Name, INI_ITEM_COLUMN_WIDTH & n, nDefault)
        Next
    End Sub

    ''' <summary>Keeps each column's width in oIni, where LoadGrid finds it.</summary>
    Public Shared Sub SaveGrid(ByVal oIni As CIni, ByVal oGrid As C1TrueDBGrid)
        Dim oColumns As C1DisplayColumnCollection = oGrid.Splits(0).DisplayColumns

        For n As Integer = 0 To oColumns.Count - 1
            oIni.SaveData(oGrid.Name, INI_ITEM_COLUMN_WIDTH & n, oColumns(n).Width)
        Next
    End Sub

    ''' <summary>
    ''' True when the text typed into a cell reads as a value of oType; otherwise False, and the
    ''' update is cancelled (e.Cancel).
    ''' </summary>
    Public Shared Function ValidateGridData(ByVal e As BeforeColUpdateEventArgs, ByVal oType As Type, ByVal sText As String) As Boolean
        Try
            Convert.ChangeType(sText, oType)
            Return True
        Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            e.Cancel = True
            Return False
        End Try
    End Function

End Class
