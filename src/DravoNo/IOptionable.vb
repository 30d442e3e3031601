#Region "Enums"

#End Region ' Enums

#Region "Structures"

#End Region ' Structures

#Region "Interface Definitions"

''' <summary>
''' COM-visible through this Guid. The nested enums are numbered implicitly from 0, so new
''' members go at the end.
''' </summary>
<System.Runtime.InteropServices.Guid("2904FD31-B862-4CDB-A4B3-B95210C4C2DE")> _
Public Interface IOptionable
#Region "Enums"

	''' <summary>
	''' enuStrike is 0, the default of an unset offset.
	''' </summary>
	Enum enuMoneyOffset
		enuStrike
		enuATR
		enuPoints
		' Members the other parts use that this list lacked
		None = 3
	End Enum

	Enum enuSortingField
		''' <summary>
		''' Bracketed because Default is a Visual Basic keyword.
		''' </summary>
		[Default] ' m_nOptionChain
		[InTheMoney] ' m_nOptionChainITM
		Customized
	End Enum

#End Region ' Enums

#Region "Variables"

#End Region ' Variables

	Property SupportsOptions() As Boolean

	''' <summary>
	''' Default property keyed by Boolean: chain(True) reads the call chain and chain(False) the
	''' put chain.
	''' </summary>
	Default ReadOnly Property Chain(ByVal bCall As Boolean) As IList(Of IOptionContract)

	' Determines which option chain is sorted and returned by the Calls and Puts properties
	Property SortField() As enuSortingField

	Property LastUpdated() As Date

	''' <summary>
	''' Most recent quote time used in the option chain
	''' </summary>
	''' <remarks>This may be different from the last updated time</remarks>
	Property MostRecentQuoteTime() As Date

	ReadOnly Property HasChain() As Boolean

	ReadOnly Property HasWeeklyOptions() As Boolean

	''' <summary>
	''' Returns the first historical date for which we have option data, which is 2003/01/02
	''' </summary>
	ReadOnly Property HistoryStartDate() As Date

#Region "Functions"

	Function VolumeSum(ByVal bCall As Boolean, ByVal adDates() As Date) As Single()
	Function OpenInterestSum(ByVal bCall As Boolean, ByVal adDates() As Date) As Single()
	''' <summary>
	''' Rate and implied volatility come back through the two ByRef arguments, apart from the
	''' Boolean result.
	''' </summary>
	Function GetOptionStats(ByVal dForDate As Date, ByVal bCall As Boolean, ByVal fStrikePrice As Single, _
					ByVal dExpirationDate As Date, ByVal fStockPrice As Single, ByRef fInterestRate As Single, _
					ByRef fImpliedVolatility As Single) As Boolean

	'Returns the implied volatility for an optionable
	Function ImpliedVolatilityUnderlier(ByVal dOnDate As Date) As Single

	''' <summary>
	''' Takes the strike, expiration and stock price directly, with no contract object needed.
	''' </summary>
	Function ImpliedVolatility(ByVal dOnDate As Date, ByVal bCall As Boolean, ByVal fStrikePrice As Single, _
					ByVal dExpirationDate As Date, ByVal fStockPrice As Single) As Single

	' Calculates an option's price based on the assumption that the options of this underlier 
	'  are priced at IV_UNDERLIER * a multiplier
	Overloads Function OptionPrice(ByVal dOnDate As Date, ByVal bCall As Boolean, ByVal fStrikePrice As Single, _
					ByVal dExpirationDate As Date, ByVal fStockPrice As Single) As Single

	' Calculates an option's price based on the assumption that the options of this underlier 
	'  are priced at IV_UNDERLIER * a multiplier
	Function OptionPriceEx(ByVal dOnDate As Date, ByVal bCall As Boolean, ByVal fStrikePrice As Single, _
					ByVal dExpirationDate As Date, ByVal fStockPrice As Single) As Single

	''' <summary>
	''' Keyed by Date in a SortedList, so each date holds a single array of contracts.
	''' SortedList.Add throws ArgumentException on a duplicate date.
	''' </summary>
	Sub LoadHistChain(ByVal oCallList As System.Collections.Generic.SortedList(Of Date, IOption()), _
					ByVal oPutList As System.Collections.Generic.SortedList(Of Date, IOption()))
	''' <summary>
	''' oComparer sets the order. bForceSort is passed along with the stock price.
	''' </summary>
	Sub Sort(ByVal fStockPrice As Single, ByVal oComparer As System.Collections.IComparer, ByVal bForceSort As Boolean)
	Sub SortHistorical()
	Sub ClearHistChain()

	''' <summary>
	''' A contract is located by strike, expiration and call or put together.
	''' </summary>
	Function GetIndexOf(ByVal fStrike As Single, ByVal dExpDate As Date, ByVal bCall As Boolean) As Integer

	' Overload to get contract using the contract symbol
	Function GetOptionContract(ByVal sOptionSymbol As String) As IOptionContract

	' Overload to get contract using the contract symbol for historical options
	Function GetHistOptionContract(ByVal sOptionSymbol As String) As IOptionContract

	' Overload to get contract using the contract symbol. It reconstructs a non existing contract
	Function BuildHistContractFromOptionSymbol(ByVal sOptionSymbol As String) As IOptionContract

	' Most common use of this function - gets a contract for a specific expiration that's closesst ITM/OTM to a dollar value	
	Function GetContractsByInTheMoney(ByVal fAmount As Single, ByVal bITM As Boolean, ByVal nMoneyOffset As enuMoneyOffset, _
			 ByVal nOffsetToCurrentExpDate As Integer, ByVal nMonthIncrement As Integer, ByVal bCall As Boolean, _
			 ByVal fStockPrice As Single, ByVal dDate As Date, ByVal sUnderlyerSymbol As String, _
			 ByVal bUseWeeklyOptions As Boolean) As IOptionContract

	' To return the option chain, on demand, for a specific date -- the option chain is not saved, thus there is no property,
	'  List, etc.
	Function GetSortedChainGroupedByDate(ByVal bCall As Boolean, ByVal dCurrentDate As Date) As SortedList(Of Date, IOptionContract())

	''' <summary>
	''' Gets a list of historically sorted contracts by date for a call or put option chain
	''' </summary>
	''' <param name="bCall">True to get the call option chain, false to get the put option chain</param>
	''' <returns>A sorted list by date of an option chain</returns>
	''' <remarks>We could make this a property instead of a Function, because the sorting is done 
	'''  once when the contracts are read in.</remarks>
	Function GetSortedHistChainGroupedByDate(ByVal bCall As Boolean) As SortedList(Of Date, IOptionContract())

#End Region ' Functions

	''' <summary>
	''' The record comes back through the ByRef structure, apart from the Boolean result.
	''' </summary>
	Function GetModeledDataRecord(ByVal dDate As Date, ByRef tModeledData As TypeOptionableHistoryRecord) As Boolean
End Interface

#End Region ' Interface Definitions
