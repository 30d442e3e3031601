' Stand-in for ComponentOne True DBGrid for WinForms (C1.Win.C1TrueDBGrid.C1TrueDBGrid), outside
' code that can't be had here: a WinForms DataGridView that shows and edits the rows it is bound to,
' with the True DBGrid members that the program calls on it. Rows are addressed by index in the
' bound view, as the True DBGrid does; SelectedRows holds those indexes.
Namespace C1.Win.C1TrueDBGrid

    Public Class C1TrueDBGrid
        Inherits DataGridView

        Private moSelectedRows As SelectedRowCollection
        Private moSplits As SplitCollection
        Private ReadOnly mcolLayoutColumns As New Dictionary(Of String, DataGridViewColumn)(StringComparer.OrdinalIgnoreCase)
        Private mcolOwnColumns As List(Of DataGridViewColumn)

        ''' <summary>Raised before an edited cell value is kept; Cancel keeps the old value.</summary>
        Public Event BeforeColUpdate As BeforeColUpdateEventHandler

        Public Sub New()
            SelectionMode = DataGridViewSelectionMode.FullRowSelect
            MultiSelect = True
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
            moSelectedRows = New SelectedRowCollection(Me)
            moSplits = New SplitCollection(Me)
            InitializeGridExtras()
        End Sub

        ''' <summary>Binds the grid to a data source; holdFields keeps the columns the grid already has.</summary>
        Public Sub SetDataBinding(ByVal dataSource As Object, ByVal dataMember As String, Optional ByVal holdFields As Boolean = False)
            If mcolOwnColumns Is Nothing Then mcolOwnColumns = MyBase.Columns.Cast(Of DataGridViewColumn)().ToList()
            ' Columns that a binding made are made again for the new source (Mono drops them whatever
            ' AutoGenerateColumns says); they keep their layout (OnColumnRemoved).
            AutoGenerateColumns = Not (holdFields AndAlso ColumnCount > 0) OrElse MyBase.Columns.Cast(Of DataGridViewColumn)().Any(Function(c) Not mcolOwnColumns.Contains(c))
            Me.DataMember = dataMember
            Me.DataSource = dataSource
        End Sub

        ''' <summary>A column that a binding made keeps its layout for the one made again in its place (Mono makes them again when the grid is shown).</summary>
        Protected Overrides Sub OnColumnRemoved(ByVal e As DataGridViewColumnEventArgs)
            MyBase.OnColumnRemoved(e)
            If mcolOwnColumns IsNot Nothing AndAlso Not mcolOwnColumns.Contains(e.Column) Then KeepLayout(e.Column)
        End Sub

        ''' <summary>Keeps a column's layout (caption, shown, locked, width, format, styles) for the column of its field that a binding brings.</summary>
        Private Sub KeepLayout(ByVal oCol As DataGridViewColumn)
            Dim oLayout As New DataGridViewTextBoxColumn With {.Name = oCol.DataPropertyName, .HeaderText = oCol.HeaderText, .Visible = oCol.Visible, .ReadOnly = oCol.ReadOnly, .Width = oCol.Width}
            Dim oFrom As C1DataColumn.CExtras = C1DataColumn.Extras(oCol), oTo As C1DataColumn.CExtras = C1DataColumn.Extras(oLayout)
            oLayout.DefaultCellStyle.Format = oCol.DefaultCellStyle.Format
            oTo.sNumberFormat = oFrom.sNumberFormat
            oTo.bFetchStyle = oFrom.bFetchStyle
            oTo.nMerge = oFrom.nMerge
            For Each sKey As String In mcolLayoutColumns.Where(Function(p) SameCaption(p.Value.HeaderText, oCol.HeaderText)).Select(Function(p) p.Key).ToList()
                mcolLayoutColumns.Remove(sKey)
            Next
            mcolLayoutColumns(oCol.DataPropertyName) = oLayout
        End Sub

        ''' <summary>A newly bound True DBGrid has no selected rows (a DataGridView selects its first row).</summary>
        Protected Overrides Sub OnDataBindingComplete(ByVal e As DataGridViewBindingCompleteEventArgs)
            MyBase.OnDataBindingComplete(e)
            ClearSelection()
        End Sub

        Protected Overrides Sub OnColumnAdded(ByVal e As DataGridViewColumnEventArgs)
            MyBase.OnColumnAdded(e)
            ApplyLayoutColumn(e.Column)
        End Sub

        ''' <summary>The layout of a column set before the grid is bound (the binding brings the column).</summary>
        Friend Function LayoutColumn(ByVal sName As String) As C1DisplayColumn
            Dim oColumn As DataGridViewColumn = Nothing
            If Not mcolLayoutColumns.TryGetValue(sName, oColumn) Then
                oColumn = New DataGridViewTextBoxColumn With {.Name = sName, .HeaderText = sName}
                mcolLayoutColumns.Add(sName, oColumn)
            End If
            Return New C1DisplayColumn(oColumn)
        End Function

        ''' <summary>
        ''' Gives a column that the binding brings the layout set before the binding under its caption
        ''' (the layout's caption, its number format and style events with it).
        ''' </summary>
        Private Sub ApplyLayoutColumn(ByVal oCol As DataGridViewColumn)
            Dim oLayout As DataGridViewColumn = mcolLayoutColumns.Values.FirstOrDefault(Function(c) SameCaption(c.HeaderText, oCol.HeaderText))
            If oLayout Is Nothing Then Return
            oCol.HeaderText = oLayout.HeaderText
            oCol.Visible = oLayout.Visible
            oCol.ReadOnly = oLayout.ReadOnly
            If oLayout.Width <> New DataGridViewTextBoxColumn().Width Then oCol.Width = oLayout.Width
            Dim oFrom As C1DataColumn.CExtras = C1DataColumn.Extras(oLayout), oTo As C1DataColumn.CExtras = C1DataColumn.Extras(oCol)
            oTo.sNumberFormat = oFrom.sNumberFormat
            oTo.bFetchStyle = oFrom.bFetchStyle
            oTo.nMerge = oFrom.nMerge
            If Not String.IsNullOrEmpty(oLayout.DefaultCellStyle.Format) Then oCol.DefaultCellStyle.Format = oLayout.DefaultCellStyle.Format
        End Sub

        ''' <summary>
        ''' A caption names the column of the field it spells, spaces and signs aside ("Current P/L" is
        ''' the column of the field CurrentPL), as the grid's own layout joins them.
        ''' </summary>
        Friend Shared Function SameCaption(ByVal sCaption As String, ByVal sName As String) As Boolean
            Dim fnLetters As Func(Of String, String) = Function(s) New String(s.Where(Function(c) Char.IsLetterOrDigit(c)).ToArray())
            Return String.Equals(fnLetters(sCaption), fnLetters(sName), StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>A grid that is shown keeps the rows selected before (a DataGridView selects its first row).</summary>
        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            Dim anSelected As List(Of Integer) = SelectedRows.Cast(Of Integer)().ToList()
            MyBase.OnHandleCreated(e)
            ClearSelection()
            For Each nRow As Integer In anSelected
                Rows(nRow).Selected = True
            Next
        End Sub

        ''' <summary>The rows the user has selected, as row indexes.</summary>
        Public Shadows ReadOnly Property SelectedRows() As SelectedRowCollection
            Get
                Return moSelectedRows
            End Get
        End Property

        Public ReadOnly Property Splits() As SplitCollection
            Get
                Return moSplits
            End Get
        End Property

        ''' <summary>The current row (-1 for none).</summary>
        Public Property Bookmark() As Integer
            Get
                If CurrentCell Is Nothing Then Return -1
                Return CurrentCell.RowIndex
            End Get
            Set(ByVal value As Integer)
                If value < 0 OrElse value >= RowCount Then Return
                Dim nCol As Integer = If(CurrentCell Is Nothing, FirstDisplayedColumn(), CurrentCell.ColumnIndex)
                If nCol >= 0 Then CurrentCell = Rows(value).Cells(nCol)
            End Set
        End Property

        Public Property AllowUpdate() As Boolean
            Get
                Return Not [ReadOnly]
            End Get
            Set(ByVal value As Boolean)
                [ReadOnly] = Not value
            End Set
        End Property

        Public Property AllowAddNew() As Boolean
            Get
                Return AllowUserToAddRows
            End Get
            Set(ByVal value As Boolean)
                AllowUserToAddRows = value
            End Set
        End Property

        Public Property AllowDelete() As Boolean
            Get
                Return AllowUserToDeleteRows
            End Get
            Set(ByVal value As Boolean)
                AllowUserToDeleteRows = value
            End Set
        End Property

        ''' <summary>The row at client y, or -1.</summary>
        Public Function RowContaining(ByVal y As Integer) As Integer
            Return HitTest(1, y).RowIndex
        End Function

        ''' <summary>The display column at client x, or -1.</summary>
        Public Function ColContaining(ByVal x As Integer) As Integer
            Return HitTest(x, ColumnHeadersHeight + 1).ColumnIndex
        End Function

        Private Function FirstDisplayedColumn() As Integer
            For Each oCol As DataGridViewColumn In MyBase.Columns
                If oCol.Visible Then Return oCol.Index
            Next
            Return -1
        End Function

        ''' <summary>
        ''' An edit that changed the cell raises BeforeColUpdate before it is kept (Mono leaves an edited
        ''' check box cell undirty: its edited value tells the change).
        ''' </summary>
        Protected Overrides Sub OnCellValidating(ByVal e As DataGridViewCellValidatingEventArgs)
            MyBase.OnCellValidating(e)
            If e.Cancel Then Return
            If Not IsCurrentCellDirty AndAlso Not (IsCurrentCellInEditMode AndAlso Not Object.Equals(e.FormattedValue, Rows(e.RowIndex).Cells(e.ColumnIndex).FormattedValue)) Then Return
            Dim oArgs As New BeforeColUpdateEventArgs(e.ColumnIndex, Rows(e.RowIndex).Cells(e.ColumnIndex).Value, New C1DisplayColumn(CType(Me, DataGridView).Columns(e.ColumnIndex)))
            RaiseEvent BeforeColUpdate(Me, oArgs)
            If oArgs.Cancel Then
                CancelEdit()
                e.Cancel = True
            ElseIf Not Object.Equals(CurrentCell.EditedFormattedValue, e.FormattedValue) Then
                ' The handler changed the value being edited: that is the one kept (Mono keeps the one validated).
                mbReplaced = True
                moReplacement = CurrentCell.EditedFormattedValue
            End If
        End Sub

    End Class

    Public Delegate Sub BeforeColUpdateEventHandler(ByVal sender As Object, ByVal e As BeforeColUpdateEventArgs)

    Public Class BeforeColUpdateEventArgs
        Inherits EventArgs

        Private mnColIndex As Integer
        Private moOldValue As Object
        Private mbCancel As Boolean
        Private moColumn As C1DisplayColumn

        Public Sub New(ByVal colIndex As Integer, ByVal oldValue As Object)
            mnColIndex = colIndex
            moOldValue = oldValue
        End Sub

        Public Sub New(ByVal colIndex As Integer, ByVal oldValue As Object, ByVal oColumn As C1DisplayColumn)
            Me.New(colIndex, oldValue)
            moColumn = oColumn
        End Sub

        ''' <summary>The column being updated.</summary>
        Public ReadOnly Property Column() As C1DisplayColumn
            Get
                Return moColumn
            End Get
        End Property

        Public ReadOnly Property ColIndex() As Integer
            Get
                Return mnColIndex
            End Get
        End Property

        Public ReadOnly Property OldValue() As Object
            Get
                Return moOldValue
            End Get
        End Property

        Public Property Cancel() As Boolean
            Get
                Return mbCancel
            End Get
            Set(ByVal value As Boolean)
                mbCancel = value
            End Set
        End Property
    End Class

    ''' <summary>Indexes of the selected rows, in row order.</summary>
    Public Class SelectedRowCollection
        Implements IEnumerable

        Private moGrid As C1TrueDBGrid

        Friend Sub New(ByVal oGrid As C1TrueDBGrid)
            moGrid = oGrid
        End Sub

        Private Function Indexes() As List(Of Integer)
            Dim anRows As New List(Of Integer)
            For Each oRow As DataGridViewRow In moGrid.Rows
                If oRow.Selected Then anRows.Add(oRow.Index)
            Next
            Return anRows
        End Function

        Public ReadOnly Property Count() As Integer
            Get
                Return Indexes().Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Integer
            Get
                Return Indexes()(index)
            End Get
        End Property

        Public Sub Add(ByVal row As Integer)
            moGrid.Rows(row).Selected = True
        End Sub

        Public Sub Clear()
            moGrid.ClearSelection()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Indexes().GetEnumerator()
        End Function
    End Class

    ''' <summary>The grid's one split (the stand-in has no split views).</summary>
    Public Class SplitCollection
        Private moSplit As Split

        Friend Sub New(ByVal oGrid As C1TrueDBGrid)
            moSplit = New Split(oGrid)
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As Split
            Get
                If index <> 0 Then Throw New ArgumentOutOfRangeException("index")
                Return moSplit
            End Get
        End Property
    End Class

    Public Class Split
        Private moGrid As C1TrueDBGrid

        Friend Sub New(ByVal oGrid As C1TrueDBGrid)
            moGrid = oGrid
        End Sub

        Public ReadOnly Property DisplayColumns() As C1DisplayColumnCollection
            Get
                Return New C1DisplayColumnCollection(moGrid)
            End Get
        End Property

        ''' <summary>The split's cell colours (the grid's default cell style).</summary>
        Public ReadOnly Property Style() As Style
            Get
                Return New Style(moGrid)
            End Get
        End Property
    End Class

    ''' <summary>A split's colours, kept in the grid's default cell style.</summary>
    Public Class Style
        Private moGrid As C1TrueDBGrid

        Friend Sub New(ByVal oGrid As C1TrueDBGrid)
            moGrid = oGrid
        End Sub

        Public Property BackColor() As System.Drawing.Color
            Get
                Return moGrid.DefaultCellStyle.BackColor
            End Get
            Set(ByVal value As System.Drawing.Color)
                moGrid.DefaultCellStyle.BackColor = value
            End Set
        End Property

        Public Property ForeColor() As System.Drawing.Color
            Get
                Return moGrid.DefaultCellStyle.ForeColor
            End Get
            Set(ByVal value As System.Drawing.Color)
                moGrid.DefaultCellStyle.ForeColor = value
            End Set
        End Property
    End Class

    ''' <summary>The grid's columns as shown, in display order.</summary>
    Public Class C1DisplayColumnCollection
        Implements IEnumerable

        Private moGrid As C1TrueDBGrid

        Friend Sub New(ByVal oGrid As C1TrueDBGrid)
            moGrid = oGrid
        End Sub

        Private Function Ordered() As List(Of C1DisplayColumn)
            Dim aoCols As New List(Of DataGridViewColumn)
            For Each oCol As DataGridViewColumn In CType(moGrid, DataGridView).Columns
                aoCols.Add(oCol)
            Next
            aoCols.Sort(Function(a, b) a.DisplayIndex.CompareTo(b.DisplayIndex))
            Return aoCols.ConvertAll(Function(c) New C1DisplayColumn(c))
        End Function

        Public ReadOnly Property Count() As Integer
            Get
                Return moGrid.ColumnCount
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As C1DisplayColumn
            Get
                Return Ordered()(index)
            End Get
        End Property

        ''' <summary>The column shown under this caption.</summary>
        Default Public ReadOnly Property Item(ByVal name As String) As C1DisplayColumn
            Get
                For Each oCol As C1DisplayColumn In Ordered()
                    If String.Equals(oCol.Name, name, StringComparison.OrdinalIgnoreCase) Then Return oCol
                Next
                For Each oCol As C1DisplayColumn In Ordered()
                    If C1TrueDBGrid.SameCaption(name, oCol.Name) Then Return oCol
                Next
                ' Before the grid is bound, its columns are those of its layout: the settings are kept for the
                ' column of that name that the binding brings.
                If moGrid.DataSource Is Nothing Then Return moGrid.LayoutColumn(name)
                Throw New ArgumentException("No such column: " & name, "name")
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Ordered().GetEnumerator()
        End Function
    End Class

    ''' <summary>How one column is shown: caption, width, visibility.</summary>
    Public Class C1DisplayColumn
        Private moColumn As DataGridViewColumn

        Friend Sub New(ByVal oColumn As DataGridViewColumn)
            moColumn = oColumn
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return moColumn.HeaderText
            End Get
        End Property

        ''' <summary>0 for a hidden column: a DataGridView column cannot be 0 wide, so 0 hides it.</summary>
        Public Property Width() As Integer
            Get
                If Not moColumn.Visible Then Return 0
                Return moColumn.Width
            End Get
            Set(ByVal value As Integer)
                If value <= 0 Then
                    moColumn.Visible = False
                Else
                    moColumn.Width = value
                End If
            End Set
        End Property

        Public Property Visible() As Boolean
            Get
                Return moColumn.Visible
            End Get
            Set(ByVal value As Boolean)
                moColumn.Visible = value
            End Set
        End Property

        ''' <summary>The data column shown here.</summary>
        Public ReadOnly Property DataColumn() As C1DataColumn
            Get
                Return New C1DataColumn(moColumn)
            End Get
        End Property

        ''' <summary>A locked column cannot be edited.</summary>
        Public Property Locked() As Boolean
            Get
                Return moColumn.ReadOnly
            End Get
            Set(ByVal value As Boolean)
                moColumn.ReadOnly = value
            End Set
        End Property

        ''' <summary>Whether the grid raises FetchCellStyle for this column's cells.</summary>
        Public Property FetchStyle() As Boolean
            Get
                Return C1DataColumn.Extras(moColumn).bFetchStyle
            End Get
            Set(ByVal value As Boolean)
                C1DataColumn.Extras(moColumn).bFetchStyle = value
            End Set
        End Property

        ''' <summary>Kept for the caller; the stand-in shows every cell on its own (no merging).</summary>
        Public Property Merge() As ColumnMergeEnum
            Get
                Return C1DataColumn.Extras(moColumn).nMerge
            End Get
            Set(ByVal value As ColumnMergeEnum)
                C1DataColumn.Extras(moColumn).nMerge = value
            End Set
        End Property
    End Class

End Namespace
