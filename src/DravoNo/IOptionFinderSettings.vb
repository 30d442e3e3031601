' Declares the settings of an option finder. A target type sits beside groups of price, time and
' loss fields named Point, Range and DoubleRange, followed by filter bounds, loss amounts, label
' choices and a direction. The settings round-trip through BinaryWriter and BinaryReader and
' through a table named in Load and Save, and can be cloned and compared; Dirty reports changes
' not yet saved.
#Region "Structures"

#End Region ' Structures

#Region "Interface Definitions"

<System.Runtime.InteropServices.Guid("7C37122B-842E-45C0-BCEC-6ED513C467A9")> _
Public Interface IOptionFinderSettings

	''' <summary>
	''' The base members take 0 to 3; each alias shares an existing value, e.g. both [Double] and
	''' eOutside equal enuDoubleRange = 2, so they compare equal, and ToString on such a value may
	''' return any of its names.
	''' </summary>
	<System.Runtime.InteropServices.Guid("B211A52F-F7C7-424C-976D-08D2C64F26F5")> _
	Enum enuOptionTargetType
		enuPoint
		enuRange
		enuDoubleRange
		enuExpiration
		' Names the other parts use for the members above
		OptionTargetType_Expiration = enuExpiration
		Point = enuPoint
		Range = enuRange
		Expiration = enuExpiration
		eRange = enuRange
		[Double] = enuDoubleRange
		TargetPointPriceTime = enuPoint
		eTop = enuPoint
		eOutside = enuDoubleRange
	End Enum

	''' <summary>
	''' The base members take 0 to 4. enuBoth is given 5 explicitly because an implicit value would
	''' follow the last alias, ShortOnly = enuBearish = 1, and would become 2, colliding with
	''' enuNeutral.
	''' </summary>
	<System.Runtime.InteropServices.Guid("7A9D1723-1024-40A8-89AA-755836C725A0")> _
	Enum enuOptionFinderDirection
		enuBullish
		enuBearish
		enuNeutral
		enuNeutralBullish
		enuNeutralBearish
		' Names the other parts use for the members above
		OptionFinderDirection_Bullish = enuBullish
		OptionFinderDirection_Bearish = enuBearish
		OptionFinderDirection_Neutral = enuNeutral
		Bullish = enuBullish
		Bearish = enuBearish
		Neutral = enuNeutral
		LongOnly = enuBullish
		ShortOnly = enuBearish
		' Members the other parts use that this list lacked
		enuBoth = 5
		' Names the other parts use for the members just added
		SentimentBoth = enuBoth
		Both = enuBoth
	End Enum

	''' <summary>
	''' Left, center and right take 0, 1 and 2, and the genu names are aliases of those same values.
	''' </summary>
	<System.Runtime.InteropServices.Guid("40B700E2-B085-436A-B5F8-5F522E0FDB78")> _
	Enum enuOptionLabelJustify
		enuLeft
		enuCenter
		enuRight
		' Names the other parts use for the members above
		genuOptionLabelJustifyLeft = enuLeft
		genuOptionLabelJustifyCenter = enuCenter
		genuOptionLabelJustifyRight = enuRight
	End Enum

	''' <summary>
	''' BinaryReader reads back only what was written, in the same order and types, so ToBinary and
	''' FromBinary must handle the fields in matching order.
	''' </summary>
	Sub ToBinary(ByVal oWriter As System.IO.BinaryWriter)
	Sub FromBinary(ByVal oReader As System.IO.BinaryReader)
	Function Clone() As IOptionFinderSettings
	Overloads Function CompareTo(ByVal oSettings As IOptionFinderSettings) As Integer

	''' <summary>
	''' The settings are stored in a table named by sTableName in the store at sPath; the two fields
	''' marked further down as unsaved are not part of it.
	''' </summary>
	Sub Load(ByVal sPath As String, ByVal sTableName As String)
	Sub Save(ByVal sPath As String, ByVal sTableName As String)

	Property TargetType() As IOptionFinderSettings.enuOptionTargetType
	''' <summary>
	''' The target price, time and loss values are held as String, unlike the numeric Min and Max
	''' filter bounds further down.
	''' </summary>
	Property PointPrice() As String
	Property PointTime() As String
	Property PointLoss() As String
	Property RangePrice1() As String
	Property RangeTime1() As String
	Property RangePrice2() As String
	Property RangeTime2() As String
	Property RangeLoss1() As String
	Property RangeLoss2() As String
	Property DoubleRangePrice1() As String
	Property DoubleRangeTime1() As String
	Property DoubleRangePrice2() As String
	Property DoubleRangeTime2() As String
	Property DoubleRangePrice3() As String
	Property DoubleRangePrice4() As String

	Property ApplyFilters() As Boolean
	Property RunAllPlans() As Boolean
	Property RiskFixedLoss() As Boolean
	Property CurveLabelsPercent() As Boolean
	Property CurveLabelsPoints() As Boolean
	Property CurveLabelsTotalGain() As Boolean
	''' <summary>
	''' Each filter is given as a Min and Max pair, and ApplyFilters above is a separate switch.
	''' </summary>
	Property MarginMin() As Double
	Property MarginMax() As Double
	Property PriceMin() As Single
	Property PriceMax() As Single
	Property VolumeMin() As Single
	Property VolumeMax() As Single
	Property BidAskSpreadMin() As Single
	Property BidAskSpreadMax() As Single
	Property IVMin() As Single
	Property IVMax() As Single
	Property GainUnitMin() As Single
	Property GainUnitMax() As Single
	Property GainTotalValueMin() As Single
	Property GainTotalValueMax() As Single
	Property LossAmount() As Double
	Property AdjustedLossAmount1() As Double
	Property AdjustedLossAmount2() As Double

	Property IVMultiplier() As Single

	' Following settings are not saved in the table
	Property CalcMarginMax() As Double
	Property CalcRiskMax() As Double

	Property MaxPriceAtExpiration() As Single


	Property OptionFinderDirection() As IOptionFinderSettings.enuOptionFinderDirection
	Property OptionLabelJustify() As IOptionFinderSettings.enuOptionLabelJustify

	' Resets to false whenever the state is saved
	ReadOnly Property Dirty() As Boolean
End Interface

#End Region ' Interface Definitions
