Imports System.Runtime.InteropServices
''' <summary>
''' Sequential layout with explicit BSTR, Win32 BOOL and 4-byte integer marshalling. Field order and
''' types must stay as declared for any unmanaged reader.
''' </summary>
<Guid("3F1EFA2A-EB7C-41A2-A5F1-37F99FD6C9FA"), _
 StructLayout(LayoutKind.Sequential)> _
Public Structure TypeGroupTraderSettings
    ''' <summary>
    ''' Both string fields marshal as BSTR pointers, so an unmanaged reader finds pointer-sized
    ''' slots here rather than inline characters.
    ''' </summary>
    <MarshalAs(UnmanagedType.BStr)> Public sSortField As String
    <MarshalAs(UnmanagedType.BStr)> Public sCalcField As String
    Public nChartsPlotted As Integer
    Public nTopCharts As Integer
    Public nLoopBack As Integer
    ''' <summary>
    ''' No attribute fixes this field's size; it marshals at the width of enuGroupVotingMethod's
    ''' underlying type.
    ''' </summary>
    Public nVotingMethod As enuGroupVotingMethod
    Public fPercentage As Single
    ''' <summary>
    ''' This Boolean and the six after it each occupy four bytes as a Win32 BOOL, not one byte.
    ''' </summary>
    <MarshalAs(UnmanagedType.Bool)> Public bWeightedVoting As Boolean
    <MarshalAs(UnmanagedType.Bool)> Public bAnalyzeAll As Boolean
    <MarshalAs(UnmanagedType.Bool)> Public bUseNewAndReinforced As Boolean
    <MarshalAs(UnmanagedType.Bool)> Public bPlotGroupChart As Boolean
    <MarshalAs(UnmanagedType.Bool)> Public bFastPlotting As Boolean
    <MarshalAs(UnmanagedType.Bool)> Public bPlotMainSymbolOnly As Boolean
    <MarshalAs(UnmanagedType.Bool)> Public bRunStrategiesOnGroupSymbols As Boolean
    '10.3 Group Settings
    <MarshalAs(UnmanagedType.I4)> Public nCorrelationPeriods As Integer
    ''' <summary>
    ''' I4 is already the default marshalling for Integer, so these tagged period fields lay out the
    ''' same as the untagged Integer fields above.
    ''' </summary>
    <MarshalAs(UnmanagedType.I4)> Public nCorrelationEMAPeriods As Integer
    <MarshalAs(UnmanagedType.I4)> Public nCorrelationSecantPeriods As Integer
    <MarshalAs(UnmanagedType.I4)> Public nBetaCorrelationPeriods As Integer
    <MarshalAs(UnmanagedType.I4)> Public nRelativeStrengthPeriods As Integer
End Structure
