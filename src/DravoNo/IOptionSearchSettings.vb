' Declares the settings of an option search: an objective with a Highest flag, ATM-crossing and
' expiration switches, offset bounds on strikes and expirations, and lists of equivalency and
' distance rules. The lists are read-only properties replaced through UpdateEquivalencies and
' UpdateDistances, not assigned. The object serializes to binary, clones and compares.
#Region "Structures"

#End Region ' Structures

#Region "Interface Definitions"

<System.Runtime.InteropServices.Guid("CFB6FDB2-84FD-4F4D-BC08-55D5F5EA0BC6")> _
Public Interface IOptionSearchSettings

	''' <summary>
	''' The base members take 0 to 6, and many aliases share one value, e.g. LowestRisk and
	''' RiskAsDollarAmount both equal enuRiskDollar = 3, so code that switches on this enum sees
	''' them as the same case.
	''' </summary>
	<System.Runtime.InteropServices.Guid("33BCD79E-691F-4451-AB0E-0542F6D3F19B")> _
	Enum enuOptionSearchObjective
		enuMargin
		enuGainPercent
		enuGainDollar
		enuRiskDollar
		enuRiskPercent
		enuRewardRisk
		enuTotalValue
		' Names the other parts use for the members above
		Margin = enuMargin
		Dollar = enuGainDollar
		Percent = enuGainPercent
		RewardRiskRatio = enuRewardRisk
		RiskAsDollarAmount = enuRiskDollar
		RiskAsPercentAmount = enuRiskPercent
		LowestMargin = enuMargin
		LowestRisk = enuRiskDollar
		LowestPercentRisk = enuRiskPercent
		MaxProfit = enuGainDollar
		MaxPercentGain = enuGainPercent
		HighestTotalValue = enuTotalValue
		BestRisk = enuRewardRisk
		enuZeroToneGain1_6 = enuTotalValue
	End Enum

	Sub ToBinary(ByVal oWriter As System.IO.BinaryWriter)
	Sub FromBinary(ByVal oReader As System.IO.BinaryReader)
	Function Clone() As IOptionSearchSettings
	Overloads Function CompareTo(ByVal oSettings As IOptionSearchSettings) As Integer

	Property SearchOptionSpace() As Boolean
	Property SearchObjective() As enuOptionSearchObjective
	Property Highest() As Boolean

	Property AllowCrossATM() As Boolean
	Property AllowExpiration() As Boolean
	''' <summary>
	''' Strike and expiration offsets are each an Integer Min and Max pair.
	''' </summary>
	Property StrikeMinOffset() As Integer
	Property StrikeMaxOffset() As Integer
	Property ExpMinOffset() As Integer
	Property ExpMaxOffset() As Integer

	ReadOnly Property Equivalencies() As List(Of IOptionSearchEquivalency)
	Sub UpdateEquivalencies(ByVal listEquivalencies As List(Of IOptionSearchEquivalency))

	ReadOnly Property Distances() As List(Of IOptionSearchDistance)
	Sub UpdateDistances(ByVal listDistances As List(Of IOptionSearchDistance))

	' Resets to false whenever the state is saved
	ReadOnly Property Dirty() As Boolean
End Interface

#End Region ' Interface Definitions
