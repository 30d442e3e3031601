Imports System.Runtime.InteropServices
''' <summary>
''' All the values that affect the Analyze Bars on the Charts, how to display statistics, what field to display statistics too
''' </summary>
''' <remarks></remarks>
<Guid("76142316-2D38-43AB-AD11-AC82A5DE8E51"), _
 StructLayout(LayoutKind.Sequential)> _
Public Structure TypeAnalyzeSettings
    ''' <summary>
    ''' Sequential layout puts fields in memory in declaration order. Inserting, removing or
    ''' reordering members shifts every later field for any code that marshals this structure.
    ''' </summary>
    Public bFixedMarketDate As Boolean
    Public dMarketDate As Date
    Public dStatsDate As Date
    Public bStatsAtLastBar As Boolean
    Public dLastOptimized As Date

    '/************************************************************
    'future use ONLY.  Reserve the location in the byte
    'array for Market Dates/Times.
    '*************************************************************/
    Public dBTEndDate As Date
    Public dBTRunDate As Date
    ''' <summary>
    ''' If True, the End Date is me the End of the Chart Data Period
    ''' </summary>
    ''' <remarks></remarks>
    <MarshalAs(UnmanagedType.Bool)> Public bFloatingBacktest As Boolean
    ''' <summary>
    ''' Left unassigned, this and the other Date fields hold Date.MinValue.
    ''' </summary>
    Public dBTFixedStartDate As Date
    Public dBTFixedEndDate As Date
    ''' <summary>
    ''' Length of the Backtest Interval in Periods
    ''' </summary>
    ''' <remarks></remarks>
    Public nLenBT As Integer

    ''' <summary>
    ''' Length of the ForwardTest Interval in Periods
    ''' </summary>
    ''' <remarks></remarks>
    Public nLenFT As Integer


    ''' <summary>
    ''' If True, the End Date is me the End of the Chart Data Period
    ''' </summary>
    ''' <remarks></remarks>
    Public bFloatingForwadTest As Boolean

    Public dFTFixedStartDate As Date
    Public dFTFixedEndDate As Date
    Public dFTStartDate As Date 'this was added to keep the structure aligned with VT8
    Public dFTEndDate As Date
    ' VT-4982: used for update after Symbol Delete Past Data is selected
    Public nUpdatePeriodicity As enuPeriodicity
    Public nUpdateCompression As Short
    ' VT-11427: restore DSS Run Options
    Public nPass As enuNeuralNetworkPass
    ''' <summary>
    ''' This is a nested structure, so copying TypeAnalyzeSettings copies the commission values as
    ''' well.
    ''' </summary>
    Public tCommissions As TypeTradeCommissions
    ''' <summary>
    ''' MarshalAs Bool makes these 4-byte Win32 BOOLs, unlike the 2-byte VARIANT_BOOL used in
    ''' TypeOrderRec.
    ''' </summary>
    <MarshalAs(UnmanagedType.Bool)> Public bAnalyzeFormingBars As Boolean
    <MarshalAs(UnmanagedType.Bool)> Public bAnalyzePriorBarCompletion As Boolean

    <MarshalAs(UnmanagedType.Bool)> Public bOptimized As Boolean
    <MarshalAs(UnmanagedType.Bool)> Public bFullRun As Boolean
    Public dSymBTStartDate As Date
    Public dSymBTEndDate As Date
    <MarshalAs(UnmanagedType.Bool)> Public bOptimizeAsNeeded As Boolean
    Public nAnalyzedStrategies As enuAnalyzedStrategies

    ''' <summary>
    ''' Arrays are reference types, so copies of this structure share one array. The field is
    ''' Nothing until it is assigned.
    ''' </summary>
    Public asStrategies() As String
    <MarshalAs(UnmanagedType.Bool)> Public bDynamicBacktest As Boolean
    Public nDynamicConfirmId As Integer 'name or index of the n-th trade as requested by the user

    <MarshalAs(UnmanagedType.Bool)> Public bForceFullOptimization As Boolean ' for VT20-161

    <MarshalAs(UnmanagedType.Bool)> Public bDSSEnabled As Boolean
End Structure
