' Declares the native entry points that the process code calls in two helper DLLs, which are
' loaded by relative path from a Dlls folder, plus one Win32 mouse-tracking call with its flags
' and structure. Data sets living in native memory are passed around as Integer handles named DP.
' The native side allocates, grows, fills, reads, reduces and frees the records behind those
' handles. Because these are Declare statements with no Ansi or Unicode modifier, String arguments
' are marshaled as ANSI.
Imports DravoNo

Public Module modDLLs
    ' 
    ' //the dll interface
    ' 
    Friend Declare Function ConvertDateToInteger Lib "Dlls\OTUtil100.dll" Alias "ConvertDateToLong" (ByVal year As Short, ByVal mday As Short, ByVal month As Short, ByVal hour As Short, ByVal minute As Short, ByVal second As Short) As Integer
    ''' <summary>
    ''' Alias binds to the native export whose name ends in Long, because a native 32-bit long
    ''' matches VB.NET Integer. Note that the day comes before the month here, as in
    ''' ConvertDateToInteger, so callers must keep that order.
    ''' </summary>
    Friend Declare Sub ConvertIntegerToDate Lib "Dlls\OTUtil100.dll" Alias "ConvertLongToDate" (ByVal lTime As Integer, ByRef year As Short, ByRef mday As Short, ByRef month As Short, ByRef hour As Short, ByRef minute As Short, ByRef second As Short)
    Friend Declare Function GetNumRec Lib "Dlls\OTUtil100.dll" (ByVal DP As Integer) As Integer
    Friend Declare Function GetPeriodDP Lib "Dlls\OTUtil100.dll" (ByVal DP As Integer, ByVal lPeriod As Integer, ByVal iCompression As Short) As Integer
    Friend Declare Function GetDPObject Lib "Dlls\OTUtil100.dll" (ByVal DP As Integer) As IOTDP
    Friend Declare Function AddDPToChain Lib "Dlls\OTUtil100.dll" (ByVal newdp As Integer, ByVal chaindp As Integer) As Integer
    ''' <summary>
    ''' The arrays are parallel, one element per bar, and nNumBars says how many to read. The native
    ''' side reports through nNumBarsAdded how many were actually taken, which can be fewer.
    ''' </summary>
    Friend Declare Function AddBarsToDP Lib "Dlls\OTUtil100.dll" (ByVal DP As Integer, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal aDate() As Date, ByVal aOpen() As Single, ByVal aHigh() As Single, ByVal aLow() As Single, ByVal aClose() As Single, ByVal aVolume() As Single, ByVal aOpenInt() As Single, ByVal nNumBars As Integer, ByVal bLocalTime As Boolean, ByRef nNumBarsAdded As Integer) As Integer

    ''' <summary>
    ''' nNumTicks and nAdded are Short, so one call handles at most 32767 ticks.
    ''' </summary>
    Friend Declare Function UpdateMinuteDP Lib "Dlls\OTUtil100.dll" (ByVal DP As Integer, ByVal arrTime() As Integer, ByVal arrPrices() As Single, ByVal arrVolume() As Single, ByVal nNumTicks As Short, ByRef nAdded As Short) As Boolean

    ''' <summary>
    ''' The flag parameters are declared Integer rather than Boolean so that a plain 4-byte value is
    ''' passed. CInt(True) gives -1, not 1.
    ''' </summary>
    Friend Declare Sub ProcessDataPtrsVB Lib "Dlls\OTMain100.dll" (ByVal DP As Integer, ByVal nSymbolType As enuSymbolType, ByVal lMarketDate As Integer, ByVal bLimitDataLoad As Integer, ByVal lMaxRecords As Integer, ByVal nStartRec As Short, ByVal bPrimaryAnalysis As Integer, ByVal nATRPeriods As Short, ByVal bFilterData As Integer)

    Friend Declare Function ReduceData Lib "Dlls\OTUtil100.dll" (ByVal DP As Integer, ByVal nPeriodicity As Byte, ByVal nCompression As Short, ByVal nNumBars As Short) As Boolean

    ''' <summary>
    ''' sCountry and sExchange are ByRef, so the native side can write new text back into the
    ''' caller's variables.
    ''' </summary>
    Friend Declare Function CreateDPObject Lib "Dlls\OTUtil100.dll" (ByVal lDP As Integer, ByVal bSetTrendlines As Boolean, ByRef oDP As IOTDP, ByRef sCountry As String, ByRef sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal dTickSize As Double, ByVal oDPMgr As IOTDPMgr, ByVal oCOTCommodityData As IOTCOTCommodityData, ByVal oSeasonalityData As IOTSeasonalityData) As Integer

    Friend Declare Function GetNumAlloc Lib "Dlls\OTUtil100.dll" (ByVal DP As Integer) As Integer

    Friend Declare Sub FreeData Lib "Dlls\OTUtil100.dll" (ByVal DP As Integer)

    Friend Declare Function AllocDataPtrsStruct Lib "Dlls\OTUtil100.dll" () As Integer
    Friend Declare Function AllocDataPtrs Lib "Dlls\OTUtil100.dll" (ByVal DP As Integer, ByVal nNumRec As Integer) As Boolean

    Friend Declare Function DPGrowArrays Lib "Dlls\OTUtil100.dll" (ByVal DP As Integer, ByVal nAddRecs As Integer) As Boolean
    Friend Declare Sub FreeDataPtrsStruct Lib "Dlls\OTUtil100.dll" (ByVal DP As Integer)

    Friend Declare Function ConvertTimeToRecord Lib "Dlls\OTUtil100.dll" (ByVal DP As Integer, ByVal nTime As Integer) As Short

    Friend Declare Function GetDateOfRec Lib "Dlls\OTUtil100.dll" (ByVal DP As Integer, ByVal nPeriodicity As Byte, ByVal iCompression As Short, ByVal nIndex As Short) As Integer
    ''' <summary>
    ''' Record indexes in this group are Short, which caps the reachable record number at 32767 even
    ''' though GetNumRec returns an Integer count.
    ''' </summary>
    Friend Declare Function GetDPData Lib "Dlls\OTUtil100.dll" (ByVal DP As Integer, ByVal NumRec As Short, ByRef lDate As Integer, ByRef fOpen As Single, ByRef fHigh As Single, ByRef fLow As Single, ByRef fClose As Single, ByRef fVolume As Single, ByRef fOpenInt As Single) As Integer

    Friend Declare Function SetDPData Lib "Dlls\OTUtil100.dll" (ByVal DP As Integer, ByVal NumRec As Short, ByVal lDate As Integer, ByVal fOpen As Single, ByVal fHigh As Single, ByVal fLow As Single, ByVal fClose As Single, ByVal fVolume As Single, ByVal fOpenInt As Single) As Integer
    ''' <summary>
    ''' nNumRec tells the native side how many elements to read from each parallel array, so every
    ''' array must hold at least that many.
    ''' </summary>
    Friend Declare Sub SetDPFromArray Lib "Dlls\OTUtil100.dll" (ByVal DP As Integer, ByRef sSymbol As String, ByVal nPeriodicity As Byte, ByVal iCompression As Short, ByVal nNumRec As Short, ByVal oTP As INSTradePeriodPC, ByVal aDate() As Integer, ByVal aOpen() As Single, ByVal aHigh() As Single, ByVal aLow() As Single, ByVal aClose() As Single, ByVal aVolume() As Single, ByVal aOpenInt() As Single)
    Friend Declare Function GetDPTP Lib "Dlls\OTUtil100.dll" (ByVal DP As Integer) As INSTradePeriodPC
    Friend Declare Sub SetDPTP Lib "Dlls\OTUtil100.dll" (ByVal DP As Integer, ByVal oTP As INSTradePeriodPC)
    Friend Declare Sub SetDPObject Lib "Dlls\OTUtil100.dll" (ByVal DP As Integer, ByVal oDP As IOTDP)
    Friend Declare Sub SetDPPeriodicity Lib "Dlls\OTUtil100.dll" (ByVal DP As Integer, ByVal nPeriodicity As Byte)
    Friend Declare Sub SetDPCompression Lib "Dlls\OTUtil100.dll" (ByVal DP As Integer, ByVal nCompression As Short)
    Friend Declare Sub SetDPSymbol Lib "Dlls\OTUtil100.dll" (ByVal DP As Integer, ByRef SymbolId As String)

    ' 
    ' //mouse stuff
    ' 
    Public Const TME_HOVER As Integer = &H1
    Public Const TME_LEAVE As Integer = &H2
    Public Const TME_QUERY As Integer = &H40000000
    ''' <summary>
    ''' &amp;H80000000 typed as Integer is negative because the sign bit is set, which still gives
    ''' the right bit pattern for dwFlags.
    ''' </summary>
    Public Const TME_CANCEL As Integer = &H80000000
    ''' <summary>
    ''' -1 as a 32-bit Integer is all bits set.
    ''' </summary>
    Public Const HOVER_DEFAULT As Integer = -1
    ''' <summary>
    ''' The field order and 4-byte sizes must match the Win32 TRACKMOUSEEVENT layout, and cbSize
    ''' must hold the structure's byte size before TrackMouseEvent is called.
    ''' </summary>
    Public Structure tTRACKMOUSEEVENT
        Dim cbSize As Integer
        Dim dwFlags As Integer
        Dim hWnd As Integer
        Dim dwHoverTime As Integer
    End Structure
    ''' <summary>
    ''' Returns nonzero on success. The structure is passed ByRef because the call can write into it
    ''' when TME_QUERY is set.
    ''' </summary>
    Public Declare Function TrackMouseEvent Lib "user32" (ByRef tEventTrack As tTRACKMOUSEEVENT) As Integer

End Module
