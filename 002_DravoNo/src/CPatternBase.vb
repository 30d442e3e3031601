''' <summary>Base of the pattern plug-ins; TypePatternResult is one pattern found on one bar.</summary>
Public MustInherit Class CPatternBase
    Inherits CPlottableBase

    Public Structure TypePatternResult
        Dim nRec As Integer
        Dim tPattern As TypePatternInfo
    End Structure

End Class
