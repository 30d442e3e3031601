Imports System.Runtime.InteropServices

Public Interface IOTGraph
End Interface
