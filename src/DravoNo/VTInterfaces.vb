Option Explicit On

Imports System.IO

Imports VTBase

#Region "BROKER MANAGER INTERFACES"

''' <summary>
''' Every member identifies an account by its name string rather than by the IAccount object. The
''' name passed to AddAccount is therefore the key that RemoveAccount, ContainsAccount,
''' SetDefaultAccount and the indexer later expect. GetAccountNames takes its array ByRef, which
''' lets the callee ReDim or replace it and have the caller see the new array. A ByVal array
''' parameter could not be replaced that way. The Integer result is the number of names returned.
''' </summary>
<Runtime.InteropServices.Guid("56D61D37-6140-4FAB-AF1B-2A038FC4AE56")> Public Interface IAccountCollection
    ''' <summary>
    ''' Clears the internal account collection. The clearing operation causes
    ''' an IAccountEventsNotify.RemovedAll event to be raised.
    ''' </summary>
    Sub ClearAccounts()

    ''' <summary>
    ''' Removes the specified account from the collection.
    ''' The removal operation causes an IAccountEventsNotify.AccountRemoved()
    ''' event to be raised. If the specified account object is unknown, or if
    ''' the user cancels the removal confirmation dialog, nothing will be
    ''' changed and no event will be raised.
    ''' </summary>
    Sub RemoveAccount(ByVal sAccountName As String)

    ''' <summary>
    ''' Returns True if the internal account collection object contains the
    ''' specified account object. If the specified account object is unknown,
    ''' or if some other error occurs, or when passing an empty account name,
    ''' returns False.
    ''' </summary>
    Function ContainsAccount(ByVal sAccountName As String) As Boolean

    ''' <summary>
    ''' Adds an account object to the internal collection.
    ''' The add operation causes an IAccountEventsNotify.AccountAdded() event
    ''' to be raised. If the specified account name is null, or already known,
    ''' or some other error occurs, nothing will be changed and no event will
    ''' be raised.
    ''' </summary>
    Sub AddAccount(ByVal sAccountName As String, ByVal oAccount As IAccount)

    ''' <summary>
    ''' Retrieves all accounts currently registered in the internal registry,
    ''' or a subset of those accounts using a string specifying a masking
    ''' condition. The returned string array must be declared BEFORE it is
    ''' passed, and it is resized in this function to hold the desired number
    ''' of elements.
    ''' </summary>
    Function GetAccountNames(ByRef asAccountNames() As String) As Integer

    ''' <summary>
    ''' Sets the specified account as the default account. There can only be
    ''' ONE default account at any time. Setting an account as the default
    ''' account automatically removes the setting from whatever account was
    ''' the default. And, when adding the new default account, the current
    ''' default account will be emptied, refreshed with the new data, and then
    ''' set as the new current account. This ensures that the new default
    ''' account is properly refreshed and updated.
    ''' Two events will be raised as a result of the setting and resetting of
    ''' the default account, namely: the IAccountEventsNotify.AccountChanged()
    ''' will be raised once as part of the removal of the current account,
    ''' and the IAccountEventsNotify.AccountDefaultChanged() event, which will
    ''' get raised as part of the update of the newly defined current account.
    ''' Setting the default account does not guarantee that this account will
    ''' still be the current account at a future time. The current account can
    ''' also be changed by the broker during operation (i.e. when connection to
    ''' the broker is lost).
    ''' If the specified account object is unknown, or the new account settings
    ''' could not be written to disk, an error code will be returned and no
    ''' event will be raised.
    ''' </summary>
    Function SetDefaultAccount(ByVal sAccountName As String) As Boolean

    ''' <summary>
    ''' Returns or sets the current account.
    ''' An account can be added by assigning it to a key that is not yet in the
    ''' collection (so that the indexer acts virtually like the Add method).
    ''' Accounts can be changed by assigning a new value to an existing key,
    ''' and can be removed by assigning Empty to an existing key.
    ''' An AccountChanged() event will be raised when an account is removed or
    ''' replaced. Adding a new account will not cause a AccountChanged() event
    ''' to be raised.
    ''' </summary>
    Default Property Account(ByVal sAccountName As String) As IAccount

    ''' <summary>
    ''' Returns the current default account.
    ''' The current default account can also be changed by the broker during
    ''' operation (i.e. when connection to the broker is lost). When this
    ''' happens, the AccountDefaultChanged() event will be raised to notify
    ''' the clients of the new current default account.
    ''' </summary>
    ReadOnly Property DefaultAccount() As IAccount

    ''' <summary>
    ''' Returns a reference to the list object containing the account objects.
    ''' The list returned by this property is a copy of the internal collection.
    ''' As such, it cannot be used to modify the internal collection.
    ''' </summary>
    ReadOnly Property Accounts() As System.Collections.Generic.List(Of IAccount)

    ''' <summary>
    ''' Returns the number of account objects that are known by the internal
    ''' collection object managed by this class.
    ''' </summary>
    ReadOnly Property NumAccounts() As Integer

End Interface


''' <summary>
''' Because IAccount inherits IComparable, every implementation must supply CompareTo(Object). A
''' List(Of IAccount), such as the one returned by IAccountCollection.Accounts, uses that method
''' when it is sorted without an explicit comparer. ToBinary and FromBinary go through BinaryWriter
''' and BinaryReader, which write no field names or markers. FromBinary must therefore read exactly
''' the fields, types and order that ToBinary wrote, and both change together whenever saved state
''' is added. The Boolean DefaultAccount property on this interface is a per-account flag. It is not
''' the same thing as IAccountCollection.DefaultAccount, which returns the account object. The
''' nested types are named from outside as IAccount.TypeAccountTransaction,
''' IAccount.enuTransactionType and so on.
''' </summary>
<Runtime.InteropServices.Guid("5B84F925-E02C-4E5E-A5E6-564C387FCD7F")> Public Interface IAccount
    Inherits IComparable

    ''' <summary>
    ''' Creates a carbon copy of this object and returns it to the caller.
    ''' Modifying properties and setting properties in the cloned instance
    ''' does NOT modify the properties of this instance.
    ''' </summary>
    Function Clone() As IAccount

    ''' <summary>
    ''' Copies the properties of the passed account object into this one.
    ''' </summary>
    Sub CopyProperties(ByVal oAccountSource As IAccount)

    ''' <summary>
    ''' Serializes the account's state to the supplied stream writer.
    ''' </summary>
    Sub ToBinary(ByVal oWriter As BinaryWriter)

    ''' <summary>
    ''' Restores the account's state from the supplied stream reader.
    ''' </summary>
    Sub FromBinary(ByVal oReader As BinaryReader)

    ''' <summary>
    ''' Adds a transaction to the account.
    ''' </summary>
    Sub AddTransaction(ByVal dTransDate As Date, ByVal nTransType As enuTransactionType, ByVal dAmount As Double, ByVal sMemo As String)

    ''' <summary>
    ''' Replaces an account transaction.
    ''' </summary>
    Sub EditTransaction(ByVal nTransactionNumber As Integer, ByVal dTransDate As Date, ByVal nTransType As enuTransactionType, ByVal dAmount As Double, ByVal sMemo As String)

    ''' <summary>
    ''' Removes an account transaction.
    ''' </summary>
    Sub DeleteTransaction(ByVal nTransactionNumber As Integer)

    ''' <summary>
    ''' Deletes all transactions from an account.
    ''' </summary>
    Sub ClearTransactions()

    ' ----------------------------------------
    ' OT ACCOUNT: GENERAL PROPERTIES
    '
    ' These properties are used to create a new account
    ' object and automatically add it to the accounts
    ' collection for this broker.
    ' ----------------------------------------
#Region "General Properties"

    ''' <summary>
    ''' The account user-friendly name property.
    ''' </summary>
    Property AccountName() As String

    ''' <summary>
    ''' The account number, issued to the client by the broker.
    ''' </summary>
    Property AccountNumber() As String

    ''' <summary>
    ''' The account's trading type (margin, cash, game, etc...)
    ''' </summary>
    Property AccountType() As enuAccountType

    ''' <summary>
    ''' Determines whether the account is designated as the
    ''' default account for this broker.
    ''' </summary>
    Property DefaultAccount() As Boolean

    ''' <summary>
    ''' The account's bank name.
    ''' </summary>
    Property Bank() As String

    ''' <summary>
    ''' The account's branch name.
    ''' </summary>
    Property Branch() As String

    ''' <summary>
    ''' The account's day-trading buying power.
    ''' </summary>
    Property DayTradingBuyingPower() As Double

    ''' <summary>
    ''' The account's day-trading buying power start of day (SOD)
    ''' </summary>
    Property DayTradingBuyingPowerSOD() As Double

    ''' <summary>
    ''' The account's BP set aside for trading equities.
    ''' </summary>
    Property StockBuyingPower() As Double

    ''' <summary>
    ''' The account's Start of Day BP set aside for trading equities.
    ''' </summary>
    Property StockBuyingPowerSOD() As Double

    ''' <summary>
    ''' The account's BP set aside for trading options.
    ''' </summary>
    Property OptionBuyingPower() As Double

    ''' <summary>
    ''' The account's Start of Day BP set aside for trading options.
    ''' </summary>
    Property OptionBuyingPowerSOD() As Double

    ''' <summary>
    ''' The account's credit amount.
    ''' </summary>
    Property Credit() As Double

    ''' <summary>
    ''' The account's current buying power.
    ''' </summary>
    Property CurrentBP() As Double

    ''' <summary>
    ''' The account's current cash balance.
    ''' </summary>
    Property CurrentCash() As Double

    ''' <summary>
    ''' The account's current equity.
    ''' </summary>
    Property CurrentEquity() As Double

    ''' <summary>
    ''' The account's cash amount that is free to use.
    ''' </summary>
    Property FundsForWithdrawal() As Double

    ''' <summary>
    ''' The sum of all outstanding long positions in this account.
    ''' </summary>
    Property LongPositionsValue() As Double

    ''' <summary>
    ''' The sum of all outstanding short positions in this account.
    ''' </summary>
    Property ShortPositionsValue() As Double

    ''' <summary>
    ''' The sum of all outstanding long stocks positions in this account.
    ''' </summary>
    Property LongStocksPositionsValue() As Double

    ''' <summary>
    ''' The sum of all outstanding long options positions in this account.
    ''' </summary>
    Property LongOptionsPositionsValue() As Double

    ''' <summary>
    ''' The sum of all outstanding short options positions in this account.
    ''' </summary>
    Property ShortOptionsPositionsValue() As Double

    ''' <summary>
    ''' The sum of all outstanding short stocks positions in this account.
    ''' </summary>
    Property ShortStocksPositionsValue() As Double

    ''' <summary>
    ''' The sum of all outstanding positions in this account.
    ''' </summary>
    Property TotalPositionsValue() As Double

    ''' <summary>
    ''' The account's current excess (over-leveraging).
    ''' </summary>
    Property CurrentExcess() As Double

    ''' <summary>
    ''' The account's customer identification, usually a name,
    ''' but can be another information if available in place of
    ''' the account number.
    ''' </summary>
    Property CustomerInfo() As String

    ''' <summary>
    ''' The account's exchange rate.
    ''' </summary>
    Property ExchangeRate() As Double

    ''' <summary>
    ''' The account's load status.
    ''' </summary>
    Property Loaded() As Boolean

    ''' <summary>
    ''' The account's RealizedPL value.
    ''' </summary>
    Property RealizedPL() As Double

    ''' <summary>
    ''' The account's UnrealizedPL value.
    ''' </summary>
    Property UnrealizedPL() As Double

    ''' <summary>
    ''' Tells whether or not the client has to confirm
    ''' the notifications for the account.
    ''' </summary>
    Property RequireNotificationConfirmation() As Boolean

    ''' <summary>
    ''' The account's Marging with no balance set.
    ''' </summary>
    Property Margin() As Double

    ''' <summary>
    ''' The account's marging with no balance plus intra-day marging balance.
    ''' </summary>
    Property MarginBalance() As Double

    ''' <summary>
    ''' The account's morning (start-of-day) buying power.
    ''' </summary>
    Property MorningBP() As Double

    ''' <summary>
    ''' The account's morning (start-of-day) cash balance.
    ''' </summary>
    Property MorningCash() As Double

    ''' <summary>
    ''' The account's morning (start-of-day) equity.
    ''' </summary>
    Property MorningEquity() As Double

    ''' <summary>
    ''' The account's morning (start-of-day) current excess.
    ''' </summary>
    Property MorningExcess() As Double

    ''' <summary>
    ''' The account's morning (start-of-day) overnight buying power.
    ''' </summary>
    Property MorningOvernightBP() As Double

    ''' <summary>
    ''' The account's opening balance.
    ''' </summary>
    Property OpeningBalance() As Double

    ''' <summary>
    ''' The account's current day trades.
    ''' </summary>
    Property QuantityToday() As Single

    ''' <summary>
    ''' The account's taxation type (taxable, tax deferred, etc...)
    ''' </summary>
    Property TaxType() As enuTaxType

    ''' <summary>
    ''' The account's current day trades.
    ''' </summary>
    Property TradesToday() As Integer

    ''' <summary>
    ''' Returns True if the account supports equities.
    ''' </summary>
    Property PermedForEquities() As Boolean

    ''' <summary>
    ''' Returns True if the account supports futures.
    ''' </summary>
    Property PermedForFutures() As Boolean

    ''' <summary>
    ''' Returns True if the account supports forex.
    ''' </summary>
    Property PermedForForex() As Boolean

    ''' <summary>
    ''' Returns True if the account supports options.
    ''' </summary>
    Property PermedForOptions() As Boolean

    ''' <summary>
    ''' Provides access to transaction commissions information.
    ''' </summary>
    Property Commissions() As ICommissions

#End Region

    'transaction structure
    <Runtime.InteropServices.Guid("DEFC3A38-C8B0-44DD-9F94-102C2B9579C3")> Structure TypeAccountTransaction
        ''' <summary>
        ''' TypeAccountTransaction is a Structure and so a value type. The Transaction indexer
        ''' therefore hands back a copy, and setting a field on that copy leaves the account
        ''' unchanged. EditTransaction is the member that replaces a transaction. Visual Basic lays
        ''' structures out sequentially by default, so the order of these four fields is also their
        ''' order whenever the structure is marshaled.
        ''' </summary>
        Dim dTransDate As Date
        ''' <summary>
        ''' A new or zeroed structure holds 0 here. That matches no member of enuTransactionType,
        ''' whose values start at 1.
        ''' </summary>
        Dim nTransType As enuTransactionType
        Dim dAmount As Double
        ''' <summary>
        ''' MarshalAs BStr makes sMemo travel as a COM BSTR when the structure crosses an interop
        ''' boundary. Inside managed code it is an ordinary String and can still be Nothing.
        ''' </summary>
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.BStr)> Dim sMemo As String
    End Structure

    ''' <summary>
    ''' Number of account transactions.
    ''' </summary>
    ReadOnly Property NumTransactions() As Integer


    ''' <summary>
    ''' Account transactions.
    ''' </summary>
    Default ReadOnly Property Transaction(ByVal nIndex As Integer) As TypeAccountTransaction


    ''' <summary>
    ''' Account transactions.
    ''' </summary>
    ReadOnly Property Transactions() As TypeAccountTransaction()


    ''' <summary>
    ''' Enumerates the types of transactions.
    ''' </summary>
    <Runtime.InteropServices.Guid("A91E8C23-D0D4-4180-BBFF-AB280D771410")> Enum enuTransactionType
        ''' <summary>
        ''' The values are explicit and start at 1, so an unset field reads as 0 and matches no
        ''' transaction type. Renumbering a member changes the meaning of every integer already
        ''' stored or passed for it.
        ''' </summary>
        enuDeposit = 1
        enuWithdrawal = 2
        enuFee = 3
    End Enum


    ''' <summary>
    ''' Enumerates the types of accounts.
    ''' </summary>
    <Runtime.InteropServices.Guid("1784DBA9-561A-42A6-AE2D-3B72548CE613")> Enum enuAccountType
        ''' <summary>
        ''' As with the transaction types, numbering starts at 1, so 0 means no account type has
        ''' been assigned. The numbers are part of the contract, so keep them fixed.
        ''' </summary>
        enuCash = 1
        enuMargin = 2
        enuGame = 3
    End Enum


    ''' <summary>
    ''' Enumerates the types of account taxations.
    ''' </summary>
    <Runtime.InteropServices.Guid("3B276ACD-2897-436D-952F-6DA2592B4BC5")> Enum enuTaxType
        ''' <summary>
        ''' Numbering starts at 1 here too, and 0 is not a valid tax type. These values are separate
        ''' from enuAccountType, even though enuPaper and enuGame both happen to be 3.
        ''' </summary>
        enuTaxable = 1
        enuTaxDeferred = 2
        enuPaper = 3
    End Enum

End Interface


''' <summary>
''' Public interface to receive on-going information of
''' the application state. This also allows the application
''' to inform the client if something has either been added
''' or removed from the tree, name changes, etc...
''' </summary>
<Runtime.InteropServices.Guid("BFE9EE68-BDA9-45ED-B30E-0865866848FD")> Public Interface IAccountEventsNotify

    ''' <summary>
    ''' Account has been added.
    ''' </summary>
    Sub AccountAdded(ByVal oAccount As IAccount)

    ''' <summary>
    ''' Account has been removed.
    ''' </summary>
    Sub AccountRemoved(ByVal oAccount As IAccount)

    ''' <summary>
    ''' Account has been updated.
    ''' </summary>
    Sub AccountUpdated(ByVal oAccount As IAccount)

    ''' <summary>
    ''' Account has been updated. This event does not fire when adding
    ''' or removing an account object to/from the collection.
    ''' </summary>
    Sub AccountChanged(ByVal oAccount As IAccount)

    ''' <summary>
    ''' Account has been updated.
    ''' </summary>
    Sub AccountDefaultChanged(ByVal oAccount As IAccount)

    ''' <summary>
    ''' Returns the client name.
    ''' </summary>
    ReadOnly Property Name() As String

End Interface


''' <summary>
''' An interface to expose the list of alerts to other programs and allow them
''' to add alerts to the list.
''' </summary>
<Runtime.InteropServices.Guid("19D3F3D1-966B-49EB-97C0-CB573367CCE4")> Public Interface IAlertManager
    Inherits IDisposable


    ''' <summary>
    ''' Alert status enumerator.
    ''' </summary>
    <Runtime.InteropServices.Guid("8266A744-2EA3-4602-B83F-9B93EABBA8D9")> Enum enuAlertStatus
        ''' <summary>
        ''' These members have no explicit values, so they are 0, 1 and 2 in declaration order. A
        ''' freshly initialised status field therefore reads as Alert_Active. Inserting a member
        ''' anywhere but at the end renumbers every member after it, which changes the meaning of
        ''' any status already stored as a number.
        ''' </summary>
        Alert_Active
        Alert_Triggered
        Alert_Expired
        ' Names the other parts use for the members above
        Active = Alert_Active
    End Enum


    ''' <summary>
    ''' Alert type enumerator.
    ''' </summary>
    <Runtime.InteropServices.Guid("583F6B49-C508-4E3F-8897-2CFE943AE148")> Enum enuAlertType
        ''' <summary>
        ''' Two families share this enum and are kept apart by sign. The negative values are signal,
        ''' pattern and indicator alerts. The positive values are real-time quote fields. Each
        ''' negative kind comes in three forms: one symbol, any symbol, and by group. For example
        ''' NewSignal is -1, NewSignalAnySymbol is -2 and NewSignalByGroup is -5. Zero is not a
        ''' member, so a default enuAlertType names no alert kind at all.
        ''' </summary>
        ALERT_IndicatorByGroup = -9
        ALERT_IndicatorAnySymbol = -8
        ALERT_Indicator = -7
        ALERT_NewPatternByGroup = -6
        ALERT_NewSignalByGroup = -5
        ALERT_NewPatternAnySymbol = -4
        ALERT_NewPattern = -3
        ALERT_NewSignalAnySymbol = -2
        ALERT_NewSignal = -1
        ''' <summary>
        ''' The positive members are listed out of numeric order. Their values run from 1 to 12 and
        ''' from 16 to 19, so 13, 14 and 15 belong to no member. A new field must take a value not
        ''' already used here. Every value is explicit, so reordering these lines changes nothing,
        ''' but changing a number changes what any stored or passed field number means.
        ''' </summary>
        ALERT_rt52WeekHigh = 16
        ALERT_rt52WeekLow = 17
        ALERT_rtAsk = 7
        ALERT_rtAskSize = 12
        ALERT_rtBid = 6
        ALERT_rtBidSize = 11
        ALERT_rtHigh = 2
        ALERT_rtLast = 4
        ALERT_rtLow = 3
        ALERT_rtNet = 18
        ALERT_rtNetPct = 19
        ALERT_rtOpen = 1
        ALERT_rtOpenInt = 9
        ALERT_rtPrevClose = 5
        ALERT_rtTradeSize = 10
        ALERT_rtVolume = 8
        ' Names the other parts use for the members above
        EnterExitSignal = ALERT_NewSignal
        EnterExitSignalGroup = ALERT_NewSignalByGroup
        EnterExitSignalMap = ALERT_NewSignalAnySymbol
        IndicatorAlert = ALERT_Indicator
        IndicatorAlertGroup = ALERT_IndicatorByGroup
        IndicatorAlertMap = ALERT_IndicatorAnySymbol
        PatternAlert = ALERT_NewPattern
        PatternAlertGroup = ALERT_NewPatternByGroup
        PatternAlertMap = ALERT_NewPatternAnySymbol
    End Enum

    ''' <summary>
    ''' Adds a regular alert to the system. Alerts are set for a symbol.
    ''' In terms of the arguments, country is defaulted to US,
    ''' exchange is defined by the ClientAlertDefaultExchange registry key,
    ''' Fulcrum symbol type is always used, and the current free alert ID
    ''' serves as the alert ID.
    ''' </summary>
    ''' <param name="oSymbol">Symbol.</param>
    ''' <param name="fPrice">Alert price level.</param>
    ''' <param name="bChart">TRUE to display a trendline start point that is linked to the alert.</param>
    ''' <param name="nAlertID">Alert ID.</param>
    ''' <remarks>Returns False if alert could not be added.</remarks>
    Function AddRegularAlert(ByVal oSymbol As INSSymbol, ByVal fPrice As Single, ByVal bChart As Boolean, ByRef nAlertID As Integer) As Boolean

    ''' <summary>
    ''' Adds a regular alert group to the system.
    ''' Returns via the ByRef arg the alert ID.
    ''' </summary>
    ''' <param name="sGroup">Group name.</param>
    ''' <param name="asSymbol">Alert symbol set.</param>
    ''' <param name="asCountry">Alert country code set.</param>
    ''' <param name="asExchange">Alert exchange set.</param>
    ''' <param name="anSymbolType">Alert symbol type set.</param>
    ''' <param name="nAlertID">Alert ID.</param>
    ''' <remarks>Returns True if at least one alert was properly created inside the group list. False otherwise.</remarks>
    Function AddGroupAlert(ByVal sGroup As String, ByRef asSymbol() As String, ByRef asCountry() As String, ByRef asExchange() As String, ByRef anSymbolType() As enuSymbolType, ByRef nAlertID As Integer) As Boolean

    ''' <summary>
    ''' Adds an alert tied to a dynamically calculated trendline, then returns
    ''' the trendline-sensitive field the alert can be tied to. The add
    ''' operation causes an IAlertNotify.AlertAdded() event to be raised.
    ''' </summary>
    ''' <param name="oSymbol">The ALERT symbol.</param>
    ''' <param name="nPeriodicity">Periodicity to create the trendline for.</param>
    ''' <param name="nCompression">Compression to create the trendline for.</param>
    ''' <param name="dCreateDate">Alert creation date.</param>
    ''' <param name="dX1">Left-hand trendline date.</param>
    ''' <param name="fY1">Left-hand trendline price.</param>
    ''' <param name="dX2">Right-hand trendline date.</param>
    ''' <param name="fY2">Right-hand trendline price.</param>
    ''' <param name="nAlertID">Alert ID.</param>
    ''' <param name="nRTField">The field we set the alert to, to activate.</param>
    ''' <remarks>Note that there can only be one alert signal per symbol!</remarks>
    Sub AddTrendlineAlert(ByVal oSymbol As INSSymbol, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal dCreateDate As Date, ByVal dX1 As Date, ByVal fY1 As Single, ByVal dX2 As Date, ByVal fY2 As Single, ByRef nAlertID As Integer, ByRef nRTField As enuAlertType)

    ''' <summary>
    ''' Adds a multi-tier alert. The function can be used to add one component
    ''' alert, some component alerts, all component alerts or can be used to
    ''' update the existing alerts with new information along the tier
    ''' settings. Simple settings changes are tested by the AddTrendlineAlertEx
    ''' function first thing, and long processing is thus skipped when possible.
    ''' This function automatically sets up the alert's RTField according to
    ''' the involved prices, and also returns the alert ID of every alert that
    ''' is either added to the collection or updated. This function also covers
    ''' single-band alerts with no tier.
    ''' </summary>
    ''' <param name="sSymbol">The alert's symbol.</param>
    ''' <param name="sCountry">Name of the country the symbol is associated with.</param>
    ''' <param name="sExchange">Name of the exchange the symbol is traded in.</param>
    ''' <param name="nSymbolType">Fulcrum symbol type the string applies to.</param>
    ''' <param name="nPeriodicity">Periodicity to create the trendline for.</param>
    ''' <param name="nCompression">Compression to create the trendline for.</param>
    ''' <param name="dCreationDate">Alert creation date.</param>
    ''' <param name="dX1">Left-hand trendline date.</param>
    ''' <param name="fY1">Left-hand trendline price.</param>
    ''' <param name="dX2">Right-hand trendline date.</param>
    ''' <param name="fY2">Right-hand trendline price.</param>
    ''' <param name="nNumBands">Number of bands the alert is supposed to have (0 = tierless).</param>
    ''' <param name="nAlertBand">[INPUT] the band we want to create; [OUTPUT] the created band; 0 when creating a tierless alert.</param>
    ''' <param name="bPriceAbove">[INPUT] price level above/below tendency to set the alert for; [OUTPUT] created band direction.</param>
    Function AddTrendlineAlertEx(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal dCreationDate As Date, ByVal dX1 As Date, ByVal fY1 As Single, ByVal dX2 As Date, ByVal fY2 As Single, ByVal nNumBands As Short, ByRef nAlertBand As Short, ByRef bPriceAbove As Boolean) As Integer

    ''' <summary>
    ''' Replaces all edit-handled properties in the specified ALERT object by
    ''' their values from the supplied object. This function can be used to
    ''' change the alert symbol, just make sure the new instance with the new
    ''' symbol is passed by reference in that case!
    ''' </summary>
    Sub EditAlert(ByVal nAlertID As Integer,
                  ByRef nRTField As enuAlertType,
                  ByVal oSymbol As INSSymbol)


    ''' <summary>
    ''' Edits an alert tied to a dynamically calculated trendline, then returns
    ''' the trendline-sensitive field the alert should be tied to from now on.
    ''' The edit operation causes an IAlertNotify.AlertChanged() event to be
    ''' raised. Keep in mind that you can only have one alert signal per symbol
    ''' at any time!
    ''' </summary>
    ''' <param name="nAlertID">Alert ID.</param>
    ''' <param name="dX1">Left-hand trendline date.</param>
    ''' <param name="fY1">Left-hand trendline price.</param>
    ''' <param name="dX2">Right-hand trendline date.</param>
    ''' <param name="fY2">Right-hand trendline price.</param>
    ''' <param name="nNumBands">New number of bands (tiers) the alert's trendline has.</param>
    ''' <param name="nAlertBand">[INPUT] the band we want to edit; [OUTPUT] the current band; 0 when creating a tierless alert.</param>
    ''' <param name="bAutoPriceCalc">True if the new price should be calculated to the average of 2 trendline points, in which case bPriceAbove is ignored...</param>
    ''' <param name="bPriceAbove"> price level above/below tendency to set the alert for if bAutoPriceCalc is set to false.</param>
    Sub EditTrendlineAlert(ByVal nAlertID As Integer, ByVal dX1 As Date, ByVal fY1 As Single, ByVal dX2 As Date, ByVal fY2 As Single, ByVal nNumBands As Short, ByRef nAlertBand As Short, ByVal bAutoPriceCalc As Boolean, ByRef bPriceAbove As Boolean)

    ''' <summary>
    ''' Updates the specified alert with the new trendline information found
    ''' in the supplied trendline, then refires the alert IF IT IS ACTIVE.
    ''' Whenever an alert is successfully refired, the dDateHit property
    ''' will be reset to zero, and the alert will be passed to the Alert
    ''' Manager's collection of recently used alerts.
    ''' </summary>
    Sub UpdateAlert(ByVal nAlertID As Integer, ByVal dX1 As Date, ByVal fY1 As Single, ByVal dX2 As Date, ByVal fY2 As Single)

    ''' <summary>
    ''' Removes the specified alert object from the main collection object.
    ''' This causes an IAlertNotify.AlertDeleted() event to be raised. If the
    ''' alert object is unknown, or if the user cancels the dialog window
    ''' asking for confirmation, nothing will be changed and no event will
    ''' be raised.
    ''' </summary>
    ''' <param name="nAlertID">Alert ID.</param>
    ''' <param name="bRemoveChart">True to remove chart(s) as well.</param>
    Sub RemoveAlert(ByVal nAlertID As Integer, ByVal bRemoveChart As Boolean)

    ''' <summary>
    ''' Shows the alerts window. This window will receive updates until the
    ''' client calls the HideAlerts method.
    ''' </summary>
    Sub ViewAlerts()

    ''' <summary>
    ''' Shown when the alerts window is no longer needed.
    ''' </summary>
    Sub HideAlerts()

    ''' <summary>
    ''' Imports the alerts from Portfolio into OneTick.
    ''' </summary>
    Sub ImportAlerts(ByVal sPortfolioDBPath As String, ByVal sOTDBPath As String)

End Interface


''' <summary>
''' Clone gives back a separate object, while CopyProperties overwrites this instance from another
''' one. CopyProperties is the one to use when other holders of this reference must see the new
''' settings. DirectionBelow is True for below, which is the reverse sense of the bPriceAbove
''' arguments on the IAlertManager trendline methods. A value carried between the two must be
''' negated. RTField and Status use the enums nested in IAlertManager, so those enums must keep
''' their numbering for stored alerts to read back the same.
''' </summary>
<Runtime.InteropServices.Guid("F50CEEBA-E331-433A-82DF-1328803C998C")> Public Interface IAlert

    ''' <summary>
    ''' Creates a carbon copy of this object and returns it to the caller.
    ''' Modifying properties and setting properties in the cloned instance
    ''' does NOT modify the properties of this instance.
    ''' </summary>
    Function Clone() As IAlert

    ''' <summary>
    ''' Copies the settings of the specified alert object to this object.
    ''' </summary>
    Sub CopyProperties(ByVal oAlertSource As IAlert)

    ''' <summary>
    ''' Compiles the alert condition's settings to set commonly used
    ''' flags accessed by the main program. This function checks for
    ''' specific conditions, that it sets the according flag during
    ''' the parsing of the code.
    ''' </summary>
    Sub Compile()

    ''' <summary>
    ''' Determines whether or not the indicator is triggered
    ''' based on the CURRENT indicator data.
    ''' </summary>
    ''' <param name="bLong">Tells whether we test indicator of a long position.</param>
    ''' <param name="oDP">DP to test the alert on.</param>
    ''' <param name="oIndicatorLib">Indicator library to test the alert with.</param>
    Function IndicatorTriggered(ByVal bLong As Boolean, ByVal oDP As IOTDP, ByVal oIndicatorLib As CIndicatorLibBase) As Boolean

    ''' <summary>
    ''' Alert ID.
    ''' </summary>
    Property AlertID() As Integer

    ''' <summary>
    ''' Alert Symbol.
    ''' </summary>
    Property Symbol() As String

    ''' <summary>
    ''' Alert Country.
    ''' </summary>
    Property Country() As String

    ''' <summary>
    ''' Alert Exchange.
    ''' </summary>
    Property Exchange() As String

    ''' <summary>
    ''' Alert symbol type.
    ''' </summary>
    Property SymbolType() As enuSymbolType

    ''' <summary>
    ''' Alert periodicity.
    ''' </summary>
    Property Periodicity() As enuPeriodicity

    ''' <summary>
    ''' Alert compression.
    ''' </summary>
    Property Compression() As Short

    ''' <summary>
    ''' Alert price level.
    ''' </summary>
    Property Limit() As Single

    ''' <summary>
    ''' Direction of price level alert. TRUE for below, FALSE for above.
    ''' </summary>
    Property DirectionBelow() As Boolean

    ''' <summary>
    ''' Alert field.
    ''' </summary>
    Property RTField() As IAlertManager.enuAlertType

    ''' <summary>
    ''' Alert status.
    ''' </summary>
    Property Status() As IAlertManager.enuAlertStatus

    ''' <summary>
    ''' Alert GTC.
    ''' </summary>
    Property GTC() As Boolean

    ''' <summary>
    ''' Amount of time before alert times out and disappears.
    ''' </summary>
    Property Timeout() As Integer

    ''' <summary>
    ''' Show chart for trendline alert.
    ''' </summary>
    Property ShowChart() As Boolean

    ''' <summary>
    ''' Date the alert was created.
    ''' </summary>
    Property DateCreated() As Date

    ''' <summary>
    ''' Alert type.
    ''' </summary>
    Property AlertType() As Integer

    ''' <summary>
    ''' Path of the WAV file to be played when the alert goes off.
    ''' If this field is specified, it is assumed the user wants to
    ''' play a WAV when the alert is triggered. If WAV is a zero-length
    ''' string, the default windows WAV will be played (system default).
    ''' </summary>
    Property WAVPath() As String

    ''' <summary>
    ''' Number of times the alert sound is played.
    ''' </summary>
    Property PlayTimes() As Integer

    ''' <summary>
    ''' When the alert was last hit. If the alert has already been both
    ''' hit and refired, then this parameter is used to hold the date at
    ''' which the alert was last called.
    ''' </summary>
    Property DateHit() As Date

    ''' <summary>
    ''' Most current value registered for RTField after the alert is hit.
    ''' </summary>
    Property RTValueHit() As Single

    ''' <summary>
    ''' Tells us whether the alert is a real-time alert, linked to a trendline,
    ''' or a historical signal/pattern alert.
    ''' </summary>
    Property Trendline() As Boolean

    ''' <summary>
    ''' Left-hand date of a trendline knowing that this alert can only be
    ''' triggered by 2 consecutive bars, so the frame is
    ''' LeftDate..RightDate+(RightDate-LeftDate).
    ''' </summary>
    Property TrendlineDate1() As Date

    ''' <summary>
    ''' Right-hand date of a trendline.
    ''' </summary>
    Property TrendlineDate2() As Date
    ''' <summary>
    ''' Left-hand price of a trendline.
    ''' </summary>
    Property TrendlinePrice1() As Single

    ''' <summary>
    ''' Right-hand price of a trendline.
    ''' </summary>
    Property TrendlinePrice2() As Single

    ''' <summary>
    ''' The type of signal being tracked.
    ''' </summary>
    Property AlertSignalType() As Integer

    ''' <summary>
    ''' The buy/sell/none direction the signal is tracking.
    ''' </summary>
    Property AlertSignalDirection() As enuSignalAlertDirections

    ''' <summary>
    ''' True if the signal is always active, not just on the last bar.
    ''' </summary>
    Property AlertAlwaysActive() As Boolean

    ''' <summary>
    ''' The names of the bitmasks applied to the signal being tracked.
    ''' These are stored as an array of strings in the structure.
    ''' </summary>
    Property AlertPatterns() As String()

    ''' <summary>
    ''' The name of the strategy this alert's signal is going to be used from.
    ''' </summary>
    Property Strategy() As String

    ''' <summary>
    ''' Long position indicator script
    ''' </summary>
    Property LongIndicator() As String

    ''' <summary>
    ''' Short position indicator script
    ''' </summary>
    Property ShortIndicator() As String

End Interface


''' <summary>
''' Interface exposed to connect a broker from the Trading Interface
''' to the Alert event notifications.
''' </summary>
<Runtime.InteropServices.Guid("0B019475-60BC-4132-B906-23F56B574F93")> Public Interface IAlertNotify


    ''' <summary>
    ''' Name of the Alert Notify.
    ''' </summary>
    ReadOnly Property Name() As String

    ''' <summary>
    ''' Some alert has been triggered.
    ''' </summary>
    Sub AlertFired(ByVal oAlert As IAlert)

End Interface


''' <summary>
''' Analysis results for a single symbol.
''' </summary>
<Runtime.InteropServices.Guid("9F2D1411-A91C-4A57-93A2-EEA6B1A661A1")> Public Interface IAnalyze

    ''' <summary>
    ''' Analyzed symbol.
    ''' </summary>
    ReadOnly Property Symbol() As String

    ''' <summary>
    ''' Country of the analyzed symbol.
    ''' </summary>
    ReadOnly Property Country() As String

    ''' <summary>
    ''' Exchange of the analyzed symbol.
    ''' </summary>
    ReadOnly Property Exchange() As String

    ''' <summary>
    ''' Symbol type of the analyzed symbol.
    ''' </summary>
    ReadOnly Property SymbolType() As enuSymbolType

    ''' <summary>
    ''' True when the backtest is out of date.
    ''' </summary>
    ReadOnly Property BacktestOutOfDate() As Boolean

    ''' <summary>
    ''' Setup data for the specified strategy and frequency.
    ''' </summary>
    Default ReadOnly Property SetupData(ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As String

    ''' <summary>
    ''' Dirty flag of the setup for the specified strategy and frequency.
    ''' </summary>
    Property DirtySetup(ByVal sStrategy As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Boolean

    ''' <summary>
    ''' Returns the signal information for the specified frequency.
    ''' </summary>
    Sub GetSignalInfo(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal bDSS As Boolean, ByRef lSignalCurrent As Integer, ByRef nCurrentAdv As Short, ByRef lBarsInTrade As Integer, ByRef lSignalPreviousBar As Integer, ByRef nPreviousAdv As Short, ByRef nSignalCurrentUnMasked As Integer, ByRef nSignalPreviousUnMasked As Integer, ByRef sStrategy As String, ByRef nEnumSignalCurrent As enuSignals, ByRef nEnumSignalpreviousBar As enuSignals)

    ''' <summary>
    ''' Returns the pattern information for the specified frequency.
    ''' </summary>
    Sub GetPatternInfo(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef oPatternInfo() As TypePatternInfo)

    ''' <summary>
    ''' Returns the current signal for the specified frequency.
    ''' </summary>
    Function CurrentSignal(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Integer

End Interface


''' <summary>
''' Manages the analysis notifications.
''' </summary>
<Runtime.InteropServices.Guid("7992A48A-D82A-416C-B4ED-1033A042E81C")> Public Interface IAnalyzeManager
    Inherits IDisposable

    ''' <summary>
    ''' Registers an analysis notification client.
    ''' </summary>
    Sub Notify(ByVal oNotify As INSAnalyzeNotify)

    ''' <summary>
    ''' Unregisters an analysis notification client.
    ''' </summary>
    Sub UnNotify(ByVal oNotify As INSAnalyzeNotify)

End Interface


''' <summary>
''' ICommissions has no Guid attribute, unlike most interfaces in this namespace. ToBinary and
''' FromBinary follow the same rule as on IAccount: with BinaryWriter and BinaryReader the read
''' order and types must mirror the write order exactly. IncrementalCommissionLimit is an Integer
''' while the amounts are Double, so an increment step is always a whole number of shares or
''' currency units. Under the per-increment rule in the IncrementalCommission comment, a charge of
''' 0.12 with a limit of 100 on 250 shares counts three increments, giving 0.36.
''' CalculateCommissions takes the symbol type and a Double quantity, so one instance serves every
''' instrument family described by these properties.
''' </summary>
Public Interface ICommissions


    ''' <summary>
    ''' CommissionStocks. Holds the value that should be used when calculating
    ''' commissions for Stock trades.
    ''' </summary>
    Property CommissionStocks() As Double


    ''' <summary>
    ''' CommissionTypeStocks. Holds the type of commission being charged for
    ''' Stock trades. A value of 1 indicates Stock commissions are charged on a
    ''' per share basis. A value of 2 indicates Stock commissions are charged
    ''' as a percent of the share price.
    ''' </summary>
    Property CommissionTypeStocks() As enuCalculationMethod


    ''' <summary>
    ''' CommissionReferenceStocks. Determines whether the Stock commissions are
    ''' applied to the Cost or Proceeds.
    ''' </summary>
    Property CommissionReferenceStocks() As enuCommissionReference


    ''' <summary>
    ''' Set if a Max commission is used.
    ''' </summary>
    Property MaxCommissionEnabled() As Boolean

    ''' <summary>
    ''' MaxCommission.  Holds the Max commission that should be applied if
    ''' the Max commission is enabled.
    ''' </summary>
    Property MaxCommission() As Double


    ''' <summary>
    ''' MaxCommissionType. Holds the type of Max commission. A value of 1 indicates
    ''' Max commissions are a flat dollar charge. A value of 2 indicates
    ''' commissions are charged as a percent of the Cost or Proceeds.
    ''' </summary>
    Property MaxCommissionType() As enuCalculationMethod


    ''' <summary>
    ''' Set if a Min commission is used.
    ''' </summary>
    Property MinCommissionEnabled() As Boolean


    ''' <summary>
    ''' MinCommission. Holds the Minimum commission that should be applied if the
    ''' Minimum commission is enabled.
    ''' </summary>
    Property MinCommission() As Double

    ''' <summary>
    ''' Set if an Incremental Commission is used.
    ''' </summary>
    Property IncrementalCommissionEnabled() As Boolean


    ''' <summary>
    ''' IncrementalCommission. Holds amount to charge for each IncrementalLimit
    ''' shares or fraction thereof.
    ''' E.g. 12 cents for each 100 shares or fraction thereof
    ''' or 0.3 percent for every 100 dollars worth of shares
    ''' or fraction thereof.
    ''' </summary>
    Property IncrementalCommission() As Double


    ''' <summary>
    ''' IncrementalCommissionType. Indicates whether in addition to the flat
    ''' or fractional dollar charge, the commissions are to be incremented by
    ''' some other type.
    ''' </summary>
    Property IncrementalCommissionType() As enuCalculationMethod


    ''' <summary>
    ''' IncrementalLimit. Holds the number of shares or dollar amount in either
    ''' shares or dollars which should be used to increment the commission.
    ''' </summary>
    Property IncrementalCommissionLimit() As Integer


    ''' <summary>
    ''' CommissionFunds. Holds the value that should be used when calculating
    ''' commissions for Funds.
    ''' </summary>
    Property CommissionFunds() As Double

    ''' <summary>
    ''' CommissionTypeFunds. Mainly used for Funds where the value represents
    ''' whether or not Funds are charged a flat fee or percent commission.
    ''' A value of 1 indicates Fund commissions are charged as a flat rate.
    ''' A value of 2 indicates Fund commissions are charged as a percent
    ''' of the principle amount.
    ''' </summary>
    Property CommissionTypeFunds() As enuCalculationMethod

    ''' <summary>
    ''' CommissionOptionsPerTrade. This property is only applicable for Options.
    ''' It represents the commission charged on a per trade basis.
    ''' </summary>
    Property CommissionOptionsPerTrade() As Double

    ''' <summary>
    ''' CommissionOptionsPerContract. This property is only applicable for Options.
    ''' It represents the commission charged on a per contract basis.
    ''' </summary>
    Property CommissionOptionsPerContract() As Double

    ''' <summary>
    ''' CommissionFutures. Holds the value that should be used
    ''' when calculating commissions for Futures trades.
    ''' </summary>
    Property CommissionFutures() As Double


    ''' <summary>
    ''' CommissionTypeFutures. Holds the type of commission being charged for
    ''' Futures trades. A value of 1 indicates Futures commissions are charged
    ''' on a per Contract basis.
    ''' </summary>
    Property CommissionTypeFutures() As enuCalculationMethod


    ''' <summary>
    ''' CommissionReferenceFutures. Determines whether the Futures commissions are
    ''' applied to the Cost or Proceeds.
    ''' </summary>
    Property CommissionReferenceFutures() As enuCommissionReference


    ''' <summary>
    ''' SlippageStocks. Holds value of slippage used for equities.
    ''' </summary>
    Property SlippageStocks() As Double

    ''' <summary>
    ''' SlippageTypeStocks. Holds a value of 1 indicating slippage is to be
    ''' applied based on price or 2 which indicates slippage is based on percent
    ''' of price.
    ''' </summary>
    Property SlippageTypeStocks() As enuCalculationMethod


    ''' <summary>
    ''' SlippageFunds. Holds value of slippage used for funds.
    ''' </summary>
    Property SlippageFunds() As Double

    ''' <summary>
    ''' SlippageTypeFunds. Holds a value of 1 indicating slippage is to be
    ''' applied based on price or 2 which indicates slippage is based on percent
    ''' of price.
    ''' </summary>
    Property SlippageTypeFunds() As enuCalculationMethod

    ''' <summary>
    ''' SlippageOptions. Holds value of slippage used for Options.
    ''' </summary>
    Property SlippageOptions() As Double

    ''' <summary>
    ''' SlippageTypeOptions. Holds a value of 1 indicating slippage is to be
    ''' applied based on price or 2 which indicates slippage is based on percent
    ''' of price.
    ''' </summary>
    Property SlippageTypeOptions() As enuCalculationMethod

    ''' <summary>
    ''' SlippageFutures. Holds value of slippage used for Futures.
    ''' </summary>
    Property SlippageFutures() As Double

    ''' <summary>
    ''' SlippageTypeFutures. Holds a value of 1 indicating slippage is to be
    ''' applied based on fixed dollar amount or 2 which indicates slippage is
    ''' based on percent of price.
    ''' </summary>
    Property SlippageTypeFutures() As enuCalculationMethod

    ''' <summary>
    ''' Serializes the commissions state to the supplied stream writer.
    ''' </summary>
    Sub ToBinary(ByVal oWriter As BinaryWriter)

    ''' <summary>
    ''' Restores the commissions state from the supplied stream reader.
    ''' </summary>
    Sub FromBinary(ByVal oReader As BinaryReader)

    ''' <summary>
    ''' Sets the commissions to the same as the commissions in the object being
    '''  passed.
    ''' </summary>
    Sub SetCommissions(ByVal oCommissions As ICommissions)

    ''' <summary>
    ''' Calculates the transaction's commission amount to be applied to a
    ''' position's unrealized and realized PL.
    ''' </summary>
    Function CalculateCommissions(ByVal oProfitData As IProfitData,
                                  ByVal nSymbolType As enuSymbolType,
                                  ByVal dQuantity As Double,
                                  ByVal dPrice As Double,
                                  ByVal bEntry As Boolean) As Double

End Interface

' ----
' Interface exposed to clients who wish to place orders with OneTick.
' The client also may provide order real time market views.
' ----
<Runtime.InteropServices.Guid("1291034B-559F-4CDF-8355-A1C730B6DD4E")> Public Interface IBrokerClient
    Inherits IDisposable

    ''' <summary>
    ''' Connect to the exec program.
    ''' If the connection succeeds bUnrecoverableError is false
    ''' If the connection fails then bUnrecoverableError is set
    ''' to true indicating that the problem cannot be corrected without
    ''' manual interaction.
    ''' E.G. Invalid LotID or password.
    ''' In the case where bUnrecoverableError is returned as false the
    ''' exec can be subsequently connected to by calling Connect.
    ''' </summary>
    Function Connect(ByVal sUserID As String,
                     ByVal sPassword As String,
                     ByVal sBrokerName As String,
                     ByVal sHost As String,
                     ByVal nPort As Integer,
                     ByVal nClientID As Integer,
                     ByVal sToken As String,
                     ByVal sTokenSecret As String,
                     ByVal nTimeout As Integer,
                     ByVal fMaxLeverage As Single,
                     ByVal sForexSpotCode As String,
                     ByVal sForexContributor As String,
                     ByRef bUnrecoverableError As Boolean,
                     ByRef sError As String) As Boolean

    ''' <summary>
    ''' Disconnect from the exec
    ''' </summary>
    Function Disconnect() As Boolean

    ''' <summary>
    ''' Shows account information in a new window.
    ''' </summary>
    Sub ShowAccountInfo()

    ''' <summary>
    ''' Shows position information in a new window.
    ''' </summary>
    Sub ShowPositionInfo()

    ''' <summary>
    ''' Shows order information in a new window.
    ''' </summary>
    Sub ShowOrderInfo()

    ''' <summary>
    ''' Edit comm/slippage settings for client default account.
    ''' Returns False when no account exists at the client level,
    ''' or when the account specified in the client command line
    ''' argument cannot be found.
    ''' </summary>
    Function EditSettings() As Boolean

    ''' <summary>
    ''' Return order types supported by the broker.
    ''' </summary>
    Function OrderSupport() As IOrderSupport

    ''' <summary>
    ''' Place an order. For market orders, the export message is sent to the 
    ''' client immediately after the submission to the external broker. A side
    ''' effect of the submission to the broker is the creation of a position 
    ''' tracked by the broker. OneTick obtains the relevant information about 
    ''' this position from the initial submission message. When other resulting
    ''' confirmations are received, the necessary information is obtained from
    ''' the external source change message.
    ''' For orders, the function returns TRUE and the ByRef argument
    ''' sOrderToken has a string which is further used to identify the order
    ''' when it goes out of the order queue and becomes a trade.
    ''' The planned withdrawal functionality requires the order to be optionally
    ''' excluded from the account BP tracking, which is not present in the
    ''' normal trade process.
    ''' </summary>
    Function PlaceOrder(ByVal oOrderDetails As CTypePlaceOrderDetails, ByRef sOrderToken As String) As Boolean

    ''' <summary>
    ''' Allows clients to change the fields of an order in 'order queue-only'
    ''' state. If replacement is successful, the new order is returned in a 
    ''' confirmation message. One must pass all fields that must be kept the
    ''' same as in the original order, too! If function returns FALSE then
    ''' the replacement was rejected by the exchange. If TRUE then the error
    ''' value indicates why.
    ''' </summary>
    ''' <param name="sOrderNumber">Order to replace.</param>
    ''' <param name="oOrderDetails">Contains data for all fields to replace.</param>
    ''' <param name="sError">If TRUE then error indicates why replacement failed.</param>
    Function ReplaceOrder(ByVal sOrderNumber As String, ByVal oOrderDetails As CTypePlaceOrderDetails, ByRef sError As String) As Boolean

    ''' <summary>
    ''' Cancel order.
    ''' </summary>
    Function CancelOrder(ByVal sOrderNumber As String, ByRef sError As String) As Boolean

    ''' <summary>
    ''' Cancels all orders for the supplied symbol.
    ''' </summary>
    Function CancelOrders(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByRef sError As String) As Boolean

    ''' <summary>
    ''' Cancels all orders for the supplied symbol. Assumes no exchange.  For
    ''' non-futures sHistSymbol.
    ''' </summary>
    Function CancelOrders(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByRef sError As String) As Boolean

    ''' <summary>
    ''' Cancels all outstanding open orders for the supplied underlying symbol.
    ''' </summary>
    Function CancelOrdersByUnderlyer(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByRef sError As String) As Boolean

    ''' <summary>
    ''' Cancels all orders in the account.
    ''' </summary>
    Function CancelAllOrdersInAccount(ByVal sAccountName As String, ByRef sError As String) As Boolean

    ''' <summary>
    ''' Closes an entire position.
    ''' Cancels all open orders and closes the position for the supplied Underlyer.
    ''' </summary>
    Function CloseEntirePosition(ByVal sAccountName As String, ByVal sUnderlyer As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal bIgnoreCancelFailure As Boolean, ByRef sError As String) As Boolean

    ''' <summary>
    ''' Close the position specified by sSubPosition.
    ''' </summary>
    Function CloseSubPosition(ByVal oSubPosition As IPosition, ByRef sError As String) As Boolean

    ''' <summary>
    ''' Closes all positions in an account.
    ''' </summary>
    Function CloseAllPositionsInAccount(ByVal sAccountName As String, ByRef sError As String) As Boolean

    ''' <summary>
    ''' Closes all long positions in an account.
    ''' </summary>
    Function CloseLongPositionsInAccount(ByVal sAccountName As String, ByRef sError As String) As Boolean

    ''' <summary>
    ''' Closes all short positions in an account.
    ''' </summary>
    Function CloseShortPositionsInAccount(ByVal sAccountName As String, ByRef sError As String) As Boolean

    ''' <summary>
    ''' Close all positions.
    ''' </summary>
    Function CloseAllPositions(ByRef sError As String) As Boolean

    ''' <summary>
    ''' Add a new simulation account.
    ''' Returns False when attempting to add an account using an existing
    ''' account name or when attempting to change the default=TRUE status
    ''' of a second account.
    ''' </summary>
    ''' <param name="oCommissions">Holds the commissions structure for the account.</param>
    ''' <param name="bDefaultAccount">Makes account default.</param>
    Function AddAccount(ByVal sAccountName As String, ByVal sAccountNumber As String, ByVal dCash As Double, ByRef oCommissions As ICommissions, ByVal dMargin As Double, ByVal bDefaultAccount As Boolean, ByRef sError As String) As Boolean

    ''' <summary>
    ''' Reset a simulation account by clearing and reinitializing
    ''' orders/positions/accounts objects for the account.
    ''' </summary>
    Function ResetAccount(ByVal sAccountName As String, ByRef sError As String) As Boolean

    ''' <summary>
    ''' Set an account as default.
    ''' </summary>
    Function SetDefaultAccount(ByVal sAccountName As String) As Boolean

    ''' <summary>
    ''' Deletes a simulation account.
    ''' </summary>
    Function DeleteAccount(ByVal sAccountName As String, ByRef sError As String) As Boolean

    ''' <summary>
    ''' Deletes all simulation accounts.
    ''' </summary>
    Function DeleteAllAccounts(ByRef sError As String) As Boolean

    ''' <summary>
    ''' Closes all managers.
    ''' </summary>
    Sub CloseManagers()

    ''' <summary>
    ''' Interface exposed to connect a broker from the Trading Interface
    ''' to the state change of the broker to the client.
    ''' </summary>
    Sub AdviseBrokerEvents(ByVal oNotify As IBrokerEventsNotify, ByRef sHandle As String)

    ''' <summary>
    ''' Interface exposed to disconnect from the broker events.
    ''' </summary>
    Sub UnadviseBrokerEvents(ByVal sHandle As String)

    ''' <summary>
    ''' Interface exposed to connect a broker from the Trading Interface
    ''' to the Account event notifications.
    ''' </summary>
    Sub AdviseAccountEvents(ByVal oNotify As IAccountEventsNotify, ByRef sHandle As String)

    ''' <summary>
    ''' Interface exposed to disconnect from the account events.
    ''' </summary>
    Sub UnadviseAccountEvents(ByVal sHandle As String)

    ''' <summary>
    ''' Interface exposed to connect a broker from the Trading Interface
    ''' to the Order event notifications.
    ''' </summary>
    Sub AdviseOrderEvents(ByVal oNotify As IOrderEventsNotify, ByRef sHandle As String)

    ''' <summary>
    ''' Interface exposed to disconnect from the order data.
    ''' </summary>
    Sub UnadviseOrderEvents(ByVal sHandle As String)

    ''' <summary>
    ''' Interface exposed to connect a broker from the Trading Interface
    ''' to the Order Notification event notifications.
    ''' </summary>
    Sub AdviseOrderNotificationEvents(ByVal oNotify As IOrderNotificationEventsNotify, ByRef sHandle As String)

    ''' <summary>
    ''' Interface exposed to disconnect from the order notification events.
    ''' </summary>
    Sub UnadviseOrderNotificationEvents(ByVal sHandle As String)

    ''' <summary>
    ''' Interface exposed to connect a broker from the Trading Interface
    ''' to the Position event notifications.
    ''' </summary>
    Sub AdvisePositionEvents(ByVal oNotify As IPositionEventsNotify, ByRef sHandle As String)

    ''' <summary>
    ''' Interface exposed to disconnect from the position data.
    ''' </summary>
    Sub UnadvisePositionEvents(ByVal sHandle As String)

    ''' <summary>
    ''' Depending on the broker, imports the portfolio into the account
    ''' collection.
    ''' </summary>
    ''' <param name="sDBPath">Database path is provided when portfolio import is by file.  If database path is not given, then portfolio is imported from the main portfolio tab.</param>
    Sub ImportPortfolio(ByVal sDBPath As String)

    ''' <summary>
    ''' Show the notification list.
    ''' </summary>
    Sub ShowNotifications()

    ''' <summary>
    ''' Returns true if the passed mode is supported by the client. Otherwise
    ''' the function returns false.
    ''' </summary>
    Function SupportedMode(ByVal nMode As enuMode) As Boolean

    ''' <summary>
    ''' Adds an open notification to the list of notifications.
    ''' </summary>
    Sub AddOpenNotification(ByVal oNotification As IOrderNotification)

    ''' <summary>
    ''' Clears open notifications associated with a specific position and account.
    ''' </summary>
    Sub ClearOpenNotifications(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)

    ''' <summary>
    ''' Should be used by the client to check whether or not the passed trade
    ''' plan can be used in a PlaceOrder() call, when the trade plan pointer
    ''' is different from Nothing. Besides checking on the root elements, it
    ''' verifies for every trade plan component if it is properly setup.
    ''' </summary>
    ''' <param name="sError">Reports the error in user-friendly terms.</param>
    ''' <returns> returns true whenever the trade plan is deemed consistent with the current rules, or false otherwise.</returns>
    Function ValidateTradePlan(ByVal oTradePlan As ITradePlan, ByRef sError As String) As Boolean

    ''' <summary>
    ''' This method allows the broker client to request that positions be
    ''' processed. This allows the client to request Dynamic Fulcrum position
    ''' management based on specified Strategy indicators.
    ''' </summary>
    Sub ProcessSymbolPortfolio(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)

    ''' <summary>
    ''' This method allows the broker client to request that all positions be
    ''' processed. This allows the client to request Dynamic Fulcrum position
    ''' management based on specified Strategy indicators.
    ''' </summary>
    Sub ProcessEntirePortfolio(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)

    ''' <summary>
    ''' This method allows the broker client to request that all positions be
    ''' processed when an action is taken that could result in the closing of
    ''' a position. If the action would not result in the closing of a position
    ''' then the position is not processed, minimizating the load on the
    ''' application when there is a large quantity of positions.
    ''' </summary>
    Function SafeToClosePosition(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef sError As String) As Boolean

    ''' <summary>
    ''' Gets the broker symbol
    ''' </summary>
    Function GetBrokerSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As String


    ''' <summary>
    ''' Returns the client name.
    ''' </summary>
    ReadOnly Property Name() As String

    ''' <summary>
    ''' Gets Broker name associated with member client.
    ''' </summary>
    ReadOnly Property Broker() As String

    ''' <summary>
    ''' Gets True if client is paper-based.  i.e. simulation client.
    ''' </summary>
    ReadOnly Property PaperBased() As Boolean

    ''' <summary>
    ''' Returns True if client allows placing naked orders.  Placing naked orders has
    ''' no effect on the account AvailBP value.
    ''' </summary>
    ReadOnly Property AllowNaked() As Boolean

    ''' <summary>
    ''' Gets the connected status of the client.
    ''' </summary>
    ReadOnly Property Connected() As Boolean

    ''' <summary>Default account.</summary>
    ReadOnly Property DefaultAccount() As IAccount

    ''' <summary>
    ''' Holds the broker accounts.
    ''' </summary>
    ReadOnly Property AccountCollection() As IAccountCollection

    '''<summary>
    '''Holds the broker confirmation records that have not been 
    '''filled completely or are no longer executable.  OneTick creates 
    '''the OrderConfirmation objects when the broker sends the order
    '''confirmation messages.  They are not sent to the client and instead
    '''the equivalent CEquityOrderConfirmation and CFutureOrderConfirmation
    '''objects are sent.
    '''</summary>
    ReadOnly Property OpenConfirmationCollection() As IOrderCollection

    '''<summary>
    '''Holds the broker confirmation records that have not been
    '''filled completely.
    '''</summary>
    ReadOnly Property OpenOrderCollection() As IOrderCollection

    '''<summary>
    '''Holds the broker confirmation records that have either been 
    '''completely filled or are no longer executable.
    '''</summary>
    ReadOnly Property HistConfirmationCollection() As IOrderCollection

    ''' <summary>
    '''Holds broker confirmation records that have either been 
    '''completely filled or are no longer executable.  OneTick creates 
    '''the OrderConfirmation objects when the broker sends the order
    '''confirmation messages.  They are not sent to the client and instead
    '''the equivalent CEquityOrderConfirmation and CFutureOrderConfirmation
    '''objects are sent.
    '''</summary>
    ReadOnly Property HistOrderCollection() As IOrderCollection

    '''<summary>
    '''Holds the currently open broker positions.
    '''</summary>
    ReadOnly Property OpenPositionCollection() As IPositionCollection

    '''<summary>
    ''' Holds winning or deleted broker positions.
    '''</summary>
    ReadOnly Property HistPositionCollection() As IPositionHistCollection

    ''' <summary>
    ''' Gets the trade plan manager.
    ''' </summary>
    ReadOnly Property TradePlanManager() As ITradePlanManager

    '''<summary>
    '''Holds the country currently assigned to the client.
    '''</summary>
    ReadOnly Property Country() As String

    '''<summary>
    '''Holds the user ID property configured for the client.  The 
    '''user ID property specifies the user ID assigned by the 
    '''broker for logons.
    '''</summary>
    ReadOnly Property UserID() As String

    '''<summary>
    '''Holds the password property assigned to the client.  The 
    '''password property specifies the account password assigned 
    '''by the broker for logons.
    '''</summary>
    ReadOnly Property Password() As String

    '''<summary>
    ''' Holds a timeout value in milliseconds that the client will wait for 
    ''' a confirmation from the exchange for a processed order.  A value of 0
    ''' means it will wait indefinitely for a confirmation.
    '''</summary>
    ReadOnly Property Timeout() As Integer

    '''<summary>
    '''Holds the wire code or IP address of the broker host.
    '''</summary>
    ReadOnly Property Host() As String

    '''<summary>
    '''Holds the port necessary to get to the back office server.
    '''</summary>
    ReadOnly Property Port() As Integer

    '''<summary>
    '''Holds the client ID used on socket connections.
    '''</summary>
    ReadOnly Property ClientID() As Integer

    '''<summary>
    '''Holds whether or not the client communicates to the broker hosts 
    '''through a seperate machine.
    '''</summary>
    ReadOnly Property UsesSeperateHost() As Boolean

    ''' <summary>
    ''' Returns True if uses forex translation.
    ''' </summary>
    ReadOnly Property UsesForexTranslation() As Boolean

    ''' <summary>
    ''' Holds the Max Leverage for the account.  A zero value indicates that
    ''' the value is not set.
    ''' </summary>
    ReadOnly Property MaxLeverage() As Single

    ''' <summary>
    ''' Holds the Spot Code or person from whom the spot contract is to be.
    ''' received.
    ''' </summary>
    ReadOnly Property ForexSpotCode() As String

    ''' <summary>
    ''' Holds the contributor or name of the exchange where the contract.
    ''' is to be traded.
    ''' </summary>
    ReadOnly Property ForexContributor() As String

End Interface

' ----
' Collection of the broker clients known to OneTick.
' ----
<Runtime.InteropServices.Guid("7C04FED5-6F36-432B-8C1A-44DF39D46B3F")> Public Interface IBrokerClientCollection

    ''' <summary>
    '''  Clears all exec objects currently stored in the internal collection.
    ''' </summary>
    Sub ClearClients()

    ''' <summary>
    ''' Removes exec object from Clients collection.
    ''' </summary>
    Sub RemoveClient(ByVal sBrokerName As String)

    ''' <summary>
    ''' Returns True if Clients collection contains exec object.
    ''' </summary>
    Function ContainsClient(ByVal sBrokerName As String) As Boolean

    ''' <summary>
    ''' Adds exec object to Clients collection.
    ''' </summary>
    Sub AddClient(ByVal sBrokerName As String, ByVal oBrokerClient As IBrokerClient)

    ''' <summary>
    ''' Returns or sets a specific exec object.
    ''' </summary>
    Default Property Client(ByVal sBrokerName As String) As IBrokerClient

    ''' <summary>
    ''' Returns a list witht he exec objects that are known by the internal
    ''' collection object managed by this class.
    ''' </summary>
    ReadOnly Property Clients() As IBrokerClient()

    ''' <summary>
    ''' Returns the number of exec objects that are known by the internal
    ''' collection object managed by this class.
    ''' </summary>
    ReadOnly Property NumClients() As Integer

End Interface

''' <summary>
''' Interface exposed to receive the broker connection state changes.
''' </summary>
<Runtime.InteropServices.Guid("A8B965AE-38EA-448E-B806-148F4A8E49CC")> Public Interface IBrokerEventsNotify

    ''' <summary>
    ''' Broker logon has completed.
    ''' </summary>
    Sub OnLogon(ByVal sBroker As String, ByVal bSucceeded As Boolean)

    ''' <summary>
    ''' Broker has connected.
    ''' </summary>
    Sub OnConnect(ByVal sBroker As String)

    ''' <summary>
    ''' Broker has disconnected.
    ''' </summary>
    Sub OnDisconnect(ByVal sBroker As String, ByVal bAutoReconnect As Boolean)

    ''' <summary>
    ''' Quotes logon has completed.
    ''' </summary>
    Sub QuotesOnLogon(ByVal sBroker As String, ByVal bSucceeded As Boolean)

    ''' <summary>
    ''' Quotes have connected.
    ''' </summary>
    Sub QuotesOnConnect(ByVal sBroker As String)

    ''' <summary>
    ''' Quotes have disconnected.
    ''' </summary>
    Sub QuotesOnDisconnect(ByVal sBroker As String)

    ''' <summary>
    ''' Returns the client name.
    ''' </summary>
    ReadOnly Property Name() As String

End Interface

''' <summary>
''' Manages the broker clients and the related managers.
''' </summary>
<Runtime.InteropServices.Guid("9E011ECC-0737-4C94-9998-F0B1DA0660C5")> Public Interface IBrokerManager
    Inherits IDisposable

    ''' <summary>
    ''' Initialize receives all the notification sinks and data services in one positional call.
    ''' Several slots differ only by interface type, so one object that implements several of those
    ''' interfaces can be passed in more than one slot. nCustNum is the only plain value among the
    ''' arguments.
    ''' </summary>
    Sub Initialize(ByVal oSignalWatch As IOTSignalWatch, ByVal oDPManager As IOTDPMgr, ByVal oOTAlertNotify As IAlertNotify, ByVal oOTFulcrumNotify As IFulcrumNotify, ByVal oOTOrderNotify As IOrderEventsNotify, ByVal oOTPositionNotify As IPositionEventsNotify, ByVal oOTOrderNotificationNotify As IOrderNotificationEventsNotify, ByVal oOTBrokerNotify As IBrokerEventsNotify, ByVal nCustNum As Integer)
    ''' <summary>
    ''' asBrokers is ByRef, so the callee can ReDim or replace the array and the caller sees the new
    ''' one. The Integer result is the number of entries.
    ''' </summary>
    Function BrokerList(ByRef asBrokers() As String) As Integer
    ''' <summary>
    ''' GenerateReport takes its own IOTDPMgr instead of relying only on the one given to
    ''' Initialize, so a caller can name the instance to report from. The report covers the span
    ''' from dBeginDate to dEndDate for the named account.
    ''' </summary>
    Function GenerateReport(ByVal oDPMgr As IOTDPMgr, ByVal nReportType As enuReportTypes, ByVal sAccountName As String, ByVal dBeginDate As Date, ByVal dEndDate As Date, ByVal bShortTerm As Boolean, ByVal bPrint As Boolean) As Boolean
    Function EditSettings() As Boolean
    Sub EditEliteTraderSettings()
    Sub RefreshEliteTraderAccounts()
    Function HasAPIBroker() As Boolean
    Function HasGXTrader() As Boolean
    Function HasTradeKing() As Boolean
    ''' <summary>
    ''' The Boolean result says whether the call succeeded, and sError is ByRef so the callee can
    ''' hand back the reason for a failure.
    ''' </summary>
    Function SetDefaultBroker(ByVal sBroker As String, ByRef sError As String) As Boolean
    Sub ShowAccountInfo()
    Sub ShowPositionInfo()
    Sub ShowOrderInfo()
    Sub SynchOpenPositions()
    Sub Shutdown()
    Sub ReInitSecurity()
    ''' <summary>
    ''' This overload takes two database paths. IBrokerClient.ImportPortfolio takes a single path
    ''' that may be empty.
    ''' </summary>
    Sub ImportPortfolio(ByVal sPortfolioDBPath As String, ByVal sOTDBPath As String)
    Sub UpdatePortfolio()
    Sub ShowNotifications()
    ''' <summary>
    ''' Like BrokerList, this takes the array ByRef so it can be resized for the caller, and returns
    ''' the count.
    ''' </summary>
    Function GetSimulationAccounts(ByRef asAccountNames() As String) As Integer
    ''' <summary>
    ''' aoOrders follows the same ByRef array-and-count pattern, here with CEquityOrder elements.
    ''' </summary>
    Function GetSimulationOrdersFromPortfolio(ByVal sAccountName As String, ByRef aoOrders() As CEquityOrder) As Integer
    ''' <summary>
    ''' sChartID is the only argument shared by the drawing, mouse, DestroyPlot and ChevronAreaWidth
    ''' members. It is what ties buffers drawn for one chart to the later calls for that same chart,
    ''' so every call about one chart must pass the same string.
    ''' </summary>
    Sub DrawIntoBuffers(ByVal oDP As CNSDPBase, ByVal oPlot As CSystemPlotBase, ByVal sChartID As String)
    Sub DrawBuffers(ByVal sChartID As String)
    ''' <summary>
    ''' DestroyPlot takes only the chart ID, so whatever DrawIntoBuffers set up under that ID is
    ''' addressed by the ID alone.
    ''' </summary>
    Sub DestroyPlot(ByVal sChartID As String)
    ''' <summary>
    ''' The plot origin and size arrive with every mouse call beside the pointer position. Each call
    ''' therefore carries the plot geometry that applies at that moment. The Boolean result comes
    ''' back to the caller for each event.
    ''' </summary>
    Function MouseMove(ByVal nButton As enuMouseButtons, ByVal Shift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal sChartID As String) As Boolean
    Function MouseDown(ByVal nButton As enuMouseButtons, ByVal Shift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal sChartID As String) As Boolean
    ''' <summary>
    ''' The button parameter here is named Button, not nButton as on MouseMove and MouseDown. A
    ''' caller that uses named arguments must use this name.
    ''' </summary>
    Function MouseUp(ByVal Button As enuMouseButtons, ByVal Shift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal sChartID As String) As Boolean
    Function ChevronAreaWidth(ByVal sChartID As String, ByVal oPicture As IOTPicture, ByVal oDP As CNSDPBase) As Integer
    Function ConnectToElite() As Boolean
    ''' <summary>
    ''' The Start and Finish members pair by strategy name. PublishStrategyFinished passes the
    ''' client's errors in and receives the server's errors through sServerErrors.
    ''' </summary>
    Function PublishStrategyStarted(ByVal sStrategy As String, ByRef sErrors As String) As Boolean
    Function PublishStrategyFinished(ByVal sStrategy As String, ByVal sClientErrors As String, ByRef sServerErrors As String) As Boolean
    Sub CreateEliteTraderDeferred()
    Sub SendOrderAndPositionToOmniVest(ByVal oOrder As IOrder, ByVal oPosition As IPosition)
    ''' <summary>
    ''' The False result comes with sReason, which is ByRef so the callee can explain why the order
    ''' is not supported.
    ''' </summary>
    Function EliteSupportsOrder(ByVal sAccount As String, ByVal nOrderType As IOrder.enuOrderType, ByVal sSymbol As String, ByVal nSymbolType As enuSymbolType, ByRef sReason As String) As Boolean
    Function AccountTradedIntoElite(ByVal sAccount As String) As Boolean

    ''' <summary>
    ''' The manager exposes each sub-manager only as a read-only property, so callers cannot swap
    ''' one out through this interface.
    ''' </summary>
    ReadOnly Property BrokerClients() As IBrokerClientCollection
    ReadOnly Property DefaultBroker() As IBrokerClient
    ''' <summary>
    ''' GlobalTradePlanManager and TradePlanManager are separate properties of the same type.
    ''' Nothing here makes them return the same instance.
    ''' </summary>
    ReadOnly Property GlobalTradePlanManager() As ITradePlanManager
    ReadOnly Property GlobalFulcrumManager() As IFulcrumManager
    ReadOnly Property TradePlanManager() As ITradePlanManager
    ReadOnly Property AlertManager() As IAlertManager
    ReadOnly Property AnalyzeManager() As IAnalyzeManager
    ReadOnly Property DataManager() As IDataManager
    ReadOnly Property GameControl() As IGameControl
    ReadOnly Property LabControl() As ILabControl
    ReadOnly Property OTUtility() As IOTUtility
    ''' <summary>
    ''' BrokerageDB is typed Object, so a caller must cast it, or rely on late binding, before using
    ''' any of its members.
    ''' </summary>
    ReadOnly Property BrokerageDB() As Object
    ReadOnly Property PortfolioDateUpdated() As Date
    ReadOnly Property EliteConnected() As Boolean

End Interface

' -------
' Plotting interfaces.
' -------

' -----------------------------
' VT Color Array Interface
'
' Interface provided by users wishing to calculate indicator's
' per-bar color.
' -----------------------------
Public Interface IChartTemplate

    ' -------------------------
    ' Template color function.
    '
    ' Client provides a separate data object (may or may not be the DP being
    ' plotted) as well as the plot object.  The client should select a start
    ' and end rec.
    '
    ' The client should only provide color information to the Color Array for
    ' the current template object as represented by the Template property of the
    ' plot object.  The template object is not provided as part of this function
    ' since the version of template plots used by the DP for which colors are
    ' being calculated (RT template plot properties) depends on the template name
    ' of the indicator.  When multiple template plots are included in a chart,
    ' this function will be called only once per frequency but will have its
    ' sArea parameter representing each unique template name of the templates
    ' in the plotting area (only templates with visible plot objects).  The templates
    ' not mentioned in the return array will not be drawn.
    '
    ' The color information is returned in anColor which is a per-rec per-component
    ' per-plot array. First dimension: There is one array for each P&F object in
    ' the DP.  The first entry is for the RT (bottom left) object, the second entry
    ' for (bottom right) J-value object, podium entries for up RT object, up J-value
    ' object, down RT object, down J-value object, and finally the first
    ' diagnostic (eye J-value) object, if present.  Within this P&F array is an
    ' array of colors for each record.  The colors are color values from the set
    ' of VBA color constants.  This array may also contain COLOR_NULL or COLOR_SKIP
    ' values.  Not every rec is important -- the client can create their array of
    ' color values at the SHORTER recs since OneTick will duplicate the values at
    ' repeating recs when OneTick draws the plot.  COLOR_SKIP allows the client
    ' to indicate that previous values should be polled in place of specifying
    ' the same color that is already in the preceeding element. This allows different
    ' clients to more quickly set values without having to refer to all previous
    ' elements to figure out exactly what has been done and can be very important
    ' to performance when dealing with clients that simply overlay a single new
    ' element in the array at a time (ie a short spread line with lots of recs).
    ' Each scale level is represented by an array of colors in the anColor array. There
    ' is a second dimension per-scale in which each scale is represented by its
    ' own array.  This allows support for multiple estimates when plotting complex
    ' moving averages.  The array of scale parameters is themselves represented as
    ' arrays with an additional dimension of period parameters.  Each level of the
    ' period parameter is represented by a per-period array of recs.  Periods that
    ' are not enabled on the period field will automatically produce gaps in all
    ' overlayed charts that are displaying that period for the industry.
    '
    ' The same plot will be called once for each datasignals object that exists,
    ' even though in cases other than the user actively disabling one of multiple
    ' datasignals objects will at most plot one.
    '
    ' ---
    ' Parameters:
    '
    ' oDP: [IN] Reference to DP.
    '
    ' nChartZone: [IN] The chart zone that is being plotted.
    '
    ' sArea: [IN] Template name of the plotting area.
    '
    ' nStartRec: [IN] Most recent rec for the data object that will require
    '            a color from the color array.
    '
    ' nEndRec: [IN] Oldest rec for the data object that requires a color
    '          from the color array.
    '
    ' anColor: [IN/OUT] Reference to color array.
    '
    ' Return value: False if the client cannot determine color information
    ' (client aborted or is already busy), a low level error occurred, or if
    ' indicator has no valid data (invalid lib/lib name). True
    ' otherwise.
    ' -------------------------
    Function GetColorArray(ByVal oDP As COTDPBase, ByVal nChartZone As enuPCDChartZone, ByVal sArea As String, ByVal nStartRec As Integer, ByVal nEndRec As Integer, ByRef anColor() As Integer) As Boolean
End Interface

' -----------------------------
' Chart template manager interface.
' -----------------------------
Public Interface IChartTemplateManager

    ''' <summary>
    ''' Returns the name of the default template.
    ''' </summary>
    Function GetDefaultTemplate() As String

    ''' <summary>
    ''' Returns the template with the specified name.
    ''' </summary>
    Function GetTemplate(ByVal sName As String, ByVal bCreateIfMissing As Boolean) As IChartTemplate

    ''' <summary>
    ''' Returns the names of the known templates.
    ''' </summary>
    Function GetTemplateNames(ByRef asNames() As String) As Integer

End Interface

''' <summary>
''' Processes general and symbol commands.
''' </summary>
<Runtime.InteropServices.Guid("BF680AC6-A218-483A-988A-4E4CF0B0CF0C")> Public Interface ICommandProcessor

    ''' <summary>
    ''' Processes a general command.
    ''' </summary>
    Sub ProcessGeneralCommand(ByVal nCommand As enuCommandId, ByVal oData As Object)

    ''' <summary>
    ''' Performs the requested operations for a symbol.
    ''' </summary>
    Sub PerformSymbolCommand(ByVal sList As String, ByVal sGroup As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal bCopyFields As Boolean, ByVal bDataOnDemandOnly As Boolean, ByVal bDataDownload As Boolean, ByVal bAnalyze As Boolean, ByVal bRTAnalyzeAsNeeded As Boolean, ByVal bRunStrategies As Boolean, ByVal bRunPatterns As Boolean, ByVal bForceBT As Boolean, ByVal bCalcGroupStats As Boolean, ByVal bCacheData As Boolean, ByVal bCalcIndicatorColumns As Boolean, ByVal bCalcEasyColumns As Boolean, ByVal dDownloadOptionChain As Boolean, ByVal bDownloadModeledData As Boolean, ByVal nTrainingPass As enuNeuralNetworkPass)

End Interface

''' <summary>
''' Provides access to the market data objects and their notifications.
''' </summary>
<Runtime.InteropServices.Guid("D4011A09-829B-4744-A6A1-0B54FE3A785E")> Public Interface IDataManager
    Inherits IDisposable

    ''' <summary>
    ''' Sinks register in two ways. AddNotify and RemoveNotify take only the sink. Notify and
    ''' UnNotify also take the four-part symbol key of sSymbol, sCountry, sExchange and nSymbolType.
    ''' Each pair is the inverse of the other, and the Ticks variants repeat the same scheme for
    ''' IOTDataNotifyTicks. Every symbol-specific member in this file passes those same four values
    ''' together as the key.
    ''' </summary>
    Sub AddNotify(ByVal oDataNotify As IOTDataNotify)
    Sub AddNotifyTicks(ByVal oDataNotify As IOTDataNotifyTicks)
    Sub RemoveNotify(ByVal oDataNotify As IOTDataNotify)
    Sub RemoveNotifyTicks(ByVal oDataNotify As IOTDataNotifyTicks)
    Sub Notify(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal oDataNotify As IOTDataNotify)
    Sub NotifyTicks(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal oDataNotify As IOTDataNotifyTicks)
    Sub UnNotify(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal oDataNotify As IOTDataNotify)
    Sub UnNotifyTicks(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal oDataNotify As IOTDataNotifyTicks)
    ''' <summary>
    ''' GetDP adds the frequency pair of enuPeriodicity and a Short compression to the symbol key.
    ''' That same pair identifies a frequency throughout these interfaces.
    ''' </summary>
    Function GetDP(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As CNSDPBase
    Function ContainsDataObject(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean
    Function GetDataObject(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As IOTRTData
    Sub FreeDataObject(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
    ''' <summary>
    ''' The value comes back as a Double, and its time stamp comes back through the ByRef
    ''' dTimeStamp.
    ''' </summary>
    Function GetRTFieldValue(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nRTField As enuField, ByVal bRealTime As Boolean, ByRef dTimeStamp As Date) As Double
    ''' <summary>
    ''' GetRTFieldValueEx takes an IOTRTData the caller already holds instead of the four-part
    ''' symbol key. It suits a caller that has already obtained the data object.
    ''' </summary>
    Function GetRTFieldValueEx(ByVal oRTData As IOTRTData, ByVal nRTField As enuField, ByVal bRealTime As Boolean, ByRef dTimeStamp As Date) As Double
    ''' <summary>
    ''' nEndRec, dEndDate and dLastClose are all outputs, written through ByRef.
    ''' </summary>
    Sub GetLastBarInfo(ByVal oDP As CNSDPBase, ByVal bBroker As Boolean, ByRef nEndRec As Integer, ByRef dEndDate As Date, ByRef dLastClose As Double)
    ''' <summary>
    ''' All three tSymbol arguments are ByRef. tSymbolResolved carries the result, and the other two
    ''' could also be modified by the callee, so pass copies where the originals must stay as they
    ''' are.
    ''' </summary>
    Function ResolveSymbol(ByRef tSymbolToResolve As tSymbol, ByRef tRefSymbol As tSymbol, ByRef tSymbolResolved As tSymbol) As Boolean
    ''' <summary>
    ''' ObtainDataObject and FreeDataObject take the same four-part key, as do the plural
    ''' ObtainDataObjects and FreeDataObjects with no key.
    ''' </summary>
    Sub ObtainDataObject(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
    Sub FreeDataObjects()
    Sub ObtainDataObjects()

End Interface

''' <summary>
''' Data server interface.
''' </summary>
<Runtime.InteropServices.Guid("30235493-5C8C-45DA-A638-4BD6004309CD")> Public Interface IDataServer

    Property UIDetectorFeatureEnabled() As Boolean
    ''' <summary>
    ''' Period is the default property indexed by two arguments, so oServer(nPeriodicity,
    ''' nCompression) reads it directly.
    ''' </summary>
    Default ReadOnly Property Period(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As IPeriod
    ReadOnly Property IntradayDataFeed() As Boolean
    Function PCLoadedEx(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Boolean
    Sub SetSymbolPriority(ByVal sSymbol As String, ByVal Country As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal sSource As String, ByVal nPriorityTo As enuEventPriority)
    ''' <summary>
    ''' GetDataReference takes both kinds of sink together with the symbol key. FreeDataReference
    ''' takes back the data object together with the two sinks.
    ''' </summary>
    Function GetDataReference(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal oNotify As IOTDataNotify, ByVal oNotifyTicks As IOTDataNotifyTicks) As IOTRTData
    ''' <summary>
    ''' The sinks passed here pair with those given to GetDataReference for the same data object.
    ''' </summary>
    Sub FreeDataReference(ByVal oData As IOTRTData, ByVal oNotify As IOTDataNotify, ByVal oNotifyTicks As IOTDataNotifyTicks)
    Function ContainsData(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean
    ''' <summary>
    ''' One method covers both directions: True pauses and False resumes.
    ''' </summary>
    Sub Pause(ByVal bPaused As Boolean)

End Interface

''' <summary>
''' Represents an easy setup made of a set of columns.
''' </summary>
<Runtime.InteropServices.Guid("F490E0BD-8657-4FF4-AA4D-CB4C7CEB2DAF")> Public Interface IEasySetup

    ''' <summary>
    ''' Gets the name of the easy setup.
    ''' </summary>
    ReadOnly Property Name() As String

    ''' <summary>
    ''' Gets the columns that make up this instance.
    ''' </summary>
    ReadOnly Property Columns() As System.Collections.Generic.IList(Of IEasySetupColumn)

    ''' <summary>
    ''' Gets the column at the specified ordinal if it exists.
    ''' </summary>
    Function TryGetColumn(ByVal nOrdinal As Integer, ByRef oColumn As IEasySetupColumn) As Boolean

End Interface

''' <summary>
''' Represents a single column within an easy setup. Each column contains
''' the timeframe that the column will be based on and a series of rules
''' that, given a specific frequency, will allow a quick user to determine
''' the most probable outcome at any given record.
''' </summary>
<Runtime.InteropServices.Guid("C706E232-0136-4BBA-8EE0-704A61CF784B")> Public Interface IEasySetupColumn

    ''' <summary>
    ''' Gets or sets the ordinal that represents this column.
    ''' </summary>
    Property Ordinal() As Integer

    ''' <summary>
    ''' Gets or sets the frequency for this column.
    ''' </summary>
    Property Timeframe() As Integer

    ''' <summary>
    ''' Gets the quick color for this column taking into account the specified.
    ''' </summary>
    ''' <param name="nRuleTriggered">Returns a bitmask of rules (ie [1,2,4]) that were evaluated as true.</param>
    ''' <param name="nColorIndex">Returns a compacted 0-based index representing the rule that was used to.
    ''' determined the color value that was returned from this function. This value is guaranteed to be
    ''' less than the number of bits set in nRuleTriggered (ie for 1|4 index will be either 0 or 1.
    ''' </param>
    Function GetColor(ByVal oDP As COTDPBase, ByVal nRec As Integer, ByRef nRuleTriggered As Integer, ByRef nColorIndex As Integer) As Boolean

End Interface

#End Region
