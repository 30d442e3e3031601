Imports DravoNo
Imports MivoLor
Imports Xunit

Public Class SymbolListTests

    ''' <summary>The symbol lists' manager and scans as the program's start makes them, and list 7's row.</summary>
    Private Shared Sub SetUpLists(Optional ByVal oDataManager As IDataManager = Nothing)
        modNSDataMain.goSymbolListManager = New CSymbolListManager
        modNSDataMain.goSymbolListManager.DAOSystemLists.Execute("INSERT INTO [Lists] ([ListID], [ListName], [TotalCount]) VALUES (7, 'List 7', 0)")
        modNSDataMain.goFundamentalScans = New CFundamentalScans
        modNSDataMain.goTechnicalScans = New CTechnicalScans(oDataManager)
        DravoNo.modMain.goProcess = New CTestProcessStatus
    End Sub

    ''' <summary>A custom list (ID 7) over the start list of the NYSE symbols, with the rule.</summary>
    Private Shared Function NyseList(ByVal oRule As CCriteriaRule) As CSymbolList
        Dim oStart As New CSymbolList("NYSE") With {.ListID = "1"}
        oStart.SetDefaultProperties(enuListType.enuSystemList)
        oStart.SQLText = "[Exchange] = 'NYSE'"
        Dim oList As New CSymbolList("List 7 " & Guid.NewGuid.ToString("N")) With {.ListID = "7"}
        oList.SetDefaultProperties(enuListType.enuCustomList)
        oList.AddStartList(oStart)
        oList.CriteriaRules.Add(oRule)
        Return oList
    End Function

    <Fact>
    Public Sub AStaticListKeepsItsSymbolsByGroupAndCanBeEmptied()
        Dim oList As New CSymbolList("Static " & Guid.NewGuid.ToString("N"))
        oList.ListID = "3"
        oList.SetDefaultProperties(enuListType.enuStaticSymbolList)
        Dim atSymbols() As tSymbol = {New tSymbol With {.sSymbol = "MSFT", .sCountry = "US", .sExchange = "NASDAQ", .nSymbolType = enuSymbolType.enuSecurity, .sSubGroup = "Tech"},
                                      New tSymbol With {.sSymbol = "XOM", .sCountry = "US", .sExchange = "NYSE", .nSymbolType = enuSymbolType.enuSecurity, .sSubGroup = "Energy"}}

        oList.UpdateSymbols(atSymbols, 2)
        Dim atRead() As TypeSymbol = Nothing
        Dim nRead As Integer
        Assert.True(New CSymbolList(oList.ListName) With {.ListType = enuListType.enuStaticSymbolList}.GetSymbols(atRead, nRead, False))
        Assert.Equal(2, nRead)
        Assert.Equal({"MSFT/Tech/NASDAQ", "XOM/Energy/NYSE"}, atRead.Select(Function(t) t.sSymbol & "/" & t.sSubGroup & "/" & t.sExchange).OrderBy(Function(s) s).ToArray)
        Assert.Equal(2, oList.Count)

        oList.UpdateSymbols(atSymbols, 0)
        Assert.False(oList.GetSymbols(atRead, nRead, False))
    End Sub

    <Fact>
    Public Sub EvaluatingAFundamentalRuleWritesTheMembersAndTheirCount()
        Dim oLibrary As New CTestLibrary
        oLibrary.WriteSymbols({New Object() {"AAA", "NYSE", "A", 10}, New Object() {"BBB", "NYSE", "A", 30}, New Object() {"CCC", "NASDAQ", "A", 12},
                               New Object() {"DDD", "NYSE", "D", 15}, New Object() {"EEE", "NYSE", "A", 8}})
        SetUpLists()

        Dim oRule As New CCriteriaRule("PE", enuCriteriaRuleType.enuFundamentalRangeBoth, "5", "20", False)
        Dim oList As CSymbolList = NyseList(oRule)
        oList.SortCriteria = Nothing

        Assert.True(oList.Evaluate())
        Assert.Equal(2, oList.Count)
        Assert.Equal(2, oRule.SymbolCount)
        Assert.Equal(2, CInt(modNSDataMain.goSymbolListManager.DAOSystemLists.OpenRecordset("SELECT [TotalCount] FROM [Lists] WHERE [ListID] = 7").Fields(0).Value))
        ' The members are the rows the list's column marks.
        Dim atMembers() As TypeSymbol = Nothing
        Dim nMembers As Integer
        Assert.True(oList.GetSymbols(atMembers, nMembers, True))
        Assert.Equal({"AAA", "EEE"}, atMembers.Select(Function(t) t.sSymbol).ToArray)
    End Sub

    <Fact>
    Public Sub AQuoteRuleIsEvaluatedOnEachSymbolsBarsAndTheMembersSortedByTheSortRule()
        Dim oLibrary As New CTestLibrary
        oLibrary.WriteSymbols({New Object() {"AAA", "NYSE", "A", 10}, New Object() {"BBB", "NYSE", "A", 30}, New Object() {"CCC", "NYSE", "A", 12},
                               New Object() {"DDD", "NASDAQ", "A", 15}})
        oLibrary.WriteBars("AAA", CTestLibrary.Closes(30, 100, 1))
        oLibrary.WriteBars("BBB", CTestLibrary.Closes(30, 30, 1))
        oLibrary.WriteBars("CCC", CTestLibrary.Closes(30, 60, 1))
        oLibrary.WriteBars("DDD", CTestLibrary.Closes(30, 80, 1))
        Dim oServer As New VTProcess100.CDataServer(oLibrary.VendorPath)
        SetUpLists(New VTProcess100.CDPMgr(oServer, New VTProcess100.CSymbolMgr))
        Dim oRule As New CCriteriaRule("CLOSE", enuCriteriaRuleType.enuFundamentalRangeBoth, "50", "150", False)
        Dim oList As CSymbolList = NyseList(oRule)
        Dim sErrors As String = Nothing

        Assert.True(oList.Compile(sErrors), sErrors)
        Assert.True(oList.Evaluate())
        Assert.Equal(2, oList.Count)
        Assert.Equal(2, oRule.SymbolCount)
        ' The default sort rule, AVG(C,10)*AVG(V,10), orders the members: AAA's closes are higher.
        Dim atMembers() As tSymbol = Nothing
        Dim nMembers As Integer
        Assert.True(oList.GetSymbolsUsedInVb60(atMembers, nMembers))
        Assert.Equal({"AAA", "CCC"}, atMembers.Take(nMembers).Select(Function(t) t.sSymbol).ToArray)
    End Sub

End Class
