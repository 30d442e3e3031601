' Declares a price data provider. It exposes whole open, high, low, close, volume, date and
' open-interest arrays, per-record accessors, ATR lookups and record search by date. It also has
' factories returning providers for other timeframes or instruments. GetDPEx adds instrument
' arguments to GetDP's timeframe, and GetDPExEx adds a bKeepReference flag to GetDPEx.
Option Strict On
Option Explicit On

<System.Runtime.InteropServices.Guid("3DBFF6BF-EE66-4A9E-932F-935094486069")> _
Public Interface INSDP

    ReadOnly Property Period() As IPeriod

    ReadOnly Property ArrOpen() As Single()
    ReadOnly Property ArrHigh() As Single()
    ReadOnly Property ArrLow() As Single()
    ReadOnly Property ArrClose() As Single()
    ReadOnly Property ArrVolume() As Single()
    ReadOnly Property ArrDate() As Date()

    ''' <summary>
    ''' Each per-record accessor takes an Integer record index, the same type that FindRecordByDate
    ''' and FindRecordByCloseDate return.
    ''' </summary>
    ReadOnly Property High(ByVal lRec As Integer) As Single
    ReadOnly Property Low(ByVal lRec As Integer) As Single
    ReadOnly Property Close(ByVal lRec As Integer) As Single
    ReadOnly Property Volume(ByVal lRec As Integer) As Single
    ReadOnly Property [Date](ByVal lRec As Integer) As Date
    ReadOnly Property CloseDate(ByVal lRec As Integer) As Date
    ReadOnly Property ATR(ByVal lRec As Integer) As Single
    ''' <summary>
    ''' ATREx takes an explicit period count, which ATR does not.
    ''' </summary>
    ReadOnly Property ATREx(ByVal lRec As Integer, ByVal lPeriods As Integer) As Single

    ''' <summary>
    ''' The result is another INSDP, so calls can chain from one provider to the next.
    ''' </summary>
    Function GetDP(ByVal nType As enuDPConfirmation, _
                   ByVal nPeriodicity As enuPeriodicity, _
                   ByVal nCompression As Short) As INSDP

    Function GetDPEx(ByVal sSymbol As String, _
                     ByVal sCountry As String, _
                     ByVal sExchange As String, _
                     ByVal nSymbolType As enuSymbolType, _
                     ByVal nPeriodicity As enuPeriodicity, _
                     ByVal nCompression As Short) As INSDP

    Function GetDPExEx(ByVal sSymbol As String, _
                       ByVal sCountry As String, _
                       ByVal sExchange As String, _
                       ByVal nSymbolType As enuSymbolType, _
                       ByVal nPeriodicity As enuPeriodicity, _
                       ByVal nCompression As Short, _
                       ByVal bKeepReference As Boolean) As INSDP

    Function FindRecordByDate(ByVal dDate As Date) As Integer

    Function FindRecordByCloseDate(ByVal dDate As Date) As Integer

    ReadOnly Property ArrOpenInt() As Single()

    ReadOnly Property OpenInt(ByVal lRec As Integer) As Single

    ''' <summary>
    ''' OptionData is read-write, while SupportsOptions is a separate read-only flag.
    ''' </summary>
    Property OptionData() As IOptionable

    ReadOnly Property SupportsOptions() As Boolean

    ''' <summary>
    ''' TradePeriod is an indexed property keyed by periodicity and compression.
    ''' </summary>
    ReadOnly Property TradePeriod(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As INSTradePeriodPC

End Interface
