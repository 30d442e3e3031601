Imports System.Runtime.InteropServices

''' <summary>Property numbers a graph takes in IOTGraph.GetProperties/SetProperties.</summary>
Public Enum enuIOTGraphProperty
    IOTGraphProperty_TargetCurvePoints = 0
    ' Names the other parts use for the members above
    enuTargetPoints = IOTGraphProperty_TargetCurvePoints
End Enum
