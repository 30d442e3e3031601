''' <summary>Base of the pattern plug-ins; TypePatternResult is one pattern found on one bar.</summary>
Public MustInherit Class CPatternBase
    Inherits CPlottableBase

    Public Structure TypePatternResult
        Dim nRec As Integer
        Dim tPattern As TypePatternInfo
    End Structure

    ''' <summary>The patterns of this kind that end on a record from nStartRec to nEndRec of oDP, in record order.</summary>
    Public MustOverride Function FindPatterns(ByVal oDP As CNSDPBase, ByVal nStartRec As Integer, ByVal nEndRec As Integer) As TypePatternResult()

End Class
