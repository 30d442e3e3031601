Imports DravoNo

''' <summary>
''' The real-time record of one symbol, handed out by CDataServer. There is no feed here (README),
''' so no quote fills a field and every field reads 0.
''' </summary>
<ComClass(CRTDataClassID, CRTDataInterfaceID)> _
Public Class CRTData

    Private ReadOnly msSymbol As String
    Private ReadOnly msCountry As String
    Private ReadOnly msExchange As String
    Private ReadOnly mnSymbolType As enuSymbolType
    ''' <summary>How many clients hold this record (CDataServer counts them).</summary>
    Friend mnReferences As Integer

    Public Sub New()
        Me.New(String.Empty, String.Empty, String.Empty, enuSymbolType.enuSymbolTypeInvalid)
    End Sub

    Friend Sub New(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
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

    Public ReadOnly Property SymbolType() As enuSymbolType
        Get
            Return mnSymbolType
        End Get
    End Property

    Public Function GetRTFieldDouble(ByVal nField As enuField) As Double
        Return 0
    End Function

End Class
