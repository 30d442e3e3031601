Imports DravoNo
Imports MivoLor
Imports Xunit

Public Class MarketScansTests

    ''' <summary>The market scans are the lists of the symbol database, by name, and a list's members are the symbols that its column marks.</summary>
    <Fact>
    Public Sub TheScansAreTheListsAndAListsSymbolsItsMembers()
        Dim oLibrary As New CTestLibrary
        oLibrary.WriteSymbols({New Object() {"AAA", "NYSE", "A", 10}, New Object() {"BBB", "NYSE", "A", 30}, New Object() {"CCC", "NASDAQ", "A", 12}})
        ' A fresh list manager keeps out lists that an earlier test inserted.
        modNSDataMain.goSymbolListManager = New CSymbolListManager
        modNSDataMain.goSymbolListManager.DAOSystemLists.Execute("INSERT INTO [Lists] ([ListID], [ListName], [TotalCount]) VALUES (7, 'Low PE', 2)")
        ' "High PE" has a TotalCount of 0 and is still returned. Names come back alphabetically,
        ' and each ID follows its name.
        modNSDataMain.goSymbolListManager.DAOSystemLists.Execute("INSERT INTO [Lists] ([ListID], [ListName], [TotalCount]) VALUES (3, 'High PE', 0)")
        Dim oDB As CClientDatabase = modNSDataMain.goDBCD.GetSymbolsDatabase("US", enuSymbolType.enuSecurity)
        ' The column's name, LIST_7, is what ties it to list ID 7.
        oDB.Execute("ALTER TABLE [Symbols] ADD COLUMN [LIST_7] INTEGER")
        ' PE < 20 marks AAA (10) and CCC (12) but not BBB (30). The exchange plays no part here.
        oDB.Execute("UPDATE [Symbols] SET [LIST_7] = 1 WHERE [PE] < 20")
        Dim oScans As IMarketScans = New CMarketScansManager
        Dim asNames() As String = Nothing, asIds() As String = Nothing
        Dim atSymbols() As tSymbol = Nothing

        Assert.Equal(2, oScans.GetLists(asNames, asIds))
        Assert.Equal({"High PE", "Low PE"}, asNames)
        Assert.Equal({"3", "7"}, asIds)
        Assert.Equal(2, oScans.GetListSymbols("7", atSymbols))
        ' The results are sorted before comparing, because the assertion does not rely on the
        ' order GetListSymbols returns.
        Assert.Equal({"AAA", "CCC"}, atSymbols.Select(Function(t) t.sSymbol).OrderBy(Function(s) s).ToArray())
    End Sub

End Class
