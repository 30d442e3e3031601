' Holds the outcome of one option-finder candidate as plain state: the template it came from, a
' list of positions, chart target points, two direction flags, money figures for value, gain, risk
' and reward-to-risk, two record indexes, profit and loss levels and option greeks. Nothing here
' computes a value. Every property except Positions reads and writes its own field, so the object
' carries whatever the code that fills it sets, in any order. Members are Friend, so only code in
' the same assembly can create or change a result.
Imports DravoNo


Public Class COptionFinderResult


#Region "Data"

    Private moTemplate As ITradePlanTemplate
    ''' <summary>
    ''' Created in the constructor and never replaced, so Positions is not Nothing; callers add to
    ''' or clear this same list through the read-only property.
    ''' </summary>
    Private mlistPositions As List(Of CPositionInfo)
    ''' <summary>
    ''' Stays Nothing until TargetPoints is set. The setter keeps the caller's array reference, so
    ''' later changes to that array show through here.
    ''' </summary>
    Private maoTargetPoints() As System.Drawing.PointF
    Private mbLongBias As Boolean
    Private mbLongPlan As Boolean

    ''' <summary>
    ''' Single, unlike the Double money fields below. The greeks and the profit and loss levels are
    ''' also Single, which holds about seven significant digits.
    ''' </summary>
    Private mfCalculatorQuantity As Single
    Private mdMargin As Double
    Private mdValueAtEntry As Double
    Private mdTotalValue As Double
    Private mdGainDollar As Double
    Private mdGainPercent As Double
    Private mdRiskDollar As Double
    Private mdRiskPercent As Double
    Private mdRewardRisk As Double

    ''' <summary>
    ''' DailyRecord and CurrentRec are separate indexes; both are 0 until set.
    ''' </summary>
    Private mnDailyRecord As Integer
    Private mnCurrentRec As Integer

    Private mfProfitLevel As Single
    Private mfLossLevel As Single

    Private mfTheta As Single
    Private mfVega As Single
    Private mfGamma As Single
    Private mfDelta As Single
    Private mfTheoreticalLast As Single
    ''' <summary>
    ''' Holds the default Date value until MultiplierDate is set.
    ''' </summary>
    Private mdMultiplierDate As Date

#End Region


#Region "Construction"

    ''' <summary>
    ''' Friend, so results are built only inside this assembly. The list is made here so Positions
    ''' is usable straight away.
    ''' </summary>
    Friend Sub New()
        mlistPositions = New List(Of CPositionInfo)
    End Sub

#End Region


#Region "Accessors"

    ''' <summary>
    ''' Stores and returns the template reference as given, Nothing included.
    ''' </summary>
    Friend Property Template() As ITradePlanTemplate
        Get
            Template = moTemplate
        End Get
        Set(ByVal Value As ITradePlanTemplate)
            moTemplate = Value
        End Set
    End Property

    ''' <summary>
    ''' IsLongBias and LongPlan are independent flags; neither setter touches the other.
    ''' </summary>
    Friend Property IsLongBias() As Boolean
        Get
            IsLongBias = mbLongBias
        End Get
        Set(ByVal Value As Boolean)
            mbLongBias = Value
        End Set
    End Property

    Friend Property LongPlan() As Boolean
        Get
            LongPlan = mbLongPlan
        End Get
        Set(ByVal Value As Boolean)
            mbLongPlan = Value
        End Set
    End Property

    ''' <summary>
    ''' The money properties from Margin to RewardRisk store values as given and none is derived
    ''' from another here, so RewardRisk does not follow GainDollar or RiskDollar unless the filling
    ''' code sets it.
    ''' </summary>
    Friend Property Margin() As Double
        Get
            Margin = mdMargin
        End Get
        Set(ByVal Value As Double)
            mdMargin = Value
        End Set
    End Property

    Friend Property CalculatorQuantity() As Single
        Get
            CalculatorQuantity = mfCalculatorQuantity
        End Get
        Set(ByVal Value As Single)
            mfCalculatorQuantity = Value
        End Set
    End Property

    Friend Property TotalValue() As Double
        Get
            TotalValue = mdTotalValue
        End Get
        Set(ByVal Value As Double)
            mdTotalValue = Value
        End Set
    End Property

    Friend Property ValueAtEntry() As Double
        Get
            ValueAtEntry = mdValueAtEntry
        End Get
        Set(ByVal Value As Double)
            mdValueAtEntry = Value
        End Set
    End Property

    Friend Property GainDollar() As Double
        Get
            GainDollar = mdGainDollar
        End Get
        Set(ByVal Value As Double)
            mdGainDollar = Value
        End Set
    End Property

    Friend Property GainPercent() As Double
        Get
            GainPercent = mdGainPercent
        End Get
        Set(ByVal Value As Double)
            mdGainPercent = Value
        End Set
    End Property

    Friend Property RiskDollar() As Double
        Get
            RiskDollar = mdRiskDollar
        End Get
        Set(ByVal Value As Double)
            mdRiskDollar = Value
        End Set
    End Property

    Friend Property RiskPercent() As Double
        Get
            RiskPercent = mdRiskPercent
        End Get
        Set(ByVal Value As Double)
            mdRiskPercent = Value
        End Set
    End Property

    Friend Property RewardRisk() As Double
        Get
            RewardRisk = mdRewardRisk
        End Get
        Set(ByVal Value As Double)
            mdRewardRisk = Value
        End Set
    End Property

    Friend Property DailyRecord() As Integer
        Get
            DailyRecord = mnDailyRecord
        End Get
        Set(ByVal Value As Integer)
            mnDailyRecord = Value
        End Set
    End Property

    Friend Property CurrentRec() As Integer
        Get
            CurrentRec = mnCurrentRec
        End Get
        Set(ByVal Value As Integer)
            mnCurrentRec = Value
        End Set
    End Property

    Friend Property ProfitLevel() As Single
        Get
            ProfitLevel = mfProfitLevel
        End Get
        Set(ByVal Value As Single)
            mfProfitLevel = Value
        End Set
    End Property

    Friend Property LossLevel() As Single
        Get
            LossLevel = mfLossLevel
        End Get
        Set(ByVal Value As Single)
            mfLossLevel = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the stored array itself rather than a copy, so a caller can change its points in
    ''' place.
    ''' </summary>
    Friend Property TargetPoints() As System.Drawing.PointF()
        Get
            TargetPoints = maoTargetPoints
        End Get
        Set(ByVal Value As System.Drawing.PointF())
            maoTargetPoints = Value
        End Set
    End Property

    ''' <summary>
    ''' Only the reference is read-only. The list returned is the one made in the constructor, and
    ''' its contents stay open to change.
    ''' </summary>
    Friend ReadOnly Property Positions() As List(Of CPositionInfo)
        Get
            Positions = mlistPositions
        End Get
    End Property

    ''' <summary>
    ''' The greek properties use Return rather than assigning to the property name; both forms give
    ''' the same result.
    ''' </summary>
    Friend Property Theta() As Single
        Get
            Return mfTheta
        End Get
        Set(ByVal Value As Single)
            mfTheta = Value
        End Set
    End Property

    Friend Property Vega() As Single
        Get
            Return mfVega
        End Get
        Set(ByVal Value As Single)
            mfVega = Value
        End Set
    End Property

    Friend Property Gamma() As Single
        Get
            Return mfGamma
        End Get
        Set(ByVal Value As Single)
            mfGamma = Value
        End Set
    End Property

    Friend Property Delta() As Single
        Get
            Return mfDelta
        End Get
        Set(ByVal Value As Single)
            mfDelta = Value
        End Set
    End Property

    Friend Property TheoreticalLast() As Single
        Get
            Return mfTheoreticalLast
        End Get
        Set(ByVal Value As Single)
            mfTheoreticalLast = Value
        End Set
    End Property

    Friend Property MultiplierDate() As Date
        Get
            Return mdMultiplierDate
        End Get
        Set(ByVal Value As Date)
            mdMultiplierDate = Value
        End Set
    End Property
#End Region

End Class
