Imports System.IO
Imports CrystalDecisions.Shared
Imports Xunit

Public Class ReportingTests

    <Fact>
    Public Sub EquityStatisticsReportExportsItsTitleAndParameterValues()
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "EquityStatistics" & Guid.NewGuid.ToString("N") & ".txt")
        Using oReport As New CReportEquityStatistics
            Assert.Equal("Section5", oReport.Section5.Name)
            Assert.Equal("Method11", oReport.Parameter_Method11.Name)
            oReport.SetParameterValue("REPORT_TITLE", "Equity Statistics")
            oReport.SetParameterValue("SYMBOL", "IBM")
            oReport.SetParameterValue(oReport.Parameter_Method8.Name, 1.5)
            oReport.ExportToDisk(ExportFormatType.Text, sFile)
        End Using
        Dim sText As String = File.ReadAllText(sFile)
        File.Delete(sFile)
        Assert.Contains("REPORT_TITLE: Equity Statistics", sText)
        Assert.Contains("SYMBOL: IBM", sText)
        Assert.Contains("Method8: 1.5", sText)
    End Sub

    <Fact>
    Public Sub LogItWritesTheSameLineOnlyOnceInSixtySeconds()
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "ReportingTests" & Guid.NewGuid.ToString("N"))
        DravoNo.modOTError.InitError(sDir, "Test.log")
        CLogUtils.LogIt("Position closed via Trade Throttle.", CLogUtils.enuLogFrequency.FREQ_60SECS)
        CLogUtils.LogIt("Position closed via Trade Throttle.", CLogUtils.enuLogFrequency.FREQ_60SECS)
        CLogUtils.LogIt("Trade Throttle failed to close Position.", CLogUtils.enuLogFrequency.FREQ_60SECS)
        Dim asLines As String() = File.ReadAllLines(Path.Combine(sDir, "Test.log"))
        Directory.Delete(sDir, True)
        Assert.Equal(2, asLines.Length)
    End Sub

End Class
