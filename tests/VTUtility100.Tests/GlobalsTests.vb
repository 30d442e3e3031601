Imports DravoNo
Imports VTUtility100

Public Class GlobalsTests

    <Fact>
    Public Sub DataSourceLookupsGoByNamePrefix()
        Dim oGlobals As New CGlobals
        ' The lookups ignore case and match the start of the name: "OmniData", "omni" and "OMNI"
        ' all reach one source. "CSI" gives format C but an empty path and ID 0.
        Assert.Equal({"B", "OMNIDATA", "1010"}, {oGlobals.GetDataSourceFormat("OmniData"), oGlobals.GetDataSourcePath("omni"), CStr(oGlobals.GetDataSourceID("OMNI"))})
        Assert.Equal({"V", "CSV", "1003"}, {oGlobals.GetDataSourceFormat("csv files"), oGlobals.GetDataSourcePath("CSV"), CStr(oGlobals.GetDataSourceID("Csv"))})
        Assert.Equal({"C", "", "0"}, {oGlobals.GetDataSourceFormat("CSI"), oGlobals.GetDataSourcePath("CSI"), CStr(oGlobals.GetDataSourceID("CSI"))})
    End Sub

    <Fact>
    Public Sub SymbolsAndGroupsAreRenamedOnlyInServerGameMode()
        Dim oGlobals As New CGlobals
        oGlobals.AddDisplaySymbol("IBM", "Stock A")
        oGlobals.AddDisplayGroup("Dow 30", "Group 1")
        Assert.Equal("IBM", oGlobals.DisplaySymbol("IBM"))

        oGlobals.ServerGameMode = True
        Assert.Equal("Stock A", oGlobals.DisplaySymbol("ibm"))
        Assert.Equal("IBM", oGlobals.NativeSymbol("STOCK A"))
        Assert.Equal("Group 1", oGlobals.DisplayGroup("Dow 30"))
        Assert.Equal("Dow 30", oGlobals.NativeGroup("Group 1"))

        oGlobals.ResetGroupsSymbolsDisplayInfo()
        Assert.Equal("IBM", oGlobals.DisplaySymbol("IBM"))
    End Sub

    ''' <summary>
    ''' OT_Now is the clock in real mode, the game date in game mode, and the lab date while
    ''' LabModeBegin is set, even in game mode. A test profile gives its market date, and a fixed
    ''' market date of an end-of-day profile with daily periodicity gives 23:59 of that day.
    ''' </summary>
    <Fact>
    Public Sub OTNowFollowsLabGameAndTestProfileModes()
        ' OT_Now reads the shared goGlobals and goProfile, so both are saved here and restored in
        ' Finally for the other tests.
        Dim oSavedGlobals As CGlobals = modUtilityMain.goGlobals
        Dim oSavedProfile As CProfile = modGlobals.goProfile
        Try
            modUtilityMain.goGlobals = New CGlobals
            Dim oGlobals As CGlobals = modUtilityMain.goGlobals
            oGlobals.LabMarketDate = #1/5/2010#
            oGlobals.GameMarketDate = #2/6/2011#

            Assert.True(oGlobals.UseLastBarOfData())
            Assert.True(Math.Abs((oGlobals.OT_Now() - Now).TotalMinutes) < 1)

            oGlobals.Mode = enuMode.GAME_MODE
            Assert.Equal(#2/6/2011#, oGlobals.OT_Now())
            Assert.False(oGlobals.UseLastBarOfData())

            ' Mode is still game mode here, so the lab date taking over shows that LabModeBegin
            ' outranks the game date.
            oGlobals.LabModeBegin = True
            Assert.Equal(#1/5/2010#, oGlobals.OT_Now())

            oGlobals.LabModeBegin = False
            oGlobals.Mode = enuMode.REAL_MODE
            modGlobals.goProfile = New CProfile With {.ProfileMode = enuProfileMode.enuTest, .MarketDate = #3/7/2012#}
            Assert.Equal(#3/7/2012#, oGlobals.OT_Now())

            ' A fixed market date of a real profile counts as the end of that day.
            modGlobals.goProfile = New CProfile With {.ProfileMode = enuProfileMode.enuEOD, .MarketDate = #3/7/2012#, .FixedMarketDate = True}
            oGlobals.MainPeriodicity = enuPeriodicity.enuPeriodDaily
            Assert.Equal(#3/7/2012 11:59:00 PM#, oGlobals.OT_Now())
        Finally
            modUtilityMain.goGlobals = oSavedGlobals
            modGlobals.goProfile = oSavedProfile
        End Try
    End Sub

    <Fact>
    Public Sub ResetAnalyzeStatsClearsSignalsPatternsAndAnalysisOnly()
        ' Resetting with a frequency of 0 clears the signal runs, the pattern time and the
        ' analysis count, while NumUpdatesFL keeps its 4.
        Dim oGlobals As New CGlobals
        oGlobals.NumRunsSignals = 3
        oGlobals.TotalTimePatterns = 1.5
        oGlobals.NumAnalysis = 2
        oGlobals.NumUpdatesFL = 4
        oGlobals.ResetAnalyzeStats(0)
        Assert.Equal({0.0, 0.0, 0.0, 4.0}, {CDbl(oGlobals.NumRunsSignals), oGlobals.TotalTimePatterns, CDbl(oGlobals.NumAnalysis), CDbl(oGlobals.NumUpdatesFL)})

        ' A positive frequency resets only when more than that many minutes have passed since
        ' the last reset, also when that was before midnight (the gate reads goGlobals).
        Dim oSavedGlobals As CGlobals = modUtilityMain.goGlobals
        Try
            modUtilityMain.goGlobals = oGlobals
            oGlobals.NumAnalysis = 2
            ' The last reset was 5 minutes ago, under 30, so nothing is reset. A reset time 10
            ' minutes ahead of the clock counts as yesterday's, 24 hours minus 10 minutes = 1430
            ' minutes ago, which is over 30, so the count is cleared.
            oGlobals.StatisticsResetTime = Now.TimeOfDay.Subtract(TimeSpan.FromMinutes(5))
            oGlobals.ResetAnalyzeStats(30)
            Assert.Equal(2, oGlobals.NumAnalysis)
            oGlobals.StatisticsResetTime = Now.TimeOfDay.Add(TimeSpan.FromMinutes(10))
            oGlobals.ResetAnalyzeStats(30)
            Assert.Equal(0, oGlobals.NumAnalysis)
        Finally
            modUtilityMain.goGlobals = oSavedGlobals
        End Try
    End Sub

End Class
