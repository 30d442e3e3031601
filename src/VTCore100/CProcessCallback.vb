Imports System.IO
Imports System.Net
Imports VTUtility100

''' <summary>
''' The program's process callback (VTUtility100.modUtilityMain.goOTProcessCallback), which the
''' libraries call while they run their long jobs: the web settings file (Database\VTWeb.INI) is
''' brought up to date from the address that the settings name ([Web] INI URL of VelmeVik.otd; with
''' none set, the file the program has stays as it is), and open windows are drawn at once so that
''' none leaves a trailing image while the job holds the program's thread.
''' </summary>
Public Class CProcessCallback
    Implements IOTProcessCallback

    Private Const WEB_SECTION As String = "Web"
    Private Const WEB_INI_URL As String = "INI URL"

    ''' <summary>Downloads the web settings file when it is missing, from an earlier day, or bForce.</summary>
    Public Sub DownloadWEBIniFile(ByVal bForce As Boolean) Implements IOTProcessCallback.DownloadWEBIniFile
        Dim oIni As New CIni(SettingsPath(), "INI")
        Dim sURL As String = oIni.LoadData(WEB_SECTION, WEB_INI_URL, String.Empty)
        oIni.Dispose()
        If sURL.Length = 0 Then Exit Sub
        Dim sFile As String = Path.Combine(modAppUtils.AppPath, "Database", DravoNo.modGlobalConstants.WEBINI_FILE)
        If Not bForce AndAlso File.Exists(sFile) AndAlso File.GetLastWriteTime(sFile).Date = Today Then Exit Sub
        Directory.CreateDirectory(Path.GetDirectoryName(sFile))
        Using oClient As New WebClient
            oClient.DownloadFile(sURL, sFile)
        End Using
    End Sub

    Public Sub PreventShadows(ByVal bPrevent As Boolean) Implements IOTProcessCallback.PreventShadows
        If Not bPrevent Then Exit Sub
        For Each oForm As Form In Application.OpenForms
            oForm.Update()
        Next
    End Sub

End Class
