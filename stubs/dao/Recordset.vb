' Stand-in for DAO 3.6's Recordset, Fields and Field, over SQLite: the rows of the query are
' read when it opens; AddNew/Edit + Update and Delete write back to the one table that the
' query reads, found by its rowid.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace dao

    Public Enum RecordsetTypeEnum
        dbOpenTable = 1
        dbOpenDynamic = 16
        dbOpenDynaset = 2
        dbOpenSnapshot = 4
        dbOpenForwardOnly = 8
    End Enum

    Public Enum RecordsetOptionEnum
        dbDenyWrite = 1
        dbDenyRead = 2
        dbReadOnly = 4
        dbAppendOnly = 8
        dbInconsistent = 16
        dbConsistent = 32
        dbSQLPassThrough = 64
        dbFailOnError = 128
        dbForwardOnly = 256
        dbSeeChanges = 512
        dbRunAsync = 1024
        dbExecDirect = 2048
    End Enum

    ''' <summary>How Update writes: the record at once (the stand-in writes every record at once).</summary>
    Public Enum UpdateTypeEnum
        dbUpdateRegular = 1
        dbUpdateCurrentRecord = 2
        dbUpdateBatch = 4
    End Enum

    Public Enum EditModeEnum
        dbEditNone = 0
        dbEditInProgress = 1
        dbEditAdd = 2
    End Enum

    Public Class Recordset
        Implements IDisposable

        Private Const ROWID_COLUMN As String = "__dao_rowid"

        Private moDB As Database
        Private msTable As String
        Private ReadOnly msName As String
        Private ReadOnly mcolNames As New List(Of String)
        Private ReadOnly mcolRows As New List(Of Object())
        Private ReadOnly mcolRowIds As New List(Of Long)
        Private mnPos As Integer
        Private mnEditMode As EditModeEnum
        Private maoBuffer() As Object
        Private mabChanged() As Boolean
        Private ReadOnly moFields As Fields

        ''' <summary>The table name or SQL statement that the recordset was opened with.</summary>
        Public ReadOnly Property Name() As String
            Get
                Return msName
            End Get
        End Property

        Friend Sub New(ByVal oDB As Database, ByVal sSQL As String, ByVal sName As String)
            moDB = oDB
            msName = sName
            moFields = New Fields(Me)

            ' A query over one table (no join, no DISTINCT, no grouping) can be written back.
            Dim oMatch As Match = Regex.Match(sSQL, "^\s*SELECT\s+(?!DISTINCT\b)(?<cols>.*?)\s+FROM\s+(?:\[(?<table>[^\]]+)\]|(?<table>[^\s,]+))(?<rest>.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If oMatch.Success AndAlso Not Regex.IsMatch(oMatch.Groups("rest").Value, "\bJOIN\b|\bGROUP\s+BY\b|^\s*,|\bUNION\b", RegexOptions.IgnoreCase) Then
                msTable = oMatch.Groups("table").Value
                sSQL = Regex.Replace(sSQL, "^\s*SELECT\s+", "SELECT [" & msTable & "].rowid AS " & ROWID_COLUMN & ", ", RegexOptions.IgnoreCase)
            End If

            ' The rows are read once, here, so later changes to the table made outside this
            ' recordset never show in it, while a DAO dynaset shows other users' edits to a record
            ' when it is revisited.
            Using oCmd As New SqliteCommand(sSQL, oDB.Connection)
                Using oReader = oCmd.ExecuteReader()
                    Dim nFirst As Integer = If(msTable Is Nothing, 0, 1)
                    For i As Integer = nFirst To oReader.FieldCount - 1
                        mcolNames.Add(oReader.GetName(i))
                    Next
                    While oReader.Read()
                        Dim aoRow(mcolNames.Count - 1) As Object
                        For i As Integer = nFirst To oReader.FieldCount - 1
                            aoRow(i - nFirst) = oReader.GetValue(i)
                        Next
                        mcolRows.Add(aoRow)
                        If msTable IsNot Nothing Then mcolRowIds.Add(Convert.ToInt64(oReader.GetValue(0)))
                    End While
                End Using
            End Using
        End Sub

        Public ReadOnly Property Fields() As Fields
            Get
                Return moFields
            End Get
        End Property

        Public ReadOnly Property EOF() As Boolean
            Get
                Return mnPos >= mcolRows.Count
            End Get
        End Property

        Public ReadOnly Property RecordCount() As Integer
            Get
                ' Counts every row at once, where a DAO dynaset or snapshot counts only the rows
                ' visited so far until MoveLast.
                Return mcolRows.Count
            End Get
        End Property

        Public Sub MoveNext()
            If EOF Then Throw New InvalidOperationException("No current record.")
            mnPos += 1
        End Sub

        Public Sub MoveFirst()
            ' On an empty recordset this raises nothing and leaves EOF true, where DAO raises
            ' error 3021, No current record.
            mnPos = 0
        End Sub

        Public Sub MoveLast()
            ' Also silent on an empty recordset, where DAO raises error 3021.
            mnPos = Math.Max(mcolRows.Count - 1, 0)
        End Sub

        Public Sub AddNew()
            CheckUpdatable()
            mnEditMode = EditModeEnum.dbEditAdd
            ReDim maoBuffer(mcolNames.Count - 1)
            ReDim mabChanged(mcolNames.Count - 1)
            For i As Integer = 0 To maoBuffer.Length - 1
                maoBuffer(i) = DBNull.Value
            Next
        End Sub

        Public Sub Edit()
            CheckUpdatable()
            CheckCurrent()
            mnEditMode = EditModeEnum.dbEditInProgress
            maoBuffer = CType(mcolRows(mnPos).Clone(), Object())
            ReDim mabChanged(mcolNames.Count - 1)
        End Sub

        ''' <summary>Writes the record begun by AddNew or Edit to the table.</summary>
        Public Sub Update(Optional ByVal UpdateType As Integer = 1, Optional ByVal Force As Boolean = False)
            If mnEditMode = EditModeEnum.dbEditNone Then Throw New InvalidOperationException("Update without AddNew or Edit.")
            Using oCmd As New SqliteCommand(moDB.Connection)
                Dim colSet As New List(Of String)
                For i As Integer = 0 To mcolNames.Count - 1
                    If mabChanged(i) Then
                        colSet.Add("[" & mcolNames(i) & "]")
                        oCmd.Parameters.Add(New SqliteParameter("@p" & CStr(oCmd.Parameters.Count), maoBuffer(i)))
                    End If
                Next
                If mnEditMode = EditModeEnum.dbEditAdd Then
                    If colSet.Count = 0 Then
                        oCmd.CommandText = "INSERT INTO [" & msTable & "] DEFAULT VALUES"
                    Else
                        Dim asParams(colSet.Count - 1) As String
                        For i As Integer = 0 To colSet.Count - 1
                            asParams(i) = "@p" & CStr(i)
                        Next
                        oCmd.CommandText = "INSERT INTO [" & msTable & "] (" & String.Join(", ", colSet) & ") VALUES (" & String.Join(", ", asParams) & ")"
                    End If
                    oCmd.ExecuteNonQuery()
                    oCmd.CommandText = "SELECT last_insert_rowid()"
                    oCmd.Parameters.Clear()
                    mcolRowIds.Add(Convert.ToInt64(oCmd.ExecuteScalar()))
                    mcolRows.Add(maoBuffer)
                ElseIf colSet.Count > 0 Then
                    For i As Integer = 0 To colSet.Count - 1
                        colSet(i) = colSet(i) & " = @p" & CStr(i)
                    Next
                    oCmd.CommandText = "UPDATE [" & msTable & "] SET " & String.Join(", ", colSet) & " WHERE rowid = @rowid"
                    oCmd.Parameters.Add(New SqliteParameter("@rowid", mcolRowIds(mnPos)))
                    oCmd.ExecuteNonQuery()
                    mcolRows(mnPos) = maoBuffer
                End If
            End Using
            mnEditMode = EditModeEnum.dbEditNone
        End Sub

        ''' <summary>Deletes the current record; MoveNext then goes to the record after it.</summary>
        Public Sub Delete()
            CheckUpdatable()
            CheckCurrent()
            Using oCmd As New SqliteCommand("DELETE FROM [" & msTable & "] WHERE rowid = @rowid", moDB.Connection)
                oCmd.Parameters.Add(New SqliteParameter("@rowid", mcolRowIds(mnPos)))
                oCmd.ExecuteNonQuery()
            End Using
            mcolRows.RemoveAt(mnPos)
            mcolRowIds.RemoveAt(mnPos)
            ' Stepping back makes the next MoveNext land on the following row, but until then the
            ' fields read the row before (or raise No current record if the first row was
            ' deleted), where DAO raises error 3167, Record is deleted.
            mnPos -= 1
        End Sub

        Public Sub Close()
            ' Rows stay readable after Close, and Update or Delete then fail with a null
            ' reference, where DAO raises an error on any use of a closed recordset.
            moDB = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        Friend ReadOnly Property Names() As List(Of String)
            Get
                Return mcolNames
            End Get
        End Property

        Friend Function GetValue(ByVal nIndex As Integer) As Object
            If mnEditMode <> EditModeEnum.dbEditNone Then Return maoBuffer(nIndex)
            CheckCurrent()
            Return mcolRows(mnPos)(nIndex)
        End Function

        Friend Sub SetValue(ByVal nIndex As Integer, ByVal oValue As Object)
            If mnEditMode = EditModeEnum.dbEditNone Then Throw New InvalidOperationException("Update without AddNew or Edit.")
            maoBuffer(nIndex) = If(oValue Is Nothing, DBNull.Value, oValue)
            mabChanged(nIndex) = True
        End Sub

        Private Sub CheckCurrent()
            If mnPos < 0 OrElse mnPos >= mcolRows.Count Then Throw New InvalidOperationException("No current record.")
        End Sub

        Private Sub CheckUpdatable()
            ' Any join makes the recordset read-only here, though Jet can update many join
            ' queries.
            If msTable Is Nothing Then Throw New InvalidOperationException("Database or object is read-only.")
        End Sub

    End Class

    Public Class Fields
        Implements IEnumerable

        Private ReadOnly moRecordset As Recordset

        Friend Sub New(ByVal oRecordset As Recordset)
            moRecordset = oRecordset
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return moRecordset.Names.Count
            End Get
        End Property

        ''' <summary>By position or by name (names ignore case, as in Jet).</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                If TypeOf Index Is String Then
                    For i As Integer = 0 To moRecordset.Names.Count - 1
                        If String.Compare(moRecordset.Names(i), CStr(Index), StringComparison.OrdinalIgnoreCase) = 0 Then Return New Field(moRecordset, i)
                    Next
                    Throw New IndexOutOfRangeException("Item not found in this collection: " & CStr(Index))
                End If
                Return New Field(moRecordset, CInt(Index))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim colFields As New List(Of Field)
            For i As Integer = 0 To Count - 1
                colFields.Add(New Field(moRecordset, i))
            Next
            Return colFields.GetEnumerator()
        End Function
    End Class

    Public Class Field
        Private ReadOnly moRecordset As Recordset
        Private ReadOnly mnIndex As Integer

        Friend Sub New(ByVal oRecordset As Recordset, ByVal nIndex As Integer)
            moRecordset = oRecordset
            mnIndex = nIndex
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return moRecordset.Names(mnIndex)
            End Get
        End Property

        Public Property Value() As Object
            Get
                Return moRecordset.GetValue(mnIndex)
            End Get
            Set(ByVal oValue As Object)
                moRecordset.SetValue(mnIndex, oValue)
            End Set
        End Property
    End Class

End Namespace
