' Decides which licensed features and strategy libraries the current user may use, and answers
' later queries from the stored results. For each feature, Initialize fills a 128-byte key from a
' shared cryptographic random generator, wraps it in a VTUtility100.CSecurityDescriptor, raises
' that feature's Authorize event so the host's handler can act on the key and descriptor, and then
' stores descriptor.Authorized() in a Boolean field; library IDs take the same path through
' InitializeSystem into an array indexed by ID. The Authorized functions only read, combine or map
' those stored values, and SystemsAuthorization re-evaluates a single library later, on the
' thread-sync form's thread. Initialize must run before AuthorizedSystem or SystemsAuthorization,
' because the library array is Nothing until then, while the settings properties read the file
' named by Path on each access.
Option Strict Off
Option Explicit On

Imports DravoNo.modDeclares
Imports DravoNo.CSubObjectFactory
Imports DravoNo.CDataManager
Imports DravoNo.CTabManager
Imports DravoNo.CSecurityManager
Imports DravoNo.CPRManager
Imports DravoNo.modCPR
Imports DravoNo.enuDataStatus
Imports VTUtility100.frmThreadSynch
Imports VTUtility100.CSecurityDescriptor
Imports VTUtility100.CIni
Imports VTConsensusMatrixSolver100.api
Imports VTGeneticAlgorithmSolver100.api
Imports VTNeuralNetworkSolver100.api
Imports VTDataStoreAPI100.api


''' <summary>
''' The three GUIDs given to ComClass are the COM class, interface and event identifiers; COM
''' clients registered against them stop binding if any of them changes, and the public members and
''' events below form the COM-visible surface.
''' </summary>
<ComClass("8658BE6A-B14E-4BCB-BB33-3BBA16BAB748", "F4454731-9411-4FC5-8E7A-5980C652CC09", "44E51794-EC96-4070-BC78-08B669FDB038")> Public Class CSecurity
	
	''' <summary>
	''' Matches the signature of SystemsAuthorization exactly, so that method can hand itself to the
	''' thread-sync form's Invoke and be re-entered there with the same three arguments in the same
	''' order.
	''' </summary>
	Private Delegate Sub DelegateSystemsAuthorization(ByVal oLibrary As DravoNo.CLibraryBase, ByVal nLibraryID As Integer, ByVal sSysFile As String)
	
	''' <summary>
	''' Raised by SystemsAuthorization before that library's flag is recomputed, so a handler that
	''' asks AuthorizedSystem during the event sees the state from before this call.
	''' </summary>
	Public Event UpdateSystemsAuthorization(ByVal nLibraryID As Integer, ByVal sSysFile As String, ByVal sName As String)
	
	''' <summary>
	''' One generator shared by every instance of the class; RandomKeyByte draws from it one byte at
	''' a time to fill every 128-byte key passed to the Authorize events.
	''' </summary>
	Private Shared ReadOnly moKeyGenerator As New System.Security.Cryptography.RNGCryptoServiceProvider()
	
	''' <summary>
	''' Read on every access of the three settings properties; nothing taken from the file is cached
	''' in this class.
	''' </summary>
	Private msPath As String
	
	''' <summary>
	''' Each Boolean field from here down holds the outcome of one Authorize event, written by
	''' Initialize (the NSP ones also by InitializeNSP31 to InitializeNSP41) and read by the
	''' matching Authorized function; all are False until Initialize runs, so every getter returns
	''' False before then.
	''' </summary>
	Private mbOTXpress As Boolean
	Private mbAuthorizedFutures As Boolean
	Private mbAuthorizedRT As Boolean
	Private mbAuthorizedPRO As Boolean
	Private mbAuthorizedGXTrader As Boolean
	Private mbAuthorizedTradeKing As Boolean
	Private mbAuthorizedStrategyBuilder As Boolean
	Private mbAuthorizedPatterns As Boolean
	Private mbAuthorizedCPRM3 As Boolean
	Private mbAuthorizedCPRM4 As Boolean
	Private mbAuthorizedCPRM5 As Boolean
	Private mbAuthorizedAdvancedCycleTrader As Boolean
	Private mbAuthorizedARM2Stocks As Boolean
	Private mbAuthorizedARM2Futures As Boolean
	Private mbAuthorizedARM2Funds As Boolean
	Private mbAuthorizedARM3Stocks As Boolean
	Private mbAuthorizedARM3Futures As Boolean
	Private mbAuthorizedARM3Funds As Boolean
	Private mbAuthorizedARM4Stocks As Boolean
	Private mbAuthorizedARM4Futures As Boolean
	Private mbAuthorizedARM4Funds As Boolean
	Private mbAuthorizedDynamicTarget As Boolean
	Private mbAuthorizedGroupTrader As Boolean
	Private mbAuthorizedGroupTrader3 As Boolean
	Private mbAuthorizedBrokerage As Boolean
	Private mbAuthorizedEliteTrader As Boolean
	
	Private mbAuthorizedFuturesTradeCalculator As Boolean
	
	Private mbAuthorizedFOLIOfn As Boolean
	Private mbAuthorizedFulcrum As Boolean
	Private mbAuthorizedFulcrumBlock As Boolean
	Private mbAuthorizedHotStrategyFinder As Boolean
	
	Private mbAuthorizedMoneyZone As Boolean
	Private mbAuthorizedMoneyZone2 As Boolean
	Private mbAuthorizedNirvanaInternal As Boolean
	Private mbAuthorizedNSP31 As Boolean
	Private mbAuthorizedNSP33 As Boolean
	Private mbAuthorizedNSP35 As Boolean
	Private mbAuthorizedNSP41 As Boolean
	Private mbAuthorizedOptionsModule As Boolean
	Private mbAuthorizedOptionsModule2 As Boolean
	Private mbAuthorizedOptionsModule3 As Boolean
	Private mbAuthorizedPairTrader As Boolean
	Private mbAuthorizedProfitView As Boolean
	Private mbAuthorizedRecurring As Boolean
	Private mbAuthorizedRTM7 As Boolean
	Private mbAuthorizedRTX3 As Boolean
	Private mbAuthorizedSeasonality As Boolean
	Private mbAuthorizedSeasonality2 As Boolean
	Private mbAuthorizedStrategyWizard3 As Boolean
	
	Private mbAuthorizedTradeOnAdvancedChartTypes As Boolean
	Private mbAuthorizedTradeScope As Boolean
	Private mbAuthorizedTradeScope2 As Boolean
	Private mbAuthorizedTradeProcessorClient As Boolean
	Private mbAuthorizedTradeProcessorServer As Boolean
	Private mbAuthorizedTradeThrottle As Boolean
	
	Private mbAuthorizedVT105EOD As Boolean
	
	Private mbAuthorizedVT105RT As Boolean
	Private mbAuthorizedVT105PRO As Boolean
	
	''' <summary>
	''' Per-library results indexed directly by library ID. Initialize resets it to one entry, index
	''' 0, set True, and InitializeSystem grows it with ReDim Preserve whenever an ID at or past its
	''' length arrives, so skipped IDs stay False. It is Nothing before Initialize.
	''' </summary>
	Private mabSystemAuthorized() As Boolean
	
	Private mbInitialized As Boolean
	
	''' <summary>
	''' AuthorizeSystem is the only Authorize event that carries a library ID. The key is passed
	''' ByRef together with the descriptor built from it, and whatever the handler leaves the
	''' descriptor reporting through Authorized() becomes the stored result.
	''' </summary>
	Public Event AuthorizeSystem(ByRef abKey() As Byte, ByVal nClassID As Integer, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	''' <summary>
	''' Each per-feature event is raised by Initialize in the order written there, which differs
	''' from this declaration order; the NSP events are also raised from InitializeSystem.
	''' </summary>
	Public Event AuthorizeAdvancedCycleTrader(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeARM2Stocks(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeARM2Futures(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeARM2Funds(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	
	Public Event AuthorizeARM3Stocks(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeARM3Futures(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeARM3Funds(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	
	Public Event AuthorizeARM4Stocks(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeARM4Futures(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeARM4Funds(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeBrokerage(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeCPRM3(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeCPRM4(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeCPRM5(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeDynamicTarget(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeEliteTrader(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeFOLIOfn(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeFulcrum(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeFulcrumBlock(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeFutures(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	
	Public Event AuthorizeFuturesTradeCalculator(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	
	Public Event AuthorizeGroupTrader(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeGroupTrader3(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeGXTrader(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeTradeKing(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeHotStrategyFinder(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeMoneyZone(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeMoneyZone2(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeNirvanaInternal(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeNSP31(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeNSP33(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeNSP35(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeNSP41(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeOptionsModule(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeOptionsModule2(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeOptionsModule3(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizePairTrader(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	
	Public Event AuthorizePatternRecognition(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizePRO(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeProfitView(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeRecurring(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeRT(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeRTM7(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeRTX3(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	
	Public Event AuthorizeSeasonality(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeSeasonality2(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeStrategyBuilder(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	
	Public Event AuthorizeStrategyWizard3(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeTradeAdvancedChartTypes(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeTradeScope(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeTradeScope2(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeTradeProcessorClient(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeTradeProcessorServer(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeTradeThrottle(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeVT105EOD(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeVT105RT(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeVT105PRO(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	Public Event AuthorizeXPress(ByRef abKey() As Byte, ByVal oSecurityDescriptor As VTUtility100.CSecurityDescriptor)
	
	''' <summary>
	''' Returns one byte from the shared cryptographic generator by filling a one-element array;
	''' abByte(0) declares an upper bound of 0, so the array holds exactly one byte.
	''' </summary>
	Private Shared Function RandomKeyByte() As Byte
		Dim abByte(0) As Byte
		
		moKeyGenerator.GetBytes(abByte)
		RandomKeyByte = abByte(0)
	End Function
	
	''' <summary>
	''' Runs every license check in a fixed order: the library IDs first, then the features, with
	''' the NSP group raised again partway through. Calling it again repeats every event with new
	''' keys, overwrites every flag and resets the library array, discarding results that
	''' SystemsAuthorization stored in the meantime, including any IDs above 259.
	''' </summary>
	Public Sub Initialize()
		' Declared with upper bound 127, so it holds 128 bytes; the same variable is refilled
		' before every event below instead of being reallocated.
		Dim abKey(127) As Byte
		Dim oSecurityDescriptor As VTUtility100.CSecurityDescriptor
		Dim i As Integer
		
		'There's always an authorized "System reserved" library in VT
		ReDim mabSystemAuthorized(0)
		' Index 0 is set True without raising any event, and ReDim Preserve keeps it through later
		' growth; only a SystemsAuthorization call with ID 0 would replace it with an event
		' result.
		mabSystemAuthorized(0) = True
		
		'Initialize each library that has a license in this TDW distribution
		Call InitializeSystem(200)
		' The call with 200 above grew the array from 1 entry to 201, leaving indexes 1 to 199
		' False; each later call adds one entry, so after 201 the upper bound is 201.
		Call InitializeSystem(201)
		Call InitializeSystem(202)
		Call InitializeSystem(203)
		Call InitializeSystem(204)
		Call InitializeSystem(205)
		Call InitializeSystem(206)
		Call InitializeSystem(207)
		Call InitializeSystem(208)
		Call InitializeSystem(209)
		Call InitializeSystem(210)
		Call InitializeSystem(211)
		Call InitializeSystem(212)
		Call InitializeSystem(213)
		Call InitializeSystem(214)
		' Inside InitializeSystem, the IDs 215, 220, 225 and 230 also raise AuthorizeNSP31, NSP33,
		' NSP35 and NSP41 respectively, so those four events are first raised from this list.
		Call InitializeSystem(215)
		' 216 is not checked here, so its entry is created as False when 217 grows the array and
		' stays False until SystemsAuthorization evaluates it.
		Call InitializeSystem(217)
		Call InitializeSystem(218)
		Call InitializeSystem(219)
		Call InitializeSystem(220)
		Call InitializeSystem(221)
		Call InitializeSystem(222)
		Call InitializeSystem(223)
		Call InitializeSystem(224)
		Call InitializeSystem(225)
		Call InitializeSystem(226)
		Call InitializeSystem(227)
		Call InitializeSystem(228)
		Call InitializeSystem(229)
		Call InitializeSystem(230)
		Call InitializeSystem(231)
		Call InitializeSystem(232)
		Call InitializeSystem(233)
		Call InitializeSystem(234)
		Call InitializeSystem(235)
		Call InitializeSystem(236)
		Call InitializeSystem(237)
		Call InitializeSystem(238)
		Call InitializeSystem(239)
		Call InitializeSystem(240)
		Call InitializeSystem(241)
		Call InitializeSystem(242)
		Call InitializeSystem(243)
		Call InitializeSystem(244)
		Call InitializeSystem(245)
		Call InitializeSystem(246)
		Call InitializeSystem(247)
		Call InitializeSystem(248)
		Call InitializeSystem(249)
		Call InitializeSystem(250)
		Call InitializeSystem(251)
		Call InitializeSystem(252)
		Call InitializeSystem(253)
		Call InitializeSystem(254)
		Call InitializeSystem(255)
		Call InitializeSystem(256)
		Call InitializeSystem(257)
		Call InitializeSystem(258)
		' After the last call the upper bound is 259 (260 entries); AuthorizedSystem throws
		' IndexOutOfRangeException for any plain ID above that unless SystemsAuthorization has
		' grown the array.
		Call InitializeSystem(259)
		
		' Every feature gets a fresh random key; this fill, construct, raise and read sequence
		' repeats unchanged for each feature below.
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		' The descriptor is built from the freshly filled key before the event, so the handler
		' receives the two together.
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeStrategyBuilder(abKey, oSecurityDescriptor)
		' RaiseEvent runs handlers synchronously, so Authorized() is read only after every handler
		' has returned; with no handler attached, the stored flag is whatever an untouched
		' descriptor reports.
		mbAuthorizedStrategyBuilder = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizePatternRecognition(abKey, oSecurityDescriptor)
		mbAuthorizedPatterns = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeCPRM3(abKey, oSecurityDescriptor)
		mbAuthorizedCPRM3 = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeCPRM4(abKey, oSecurityDescriptor)
		mbAuthorizedCPRM4 = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeCPRM5(abKey, oSecurityDescriptor)
		mbAuthorizedCPRM5 = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeAdvancedCycleTrader(abKey, oSecurityDescriptor)
		mbAuthorizedAdvancedCycleTrader = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeARM2Stocks(abKey, oSecurityDescriptor)
		mbAuthorizedARM2Stocks = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeARM2Futures(abKey, oSecurityDescriptor)
		mbAuthorizedARM2Futures = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeARM2Funds(abKey, oSecurityDescriptor)
		mbAuthorizedARM2Funds = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeARM3Stocks(abKey, oSecurityDescriptor)
		mbAuthorizedARM3Stocks = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeARM3Futures(abKey, oSecurityDescriptor)
		mbAuthorizedARM3Futures = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeARM3Funds(abKey, oSecurityDescriptor)
		mbAuthorizedARM3Funds = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeARM4Stocks(abKey, oSecurityDescriptor)
		mbAuthorizedARM4Stocks = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeARM4Futures(abKey, oSecurityDescriptor)
		mbAuthorizedARM4Futures = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeARM4Funds(abKey, oSecurityDescriptor)
		mbAuthorizedARM4Funds = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeXPress(abKey, oSecurityDescriptor)
		' The event and field names differ here: AuthorizeXPress sets mbOTXpress, which the
		' OTXpress function returns.
		mbOTXpress = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeFutures(abKey, oSecurityDescriptor)
		mbAuthorizedFutures = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeRT(abKey, oSecurityDescriptor)
		mbAuthorizedRT = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizePRO(abKey, oSecurityDescriptor)
		mbAuthorizedPRO = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeGXTrader(abKey, oSecurityDescriptor)
		mbAuthorizedGXTrader = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeTradeKing(abKey, oSecurityDescriptor)
		mbAuthorizedTradeKing = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeGroupTrader(abKey, oSecurityDescriptor)
		mbAuthorizedGroupTrader = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeGroupTrader3(abKey, oSecurityDescriptor)
		mbAuthorizedGroupTrader3 = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeBrokerage(abKey, oSecurityDescriptor)
		mbAuthorizedBrokerage = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeFuturesTradeCalculator(abKey, oSecurityDescriptor)
		mbAuthorizedFuturesTradeCalculator = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeTradeScope(abKey, oSecurityDescriptor)
		mbAuthorizedTradeScope = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeTradeScope2(abKey, oSecurityDescriptor)
		mbAuthorizedTradeScope2 = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeTradeAdvancedChartTypes(abKey, oSecurityDescriptor)
		' The names differ again: AuthorizeTradeAdvancedChartTypes sets
		' mbAuthorizedTradeOnAdvancedChartTypes.
		mbAuthorizedTradeOnAdvancedChartTypes = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeTradeProcessorClient(abKey, oSecurityDescriptor)
		mbAuthorizedTradeProcessorClient = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeTradeProcessorServer(abKey, oSecurityDescriptor)
		mbAuthorizedTradeProcessorServer = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeEliteTrader(abKey, oSecurityDescriptor)
		mbAuthorizedEliteTrader = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeFOLIOfn(abKey, oSecurityDescriptor)
		mbAuthorizedFOLIOfn = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeFulcrum(abKey, oSecurityDescriptor)
		mbAuthorizedFulcrum = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeFulcrumBlock(abKey, oSecurityDescriptor)
		mbAuthorizedFulcrumBlock = oSecurityDescriptor.Authorized()
		
		' These four events were already raised by InitializeSystem for IDs 215, 220, 225 and 230
		' above, so each is raised a second time here with a new key, and this second result
		' overwrites the first.
		Call InitializeNSP31()
		Call InitializeNSP33()
		Call InitializeNSP35()
		Call InitializeNSP41()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeHotStrategyFinder(abKey, oSecurityDescriptor)
		mbAuthorizedHotStrategyFinder = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeSeasonality(abKey, oSecurityDescriptor)
		mbAuthorizedSeasonality = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeMoneyZone(abKey, oSecurityDescriptor)
		mbAuthorizedMoneyZone = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeMoneyZone2(abKey, oSecurityDescriptor)
		mbAuthorizedMoneyZone2 = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeOptionsModule(abKey, oSecurityDescriptor)
		mbAuthorizedOptionsModule = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeOptionsModule2(abKey, oSecurityDescriptor)
		mbAuthorizedOptionsModule2 = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeOptionsModule3(abKey, oSecurityDescriptor)
		mbAuthorizedOptionsModule3 = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeNirvanaInternal(abKey, oSecurityDescriptor)
		mbAuthorizedNirvanaInternal = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizePairTrader(abKey, oSecurityDescriptor)
		mbAuthorizedPairTrader = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeDynamicTarget(abKey, oSecurityDescriptor)
		mbAuthorizedDynamicTarget = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeProfitView(abKey, oSecurityDescriptor)
		mbAuthorizedProfitView = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeRTM7(abKey, oSecurityDescriptor)
		mbAuthorizedRTM7 = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeRTX3(abKey, oSecurityDescriptor)
		mbAuthorizedRTX3 = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeSeasonality2(abKey, oSecurityDescriptor)
		mbAuthorizedSeasonality2 = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeStrategyWizard3(abKey, oSecurityDescriptor)
		mbAuthorizedStrategyWizard3 = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeTradeThrottle(abKey, oSecurityDescriptor)
		mbAuthorizedTradeThrottle = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeVT105EOD(abKey, oSecurityDescriptor)
		mbAuthorizedVT105EOD = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeVT105RT(abKey, oSecurityDescriptor)
		mbAuthorizedVT105RT = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeVT105PRO(abKey, oSecurityDescriptor)
		mbAuthorizedVT105PRO = oSecurityDescriptor.Authorized()
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeRecurring(abKey, oSecurityDescriptor)
		mbAuthorizedRecurring = oSecurityDescriptor.Authorized()
		
		' Set only after every event has run; if a handler throws, the exception leaves Initialize
		' before this line and the flags not yet reached keep their earlier values.
		mbInitialized = True
	End Sub
	
	''' <summary>
	''' Raises AuthorizeNSP31 with its own fresh 128-byte key and stores the result; called from
	''' Initialize and, for library ID 215, from InitializeSystem, so the flag can change after
	''' Initialize when SystemsAuthorization re-evaluates that ID.
	''' </summary>
	Private Sub InitializeNSP31()
		Dim abKey(127) As Byte
		Dim oSecurityDescriptor As VTUtility100.CSecurityDescriptor
		Dim i As Integer
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeNSP31(abKey, oSecurityDescriptor)
		mbAuthorizedNSP31 = oSecurityDescriptor.Authorized()
	End Sub
	
	''' <summary>
	''' Same steps as InitializeNSP31, for AuthorizeNSP33; InitializeSystem calls it for library ID
	''' 220.
	''' </summary>
	Private Sub InitializeNSP33()
		Dim abKey(127) As Byte
		Dim oSecurityDescriptor As VTUtility100.CSecurityDescriptor
		Dim i As Integer
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeNSP33(abKey, oSecurityDescriptor)
		mbAuthorizedNSP33 = oSecurityDescriptor.Authorized()
	End Sub
	
	''' <summary>
	''' Same steps as InitializeNSP31, for AuthorizeNSP35; InitializeSystem calls it for library ID
	''' 225.
	''' </summary>
	Private Sub InitializeNSP35()
		Dim abKey(127) As Byte
		Dim oSecurityDescriptor As VTUtility100.CSecurityDescriptor
		Dim i As Integer
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeNSP35(abKey, oSecurityDescriptor)
		mbAuthorizedNSP35 = oSecurityDescriptor.Authorized()
	End Sub
	
	''' <summary>
	''' Same steps as InitializeNSP31, for AuthorizeNSP41; InitializeSystem calls it for library ID
	''' 230.
	''' </summary>
	Private Sub InitializeNSP41()
		Dim abKey(127) As Byte
		Dim oSecurityDescriptor As VTUtility100.CSecurityDescriptor
		Dim i As Integer
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeNSP41(abKey, oSecurityDescriptor)
		mbAuthorizedNSP41 = oSecurityDescriptor.Authorized()
	End Sub
	
	''' <summary>
	''' Re-evaluates one library's license after startup and tells listeners first. The work runs on
	''' the thread that owns the thread-sync form, so calls from other threads are forwarded there
	''' and block until it finishes. Initialize must have run, since InitializeSystem reads the
	''' library array's length.
	''' </summary>
	Public Sub SystemsAuthorization(ByVal oLibrary As DravoNo.CLibraryBase, ByVal nLibraryID As Integer, ByVal sSysFile As String)
		' InvokeRequired is True when the caller is not on the thread that created the form.
		If VTUtility100.modUtilityMain.gfrmThreadSynch.InvokeRequired Then
			' Invoke is synchronous and re-enters this method on the form's thread with the same
			' arguments, where InvokeRequired is False, so the Else branch runs exactly once per
			' call.
			VTUtility100.modUtilityMain.gfrmThreadSynch.Invoke(New DelegateSystemsAuthorization(AddressOf SystemsAuthorization), New Object() {oLibrary, nLibraryID, sSysFile})
		Else
			Dim sName As String
			
			' A Nothing library still has its ID evaluated; only the reported name falls back to
			' "Unknown".
			If oLibrary Is Nothing Then
				sName = "Unknown"
			Else
				sName = oLibrary.Name
			End If
			
			' Raised before InitializeSystem; for a new ID past the array's end, a handler calling
			' AuthorizedSystem with that ID would get IndexOutOfRangeException.
			RaiseEvent UpdateSystemsAuthorization(nLibraryID, sSysFile, sName)
			
			' Grows the array if needed and, for IDs 215, 220, 225 and 230, also re-raises the
			' matching NSP event.
			InitializeSystem(nLibraryID)
		End If
	End Sub
	
	''' <summary>
	''' Runs the license check for one library ID and stores the result at that index, then chains
	''' to the NSP check tied to four particular IDs. Called by Initialize for the built-in ID list
	''' and by SystemsAuthorization for later changes.
	''' </summary>
	Private Sub InitializeSystem(ByVal nLibraryID As Integer)
		Dim abKey(127) As Byte
		Dim oSecurityDescriptor As VTUtility100.CSecurityDescriptor
		Dim i As Integer
		
		' ReDim Preserve takes an upper bound, so growing to nLibraryID makes that index valid and
		' keeps existing entries, with new ones starting False. Example: length 201 and ID 205
		' give length 206, with 201 to 204 False. A negative ID skips this and fails with
		' IndexOutOfRangeException on the store below.
		If nLibraryID >= mabSystemAuthorized.Length Then
			ReDim Preserve mabSystemAuthorized(nLibraryID)
		End If
		
		For i = 0 To abKey.Length - 1
			abKey(i) = RandomKeyByte()
		Next 
		oSecurityDescriptor = New VTUtility100.CSecurityDescriptor(abKey)
		RaiseEvent AuthorizeSystem(abKey, nLibraryID, oSecurityDescriptor)
		' Overwrites any earlier result for this ID, so repeated calls keep only the latest event
		' outcome.
		mabSystemAuthorized(nLibraryID) = oSecurityDescriptor.Authorized()
		
		' Each of these four IDs also triggers one NSP check; the NSP flags it sets are separate
		' from the array entry stored above.
		If nLibraryID = 215 Then
			Call InitializeNSP31()
		End If
		If nLibraryID = 220 Then
			Call InitializeNSP33()
		End If
		If nLibraryID = 225 Then
			Call InitializeNSP35()
		End If
		If nLibraryID = 230 Then
			Call InitializeNSP41()
		End If
	End Sub
	
	''' <summary>
	''' The settings file that CustomerNumber, UserName and Company are read from; the program sets it
	''' when it creates the broker.
	''' </summary>
	Public Property Path() As String
		Get
			Path = msPath
		End Get
		Set(ByVal Value As String)
			msPath = Value
		End Set
	End Property
	
	''' <summary>
	''' Reads the customer number fresh from the settings file on every access.
	''' </summary>
	Public ReadOnly Property CustomerNumber() As Integer
		Get
			Dim sTemp As String
			
			' Section KEYS_LNG, key "1", with "0" as the default when the entry is missing.
			sTemp = VTUtility100.CIni.LoadStringFromIni(msPath, "KEYS_LNG", "1", "0")
			' Non-numeric text such as "abc" gives 0. Numeric text goes through CInt, which rounds
			' half to even ("12.5" gives 12) and throws OverflowException for values outside the
			' Integer range.
			If IsNumeric(sTemp) Then
				CustomerNumber = CInt(sTemp)
			Else
				CustomerNumber = 0
			End If
		End Get
	End Property
	
	''' <summary>
	''' Section KEYS_STR, key "2", giving an empty string when absent; re-read on each access.
	''' </summary>
	Public ReadOnly Property UserName() As String
		Get
			UserName = VTUtility100.CIni.LoadStringFromIni(msPath, "KEYS_STR", "2", "")
		End Get
	End Property
	
	''' <summary>
	''' Section KEYS_STR, key "1", giving an empty string when absent; re-read on each access.
	''' </summary>
	Public ReadOnly Property Company() As String
		Get
			Company = VTUtility100.CIni.LoadStringFromIni(msPath, "KEYS_STR", "1", "")
		End Get
	End Property
	
	''' <summary>
	''' Flowchart editing depends only on mbAuthorizedStrategyBuilder.
	''' </summary>
	Public Function AuthorizedEditFlowchart() As Boolean
		AuthorizedEditFlowchart = mbAuthorizedStrategyBuilder
	End Function
	
	''' <summary>
	''' True when the strategy-builder flag or any of the six ARM3 and ARM4 flags is set; the ARM2
	''' flags do not count. VB's Or on Booleans evaluates every operand, which is harmless here
	''' because all are fields.
	''' </summary>
	Public Function AuthorizedRunAdvancedStrategies() As Boolean
		AuthorizedRunAdvancedStrategies = mbAuthorizedStrategyBuilder Or mbAuthorizedARM3Stocks Or mbAuthorizedARM3Futures Or mbAuthorizedARM3Funds Or mbAuthorizedARM4Stocks Or mbAuthorizedARM4Futures Or mbAuthorizedARM4Funds
	End Function
	
	''' <summary>
	''' The simple getters from here on return the flag Initialize stored and never run a check
	''' themselves; before Initialize they all return False.
	''' </summary>
	Public Function AuthorizedPatterns() As Boolean
		AuthorizedPatterns = mbAuthorizedPatterns
	End Function
	
	Public Function AuthorizedCPRM3() As Boolean
		AuthorizedCPRM3 = mbAuthorizedCPRM3
	End Function
	
	Public Function AuthorizedCPRM4() As Boolean
		AuthorizedCPRM4 = mbAuthorizedCPRM4
	End Function
	
	Public Function AuthorizedCPRM5() As Boolean
		AuthorizedCPRM5 = mbAuthorizedCPRM5
	End Function
	
	Public Function AuthorizedAdvancedCycleTrader() As Boolean
		AuthorizedAdvancedCycleTrader = mbAuthorizedAdvancedCycleTrader
	End Function
	
	Public Function AuthorizedARM2Stocks() As Boolean
		AuthorizedARM2Stocks = mbAuthorizedARM2Stocks
	End Function
	
	Public Function AuthorizedARM2Futures() As Boolean
		AuthorizedARM2Futures = mbAuthorizedARM2Futures
	End Function
	
	Public Function AuthorizedARM2Funds() As Boolean
		AuthorizedARM2Funds = mbAuthorizedARM2Funds
	End Function
	
	Public Function AuthorizedARM3Stocks() As Boolean
		AuthorizedARM3Stocks = mbAuthorizedARM3Stocks
	End Function
	
	Public Function AuthorizedARM3Futures() As Boolean
		AuthorizedARM3Futures = mbAuthorizedARM3Futures
	End Function
	
	Public Function AuthorizedARM3Funds() As Boolean
		AuthorizedARM3Funds = mbAuthorizedARM3Funds
	End Function
	
	Public Function AuthorizedARM4Stocks() As Boolean
		AuthorizedARM4Stocks = mbAuthorizedARM4Stocks
	End Function
	
	Public Function AuthorizedARM4Futures() As Boolean
		AuthorizedARM4Futures = mbAuthorizedARM4Futures
	End Function
	
	Public Function AuthorizedARM4Funds() As Boolean
		AuthorizedARM4Funds = mbAuthorizedARM4Funds
	End Function
	
	''' <summary>
	''' Maps a symbol type onto one of the three ARM2 flags: funds use the funds flag; futures,
	''' options and events use the futures flag; the other listed types use the stocks flag.
	''' Unlisted types return False.
	''' </summary>
	Public Function AuthorizedARM2(ByVal nSymbolType As DravoNo.enuSymbolType) As Boolean
		Select Case nSymbolType
			Case DTW_SYMBOL_STOCK
				AuthorizedARM2 = AuthorizedARM2Stocks
			Case DTW_SYMBOL_INDEX
				AuthorizedARM2 = AuthorizedARM2Stocks
			Case DTW_SYMBOL_ECONOMIC
				AuthorizedARM2 = AuthorizedARM2Stocks
			Case DTW_SYMBOL_FUND
				AuthorizedARM2 = AuthorizedARM2Funds
			Case DTW_SYMBOL_FUTURE
				AuthorizedARM2 = AuthorizedARM2Futures
			Case DTW_SYMBOL_OPTION
				AuthorizedARM2 = AuthorizedARM2Futures
			Case DTW_SYMBOL_EVENT
				AuthorizedARM2 = AuthorizedARM2Futures
			Case DTW_SYMBOL_BOND
				AuthorizedARM2 = AuthorizedARM2Stocks
			Case DTW_SYMBOL_CURRENCY
				AuthorizedARM2 = AuthorizedARM2Stocks
			Case DTW_SYMBOL_FUNDINDEX
				AuthorizedARM2 = AuthorizedARM2Stocks
			Case DTW_SYMBOL_MUTUALFUND
				AuthorizedARM2 = AuthorizedARM2Stocks
			' This case has no statement and VB's Select Case never falls through, so a spread
			' returns the function's default False, not the sector result.
			Case DTW_SYMBOL_SPREAD
			Case DTW_SYMBOL_SECTOR
				AuthorizedARM2 = AuthorizedARM2Stocks
			Case DTW_SYMBOL_COMMODITY
				AuthorizedARM2 = AuthorizedARM2Stocks
			Case DTW_SYMBOL_CERTIFICATEOFDEPOSIT
				AuthorizedARM2 = AuthorizedARM2Stocks
			Case Else
				AuthorizedARM2 = False
		End Select
	End Function
	
	''' <summary>
	''' Same mapping as AuthorizedARM2, applied to the ARM3 flags, including False for spreads and
	''' unlisted types.
	''' </summary>
	Public Function AuthorizedARM3(ByVal nSymbolType As DravoNo.enuSymbolType) As Boolean
		Select Case nSymbolType
			Case DTW_SYMBOL_STOCK
				AuthorizedARM3 = AuthorizedARM3Stocks
			Case DTW_SYMBOL_INDEX
				AuthorizedARM3 = AuthorizedARM3Stocks
			Case DTW_SYMBOL_ECONOMIC
				AuthorizedARM3 = AuthorizedARM3Stocks
			Case DTW_SYMBOL_FUND
				AuthorizedARM3 = AuthorizedARM3Funds
			Case DTW_SYMBOL_FUTURE
				AuthorizedARM3 = AuthorizedARM3Futures
			Case DTW_SYMBOL_OPTION
				AuthorizedARM3 = AuthorizedARM3Futures
			Case DTW_SYMBOL_EVENT
				AuthorizedARM3 = AuthorizedARM3Futures
			Case DTW_SYMBOL_BOND
				AuthorizedARM3 = AuthorizedARM3Stocks
			Case DTW_SYMBOL_CURRENCY
				AuthorizedARM3 = AuthorizedARM3Stocks
			Case DTW_SYMBOL_FUNDINDEX
				AuthorizedARM3 = AuthorizedARM3Stocks
			Case DTW_SYMBOL_MUTUALFUND
				AuthorizedARM3 = AuthorizedARM3Stocks
			Case DTW_SYMBOL_SPREAD
			Case DTW_SYMBOL_SECTOR
				AuthorizedARM3 = AuthorizedARM3Stocks
			Case DTW_SYMBOL_COMMODITY
				AuthorizedARM3 = AuthorizedARM3Stocks
			Case DTW_SYMBOL_CERTIFICATEOFDEPOSIT
				AuthorizedARM3 = AuthorizedARM3Stocks
			Case Else
				AuthorizedARM3 = False
		End Select
	End Function
	
	''' <summary>
	''' Same mapping as AuthorizedARM2, applied to the ARM4 flags, including False for spreads and
	''' unlisted types.
	''' </summary>
	Public Function AuthorizedARM4(ByVal nSymbolType As DravoNo.enuSymbolType) As Boolean
		Select Case nSymbolType
			Case DTW_SYMBOL_STOCK
				AuthorizedARM4 = AuthorizedARM4Stocks
			Case DTW_SYMBOL_INDEX
				AuthorizedARM4 = AuthorizedARM4Stocks
			Case DTW_SYMBOL_ECONOMIC
				AuthorizedARM4 = AuthorizedARM4Stocks
			Case DTW_SYMBOL_FUND
				AuthorizedARM4 = AuthorizedARM4Funds
			Case DTW_SYMBOL_FUTURE
				AuthorizedARM4 = AuthorizedARM4Futures
			Case DTW_SYMBOL_OPTION
				AuthorizedARM4 = AuthorizedARM4Futures
			Case DTW_SYMBOL_EVENT
				AuthorizedARM4 = AuthorizedARM4Futures
			Case DTW_SYMBOL_BOND
				AuthorizedARM4 = AuthorizedARM4Stocks
			Case DTW_SYMBOL_CURRENCY
				AuthorizedARM4 = AuthorizedARM4Stocks
			Case DTW_SYMBOL_FUNDINDEX
				AuthorizedARM4 = AuthorizedARM4Stocks
			Case DTW_SYMBOL_MUTUALFUND
				AuthorizedARM4 = AuthorizedARM4Stocks
			Case DTW_SYMBOL_SPREAD
			Case DTW_SYMBOL_SECTOR
				AuthorizedARM4 = AuthorizedARM4Stocks
			Case DTW_SYMBOL_COMMODITY
				AuthorizedARM4 = AuthorizedARM4Stocks
			Case DTW_SYMBOL_CERTIFICATEOFDEPOSIT
				AuthorizedARM4 = AuthorizedARM4Stocks
			Case Else
				AuthorizedARM4 = False
		End Select
	End Function
	
	''' <summary>
	''' Checks a profile request in two stages: the profile type against the futures flag, then the
	''' mode against the real-time flag. Modes other than the three listed pass the second stage.
	''' </summary>
	Public Function AuthorizedProfile(ByVal nProfileType As DravoNo.enuProfileType, ByVal nProfileMode As DravoNo.enuProfileMode) As Boolean
		' Futures data for Profiles is not authorized for all customers
		If (nProfileType = DP_PRO_FUTURES) AndAlso (Not AuthorizedFutures) Then
			AuthorizedProfile = False
			Exit Function
		End If
		
		' Example: a futures profile with DP_PROFILE_LOADREALTIME, futures flag True and RT flag
		' False passes the first check and returns False below; the same request with
		' DP_PROFILE_LOADHISTORY returns True.
		Select Case nProfileMode
			Case DP_PROFILE_LOADHISTORY
				' You are Authorized for ALL historical Profile modes
			Case DP_PROFILE_LOADREALTIME
				If Not AuthorizedRT Then
					AuthorizedProfile = False
					Exit Function
				End If
			' Saving real-time profiles needs the same RT flag as loading them.
			Case DP_PROFILE_SAVEREALTIME
				If Not AuthorizedRT Then
					AuthorizedProfile = False
					Exit Function
				End If
		End Select
		
		' If we get this far, the user is Authorized
		AuthorizedProfile = True
	End Function
	
	''' <summary>
	''' Besides being a direct query, this flag gates futures-type profiles in AuthorizedProfile.
	''' </summary>
	Public Function AuthorizedFutures() As Boolean
		AuthorizedFutures = mbAuthorizedFutures
	End Function
	
	''' <summary>
	''' Also gates the two real-time profile modes in AuthorizedProfile.
	''' </summary>
	Public Function AuthorizedRT() As Boolean
		AuthorizedRT = mbAuthorizedRT
	End Function
	
	Public Function AuthorizedPRO() As Boolean
		AuthorizedPRO = mbAuthorizedPRO
	End Function
	
	Public Function AuthorizedGXTrader() As Boolean
		AuthorizedGXTrader = mbAuthorizedGXTrader
	End Function
	
	Public Function AuthorizedTradeKing() As Boolean
		AuthorizedTradeKing = mbAuthorizedTradeKing
	End Function
	
	Public Function AuthorizedGroupTrader() As Boolean
		AuthorizedGroupTrader = mbAuthorizedGroupTrader
	End Function
	
	Public Function AuthorizedGroupTrader3() As Boolean
		AuthorizedGroupTrader3 = mbAuthorizedGroupTrader3
	End Function
	
	Public Function AuthorizedBrokerage() As Boolean
		AuthorizedBrokerage = mbAuthorizedBrokerage
	End Function
	
	Public Function AuthorizedFuturesTradeCalculator() As Boolean
		AuthorizedFuturesTradeCalculator = mbAuthorizedFuturesTradeCalculator
	End Function
	
	Public Function AuthorizedTradeScope() As Boolean
		AuthorizedTradeScope = mbAuthorizedTradeScope
	End Function
	
	Public Function AuthorizedTradeScope2() As Boolean
		AuthorizedTradeScope2 = mbAuthorizedTradeScope2
	End Function
	
	Public Function AuthorizedTradeOnAdvancedChartTypes() As Boolean
		AuthorizedTradeOnAdvancedChartTypes = mbAuthorizedTradeOnAdvancedChartTypes
	End Function
	
	Public Function AuthorizedTradeProcessorClient() As Boolean
		AuthorizedTradeProcessorClient = mbAuthorizedTradeProcessorClient
	End Function
	
	Public Function AuthorizedTradeProcessorServer() As Boolean
		AuthorizedTradeProcessorServer = mbAuthorizedTradeProcessorServer
	End Function
	
	Public Function AuthorizedEliteTrader() As Boolean
		AuthorizedEliteTrader = mbAuthorizedEliteTrader
	End Function
	
	Public Function AuthorizedFOLIOfn() As Boolean
		AuthorizedFOLIOfn = mbAuthorizedFOLIOfn
	End Function
	
	Public Function AuthorizedFulcrum() As Boolean
		AuthorizedFulcrum = mbAuthorizedFulcrum
	End Function
	
	Public Function AuthorizedFulcrumBlock() As Boolean
		AuthorizedFulcrumBlock = mbAuthorizedFulcrumBlock
	End Function
	
	''' <summary>
	''' The four NSP flags can change after Initialize, because SystemsAuthorization for library ID
	''' 215, 220, 225 or 230 re-raises the matching NSP event.
	''' </summary>
	Public Function AuthorizedNSP31() As Boolean
		AuthorizedNSP31 = mbAuthorizedNSP31
	End Function
	
	Public Function AuthorizedNSP33() As Boolean
		AuthorizedNSP33 = mbAuthorizedNSP33
	End Function
	
	Public Function AuthorizedNSP35() As Boolean
		AuthorizedNSP35 = mbAuthorizedNSP35
	End Function
	
	Public Function AuthorizedNSP41() As Boolean
		AuthorizedNSP41 = mbAuthorizedNSP41
	End Function
	
	Public Function AuthorizedHotStrategyFinder() As Boolean
		AuthorizedHotStrategyFinder = mbAuthorizedHotStrategyFinder
	End Function
	
	Public Function AuthorizedSeasonality() As Boolean
		AuthorizedSeasonality = mbAuthorizedSeasonality
	End Function
	
	Public Function AuthorizedSeasonality2() As Boolean
		AuthorizedSeasonality2 = mbAuthorizedSeasonality2
	End Function
	
	Public Function AuthorizedRTM7() As Boolean
		AuthorizedRTM7 = mbAuthorizedRTM7
	End Function
	
	Public Function AuthorizedRTX3() As Boolean
		AuthorizedRTX3 = mbAuthorizedRTX3
	End Function
	
	Public Function AuthorizedStrategyWizard3() As Boolean
		AuthorizedStrategyWizard3 = mbAuthorizedStrategyWizard3
	End Function
	
	Public Function AuthorizedMoneyZone() As Boolean
		AuthorizedMoneyZone = mbAuthorizedMoneyZone
	End Function
	
	Public Function AuthorizedMoneyZone2() As Boolean
		AuthorizedMoneyZone2 = mbAuthorizedMoneyZone2
	End Function
	
	Public Function AuthorizedOptionsModule() As Boolean
		AuthorizedOptionsModule = mbAuthorizedOptionsModule
	End Function
	
	Public Function AuthorizedOptionsModule2() As Boolean
		AuthorizedOptionsModule2 = mbAuthorizedOptionsModule2
	End Function
	
	Public Function AuthorizedOptionsModule3() As Boolean
		AuthorizedOptionsModule3 = mbAuthorizedOptionsModule3
	End Function
	
	Public Function AuthorizedNirvanaInternal() As Boolean
		AuthorizedNirvanaInternal = mbAuthorizedNirvanaInternal
	End Function
	
	Public Function AuthorizedDynamicTarget() As Boolean
		AuthorizedDynamicTarget = mbAuthorizedDynamicTarget
	End Function
	
	Public Function AuthorizedPairTrader() As Boolean
		AuthorizedPairTrader = mbAuthorizedPairTrader
	End Function
	
	Public Function AuthorizedProfitView() As Boolean
		AuthorizedProfitView = mbAuthorizedProfitView
	End Function
	
	Public Function AuthorizedRecurring() As Boolean
		AuthorizedRecurring = mbAuthorizedRecurring
	End Function
	
	''' <summary>
	''' Returns the flag set by AuthorizeXPress; using Return instead of assigning to the function
	''' name gives the same result.
	''' </summary>
	Public Function OTXpress() As Boolean
		Return mbOTXpress
	End Function
	
	Public Function AuthorizedVT105EOD() As Boolean
		Return mbAuthorizedVT105EOD
	End Function
	
	Public Function AuthorizedVT105RT() As Boolean
		AuthorizedVT105RT = mbAuthorizedVT105RT
	End Function
	
	Public Function AuthorizedVT105PRO() As Boolean
		AuthorizedVT105PRO = mbAuthorizedVT105PRO
	End Function
	
	''' <summary>
	''' Answers for one library ID. Four kinds of ID are answered from feature flags instead of the
	''' array or together with it, and every other ID indexes the array directly.
	''' </summary>
	Public Function AuthorizedSystem(ByVal nLibraryID As Integer) As Boolean
		' For the ARM2 library the array entry is never read, so this path works even before
		' Initialize; any one of the three ARM2 flags is enough.
		If nLibraryID = DTW_LIBRARY_ARM2 Then
			AuthorizedSystem = AuthorizedARM2Stocks Or AuthorizedARM2Futures Or AuthorizedARM2Funds
		Else
			If nLibraryID = DTW_LIBRARY_ARM3 Then
				' The ARM3 library is authorized by its own array entry or by any ARM3 or ARM4
				' flag, so this path needs the array to exist and the ID to be in range.
				AuthorizedSystem = mabSystemAuthorized(nLibraryID) Or AuthorizedARM3Stocks Or AuthorizedARM3Futures Or AuthorizedARM3Funds Or AuthorizedARM4Stocks Or AuthorizedARM4Futures Or AuthorizedARM4Funds
			Else
				' Each NSP library is answered only from its NSP flag, which InitializeNSP31 to
				' InitializeNSP41 set.
				If nLibraryID = DTW_LIBRARY_NSP31 Then
					AuthorizedSystem = AuthorizedNSP31
				Else
					If nLibraryID = DTW_LIBRARY_NSP33 Then
						AuthorizedSystem = AuthorizedNSP33
					Else
						If nLibraryID = DTW_LIBRARY_NSP35 Then
							AuthorizedSystem = AuthorizedNSP35
						Else
							If nLibraryID = DTW_LIBRARY_NSP41 Then
								AuthorizedSystem = AuthorizedNSP41
							Else
								' Plain lookup: skipped IDs within range read False and index 0
								' reads True; negative IDs or IDs past the upper bound throw
								' IndexOutOfRangeException, and a call before Initialize throws
								' NullReferenceException because the array is Nothing.
								AuthorizedSystem = mabSystemAuthorized(nLibraryID)
							End If
						End If
					End If
				End If
			End If
		End If
	End Function
	
End Class
