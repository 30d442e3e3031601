Imports System.Globalization

''' <summary>
''' Window, colour, date and web helpers that the program's forms use.
''' </summary>
Public Class CUtility

    ''' <summary>Keeps the window of hWnd above the others (or not): Form.TopMost, PLAN.md decided mend 6.</summary>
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

End Class
