Imports System.Runtime.InteropServices

''' <summary>Property numbers a graph takes in IOTGraph.GetProperties/SetProperties.</summary>
Public Enum enuIOTGraphProperty
    IOTGraphProperty_TargetCurvePoints = 0
End Enum
