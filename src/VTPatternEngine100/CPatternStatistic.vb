Option Strict On
Option Explicit On

''' <summary>When a pattern was last analysed for a symbol, and the date of the last bar it saw then.</summary>
Friend Class CPatternStatistic

    ''' <summary>
    ''' Fixed at construction; only the two dates can change afterwards, through their setters.
    ''' </summary>
    Private ReadOnly msPatternName As String
    Private mdLastBarDate As Date
    Private mdLastAnalyzed As Date

    ''' <summary>
    ''' Stores the three values as given, with no checks, so an empty name or a default Date is kept
    ''' as is.
    ''' </summary>
    Public Sub New(ByVal sPatternName As String, ByVal dLastBarDate As Date, ByVal dLastAnalyzed As Date)
        msPatternName = sPatternName
        mdLastBarDate = dLastBarDate
        mdLastAnalyzed = dLastAnalyzed
    End Sub

    Public ReadOnly Property PatternName() As String
        Get
            Return msPatternName
        End Get
    End Property

    ''' <summary>
    ''' The setter accepts any Date; nothing here keeps LastBarDate and LastAnalyzed in any order
    ''' relative to each other.
    ''' </summary>
    Public Property LastBarDate() As Date
        Get
            Return mdLastBarDate
        End Get
        Set(ByVal value As Date)
            mdLastBarDate = value
        End Set
    End Property

    Public Property LastAnalyzed() As Date
        Get
            Return mdLastAnalyzed
        End Get
        Set(ByVal value As Date)
            mdLastAnalyzed = value
        End Set
    End Property

End Class
