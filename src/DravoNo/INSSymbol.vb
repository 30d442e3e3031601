Imports System.Runtime.InteropServices

''' <summary>A symbol's identity and contract details.</summary>
<Guid(INSSymbolGUID)> _
Public Interface INSSymbol

    ReadOnly Property Symbol() As String
    ReadOnly Property Country() As String
    ReadOnly Property Exchange() As String
    ReadOnly Property SymbolType() As enuSymbolType
    ReadOnly Property Name() As String
    ''' <summary>Margin per contract (futures).</summary>
    ReadOnly Property Margin() As Double
    ''' <summary>Value of one point of price per contract.</summary>
    ReadOnly Property PriceFactor() As Double
    Sub Dispose()

End Interface
