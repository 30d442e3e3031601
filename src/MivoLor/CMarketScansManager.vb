''' <summary>
''' The market scans (VTUtility100.modUtilityMain.goMarketScans): the symbol lists that the
''' program's scans keep in its symbol database (the [Lists] table, each list's members marked in
''' its column of [Symbols]); they are the program's own, so they are there while it runs.
''' </summary>
<ComClass(CMarketScansManagerClassId, CMarketScansManagerInterfaceId, CMarketScansManagerEventsID)>
Public Class CMarketScansManager
    Implements IMarketScans

    Public Function IsInstalled() As Boolean Implements IMarketScans.IsInstalled
        Return True
    End Function

    Public Function IsRunning() As Boolean Implements IMarketScans.IsRunning
        Return True
    End Function

    ''' <summary>The lists' names and IDs, by name (none without a symbol database); gives their number.</summary>
    Public Function GetLists(ByRef asListsNames() As String, ByRef asListsIds() As String) As Integer Implements IMarketScans.GetLists
        Dim colNames As New List(Of String), colIds As New List(Of String)
        asListsNames = colNames.ToArray()
        asListsIds = colIds.ToArray()
        If Not IO.File.Exists(goDBCD.GetSymbolsDatabaseName(GlobalCountry(), enuSymbolType.enuSecurity)) Then Return 0
        Dim oRS As dao.Recordset = goSymbolListManager.DAOSystemLists.OpenRecordset("SELECT [ListID], [ListName] FROM [Lists] ORDER BY [ListName]")
        Do While Not oRS.EOF
            colIds.Add(CStr(oRS.Fields("ListID").Value))
            colNames.Add(CStr(oRS.Fields("ListName").Value))
            oRS.MoveNext()
        Loop
        oRS.Close()
        asListsNames = colNames.ToArray()
        asListsIds = colIds.ToArray()
        Return colIds.Count
    End Function

    ''' <summary>The members of the list of that ID; gives their number.</summary>
    Public Function GetListSymbols(ByVal sListId As String, ByRef aoSymbols() As tSymbol) As Integer Implements IMarketScans.GetListSymbols
        Dim oList As New CSymbolList(sListId) With {.ListID = sListId}
        oList.SetDefaultProperties(enuListType.enuCustomList)
        Dim atMembers() As TypeSymbol = Nothing
        Dim nMembers As Integer
        If Not oList.GetSymbols(atMembers, nMembers, False) Then nMembers = 0
        ReDim aoSymbols(nMembers - 1)
        For i As Integer = 0 To nMembers - 1
            aoSymbols(i).sSymbol = atMembers(i).sSymbol
            aoSymbols(i).sCountry = atMembers(i).sCountry
            aoSymbols(i).sExchange = atMembers(i).sExchange
            aoSymbols(i).nSymbolType = atMembers(i).nType
        Next
        Return nMembers
    End Function

End Class
