''' <summary>
''' Base of the indicator plug-ins. The host creates one by its ProgID (modMain.gdelCreatePlottable),
''' sets its parameters (CPlottableBase), and then has it plot itself or hand its values to an entry
''' filter.
''' </summary>
Public MustInherit Class CIndicatorBase
    Inherits CPlottableBase

    ''' <summary>Calculates the indicator on oDP and plots it into oPlot.</summary>
    Public MustOverride Sub Plot(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotExBase, ByVal oSignals As CVoteLineBase)

    ''' <summary>
    ''' Calculates the values an entry filter tests: afLongIndicator for long entries, afShortIndicator
    ''' for short ones (bSeperateArrays False when both are the same values). False when the
    ''' calculation fails.
    ''' </summary>
    Public MustOverride Function GetEntryFilterData(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByRef afLongIndicator() As Single, ByRef afShortIndicator() As Single, ByRef bSeperateArrays As Boolean) As Boolean

    ''' <summary>Checks the parameters; by default all parameters are accepted.</summary>
    Public Overridable Function ValidParameters(ByRef sErrorDescription As String) As Boolean
        Return True
    End Function

End Class
