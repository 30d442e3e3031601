Imports System.Runtime.InteropServices

''' <summary>
''' Declares no members, so implementing it adds no obligations.
''' </summary>
Public Interface IOTSystemPlot
End Interface
