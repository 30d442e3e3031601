' Stand-in for ComponentOne True DBGrid for WinForms (C1.Win.C1TrueDBGrid), outside code that can't
' be had here: the data columns (by name or index, with their values in the current row or any
' row), the grid's formatting events (FormatText for columns whose NumberFormat is
' "FormatText Event", FetchCellStyle for display columns with FetchStyle, FetchRowStyle when
' FetchRowStyles is on), the update and head-click events, and the layout properties that the
' program's designers set (kept, not drawn).
Imports System.Drawing
Imports System.Drawing.Printing

Namespace C1.Win.C1TrueDBGrid

    Partial Public Class C1TrueDBGrid

        Public Event FormatText As FormatTextEventHandler
        Public Event FetchCellStyle As FetchCellStyleEventHandler
        Public Event FetchRowStyle As FetchRowStyleEventHandler
        Public Event AfterColUpdate As ColEventHandler
        Public Event HeadClick As ColEventHandler
        Public Event AfterUpdate As EventHandler

        Private moColumns As C1DataColumnCollection
        Private moImages As List(Of Image)
        Private moPrintInfo As PrintInfo
        Private moPreviewInfo As PreviewInfo
        Private mbFetchRowStyles As Boolean
        Private mbEdited As Boolean
        Private mbInAfterColUpdate As Boolean
        Private mbReplaced As Boolean
        Private moReplacement As Object

        Private Sub InitializeGridExtras()
            moColumns = New C1DataColumnCollection(Me)
            moImages = New List(Of Image)
            moPrintInfo = New PrintInfo
            moPreviewInfo = New PreviewInfo
        End Sub

        ''' <summary>The data columns, by index or by name.</summary>
        Public Shadows ReadOnly Property Columns() As C1DataColumnCollection
            Get
                Return moColumns
            End Get
        End Property

        ''' <summary>The value of a row's cell in the named column.</summary>
        Default Public Overloads Property Item(ByVal nRow As Integer, ByVal sColumn As String) As Object
            Get
                Return Rows(nRow).Cells(moColumns(sColumn).GridColumn.Index).Value
            End Get
            Set(ByVal value As Object)
                Rows(nRow).Cells(moColumns(sColumn).GridColumn.Index).Value = value
            End Set
        End Property

        ''' <summary>The current row (-1 for none).</summary>
        Public Property Row() As Integer
            Get
                Return Bookmark
            End Get
            Set(ByVal value As Integer)
                Bookmark = value
            End Set
        End Property

        ''' <summary>The first row shown.</summary>
        Public Property FirstRow() As Integer
            Get
                Return FirstDisplayedScrollingRowIndex
            End Get
            Set(ByVal value As Integer)
                If value >= 0 AndAlso value < RowCount Then FirstDisplayedScrollingRowIndex = value
            End Set
        End Property

        ''' <summary>Scrolls by columns and rows.</summary>
        Public Sub ScrollGrid(ByVal nColumns As Integer, ByVal nRows As Integer)
            If RowCount = 0 Then Return
            FirstRow = Math.Max(0, Math.Min(RowCount - 1, FirstRow + nRows))
        End Sub

        ''' <summary>Writes the cell being edited to the bound data.</summary>
        Public Sub UpdateData()
            If IsCurrentCellDirty Then CommitEdit(DataGridViewDataErrorContexts.Commit)
            EndEdit()
            ' The edited row is written to the data (its pending row edit ends), as when the user leaves it.
            If DataSource IsNot Nothing AndAlso BindingContext IsNot Nothing Then BindingContext(DataSource, DataMember).EndCurrentEdit()
            If mbEdited Then
                mbEdited = False
                RaiseEvent AfterUpdate(Me, EventArgs.Empty)
            End If
        End Sub

        Public Property FetchRowStyles() As Boolean
            Get
                Return mbFetchRowStyles
            End Get
            Set(ByVal value As Boolean)
                mbFetchRowStyles = value
                Invalidate()
            End Set
        End Property

        Public Property RowHeight() As Integer
            Get
                Return RowTemplate.Height
            End Get
            Set(ByVal value As Integer)
                RowTemplate.Height = value
                For Each oRow As DataGridViewRow In Rows
                    oRow.Height = value
                Next
            End Set
        End Property

        Public Property AllowSort() As Boolean
            Get
                Return Columns.Count = 0 OrElse MyBase.Columns(0).SortMode <> DataGridViewColumnSortMode.NotSortable
            End Get
            Set(ByVal value As Boolean)
                For Each oColumn As DataGridViewColumn In MyBase.Columns
                    oColumn.SortMode = If(value, DataGridViewColumnSortMode.Automatic, DataGridViewColumnSortMode.NotSortable)
                Next
            End Set
        End Property

        Public Property AllowColMove() As Boolean
            Get
                Return AllowUserToOrderColumns
            End Get
            Set(ByVal value As Boolean)
                AllowUserToOrderColumns = value
            End Set
        End Property

        Public Property AllowRowSizing() As RowSizingEnum
            Get
                Return If(AllowUserToResizeRows, RowSizingEnum.AllRows, RowSizingEnum.None)
            End Get
            Set(ByVal value As RowSizingEnum)
                AllowUserToResizeRows = (value <> RowSizingEnum.None)
            End Set
        End Property

        Public Property RecordSelectors() As Boolean
            Get
                Return RowHeadersVisible
            End Get
            Set(ByVal value As Boolean)
                RowHeadersVisible = value
            End Set
        End Property

        Public Property RecordSelectorWidth() As Integer
            Get
                Return RowHeadersWidth
            End Get
            Set(ByVal value As Integer)
                If value >= 4 Then RowHeadersWidth = value
            End Set
        End Property

        ' Layout settings the stand-in keeps without acting on them.
        Public Property MarqueeStyle() As MarqueeEnum
        Public Property AllowColSelect() As Boolean
        Public Property AllowRowSelect() As Boolean
        Public Property AllowFilter() As Boolean
        Public Property AllowArrows() As Boolean
        Public Property AllowUpdateOnBlur() As Boolean
        Public Property AllowDrag() As Boolean
        Public Property ExtendRightColumn() As Boolean
        Public Property GroupByCaption() As String
        Public Property PropBag() As String

        Public ReadOnly Property Images() As List(Of Image)
            Get
                Return moImages
            End Get
        End Property

        Public ReadOnly Property PrintInfo() As PrintInfo
            Get
                Return moPrintInfo
            End Get
        End Property

        Public ReadOnly Property PreviewInfo() As PreviewInfo
            Get
                Return moPreviewInfo
            End Get
        End Property

        Protected Overrides Sub OnCellFormatting(ByVal e As DataGridViewCellFormattingEventArgs)
            MyBase.OnCellFormatting(e)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            Dim oGridColumn As DataGridViewColumn = MyBase.Columns(e.ColumnIndex)
            If C1DataColumn.Extras(oGridColumn).sNumberFormat = "FormatText Event" Then
                Dim oArgs As New FormatTextEventArgs(New C1DataColumn(oGridColumn), e.RowIndex, If(e.Value Is Nothing OrElse IsDBNull(e.Value), String.Empty, e.Value.ToString()))
                RaiseEvent FormatText(Me, oArgs)
                e.Value = oArgs.Value
                e.FormattingApplied = True
            End If
            Dim oStyle As New GridStyle(e.CellStyle.BackColor, e.CellStyle.ForeColor)
            If mbFetchRowStyles Then
                RaiseEvent FetchRowStyle(Me, New FetchRowStyleEventArgs(e.RowIndex, oStyle))
            End If
            If C1DataColumn.Extras(oGridColumn).bFetchStyle Then
                RaiseEvent FetchCellStyle(Me, New FetchCellStyleEventArgs(New C1DisplayColumn(oGridColumn), e.RowIndex, oStyle))
            End If
            e.CellStyle.BackColor = oStyle.BackColor
            e.CellStyle.ForeColor = oStyle.ForeColor
        End Sub

        ''' <summary>
        ''' An edited cell's value kept raises AfterColUpdate once: a handler that writes the edit to the
        ''' data (UpdateData) commits the same value again, which raises nothing more.
        ''' </summary>
        Protected Overrides Sub OnCellValueChanged(ByVal e As DataGridViewCellEventArgs)
            If mbReplaced AndAlso e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
                ' BeforeColUpdate changed the value being edited: the cell takes it (which raises this event again).
                mbReplaced = False
                Dim oCell As DataGridViewCell = Rows(e.RowIndex).Cells(e.ColumnIndex)
                oCell.Value = oCell.ParseFormattedValue(moReplacement, oCell.InheritedStyle, Nothing, Nothing)
                Return
            End If
            MyBase.OnCellValueChanged(e)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 OrElse Not IsCurrentCellInEditMode OrElse mbInAfterColUpdate Then Return
            mbEdited = True
            mbInAfterColUpdate = True
            Try
                RaiseEvent AfterColUpdate(Me, New ColEventArgs(e.ColumnIndex, New C1DisplayColumn(MyBase.Columns(e.ColumnIndex))))
            Finally
                mbInAfterColUpdate = False
            End Try
        End Sub

        Protected Overrides Sub OnRowValidated(ByVal e As DataGridViewCellEventArgs)
            MyBase.OnRowValidated(e)
            If mbEdited Then
                mbEdited = False
                RaiseEvent AfterUpdate(Me, EventArgs.Empty)
            End If
        End Sub

        Protected Overrides Sub OnColumnHeaderMouseClick(ByVal e As DataGridViewCellMouseEventArgs)
            MyBase.OnColumnHeaderMouseClick(e)
            RaiseEvent HeadClick(Me, New ColEventArgs(e.ColumnIndex, New C1DisplayColumn(MyBase.Columns(e.ColumnIndex))))
        End Sub

    End Class

    ''' <summary>The grid's data columns, by index or by name (the bound field).</summary>
    Public Class C1DataColumnCollection
        Implements IEnumerable

        Private ReadOnly moGrid As DataGridView

        Friend Sub New(ByVal oGrid As DataGridView)
            moGrid = oGrid
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return moGrid.ColumnCount
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal nIndex As Integer) As C1DataColumn
            Get
                Return New C1DataColumn(moGrid.Columns(nIndex))
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal sName As String) As C1DataColumn
            Get
                For Each oColumn As DataGridViewColumn In moGrid.Columns
                    If String.Equals(oColumn.DataPropertyName, sName, StringComparison.OrdinalIgnoreCase) OrElse _
                       String.Equals(oColumn.Name, sName, StringComparison.OrdinalIgnoreCase) Then Return New C1DataColumn(oColumn)
                Next
                ' Before the grid is bound, a column is the layout kept for the column of that name that the binding brings.
                If moGrid.DataSource Is Nothing AndAlso TypeOf moGrid Is C1TrueDBGrid Then Return CType(moGrid, C1TrueDBGrid).LayoutColumn(sName).DataColumn
                Throw New ArgumentException("No such column: " & sName, "sName")
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim colColumns As New List(Of C1DataColumn)
            For Each oColumn As DataGridViewColumn In moGrid.Columns
                colColumns.Add(New C1DataColumn(oColumn))
            Next
            Return colColumns.GetEnumerator()
        End Function
    End Class

    ''' <summary>A data column: its field, caption, number format, sort glyph and cell values.</summary>
    Public Class C1DataColumn
        Friend Class CExtras
            Public sNumberFormat As String = String.Empty
            Public bFetchStyle As Boolean
            Public nMerge As ColumnMergeEnum
        End Class

        Private Shared ReadOnly mcolExtras As New System.Runtime.CompilerServices.ConditionalWeakTable(Of DataGridViewColumn, CExtras)
        Private ReadOnly moColumn As DataGridViewColumn

        Friend Sub New(ByVal oColumn As DataGridViewColumn)
            moColumn = oColumn
        End Sub

        Friend Shared Function Extras(ByVal oColumn As DataGridViewColumn) As CExtras
            Return mcolExtras.GetValue(oColumn, Function(c) New CExtras)
        End Function

        Friend ReadOnly Property GridColumn() As DataGridViewColumn
            Get
                Return moColumn
            End Get
        End Property

        Public ReadOnly Property DataField() As String
            Get
                Return If(String.IsNullOrEmpty(moColumn.DataPropertyName), moColumn.Name, moColumn.DataPropertyName)
            End Get
        End Property

        Public Property Caption() As String
            Get
                Return moColumn.HeaderText
            End Get
            Set(ByVal value As String)
                moColumn.HeaderText = value
            End Set
        End Property

        ''' <summary>"FormatText Event" has the grid raise FormatText for the column's cells; any other text is a .NET format.</summary>
        Public Property NumberFormat() As String
            Get
                Return Extras(moColumn).sNumberFormat
            End Get
            Set(ByVal value As String)
                Extras(moColumn).sNumberFormat = value
                If value <> "FormatText Event" Then moColumn.DefaultCellStyle.Format = value
            End Set
        End Property

        Public Property SortDirection() As SortDirEnum
            Get
                Select Case moColumn.HeaderCell.SortGlyphDirection
                    Case SortOrder.Ascending : Return SortDirEnum.Ascending
                    Case SortOrder.Descending : Return SortDirEnum.Descending
                End Select
                Return SortDirEnum.None
            End Get
            Set(ByVal value As SortDirEnum)
                If moColumn.SortMode = DataGridViewColumnSortMode.NotSortable Then moColumn.SortMode = DataGridViewColumnSortMode.Programmatic
                Select Case value
                    Case SortDirEnum.Ascending : moColumn.HeaderCell.SortGlyphDirection = SortOrder.Ascending
                    Case SortDirEnum.Descending : moColumn.HeaderCell.SortGlyphDirection = SortOrder.Descending
                    Case Else : moColumn.HeaderCell.SortGlyphDirection = SortOrder.None
                End Select
            End Set
        End Property

        ''' <summary>The cell's value in a row.</summary>
        Public ReadOnly Property CellValue(ByVal nRow As Integer) As Object
            Get
                Return moColumn.DataGridView.Rows(nRow).Cells(moColumn.Index).Value
            End Get
        End Property

        ''' <summary>The cell's value in the current row; while the user edits the cell, the value being edited.</summary>
        Public Property Value() As Object
            Get
                Dim nRow As Integer = CurrentRow()
                If nRow < 0 Then Return Nothing
                If IsEdited() Then Return moColumn.DataGridView.CurrentCell.EditedFormattedValue
                Return CellValue(nRow)
            End Get
            Set(ByVal value As Object)
                Dim nRow As Integer = CurrentRow()
                If IsEdited() Then
                    Dim oGrid As DataGridView = moColumn.DataGridView
                    If TypeOf oGrid.CurrentCell Is IDataGridViewEditingCell Then
                        CType(oGrid.CurrentCell, IDataGridViewEditingCell).EditingCellFormattedValue = value
                    ElseIf oGrid.EditingControl IsNot Nothing Then
                        oGrid.EditingControl.Text = Convert.ToString(value)
                    End If
                ElseIf nRow >= 0 Then
                    moColumn.DataGridView.Rows(nRow).Cells(moColumn.Index).Value = value
                End If
            End Set
        End Property

        ''' <summary>The cell's text in the current row, as shown (while the user edits it, as typed).</summary>
        Public Property Text() As String
            Get
                Dim nRow As Integer = CurrentRow()
                If nRow < 0 Then Return String.Empty
                If IsEdited() Then Return Convert.ToString(moColumn.DataGridView.CurrentCell.EditedFormattedValue)
                Return Convert.ToString(moColumn.DataGridView.Rows(nRow).Cells(moColumn.Index).FormattedValue)
            End Get
            Set(ByVal value As String)
                Me.Value = value
            End Set
        End Property

        ''' <summary>Whether the user is editing this column's cell in the current row.</summary>
        Private Function IsEdited() As Boolean
            Dim oGrid As DataGridView = moColumn.DataGridView
            Return oGrid.IsCurrentCellInEditMode AndAlso oGrid.CurrentCell.ColumnIndex = moColumn.Index
        End Function

        Private Function CurrentRow() As Integer
            Dim oCell As DataGridViewCell = moColumn.DataGridView.CurrentCell
            Return If(oCell Is Nothing, -1, oCell.RowIndex)
        End Function
    End Class

    ''' <summary>A cell's or row's colours, which the style events may change.</summary>
    Public Class GridStyle
        Public Property BackColor() As Color
        Public Property ForeColor() As Color

        Friend Sub New(ByVal oBackColor As Color, ByVal oForeColor As Color)
            BackColor = oBackColor
            ForeColor = oForeColor
        End Sub
    End Class

    Public Class PrintInfo
        Public Property PageSettings() As PageSettings
    End Class

    Public Class PreviewInfo
        Public Property Location() As Point
        Public Property Size() As Size
        Public Property ZoomFactor() As Double
    End Class

    Public Enum MarqueeEnum
        DottedCellBorder
        SolidCellBorder
        HighlightCell
        HighlightRow
        HighlightRowRaiseCell
        NoMarquee
        FloatingEditor
    End Enum

    Public Enum RowSizingEnum
        None
        AllRows
        IndividualRows
    End Enum

    Public Enum ColumnMergeEnum
        None
        Free
        Restricted
    End Enum

    Public Enum SortDirEnum
        None
        Ascending
        Descending
    End Enum

    Public Delegate Sub FormatTextEventHandler(ByVal sender As Object, ByVal e As FormatTextEventArgs)
    Public Delegate Sub FetchCellStyleEventHandler(ByVal sender As Object, ByVal e As FetchCellStyleEventArgs)
    Public Delegate Sub FetchRowStyleEventHandler(ByVal sender As Object, ByVal e As FetchRowStyleEventArgs)
    Public Delegate Sub ColEventHandler(ByVal sender As Object, ByVal e As ColEventArgs)

    ''' <summary>The text a cell shows; the handler may replace Value.</summary>
    Public Class FormatTextEventArgs
        Inherits EventArgs
        Public ReadOnly Property Column() As C1DataColumn
        Public ReadOnly Property Row() As Integer
        Public Property Value() As String

        Public Sub New(ByVal oColumn As C1DataColumn, ByVal nRow As Integer, ByVal sValue As String)
            Column = oColumn
            Row = nRow
            Value = sValue
        End Sub
    End Class

    Public Class FetchCellStyleEventArgs
        Inherits EventArgs
        Public ReadOnly Property Column() As C1DisplayColumn
        Public ReadOnly Property Row() As Integer
        Public ReadOnly Property CellStyle() As GridStyle

        Public Sub New(ByVal oColumn As C1DisplayColumn, ByVal nRow As Integer, ByVal oStyle As GridStyle)
            Column = oColumn
            Row = nRow
            CellStyle = oStyle
        End Sub
    End Class

    Public Class FetchRowStyleEventArgs
        Inherits EventArgs
        Public ReadOnly Property Row() As Integer
        Public ReadOnly Property CellStyle() As GridStyle

        Public Sub New(ByVal nRow As Integer, ByVal oStyle As GridStyle)
            Row = nRow
            CellStyle = oStyle
        End Sub
    End Class

    Public Class ColEventArgs
        Inherits EventArgs
        Public ReadOnly Property ColIndex() As Integer
        Public ReadOnly Property Column() As C1DisplayColumn

        Public Sub New(ByVal nColIndex As Integer, ByVal oColumn As C1DisplayColumn)
            ColIndex = nColIndex
            Column = oColumn
        End Sub
    End Class

End Namespace
