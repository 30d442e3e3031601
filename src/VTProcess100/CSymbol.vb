Imports DravoNo

''' <summary>
''' One open symbol of a client (a chart, a scan, an analysis). CSymbolMgr keeps every open
''' CSymbol; moStackTrace records where the symbol was opened, so that symbols left open can be
''' traced back to the code that opened them.
''' </summary>
<ComClass(CSymbolClassID, CSymbolInterfaceID)> _
Public Class CSymbol
    Implements IDisposable, INSSymbol

    Public moStackTrace As StackTrace

    Private msSymbol As String
    Private msCountry As String
    Private msExchange As String
    Private mnSymType As enuSymbolType
    Private msClient As String
    Private mbFocusListReleased As Boolean

    Public Sub New()
        Me.New(String.Empty, String.Empty, String.Empty, enuSymbolType.enuSymbolTypeInvalid, String.Empty)
    End Sub

    Public Sub New(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, _
            ByVal nSymType As enuSymbolType, ByVal sClient As String)
        msSymbol = sSymbol
        msCountry = sCountry
        msExchange = sExchange
        mnSymType = nSymType
        msClient = sClient
        moStackTrace = New StackTrace(1, True)
    End Sub

    Public ReadOnly Property Symbol() As String Implements INSSymbol.Symbol
        Get
            Return msSymbol
        End Get
    End Property

    Public ReadOnly Property Country() As String Implements INSSymbol.Country
        Get
            Return msCountry
        End Get
    End Property

    Public ReadOnly Property Exchange() As String Implements INSSymbol.Exchange
        Get
            Return msExchange
        End Get
    End Property

    Public ReadOnly Property SymType() As enuSymbolType Implements INSSymbol.SymbolType
        Get
            Return mnSymType
        End Get
    End Property

    ''' <summary>The data feed serves no company names: a symbol is named by its ticker.</summary>
    Public ReadOnly Property Name() As String Implements INSSymbol.Name
        Get
            Return msSymbol
        End Get
    End Property

    ''' <summary>The data feed serves no contract details: no margin per contract.</summary>
    Public ReadOnly Property Margin() As Double Implements INSSymbol.Margin
        Get
            Return 0
        End Get
    End Property

    ''' <summary>The data feed serves no contract details: one point of price is worth one.</summary>
    Public ReadOnly Property PriceFactor() As Double Implements INSSymbol.PriceFactor
        Get
            Return 1
        End Get
    End Property

    ''' <summary>The name of the client that opened the symbol.</summary>
    Public ReadOnly Property Client() As String
        Get
            Return msClient
        End Get
    End Property

    ''' <summary>True between ReleaseFocusList and the next AcquireFocusList.</summary>
    Public ReadOnly Property FocusListReleased() As Boolean
        Get
            Return mbFocusListReleased
        End Get
    End Property

    Public Sub ReleaseFocusList()
        mbFocusListReleased = True
    End Sub

    Public Sub AcquireFocusList()
        mbFocusListReleased = False
    End Sub

    ''' <summary>Closes the symbol: it no longer has an opening stack to report.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose, INSSymbol.Dispose
        moStackTrace = Nothing
    End Sub

End Class
