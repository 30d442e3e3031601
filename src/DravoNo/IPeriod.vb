' Read side of a bar period: a periodicity with its compression, plus a base periodicity and base
' compression. It also carries flags for intraday, time-based and calculated periods, settable
' descriptions of several lengths, and a number of bars to load.
Imports System.Runtime.InteropServices

<Guid("DE89B8FE-0EB3-4192-8A49-EB92E8D5F0E7")> _
Public Interface IPeriod

    ReadOnly Property Periodicity() As enuPeriodicity
    ReadOnly Property Compression() As Short
    ReadOnly Property BasePeriodicity() As enuPeriodicity
    ReadOnly Property BaseCompression() As Short
    ReadOnly Property Parameters() As String
    ReadOnly Property Intraday() As Boolean
    ReadOnly Property TimeBased() As Boolean
    ReadOnly Property Calculated() As Boolean
    Property Description() As String
    Property DescriptionTL() As String
    Property ShortDescription() As String
    Property ShortDescriptionTL() As String
    Property XShortDescription() As String
    Property XShortDescriptionTL() As String
    Property NumBarsToLoad() As Integer

End Interface
