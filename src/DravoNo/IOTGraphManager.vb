Imports System.Runtime.InteropServices

''' <summary>
''' A chart's manager of graphs: adds and removes graphs and system plots in the chart's panes and
''' passes the mouse and keyboard on to them.
''' </summary>
<Guid(IOTGraphManagerGUID)> _
Public Interface IOTGraphManager

    Sub AddGraph(ByVal oGraph As IOTGraph, ByVal nChartZone As enuPCDChartZone)
    Sub DeleteGraph(ByRef oGraph As Object)
    ReadOnly Property OTPicture() As IOTPicture
    Function CreateSystemPlot(ByVal oDP As IOTDP, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sCaption As String, ByVal sName As String, ByVal nPlotType As enuPlotType, ByVal sProgId As String, ByVal oChild As Object) As IOTSystemPlotEx
    Sub DeleteSystemPlot(ByVal oSystemPlot As IOTSystemPlotEx)
    Property GraphMode() As enuPCDGraphMode
    ReadOnly Property SelectedGraph() As IOTGraph
    Function DoubleClick(ByVal fX As Single, ByVal fY As Single) As Boolean
    Function KeyDown(ByVal nKeyCode As Short, ByVal nShift As enuKeyMasks) As Boolean
    Function MouseDown(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single) As Boolean
    Function MouseMove(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single) As Boolean
    Function MouseUp(ByVal nButton As enuMouseButtons, ByVal nShift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single) As Boolean

End Interface
