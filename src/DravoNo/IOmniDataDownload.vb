' Declares two vendor data contracts, each with a fixed GUID for COM interop. IOmniDataDownload
' works per session: Initialize takes credentials, a timeout and retry counts, Connect, Disconnect
' and Connected handle the link, and the download methods fill ByRef outputs while reporting
' success as a Boolean or a count. IOmniDataBatchDownload works on a data path and whole symbol
' types, downloading, deleting and dating stored data in bulk.
#Region "Enums"

#End Region ' Enums

#Region "Structures"

#End Region ' Structures

#Region "Interface Definitions"

<System.Runtime.InteropServices.Guid("3F1370E3-7264-4339-B729-B8799328D509")> _
Public Interface IOmniDataDownload
	ReadOnly Property Busy() As Boolean
	''' <summary>
	''' Timeout and retry counts are Short, so each must fit in the range -32768 to 32767.
	''' </summary>
	Sub Initialize(ByVal sUser As String, ByVal sPassword As String, ByVal nTimeOut As Short, ByVal nReTries As Short, _
							ByVal nLoginRetries As Short)
	Function Connect() As Boolean
	Sub Disconnect()
	''' <summary>
	''' The seven output arrays are parallel and indexed by record, and nNumRecs gives how many were
	''' filled; because it is Short, one call can report at most 32767 records.
	''' </summary>
	Function DownloaHistory(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, _
					ByVal nSymbolType As enuSymbolType, ByVal dStartDate As Date, ByVal dEndDate As Date, _
					ByRef nNumRecs As Short, ByRef adArrDate() As Date, ByRef afArrOpen() As Single, _
					ByRef afArrHigh() As Single, ByRef afArrLow() As Single, ByRef afArrClose() As Single, _
					ByRef afArrVolume() As Single, ByRef afArrOpenInt() As Single) As Boolean
	''' <summary>
	''' The five input arrays are parallel and each holds nNumSymbols entries; abArrSuccess gives a
	''' result for each symbol, separate from the overall Boolean.
	''' </summary>
	Function DownloadQuotes(ByVal nNumSymbols As Short, ByRef asSymbol() As String, ByRef asCountry() As String, _
					ByRef asExchange() As String, ByRef anSymbolType() As enuSymbolType, ByVal dQuoteDate As Date, _
					ByRef abArrSuccess() As Boolean, ByRef afArrOpen() As Single, ByRef afArrHigh() As Single, _
					ByRef afArrLow() As Single, ByRef afArrClose() As Single, ByRef afArrVolume() As Single, _
					ByRef afArrOpenInt() As Single) As Boolean

	''' <summary>
	''' This is the single-symbol form of DownloadQuotes: the bar fields come back through scalar
	''' ByRef Singles instead of arrays.
	''' </summary>
	Function DownloadQuote(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, _
					ByVal nSymbolType As enuSymbolType, ByVal dQuoteDate As Date, ByRef fOpen As Single, _
					ByRef fHigh As Single, ByRef fLow As Single, ByRef fClose As Single, ByRef fVolume As Single, _
					ByRef fOpenInt As Single) As Boolean

	''' <summary>
	''' Unlike DownloaHistory, the record count here is an Integer, and each record comes back as
	''' one TypeOptionableHistoryRecord instead of separate field arrays.
	''' </summary>
	Function DownloadOptionableHistory(ByVal sSymbol As String, ByVal sCountry As String, _
					ByVal sExchange As String, ByVal nType As enuSymbolType, ByVal dStartDate As Date, _
					ByVal dEndDate As Date, ByRef nNumRecs As Integer, ByRef atHistory() As TypeOptionableHistoryRecord) As Boolean

	''' <summary>
	''' The contracts are the return value, and the chain-wide context comes back ByRef: market
	''' date, last update time, call and put IV parameters, underlying price and interest rate.
	''' </summary>
	Function DownloadOptionChain(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, _
					ByVal nSymbolType As enuSymbolType, ByRef dMarketDate As Date, ByRef dLastUpdated As Date, _
					ByRef tCallParams As TypeIVParamsDouble, ByRef tPutParams As TypeIVParamsDouble, _
					ByRef fUnderlyingPrice As Single, ByRef fInterestRate As Single) As IList(Of IOptionContract)

	' The earnings dates of a symbol (of every symbol when sSymbol is ""); returns their number
	Function DownloadEarningsCalendar(ByVal sSymbol As String, ByRef asSymbols() As String, ByRef adDates() As Date) As Integer

	ReadOnly Property Connected() As Boolean
	ReadOnly Property VendorName() As String
	ReadOnly Property QuotesSeperate() As Boolean
	''' <summary>
	''' Maps a symbol and exchange, as the program names them, plus a symbol type, to the symbol
	''' string this vendor uses.
	''' </summary>
	Function VendorSymbol(ByVal sOTSymbol As String, ByVal sOTExchange As String, ByVal nSymbolType As enuSymbolType) _
					As String
End Interface

''' <summary>
''' IOmniDataBatchDownload Interface
''' OmniDataBatchDownLoad Interface for the OmniDataBatchDownload class
''' </summary>
<System.Runtime.InteropServices.Guid("B94DD84A-8C1C-42B9-AC9B-7700978A8F78")> _
Public Interface IOmniDataBatchDownload
	ReadOnly Property IsOmniDataCurrentFeed() As Boolean
	''' <summary>
	''' bMaintenance is passed alongside the data path and credentials when the batch downloader is
	''' set up.
	''' </summary>
	Sub Initialize(ByVal sDataPath As String, ByVal sUser As String, ByVal sPassWord As String, _
		  ByVal bMaintenance As Boolean)
	Sub InitializeSymbolType(ByVal nSymbolType As enuSymbolType, ByVal bAutomatic As Boolean)
	Sub CheckDataInstallStatus(ByVal sCountry As String, ByVal nSymbolType As enuSymbolType, ByVal bUsingOmniDataFeed As Boolean)
	Sub Terminate()
	Sub Refresh(ByVal nSymbolType As enuSymbolType)
	Sub EditSettings(ByVal sIniPath As String)
	Function DownloadSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, _
		  ByVal nSymbolType As enuSymbolType) As Boolean
	''' <summary>
	''' nNumSymbolTypes gives how many entries of anSymbolType to process, and the two Boolean
	''' arrays are outputs that report which symbol databases and field lists were updated.
	''' </summary>
	Function DownloadBatch(ByVal nWndParent As Integer, _
							 ByVal bSilent As Boolean, _
							 ByRef anSymbolType() As enuSymbolType, _
							 ByVal nNumSymbolTypes As Integer, _
							 ByVal bData As Boolean, _
							 ByVal bMoveToLeftOfFL As Boolean, _
							 ByRef abSymbolsDBUpdated() As Boolean, _
							 ByRef abFieldsListUpdated() As Boolean) As Boolean

	''' <summary>
	''' These three deletes differ in scope: all of a symbol's data, only the data after
	''' dDeleteAfterDate, or the number of bars given by nNumBarsToDelete.
	''' </summary>
	Function DeleteSymbolData(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, _
		  ByVal nSymbolType As enuSymbolType) As Boolean
	Function DeleteSymbolDataByDate(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, _
		  ByVal nSymbolType As enuSymbolType, ByVal dDeleteAfterDate As Date) As Boolean
	Function DeleteSymbolDataByBars(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, _
		  ByVal nSymbolType As enuSymbolType, ByVal nNumBarsToDelete As Integer) As Boolean

	Function QuotesLastUpdated(ByVal sCountry As String, ByVal nSymbolType As enuSymbolType) As Date
	Function SubscriptionsLastUpdated(ByVal sCountry As String, ByVal nSymbolType As enuSymbolType, ByVal bData As Boolean) As Date
	''' <summary>
	''' The return value and bOptionable are separate, so a failed lookup can be told apart from a
	''' symbol that is not optionable.
	''' </summary>
	Function IsOptionableSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, _
		  ByVal nSymbolType As enuSymbolType, ByRef bOptionable As Boolean) As Boolean
	Sub WaitOpenObjectsFinished()
	''' <summary>
	''' Unlike the function of the same name on IOmniDataDownload, this is a Sub with a bForce flag
	''' and returns nothing.
	''' </summary>
	Sub DownloadEarningsCalendar(ByVal bForce As Boolean, ByVal sSymbol As String)


End Interface

#End Region ' Interface Definitions
