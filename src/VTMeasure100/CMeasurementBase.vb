Option Strict On
Option Explicit On

Imports DravoNo

''' <summary>
''' Base of the measurement plug-ins that the voting engine loads from this library: each turns a
''' symbol's bars into one value per bar (Transform for one bar, TransformAll for the series),
''' which votes positive above PositiveThreshold and negative below NegativeThreshold, and can
''' plot that series. Its parameters and line settings are those of every plottable.
''' </summary>
Public MustInherit Class CMeasurementBase
    Inherits CPlottableBase

    ''' <summary>Values above this vote positive.</summary>
    Public Overridable ReadOnly Property PositiveThreshold() As Single
        Get
            Return 0
        End Get
    End Property

    ''' <summary>Values below this vote negative.</summary>
    Public Overridable ReadOnly Property NegativeThreshold() As Single
        Get
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' The value at bar lRec into fValue; with bCalculateMaxValue also the value one bar back into
    ''' fGhostValue. False when the bar has no value.
    ''' </summary>
    Public MustOverride Function Transform(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal lRec As Integer, ByVal bCalculateMaxValue As Boolean, ByVal dLastTick As Date, ByRef fValue As Single, ByRef fGhostValue As Single) As Boolean

    ''' <summary>The value at every bar into afValues. False when the series has too few bars.</summary>
    Public MustOverride Function TransformAll(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByRef afValues() As Single) As Boolean

    Public MustOverride Sub Plot(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotExBase)

    ''' <summary>The name shown to the user.</summary>
    Public MustOverride ReadOnly Property DisplayName() As String

    ''' <summary>The measure's parameter nParameter, kept as the plottable's parameter value.</summary>
    Public Overridable Property Parameter(ByVal nParameter As Short) As Single
        Get
            Return ParameterValue(nParameter)
        End Get
        Set(ByVal value As Single)
            ParameterValue(nParameter) = value
        End Set
    End Property

End Class
