Option Strict On
Option Explicit On

Imports DravoNo

''' <summary>
''' A symbol database of one country and symbol type (CFileDatabase.GetSymbolsDatabase), opened
''' through DAO: its [Symbols] table (and [IndustryGroups], or [UnderlyingSymbols] for the
''' options), and its version in [DatabaseVersion].
''' </summary>
Public Class CClientDatabase

    Private Shared ReadOnly moEngine As New dao.DBEngineClass
    Private ReadOnly msName As String
    Private moDB As dao.Database

    Public Sub New(ByVal sName As String)
        msName = sName
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return msName
        End Get
    End Property

    Private ReadOnly Property DB() As dao.Database
        Get
            If moDB Is Nothing Then moDB = moEngine.OpenDatabase(msName)
            Return moDB
        End Get
    End Property

    ''' <summary>The version that [DatabaseVersion] records; 0.0 when it records none.</summary>
    Public ReadOnly Property DatabaseVersion() As Version
        Get
            If Not TableExists("DatabaseVersion") Then Return New Version(0, 0)
            Dim oValue As Object = ExecuteScalar("SELECT [Version] FROM [DatabaseVersion]")
            If oValue Is Nothing OrElse IsDBNull(oValue) Then Return New Version(0, 0)
            Return New Version(oValue.ToString)
        End Get
    End Property

    Public Function TableExists(ByVal sTable As String) As Boolean
        Try
            DB.OpenRecordset("SELECT * FROM [" & sTable & "] WHERE 1=0").Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Runs an action query; the number of rows it touched.</summary>
    Public Function Execute(ByVal sSQL As String) As Integer
        Return DB.Execute(sSQL, dao.RecordsetOptionEnum.dbFailOnError)
    End Function

    Public Function ExecuteNonQuery(ByVal sSQL As String) As Integer
        Return Execute(sSQL)
    End Function

    ''' <summary>The first field of the first row; Nothing when there is no row.</summary>
    Public Function ExecuteScalar(ByVal sSQL As String) As Object
        Dim oRS As dao.Recordset = DB.OpenRecordset(sSQL, dao.RecordsetTypeEnum.dbOpenDynaset, dao.RecordsetOptionEnum.dbReadOnly)
        Try
            If oRS.EOF Then Return Nothing
            Return oRS.Fields(0).Value
        Finally
            oRS.Close()
        End Try
    End Function

    Public Function OpenRecordset(ByVal sSQL As String) As dao.Recordset
        Return DB.OpenRecordset(sSQL, dao.RecordsetTypeEnum.dbOpenDynaset)
    End Function

    ''' <summary>
    ''' Adds the symbol to [Symbols] (active) when the table does not hold it; with bUpdate a
    ''' symbol it holds gets the name, exchange and type given. A static list's ID (sStaticList)
    ''' is added to the symbol's [StaticLists] as "|ID|".
    ''' </summary>
    Public Sub CheckAddSymbol(ByVal tSymbol As TypeSymbol, ByVal bUpdate As Boolean, ByVal sStaticList As String)
        Dim oRS As dao.Recordset = DB.OpenRecordset("SELECT [Symbol], [Name], [Country], [Exchange], [Type], [Status], [StaticLists] FROM [Symbols]", dao.RecordsetTypeEnum.dbOpenDynaset)
        Try
            While Not oRS.EOF
                If String.Equals(CStr(oRS.Fields("Symbol").Value), tSymbol.sSymbol, StringComparison.OrdinalIgnoreCase) Then
                    Dim sLists As String = If(IsDBNull(oRS.Fields("StaticLists").Value), "", CStr(oRS.Fields("StaticLists").Value))
                    Dim bAddList As Boolean = sStaticList.Length > 0 AndAlso sLists.IndexOf("|" & sStaticList & "|", StringComparison.Ordinal) < 0
                    If bUpdate OrElse bAddList Then
                        oRS.Edit()
                        If bUpdate Then SetSymbolFields(oRS, tSymbol)
                        If bAddList Then oRS.Fields("StaticLists").Value = If(sLists.Length = 0, "|", sLists) & sStaticList & "|"
                        oRS.Update()
                    End If
                    Exit Sub
                End If
                oRS.MoveNext()
            End While
            oRS.AddNew()
            oRS.Fields("Symbol").Value = tSymbol.sSymbol
            oRS.Fields("Country").Value = tSymbol.sCountry
            oRS.Fields("Status").Value = "A"
            SetSymbolFields(oRS, tSymbol)
            If sStaticList.Length > 0 Then oRS.Fields("StaticLists").Value = "|" & sStaticList & "|"
            oRS.Update()
        Finally
            oRS.Close()
        End Try
    End Sub

    Private Shared Sub SetSymbolFields(ByVal oRS As dao.Recordset, ByVal tSymbol As TypeSymbol)
        oRS.Fields("Name").Value = If(tSymbol.sName, "")
        oRS.Fields("Exchange").Value = If(tSymbol.sExchange, "")
        oRS.Fields("Type").Value = CInt(tSymbol.nType)
    End Sub

    Public Sub Close()
        If moDB IsNot Nothing Then
            moDB.Close()
            moDB = Nothing
        End If
    End Sub

End Class
