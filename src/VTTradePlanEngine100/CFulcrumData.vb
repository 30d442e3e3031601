Imports System.IO
Imports DravoNo

''' <summary>
''' The fulcrums kept in the brokerage database, one row each in the Fulcrums table (its ID, its
''' broker and the fulcrum's data), so that they come back at the next start (LoadFulcrums).
''' </summary>
Public Class CFulcrumData
    Implements IDisposable

    ''' <summary>
    ''' Every query and the CREATE TABLE statement build their table name from this constant, so
    ''' changing it moves all reads and writes to another table.
    ''' </summary>
    Private Const FULCRUM_TABLE As String = "Fulcrums"

    ''' <summary>
    ''' Held open from the constructor until Dispose; each method opens its own recordset on it and
    ''' closes that recordset before returning.
    ''' </summary>
    Private moDB As dao.Database

    ''' <summary>Opens (or makes) the database file and its Fulcrums table.</summary>
    Public Sub New(ByVal sDBPath As String)
        Dim oEngine As New dao.DBEngineClass
        ' The existence check swaps backslashes for the platform's separator before testing the
        ' path, while DAO is still given the path unchanged.
        If File.Exists(sDBPath.Replace("\"c, Path.DirectorySeparatorChar)) Then
            moDB = oEngine.OpenDatabase(sDBPath)
        Else
            moDB = oEngine.CreateDatabase(sDBPath, String.Empty)
        End If
        ' IF NOT EXISTS lets this run for a new file and an existing one alike. FulcrumID has no
        ' key or uniqueness constraint, so AddFulcrum chooses IDs itself.
        moDB.Execute("CREATE TABLE IF NOT EXISTS [" & FULCRUM_TABLE & "] ([FulcrumID] INTEGER, [Broker] TEXT(255), [FulcrumData] IMAGE)")
    End Sub

    Private Function OpenTable() As dao.Recordset
        ' A dynaset over all rows, so callers can add, edit and delete through it; every caller
        ' scans it from the start and filters rows in code.
        Return moDB.OpenRecordset("SELECT [FulcrumID], [Broker], [FulcrumData] FROM [" & FULCRUM_TABLE & "]", dao.RecordsetTypeEnum.dbOpenDynaset)
    End Function

    Private Shared Sub WriteFulcrum(ByVal oRS As dao.Recordset, ByVal oFulcrum As IFulcrum)
        Dim oStream As New MemoryStream
        Dim oWriter As New BinaryWriter(oStream)
        Dim oData As New CFulcrum
        ' Copying into a CFulcrum writes one ToBinary format whatever IFulcrum comes in;
        ' LoadFulcrums reads it back with CFulcrum.FromBinary.
        oFulcrum.CopyProperties(oData)
        oData.ToBinary(oWriter)
        ' The caller must already have called AddNew or Edit on oRS, and only its Update commits
        ' these fields.
        oRS.Fields("FulcrumID").Value = oFulcrum.FulcrumID
        oRS.Fields("Broker").Value = oFulcrum.Broker
        EvveRen.CDBUtils.AppendBinaryData(oStream, oRS.Fields("FulcrumData"))
        ' Closing the writer also closes the memory stream, so this has to come after the data is
        ' appended to the field.
        oWriter.Close()
    End Sub

    ''' <summary>Stores a new fulcrum under the next free ID, which it gives the fulcrum.</summary>
    Public Function AddFulcrum(ByVal oFulcrum As IFulcrum) As Boolean
        Dim nNextID As Integer = 1
        Dim oRS As dao.Recordset = OpenTable()
        Try
            Do While Not oRS.EOF
                ' The new ID is one more than the largest stored ID, or 1 for an empty table:
                ' stored IDs 2 and 7 give 8, and gaps left by removals are not reused.
                nNextID = Math.Max(nNextID, CInt(oRS.Fields("FulcrumID").Value) + 1)
                oRS.MoveNext()
            Loop
            ' Set on the caller's object before the row is written, so the caller sees the ID the
            ' row received.
            oFulcrum.FulcrumID = nNextID
            oRS.AddNew()
            WriteFulcrum(oRS, oFulcrum)
            oRS.Update()
            Return True
        Finally
            oRS.Close()
        End Try
    End Function

    ''' <summary>Writes the fulcrum over its row (adds one when it has none).</summary>
    Public Sub UpdateFulcrum(ByVal oFulcrum As IFulcrum)
        Dim oRS As dao.Recordset = OpenTable()
        Try
            Do While Not oRS.EOF
                ' Stops at the first row with this ID; with no match the scan ends at EOF and a
                ' new row is added.
                If CInt(oRS.Fields("FulcrumID").Value) = oFulcrum.FulcrumID Then Exit Do
                oRS.MoveNext()
            Loop
            If oRS.EOF Then
                oRS.AddNew()
            Else
                oRS.Edit()
            End If
            WriteFulcrum(oRS, oFulcrum)
            oRS.Update()
        Finally
            oRS.Close()
        End Try
    End Sub

    Public Sub RemoveFulcrum(ByVal nFulcrumID As Integer)
        DeleteRows(Function(rs) CInt(rs.Fields("FulcrumID").Value) = nFulcrumID)
    End Sub

    ''' <summary>Removes every fulcrum of the broker.</summary>
    Public Sub RemoveFulcrums(ByVal sBroker As String)
        ' Broker names match without regard to case, as in LoadFulcrums.
        DeleteRows(Function(rs) String.Equals(CStr(rs.Fields("Broker").Value), sBroker, StringComparison.OrdinalIgnoreCase))
    End Sub

    Private Sub DeleteRows(ByVal fnMatch As Func(Of dao.Recordset, Boolean))
        Dim oRS As dao.Recordset = OpenTable()
        Try
            Do While Not oRS.EOF
                ' After Delete the recordset stays on the deleted row, so MoveNext still moves on
                ' to the next one.
                If fnMatch(oRS) Then oRS.Delete()
                oRS.MoveNext()
            Loop
        Finally
            oRS.Close()
        End Try
    End Sub

    ''' <summary>The broker's stored fulcrums.</summary>
    Public Function LoadFulcrums(ByVal sBroker As String) As ArrayList
        Dim colFulcrums As New ArrayList
        Dim oRS As dao.Recordset = OpenTable()
        Try
            Do While Not oRS.EOF
                If String.Equals(CStr(oRS.Fields("Broker").Value), sBroker, StringComparison.OrdinalIgnoreCase) Then
                    Dim oReader As BinaryReader = EvveRen.CDBUtils.ReadBinaryData(oRS.Fields("FulcrumData"))
                    ' Rows whose data yields no reader are skipped rather than returned as empty
                    ' fulcrums.
                    If oReader IsNot Nothing Then
                        Dim oFulcrum As New CFulcrum
                        oFulcrum.FromBinary(oReader)
                        oReader.Close()
                        colFulcrums.Add(oFulcrum)
                    End If
                End If
                oRS.MoveNext()
            Loop
        Finally
            oRS.Close()
        End Try
        Return colFulcrums
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If moDB IsNot Nothing Then
            moDB.Close()
            ' Cleared so that a second Dispose does nothing.
            moDB = Nothing
        End If
    End Sub

End Class
