Option Strict On
Option Explicit On

Imports DravoNo

''' <summary>A symbol of a custom group: symbol, country, exchange and type.</summary>
<ComClass(CNSSymbolClassId, CNSSymbolInterfaceId, CNSSymbolEventID)>
Public Class CNSSymbol
    ''' <summary>
    ''' Only the constructor sets these fields; CCustomGroupManager.Save writes them tab-separated
    ''' in this order, and Initialize rebuilds them through the four-argument constructor.
    ''' </summary>
    Private msSymbol As String = ""
    Private msCountry As String = ""
    Private msExchange As String = ""
    Private mnSymbolType As enuSymbolType

    ''' <summary>
    ''' Nothing can change the fields after this constructor.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
        msSymbol = sSymbol
        msCountry = sCountry
        msExchange = sExchange
        mnSymbolType = nSymbolType
    End Sub

    Public ReadOnly Property Symbol() As String
        Get
            Return msSymbol
        End Get
    End Property

    Public ReadOnly Property Country() As String
        Get
            Return msCountry
        End Get
    End Property

    Public ReadOnly Property Exchange() As String
        Get
            Return msExchange
        End Get
    End Property

    ''' <summary>
    ''' Save writes this as its integer value, so changing the enum's numbers would misread existing
    ''' group files.
    ''' </summary>
    Public ReadOnly Property SymbolType() As enuSymbolType
        Get
            Return mnSymbolType
        End Get
    End Property
End Class
