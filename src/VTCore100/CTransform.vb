Imports VTUtility100

''' <summary>
''' The colour transform of the world map: a value from down (-1) through median (0) to up (+1)
''' becomes a colour between ColorDown, ColorMedian and ColorUp (each &amp;HAABBGGRR). The
''' saturation (10 to 1009, 500 is even) sets how fast a value reaches the full up or down colour,
''' one for the symbols' bodies and one for their roofs. The settings are kept in the program's
''' INI, one set for real-time data and one for end-of-day data.
''' </summary>
Public Class CTransform

    Private Const SATURATION_EVEN As Integer = 500
    ''' <summary>The number of colours in a colour bar: index 0 is down, the middle one median.</summary>
    Public Const COLOR_BAR_SIZE As Integer = 101

    Private mnBodySaturation As Integer = SATURATION_EVEN
    Private mnRoofSaturation As Integer = SATURATION_EVEN

    Public Property ColorUp() As Integer
    Public Property ColorMedian() As Integer
    Public Property ColorDown() As Integer
    Public Property ColorHighLight() As Integer

    Public Sub GetSaturation(ByRef nBody As Integer, ByRef nRoof As Integer)
        nBody = mnBodySaturation
        nRoof = mnRoofSaturation
    End Sub

    Public Sub SetSaturation(ByVal nBody As Integer, ByVal nRoof As Integer)
        mnBodySaturation = nBody
        mnRoofSaturation = nRoof
    End Sub

    ''' <summary>
    ''' Fills anColors with COLOR_BAR_SIZE colours from down to up, at the body saturation (bBody)
    ''' or the roof saturation.
    ''' </summary>
    Public Sub CalculateContinuousColorBar(ByVal bBody As Boolean, ByRef anColors() As Integer)
        Dim nSaturation As Integer = If(bBody, mnBodySaturation, mnRoofSaturation)
        Dim nMiddle As Integer = COLOR_BAR_SIZE \ 2
        ReDim anColors(COLOR_BAR_SIZE - 1)
        For i As Integer = 0 To COLOR_BAR_SIZE - 1
            Dim fShare As Single = Math.Min(1.0F, Math.Abs(i - nMiddle) / CSng(nMiddle) * nSaturation / SATURATION_EVEN)
            anColors(i) = Blend(ColorMedian, If(i < nMiddle, ColorDown, ColorUp), fShare)
        Next
    End Sub

    ''' <summary>Each byte of nFrom moved fShare of the way to the byte of nTo; fully opaque.</summary>
    Private Shared Function Blend(ByVal nFrom As Integer, ByVal nTo As Integer, ByVal fShare As Single) As Integer
        Dim nColor As Integer = 0
        For nShift As Integer = 0 To 16 Step 8
            Dim nA As Integer = (nFrom >> nShift) And &HFF
            Dim nB As Integer = (nTo >> nShift) And &HFF
            nColor = nColor Or (CInt(nA + (nB - nA) * fShare) << nShift)
        Next
        Return nColor Or &HFF000000
    End Function

    Private Shared Function Section(ByVal bRealTime As Boolean) As String
        Return If(bRealTime, "Transform RT", "Transform")
    End Function

    ''' <summary>Reads the saved colours and saturation of real-time (bRealTime) or end-of-day data.</summary>
    Public Sub LoadUserPreferences(ByVal bRealTime As Boolean)
        Dim oIni As New CIni(SettingsPath(), "INI")
        Dim sSection As String = Section(bRealTime)
        ColorUp = oIni.LoadData(sSection, "ColorUp", &HFF00FF00)
        ColorMedian = oIni.LoadData(sSection, "ColorMedian", &HFFC0C0C0)
        ColorDown = oIni.LoadData(sSection, "ColorDown", &HFF0000FF)
        ColorHighLight = oIni.LoadData(sSection, "ColorHighLight", &HFFFF0000)
        mnBodySaturation = oIni.LoadData(sSection, "BodySaturation", SATURATION_EVEN)
        mnRoofSaturation = oIni.LoadData(sSection, "RoofSaturation", SATURATION_EVEN)
        oIni.Dispose()
    End Sub

    Public Sub SaveUserPreferences(ByVal bRealTime As Boolean)
        Dim oIni As New CIni(SettingsPath(), "INI")
        Dim sSection As String = Section(bRealTime)
        oIni.SaveData(sSection, "ColorUp", ColorUp)
        oIni.SaveData(sSection, "ColorMedian", ColorMedian)
        oIni.SaveData(sSection, "ColorDown", ColorDown)
        oIni.SaveData(sSection, "ColorHighLight", ColorHighLight)
        oIni.SaveData(sSection, "BodySaturation", mnBodySaturation)
        oIni.SaveData(sSection, "RoofSaturation", mnRoofSaturation)
        oIni.Dispose()
    End Sub

End Class
