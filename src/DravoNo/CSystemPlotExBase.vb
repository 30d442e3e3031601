''' <summary>
''' The plot the chart's graph manager creates for a plug-in (IOTGraphManager.CreateSystemPlot): the
''' CSystemPlotBase record of plot calls, tied to its chart, data, period and pane.
''' </summary>
Public MustInherit Class CSystemPlotExBase
    Inherits CSystemPlotBase
    Implements IOTSystemPlotEx

    Protected moGraphManager As IOTGraphManager
    Protected moDP As IOTDP
    Protected mnPeriodicity As enuPeriodicity
    Protected mnCompression As Short
    Protected msCaption As String
    Protected mnPlotType As enuPlotType
    Protected mnChartZone As enuPCDChartZone

    Public Overridable Sub Initialize(ByVal oGraphManager As IOTGraphManager, ByVal oDP As IOTDP, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, _
                                      ByVal sCaption As String, ByVal nPlotType As enuPlotType, ByVal nChartZone As enuPCDChartZone)
        moGraphManager = oGraphManager
        moDP = oDP
        mnPeriodicity = nPeriodicity
        mnCompression = nCompression
        msCaption = sCaption
        mnPlotType = nPlotType
        mnChartZone = nChartZone
        mcolPlots.Clear()
    End Sub

    ''' <summary>Lets go of the chart and data; bClear also drops what was plotted.</summary>
    Public Overridable Sub Terminate(ByVal bClear As Boolean)
        moGraphManager = Nothing
        moDP = Nothing
        If bClear Then mcolPlots.Clear()
    End Sub

End Class
