Imports System.IO
Imports DravoNo
Imports Xunit

Public Class SymbolMgrTests

    <Fact>
    Public Sub CountsOpenSymbolsAndRemovesAllOfOneSymbolWithItsLogLine()
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "SymbolMgrTests" & Guid.NewGuid.ToString("N"))
        modOTError.InitError(sDir, "Process.log")
        Dim oMgr As New CSymbolMgr
        Dim oIBM1 As New CSymbol("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, "Chart")
        ' The two stock references differ only in the last constructor argument, and the index
        ' reference differs by symbol type.
        Dim oIBM2 As New CSymbol("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, "Scan")
        Dim oIBMIndex As New CSymbol("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeIndex, "Chart")
        oMgr.AddSymbolObjectReference(oIBM1)
        ' The same object is added twice. The count of 3 after four adds shows that the duplicate
        ' is not counted again.
        oMgr.AddSymbolObjectReference(oIBM1)
        oMgr.AddSymbolObjectReference(oIBM2)
        oMgr.AddSymbolObjectReference(oIBMIndex)
        Assert.Equal(3, oMgr.Count)

        ' Removes every stock reference to IBM whatever the last constructor argument was, leaving
        ' the index reference.
        oMgr.RemoveAllSymbolObjectReferences("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock)

        Assert.Equal(1, oMgr.Count)
        ' Removal clears moStackTrace on the removed objects but leaves it on the remaining one.
        Assert.Null(oIBM1.moStackTrace)
        Assert.NotNull(oIBMIndex.moStackTrace)
        ' Each removed symbol that was still open gets a log line.
        Assert.Contains("Symbol IBM still open.", File.ReadAllText(Path.Combine(sDir, "Process.log")))
        Directory.Delete(sDir, True)
    End Sub

    <Fact>
    Public Sub RecordsetFieldsListsTheFieldNamesOnceForEachRecordsetAndSymbolType()
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "SymbolMgrTests" & Guid.NewGuid.ToString("N") & ".otd")
        ' A new DAO database file with one two-column table gives a recordset whose fields are
        ' known.
        Dim oDB As dao.Database = New dao.DBEngineClass().CreateDatabase(sFile, "")
        oDB.Execute("CREATE TABLE Symbols (Symbol TEXT, Exchange TEXT)")
        Dim oMgr As New CSymbolMgr
        Dim oRS As dao.Recordset = oDB.OpenRecordset("SELECT * FROM Symbols")
        ' Field names come back upper-cased, separated by pipes, with a pipe at each end.
        Assert.Equal("|SYMBOL|EXCHANGE|", oMgr.RecordsetFields(oRS, enuSymbolType.enuSymbolTypeStock))
        oDB.Execute("ALTER TABLE Symbols ADD COLUMN Country TEXT")
        Dim oRSWider As dao.Recordset = oDB.OpenRecordset("SELECT * FROM Symbols")
        ' the same recordset name and symbol type is served from the cache until ResetFields
        Assert.Equal("|SYMBOL|EXCHANGE|", oMgr.RecordsetFields(oRSWider, enuSymbolType.enuSymbolTypeStock))
        oMgr.ResetFields()
        ' After ResetFields the fields are read afresh, and the added column appears.
        Assert.Equal("|SYMBOL|EXCHANGE|COUNTRY|", oMgr.RecordsetFields(oRSWider, enuSymbolType.enuSymbolTypeStock))
        oDB.Close()
        File.Delete(sFile)
    End Sub

End Class
