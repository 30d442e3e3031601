''' <summary>
''' Holds one symbol's pattern scan output: identifying fields fixed at construction, a replaceable
''' array of pattern results, and a table of analysis statistics keyed by pattern name.
''' SaveAnalysisStats creates or updates an entry, DeleteStat removes one, and GetStatInfo reads one
''' back through ByRef dates and reports whether it existed, while Statistics exposes the stored
''' entries.
''' </summary>
Friend Class CPatternResult

    Private mnSymbolIndex As Integer
    Private msSymbol As String, msCountry As String, msExchange As String
    Private mnSymbolType As DravoNo.enuSymbolType
    Private mnPeriodicity As DravoNo.enuPeriodicity
    Private mnCompression As Short
    ''' <summary>
    ''' The array passed in is kept as the same reference, so later changes the caller makes to its
    ''' elements show through Results.
    ''' </summary>
    Private matResults() As DravoNo.CPatternBase.TypePatternResult
    ''' <summary>
    ''' Keys are pattern names compared case-sensitively, so names differing only in case become
    ''' separate entries.
    ''' </summary>
    Private mcolStats As System.Collections.Hashtable

    'Constructor
    Public Sub New(ByVal nSymbolIndex As Integer, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As DravoNo.enuSymbolType, ByVal nPeriodicity As DravoNo.enuPeriodicity, ByVal nCompression As Short, ByVal atResults() As DravoNo.CPatternBase.TypePatternResult, ByVal nNumPatterns As Integer)
        mnSymbolIndex = nSymbolIndex
        msSymbol = sSymbol
        msCountry = sCountry
        msExchange = sExchange
        mnSymbolType = nSymbolType
        mnPeriodicity = nPeriodicity
        mnCompression = nCompression
        ' nNumPatterns is only an initial capacity hint; the table grows if more pattern names are
        ' saved.
        mcolStats = New System.Collections.Hashtable(nNumPatterns)
        matResults = atResults
    End Sub

    'Properties
    Public ReadOnly Property SymbolIndex() As Integer
        Get
            Return mnSymbolIndex
        End Get
    End Property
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
    Public ReadOnly Property SymbolType() As DravoNo.enuSymbolType
        Get
            Return mnSymbolType
        End Get
    End Property
    Public ReadOnly Property Periodicity() As DravoNo.enuPeriodicity
        Get
            Return mnPeriodicity
        End Get
    End Property
    Public ReadOnly Property Compression() As Short
        Get
            Return mnCompression
        End Get
    End Property
    Public Property Results() As DravoNo.CPatternBase.TypePatternResult()
        Get
            Return matResults
        End Get
        Set(value As DravoNo.CPatternBase.TypePatternResult())
            matResults = value
        End Set
    End Property
    Public ReadOnly Property Statistics() As ICollection
        Get
            ' Values is a live view in no defined order, so later saves and deletes show up in it.
            Return mcolStats.Values
        End Get
    End Property

    'Public Methods
    Public Sub SaveAnalysisStats(ByVal sPatternName As String, ByVal dLastBarDate As Date, ByVal dAnalysisDate As Date)
        ' The Hashtable indexer returns Nothing for an absent key instead of throwing, which is
        ' how the first save for a pattern is detected.
        Dim oStat As CPatternStatistic = CType(mcolStats(sPatternName), CPatternStatistic)
        If oStat Is Nothing Then
            mcolStats.Add(sPatternName, New CPatternStatistic(sPatternName, dLastBarDate, dAnalysisDate))
        Else
            oStat.LastBarDate = dLastBarDate
            oStat.LastAnalyzed = dAnalysisDate
        End If
    End Sub

    Public Sub DeleteStat(ByVal sPatternName As String)
        ' Removing a name that was never saved does nothing.
        mcolStats.Remove(sPatternName)
    End Sub

    Public Function GetStatInfo(ByVal sPatternName As String, ByRef dLastBarDate As Date, ByRef dLastAnalyzed As Date) As Boolean
        Dim oStat As CPatternStatistic

        oStat = CType(mcolStats(sPatternName), CPatternStatistic)
        If oStat Is Nothing Then
            ' Missing entries leave both outputs at the default Date value, so callers should test
            ' the return value first.
            dLastBarDate = Nothing
            dLastAnalyzed = Nothing
            Return False
        Else
            dLastBarDate = oStat.LastBarDate
            dLastAnalyzed = oStat.LastAnalyzed
            Return True
        End If
    End Function

End Class
