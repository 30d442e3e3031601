Imports System.Runtime.InteropServices

''' <summary>A plot a graph manager creates for a plug-in (CSystemPlotExBase).</summary>
<Guid(IOTSystemPlotExGUID)> _
Public Interface IOTSystemPlotEx
End Interface
