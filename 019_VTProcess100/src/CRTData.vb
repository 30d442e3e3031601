Imports DravoNo

''' <summary>
''' The real-time record of one symbol, handed out by CDataServer. A field that no quote has
''' filled reads 0.
''' </summary>
<ComClass(CRTDataClassID, CRTDataInterfaceID)> _
Public Class CRTData

    Public Enum enuField
        rtBid
        rtAsk
    End Enum

    Private ReadOnly msSymbol As String
    Private ReadOnly msCountry As String
    Private ReadOnly msExchange As String
    Private ReadOnly mnSymbolType As enuSymbolType
    Private ReadOnly mcolFields As New Dictionary(Of enuField, Double)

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
        Dim fValue As Double
        SyncLock mcolFields
            mcolFields.TryGetValue(nField, fValue)
        End SyncLock
        Return fValue
    End Function

End Class
