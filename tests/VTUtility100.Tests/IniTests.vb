Imports System.IO
Imports VTUtility100

Public Class IniTests

    <Fact>
    Public Sub SettingsRoundTripThroughTheDatabaseFile()
        Dim sPath As String = Path.Combine(Path.GetTempPath(), "vtutility_ini_" & Guid.NewGuid().ToString("N") & ".otd")
        Try
            Dim oIni As New CIni(sPath, "INI")
            oIni.SaveData("Throttle", "Max Choke", 2.5F)
            oIni.SaveData("Throttle", "Exit All", True)
            oIni.SaveData("Throttle", "Exit All", False)
            oIni.SaveData("UI", "VolatilityDate", #3/4/2021 10:30:00 AM#)
            oIni.Dispose()

            oIni = New CIni(sPath, "INI")
            Assert.Equal(2.5F, oIni.LoadData("throttle", "max choke", 0.0F))
            Assert.False(oIni.LoadData("Throttle", "Exit All", True))
            Assert.Equal(#3/4/2021 10:30:00 AM#, oIni.LoadData("UI", "VolatilityDate", Today))
            Assert.Equal(100, oIni.LoadData("Throttle", "MaxSharesPerTradeValue", 100))
            oIni.Dispose()
        Finally
            File.Delete(sPath)
        End Try
    End Sub

    <Fact>
    Public Sub LoadStringFromIniReadsAPlainIniFile()
        Dim sPath As String = Path.Combine(Path.GetTempPath(), "vtutility_" & Guid.NewGuid().ToString("N") & ".ini")
        Try
            File.WriteAllLines(sPath, {"[OmniVest]", "Timeout = 240", "[Other]", "Server1=x"})
            Assert.Equal("240", CIni.LoadStringFromIni(sPath, "omnivest", "Timeout", "180"))
            Assert.Equal("180", CIni.LoadStringFromIni(sPath, "OmniVest", "Server1", "180"))
            Assert.Equal("180", CIni.LoadStringFromIni(sPath & ".missing", "OmniVest", "Timeout", "180"))
        Finally
            File.Delete(sPath)
        End Try
    End Sub

End Class
