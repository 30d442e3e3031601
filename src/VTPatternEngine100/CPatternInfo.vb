Option Strict On
Option Explicit On

''' <summary>A pattern as the pattern manager lists it: its name, and the short name that alerts and settings keep.</summary>
Public Class CPatternInfo

    Public Sub New(ByVal sName As String, ByVal sShortName As String)
        Name = sName
        ShortName = sShortName
    End Sub

    Public ReadOnly Property Name() As String
    Public ReadOnly Property ShortName() As String

End Class
