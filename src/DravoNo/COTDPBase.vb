''' <summary>
''' The chart's data series (CNSDPBase) with what the chart adds to it: when it was last updated and
''' the calculations (volatility, profit/loss curves …) made on it, kept by name.
''' </summary>
Public MustInherit Class COTDPBase
    Inherits CNSDPBase

    Private mdLastUpdated As Date = #1/1/1900#
    Private mcolCalculations As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    Public Overridable Property LastUpdated() As Date
        Get
            Return mdLastUpdated
        End Get
        Set(ByVal value As Date)
            mdLastUpdated = value
        End Set
    End Property

    Public Overridable Sub SetCalculation(ByVal sName As String, ByVal oCalculation As Object)
        mcolCalculations(sName) = oCalculation
    End Sub

    ''' <summary>The calculation kept under sName, or Nothing.</summary>
    Public Overridable Function GetCalculation(ByVal sName As String) As Object
        Dim oCalculation As Object = Nothing
        mcolCalculations.TryGetValue(sName, oCalculation)
        Return oCalculation
    End Function

    ''' <summary>The calculation of the given type and term, kept under the number of the type.</summary>
    Public Overridable Function GetDPCalculation(ByVal nType As enuDPCalculationType, ByVal nTerm As enuTerm, Optional ByVal oParameters As Object = Nothing) As Object
        Return GetCalculation(CStr(CInt(nType)))
    End Function

    ''' <summary>Another symbol's series in the given periodicity and compression (GetDPExEx, no reference kept).</summary>
    Public Overridable Function GetDPEx(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, _
                                        ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As COTDPBase
        Return GetDPExEx(sSymbol, sCountry, sExchange, nSymbolType, nPeriodicity, nCompression, False)
    End Function

End Class
