' Supplies shared helpers for symbol grouping: a key that joins symbol, country, exchange and
' symbol type with hyphens, plus fixed default values for the country, exchange and type fields.
Option Strict Off
Option Explicit On
Imports DravoNo
Imports VTVBA100

Friend Class CFulcrumUtil
	
	' provide a unique collection key from symbol's group attributes
	Friend Shared Function CollectionKey(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As String
        ' The parts are joined in a fixed order and the enum contributes its number, so symbol ABC
        ' with US, NYSE and a type whose value is 1 yields "ABC-US-NYSE-1".
        CollectionKey = CStr(sSymbol & "-" & sCountry & "-" & sExchange & "-" & nSymbolType)
    End Function
    Friend Shared ReadOnly Property AllSymbols() As String
        Get
            AllSymbols = "ALL Symbols"
        End Get
    End Property

    Friend Shared ReadOnly Property DefaultCountry() As String
        Get
            DefaultCountry = "US"

        End Get
    End Property
    Friend Shared ReadOnly Property DefaultExchange() As String
        Get
            DefaultExchange = "NYSE"

        End Get
    End Property
    Friend Shared ReadOnly Property DefaultSymbolType() As enuSymbolType
        Get
            DefaultSymbolType = enuSymbolType.nstEquity

        End Get
    End Property

End Class
