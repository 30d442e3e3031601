' Binds a plot type and ProgID to a plottable object and a chart zone.
Imports System.Runtime.InteropServices
<Guid("D8B97D60-B526-4388-B724-2E146933E77B")> _
Public Structure TypePlotTemplate
    Public nType As enuPlotType
    <MarshalAs(UnmanagedType.BStr)> Public sProgID As String
    Public oPlottable As INSPlottable
    Public nPlotarea As enuPCDChartZone
End Structure
