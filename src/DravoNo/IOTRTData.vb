Imports System.Runtime.InteropServices

''' <summary>The real-time data of one symbol: its fields (bid, ask, last …) and its data series.</summary>
<Guid(IOTRTDataGUID)> _
Public Interface IOTRTData

    ReadOnly Property Symbol() As String
    ReadOnly Property Country() As String
    ReadOnly Property Exchange() As String
    ReadOnly Property SymbolType() As enuSymbolType
    ReadOnly Property Name() As String
    ReadOnly Property Group() As String
    Function GetRTFieldDouble(ByVal nField As enuField) As Double
    ''' <summary>The symbol's data series in the given periodicity and compression.</summary>
    Function DP(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As IOTDP

End Interface
