Imports System.Runtime.InteropServices

''' <summary>A data series of one symbol as the chart and graphs see it (CNSDPBase implements it).</summary>
<Guid(IOTDPGUID)> _
Public Interface IOTDP

    ReadOnly Property Periodicity() As enuPeriodicity
    ReadOnly Property Compression() As Short
    ReadOnly Property NumRec() As Integer
    ReadOnly Property [Date](ByVal nRec As Integer) As Date
    ReadOnly Property TradePeriodPC() As INSTradePeriodPC
    Function FindRecordByDate(ByVal dDate As Date) As Integer
    Function ConvertDateToTBO(ByVal dDate As Date, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Integer
    Function ConvertTBOToDate(ByVal nTBO As Integer, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Date
    Function GetSymbolObject() As INSSymbol

End Interface
