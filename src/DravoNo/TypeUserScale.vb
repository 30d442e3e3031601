Imports System.Runtime.InteropServices
''' <summary>
''' Describes the relationship between the user's scale and the development scale that is actually plotted \
''' on the graph.
''' </summary>
''' <remarks></remarks>
<GuidAttribute("B01B067D-9359-4464-B6DF-C92450FC0883")> _
Public Structure TypeUserScale
    Public tDevScale As tScale
    Public tUserScale As tScale
    Public bUsed As Boolean
    ''' <summary>
    ''' Defaults to False, so an unset record does not request a log scale.
    ''' </summary>
    Public bLogScale As Boolean
    Public nChartZone As enuPCDChartZone
    Public bUseThisScale As Boolean
End Structure
