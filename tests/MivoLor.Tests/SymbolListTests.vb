Imports DravoNo
Imports MivoLor
Imports Xunit

Public Class SymbolListTests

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
        modNSDataMain.goSymbolListManager = New CSymbolListManager(oLibrary.DataPath & "\Lists.otd")
        modNSDataMain.goSymbolListManager.DAOSystemLists.Execute("INSERT INTO [Lists] ([ListID], [ListName], [TotalCount]) VALUES (7, 'Cheap NYSE', 0)")
        modNSDataMain.goFundamentalScans = New CFundamentalScans
        DravoNo.modMain.goProcess = New CTestProcessStatus

        Dim oStart As New CSymbolList("NYSE") With {.ListID = "1"}
        oStart.SetDefaultProperties(enuListType.enuSystemList)
        oStart.SQLText = "[Exchange] = 'NYSE'"
        Dim oList As New CSymbolList("Cheap NYSE") With {.ListID = "7"}
        oList.SetDefaultProperties(enuListType.enuCustomList)
        oList.SortCriteria = Nothing
        oList.AddStartList(oStart)
        Dim oRule As New CCriteriaRule("PE", enuCriteriaRuleType.enuFundamentalRangeBoth, "5", "20", False)
        oList.CriteriaRules.Add(oRule)

        Assert.True(oList.Evaluate())
        Assert.Equal(2, oList.Count)
        Assert.Equal(2, oRule.SymbolCount)
        Assert.Equal(2, CInt(New dao.DBEngineClass().OpenDatabase(oLibrary.DataPath & "\Lists.otd").OpenRecordset("SELECT [TotalCount] FROM [Lists] WHERE [ListID] = 7").Fields(0).Value))
        ' The members are the rows the list's column marks.
        Dim atMembers() As TypeSymbol = Nothing
        Dim nMembers As Integer
        Assert.True(oList.GetSymbols(atMembers, nMembers, True))
        Assert.Equal({"AAA", "EEE"}, atMembers.Select(Function(t) t.sSymbol).ToArray)
    End Sub

End Class
