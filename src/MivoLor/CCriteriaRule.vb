Option Strict On
Option Explicit On

Imports DravoNo
Imports VTUtility100

''' <summary>The kinds of a symbol list's criteria rule.</summary>
Public Enum enuCriteriaRuleType
    ''' <summary>An empty rule, which selects nothing out.</summary>
    enuBlank
    ''' <summary>A technical formula (RuleText) evaluated on each symbol's bars.</summary>
    enuTechnicalFormula
    ''' <summary>A field of the symbol database (FieldShortName) that is set (not 0).</summary>
    enuFundamentalField
    ''' <summary>A field between LowerValue and UpperValue.</summary>
    enuFundamentalRangeBoth
    ''' <summary>A field at most UpperValue.</summary>
    enuFundamentalRangeUpperOnly
    ''' <summary>A field at least LowerValue.</summary>
    enuFundamentalRangeLowerOnly
End Enum

''' <summary>
''' One criteria rule of a symbol list (or its sort rule): a technical formula evaluated on the
''' symbol given (or each list symbol), or a condition on a field of the symbol database. Range
''' values are numbers, or percentiles of the field's values when IsUsingPercentage.
''' </summary>
<ComClass(COS_CriteriaRuleClassId, COS_CriteriaRuleInterfaceId, COS_CriteriaRuleEventID)>
Public Class CCriteriaRule

    Private msRuleText As String = ""
    Private msSymbol As String = ""
    Private mnCriteriaRuleType As enuCriteriaRuleType
    Private msFieldShortName As String = ""
    Private msUpperValue As String = ""
    Private msLowerValue As String = ""
    Private mbIsUsingPercentage As Boolean
    Private mnSymbolCount As Integer
    Private moTimeframe As New CPeriod(enuPeriodicity.enuPeriodDaily, 1)
    Private mnTradingSession As enuTradingSession = enuTradingSession.enuRTH

    Public Sub New()
    End Sub

    Public Sub New(ByVal sRuleText As String, ByVal sSymbol As String, ByVal nCriteriaRuleType As enuCriteriaRuleType)
        msRuleText = sRuleText
        msSymbol = sSymbol
        mnCriteriaRuleType = nCriteriaRuleType
    End Sub

    ''' <summary>A rule on a field of the symbol database.</summary>
    Public Sub New(ByVal sFieldShortName As String, ByVal nCriteriaRuleType As enuCriteriaRuleType, ByVal sLowerValue As String, ByVal sUpperValue As String, ByVal bIsUsingPercentage As Boolean)
        msFieldShortName = sFieldShortName
        msRuleText = sFieldShortName
        mnCriteriaRuleType = nCriteriaRuleType
        msLowerValue = sLowerValue
        msUpperValue = sUpperValue
        mbIsUsingPercentage = bIsUsingPercentage
    End Sub

    Public Property RuleText() As String
        Get
            Return msRuleText
        End Get
        Set(ByVal value As String)
            msRuleText = value
        End Set
    End Property

    ''' <summary>The symbol a technical formula is evaluated on ("" for each list symbol; $INDEX, $SECTOR, $GROUP and $SUBGROUP name the list symbol's).</summary>
    Public Property Symbol() As String
        Get
            Return msSymbol
        End Get
        Set(ByVal value As String)
            msSymbol = value
        End Set
    End Property

    Public Property CriteriaRuleType() As enuCriteriaRuleType
        Get
            Return mnCriteriaRuleType
        End Get
        Set(ByVal value As enuCriteriaRuleType)
            mnCriteriaRuleType = value
        End Set
    End Property

    Public ReadOnly Property IsTechnicalRule() As Boolean
        Get
            Return mnCriteriaRuleType = enuCriteriaRuleType.enuTechnicalFormula
        End Get
    End Property

    Public Property FieldShortName() As String
        Get
            Return msFieldShortName
        End Get
        Set(ByVal value As String)
            msFieldShortName = value
        End Set
    End Property

    Public Property UpperValue() As String
        Get
            Return msUpperValue
        End Get
        Set(ByVal value As String)
            msUpperValue = value
        End Set
    End Property

    Public Property LowerValue() As String
        Get
            Return msLowerValue
        End Get
        Set(ByVal value As String)
            msLowerValue = value
        End Set
    End Property

    Public Property IsUsingPercentage() As Boolean
        Get
            Return mbIsUsingPercentage
        End Get
        Set(ByVal value As Boolean)
            mbIsUsingPercentage = value
        End Set
    End Property

    ''' <summary>How many symbols passed the rule at the list's last evaluation.</summary>
    Public Property SymbolCount() As Integer
        Get
            Return mnSymbolCount
        End Get
        Set(ByVal value As Integer)
            mnSymbolCount = value
        End Set
    End Property

    Public Property Timeframe() As CPeriod
        Get
            Return moTimeframe
        End Get
        Set(ByVal value As CPeriod)
            moTimeframe = value
        End Set
    End Property

    Public Property TradingSession() As enuTradingSession
        Get
            Return mnTradingSession
        End Get
        Set(ByVal value As enuTradingSession)
            mnTradingSession = value
        End Set
    End Property

    ''' <summary>
    ''' The rule as a condition on [Symbols] (Jet SQL): the field set, or its range; percentile
    ''' values are turned into the field's values first. "" for a blank or technical rule.
    ''' </summary>
    Public ReadOnly Property SQLText() As String
        Get
            Dim sField As String = "[" & msFieldShortName & "]"
            Select Case mnCriteriaRuleType
                Case enuCriteriaRuleType.enuFundamentalField
                    Return sField & " <> 0"
                Case enuCriteriaRuleType.enuFundamentalRangeBoth
                    Return sField & " >= " & RangeValue(msLowerValue) & " AND " & sField & " <= " & RangeValue(msUpperValue)
                Case enuCriteriaRuleType.enuFundamentalRangeUpperOnly
                    Return sField & " <= " & RangeValue(msUpperValue)
                Case enuCriteriaRuleType.enuFundamentalRangeLowerOnly
                    Return sField & " >= " & RangeValue(msLowerValue)
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    Private Function RangeValue(ByVal sValue As String) As String
        If Not mbIsUsingPercentage Then Return NumericToUS(Convert.ToDouble(sValue, Globalization.CultureInfo.InvariantCulture))
        Dim adValues() As Double = Nothing
        goSymbolListManager.GetFieldDataPoints(adValues, msFieldShortName)
        Return NumericToUS(goSymbolListManager.GetDataPointValue(adValues, sValue))
    End Function

End Class

''' <summary>A symbol list's criteria rules, in the order they are evaluated.</summary>
<ComClass(COS_CriteriaRuleCollClassId, COS_CriteriaRuleCollInterfaceId, COS_CriteriaRuleCollEventID)>
Public Class CCriteriaRuleCollection
    Inherits List(Of CCriteriaRule)
End Class
