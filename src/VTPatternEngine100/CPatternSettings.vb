Option Strict On
Option Explicit On

''' <summary>A pattern of the pattern libraries and whether the pattern manager looks for it.</summary>
Public Class CPatternSettings

    Public Sub New(ByVal oPattern As CPatternInfo, ByVal bEnabled As Boolean)
        Pattern = oPattern
        Enabled = bEnabled
    End Sub

    Public ReadOnly Property Pattern() As CPatternInfo
    Public ReadOnly Property Enabled() As Boolean

End Class
