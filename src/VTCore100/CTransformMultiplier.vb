Imports VTUtility100

''' <summary>
''' The transform multiplier of the world map (CWorld.TransformMultiplier): a symbol's change from
''' the bar before, in percent, times the multiplier is its place on the colour bar, from -100
''' (down, the bar's first colour) through 0 (median) to +100 (up, its last colour); 20 makes a
''' change of 5% the full colour. It is kept in the [Transform Multiplier] section of the program's INI.
''' </summary>
Public Class CTransformMultiplier

    Private Const TRANSFORM_SECTION As String = "Transform Multiplier"

    Public Property Multiplier() As Single = 20

    ''' <summary>The place of a change of fChangePercent on a colour bar of nColors colours.</summary>
    Public Function ColorIndex(ByVal fChangePercent As Single, ByVal nColors As Integer) As Integer
        Dim nMiddle As Integer = nColors \ 2
        Dim fValue As Single = Math.Max(-1.0F, Math.Min(1.0F, fChangePercent * Multiplier / 100.0F))
        Return nMiddle + CInt(Math.Round(fValue * nMiddle))
    End Function

    Public Sub Load()
        Dim oIni As New CIni(SettingsPath(), "INI")
        Multiplier = oIni.LoadData(TRANSFORM_SECTION, "Multiplier", 20.0F)
        oIni.Dispose()
    End Sub

    Public Sub Save()
        Dim oIni As New CIni(SettingsPath(), "INI")
        oIni.SaveData(TRANSFORM_SECTION, "Multiplier", Multiplier)
        oIni.Dispose()
    End Sub

End Class
