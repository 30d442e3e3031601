Imports System.Globalization

''' <summary>
''' Window, colour, date and web helpers that the program's forms use.
''' </summary>
Public Class CUtility

    ''' <summary>Keeps the window of hWnd above the others (or not) through Form.TopMost, which works where user32 is not to be had.</summary>
    Public Shared Sub MakeWindowStayOnTop(ByVal hWnd As IntPtr, ByVal bOnTop As Boolean)
        Dim oForm As Form = TryCast(Control.FromHandle(hWnd), Form)
        If Not oForm Is Nothing Then oForm.TopMost = bOnTop
    End Sub

    ''' <summary>
    ''' Opens sURL in the browser; with no URL, the one kept under sItem in [sSection] of the INI
    ''' file sIniPath, followed by sSuffix.
    ''' </summary>
    Public Shared Sub JumpToWeb(ByVal sURL As String, ByVal sIniPath As String, ByVal sSection As String, ByVal sItem As String, ByVal sSuffix As String)
        If String.IsNullOrEmpty(sURL) Then sURL = CIni.LoadStringFromIni(sIniPath, sSection, sItem, String.Empty)
        If String.IsNullOrEmpty(sURL) Then Return
        Process.Start(sURL & sSuffix)
    End Sub

    ''' <summary>Swaps the red and blue bytes: a Windows COLORREF (0x00BBGGRR) to RGB and back.</summary>
    Public Shared Function ReverseColor(ByVal nColor As Integer) As Integer
        Return (nColor And &HFF00FF00) Or ((nColor And &HFF) << 16) Or ((nColor >> 16) And &HFF)
    End Function

    ''' <summary>A price as text, with two decimals, or up to six where the price has them.</summary>
    Public Shared Function FormatPrice(ByVal dPrice As Double) As String
        Return dPrice.ToString("0.00####", CultureInfo.CurrentCulture)
    End Function

    ''' <summary>A local time as universal time.</summary>
    Public Shared Function UniversalTime(ByVal dDate As Date) As Date
        Return dDate.ToUniversalTime()
    End Function

    Public Function GetDirectoryCommonApplicationData() As String
        Return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
    End Function

    Public Shared Sub PlaySound(ByVal sPath As String)
        Using oPlayer As New Media.SoundPlayer(sPath.Replace("\"c, IO.Path.DirectorySeparatorChar))
            oPlayer.Play()
        End Using
    End Sub

    ''' <summary>Opens sFile with the program the system gives it (the managed way of shell32's ShellExecute; on Unix, xdg-open).</summary>
    Public Shared Function ShellExecute(ByVal hWnd As Integer, ByVal sOperation As String, ByVal sFile As String, ByVal sParameters As String, ByVal sDirectory As String, ByVal nShowCmd As Integer) As Integer
        Dim bUnix As Boolean = Environment.OSVersion.Platform = PlatformID.Unix
        Dim oInfo As New ProcessStartInfo(If(bUnix, "xdg-open", sFile), If(bUnix, """" & sFile & """", If(sParameters, String.Empty)))
        oInfo.UseShellExecute = Not bUnix
        If Not String.IsNullOrEmpty(sOperation) Then oInfo.Verb = sOperation
        If Not String.IsNullOrEmpty(sDirectory) Then oInfo.WorkingDirectory = sDirectory
        ' As ShellExecute answers: above 32 is success (the opener's process id), 32 or below an error code.
        Try
            Using oProcess As Process = Process.Start(oInfo)
                Return If(oProcess Is Nothing, 33, oProcess.Id)
            End Using
        Catch ex As ComponentModel.Win32Exception
            Return If(ex.NativeErrorCode > 0 AndAlso ex.NativeErrorCode <= 32, ex.NativeErrorCode, SE_ERR_NOASSOC)
        End Try
    End Function

    ''' <summary>ShellExecute's answer when no program opens the file.</summary>
    Private Const SE_ERR_NOASSOC As Integer = 31

    ''' <summary>
    ''' Converts the point (fX, fY) from scale tFrom to scale tTo. A scale maps its origin to the
    ''' other's origin and its width and height to the other's; a log scale (bFromLog/bToLog)
    ''' works on the base-10 logarithm of its values.
    ''' </summary>
    Public Shared Sub ScaleCoordinates(ByVal tFrom As DravoNo.tScale, ByVal bFromLog As Boolean, ByVal tTo As DravoNo.tScale, ByVal bToLog As Boolean, ByVal fX As Single, ByVal fY As Single, ByRef fToX As Single, ByRef fToY As Single)
        Dim dY As Double = If(bFromLog, Math.Log10(fY), fY)
        Dim dFromOriginY As Double = If(bFromLog, Math.Log10(tFrom.fOriginY), tFrom.fOriginY)
        Dim dFromHeight As Double = If(bFromLog, Math.Log10(tFrom.fOriginY + tFrom.fHeight) - dFromOriginY, tFrom.fHeight)
        Dim dToOriginY As Double = If(bToLog, Math.Log10(tTo.fOriginY), tTo.fOriginY)
        Dim dToHeight As Double = If(bToLog, Math.Log10(tTo.fOriginY + tTo.fHeight) - dToOriginY, tTo.fHeight)
        fToX = CSng(tTo.fOriginX + (fX - tFrom.fOriginX) * tTo.fWidth / tFrom.fWidth)
        Dim dToY As Double = dToOriginY + (dY - dFromOriginY) * dToHeight / dFromHeight
        fToY = CSng(If(bToLog, 10 ^ dToY, dToY))
    End Sub

End Class
