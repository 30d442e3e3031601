' Tracks positions grouped as baskets or throttle trades, closes them on request, and routes
' broker order and position events. Two maps are keyed by CTradePlanUtils.CreateKey over broker,
' account, symbol, country, exchange and symbol type: mcolBasketTrades maps a key to a basket ID,
' and mcolThrottleTrades maps a key to a TypeThrottleTrade record. SetGroupings rebuilds both from
' each position's Grouping text, TradeBasket_OnSubmitOrders adds basket entries as orders go out,
' and OrderRemoved and PositionRemoved drop them. CloseBasket and CloseThrottleTrades collect
' matching symbols into parallel arrays for CloseBasketPositions, which asks the user to confirm
' and then closes positions, logging to a daily text file. Order and position events update trade
' plans first and then pass on to moOTUtility.
Option Strict On

Imports System.Runtime.CompilerServices
Imports System.IO

Imports DravoNo
Imports DravoNo.modGlobals
Imports VTUtility100.modUtilityMain
Imports DravoNo.modMain
Imports DravoNo.modLocalize
Imports DravoNo.modOTError
Imports DravoNo.enuTradePlanNames
Imports DravoNo.enuPointFigureTPSubTypes
Imports VTGraphs100.modGraphMain
Imports VTUtility100.modUtility
Imports VTUtility100.modAppUtils
Imports VTUtility100.CPeriod
Imports VTUtility100

Imports System.Collections.Generic

Partial Public Class CTradePlanManager
	Implements DravoNo.ITradePlanManager,
		   IOrderEventsNotify, IPositionEventsNotify,
		   IOTDataNotify, IOTDataNotifyTicks, INSAnalyzeNotify

#Region " Local Variables "

#End Region
#Region " Close Basket "
	''' <summary>
	''' Collects the symbols of one basket, or of every basket when bAllBaskets is set, that belong
	''' to the current broker and the given account. The basket name match ignores case. The symbols
	''' go into parallel arrays that are trimmed to the number found and then handed to
	''' CloseBasketPositions.
	''' </summary>
	Public Sub CloseBasket(ByVal bAllBaskets As Boolean, ByVal sBasket As String, ByVal sAccount As String) Implements ITradePlanManager.CloseBasket
		Dim sStack As String = String.Empty
		Dim sBroker As String = Nothing
		Dim sSymbol() As String = Nothing
		Dim sCountry() As String = Nothing
		Dim sExchange() As String = Nothing
		Dim nSymbolType() As enuSymbolType = Nothing
		Dim sName() As String = Nothing
		Dim sAccount2 As String = Nothing
		Dim oSymbol As INSSymbol = Nothing
		Dim nNumToTradeClose As Integer = Nothing
		Dim sKey As String = Nothing
		Try


			' Every array is sized to the full basket map as an upper bound. nNumToTradeClose is
			' both the count of matches and the next free slot. For example, with 5 entries and 2
			' matches, the arrays are cut to length 2 below.
			ReDim sSymbol(mcolBasketTrades.Count - 1)
			ReDim sCountry(mcolBasketTrades.Count - 1)
			ReDim sExchange(mcolBasketTrades.Count - 1)
			ReDim nSymbolType(mcolBasketTrades.Count - 1)
			ReDim sName(mcolBasketTrades.Count - 1)
			For Each sKey In mcolBasketTrades.Keys
				If bAllBaskets OrElse StrComp(sBasket, mcolBasketTrades(sKey), vbTextCompare) = 0 Then
					' ReverseKey splits the key back into its parts and writes the symbol fields
					' straight into the current free slot. If the broker or account then fails to
					' match, the slot is not counted, so the next match overwrites it.
					ReverseKey(sKey, sBroker, sAccount2, sSymbol(nNumToTradeClose), sCountry(nNumToTradeClose), sExchange(nNumToTradeClose), nSymbolType(nNumToTradeClose))
					If StrComp(sBroker, moClient.Broker, vbTextCompare) = 0 AndAlso StrComp(sAccount2, sAccount, vbTextCompare) = 0 Then
						' Each collected row gets a display name, or an empty string when the
						' symbol lookup finds nothing.
						moOTUtility.GetSymbolInfo(sSymbol(nNumToTradeClose), sCountry(nNumToTradeClose), oSymbol)
						If Not oSymbol Is Nothing Then
							sName(nNumToTradeClose) = oSymbol.Name
						Else
							sName(nNumToTradeClose) = ""
						End If
						nNumToTradeClose += 1
					End If
				End If
			Next

			' When nothing matched, the user is told and the method returns before any array is
			' trimmed or the dialog is built.
			If nNumToTradeClose = 0 Then
				MsgBox(TL("There are no open positions in this basket."), MsgBoxStyle.OkOnly, "Close Basket - " & sBasket)
				Exit Sub
			End If

			ReDim Preserve sSymbol(nNumToTradeClose - 1)
			ReDim Preserve sCountry(nNumToTradeClose - 1)
			ReDim Preserve sExchange(nNumToTradeClose - 1)
			ReDim Preserve nSymbolType(nNumToTradeClose - 1)
			ReDim Preserve sName(nNumToTradeClose - 1)

			' Passing True selects the basket log file and basket mode for the dialog.
			CloseBasketPositions(True, sBasket, sSymbol, sCountry, sExchange, nSymbolType, sName)
		Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
			modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sStack, False)
		End Try
	End Sub

	''' <summary>
	''' Works like CloseBasket, but reads symbol fields from each throttle record instead of parsing
	''' the key. It filters on broker and account first, then on throttle ID, which is ignored when
	''' bAllThrottleTrades is set. sTitle serves both as the dialog group name and in the message
	''' caption.
	''' </summary>
	Private Sub CloseThrottleTrades(ByVal bAllThrottleTrades As Boolean, ByVal sThrottleID As String, ByVal sAccount As String) Implements ITradePlanManager.CloseThrottleTrades
		'temp use basket routine
		Dim sSymbol() As String = New String(mcolThrottleTrades.Count - 1) {}
		Dim sCountry() As String = New String(mcolThrottleTrades.Count - 1) {}
		Dim sExchange() As String = New String(mcolThrottleTrades.Count - 1) {}
		Dim nSymbolType() As enuSymbolType = New enuSymbolType(mcolThrottleTrades.Count - 1) {}
		Dim sName() As String = New String(mcolThrottleTrades.Count - 1) {}
		Dim nNumToTradeClose As Integer
		Dim oSymbol As INSSymbol = Nothing
		Dim sTitle As String

		If bAllThrottleTrades Then
			sTitle = "All Throttle Trade Positions"
		Else
			sTitle = "'" & sThrottleID & "' Positions"
		End If

		For Each Throttle As TypeThrottleTrade In mcolThrottleTrades.Values
			If StrComp(Throttle.sBroker, moClient.Broker, vbTextCompare) = 0 AndAlso StrComp(Throttle.sAccount, sAccount, vbTextCompare) = 0 Then
				If bAllThrottleTrades OrElse StrComp(sThrottleID, Throttle.sThrottleID, vbTextCompare) = 0 Then
					sSymbol(nNumToTradeClose) = Throttle.oSymbol.sSymbol
					sCountry(nNumToTradeClose) = Throttle.oSymbol.sCountry
					sExchange(nNumToTradeClose) = Throttle.oSymbol.sExchange
					nSymbolType(nNumToTradeClose) = Throttle.oSymbol.nSymbolType
					moOTUtility.GetSymbolInfo(sSymbol(nNumToTradeClose), sCountry(nNumToTradeClose), oSymbol)
					If Not oSymbol Is Nothing Then
						sName(nNumToTradeClose) = oSymbol.Name
					Else
						sName(nNumToTradeClose) = ""
					End If
					nNumToTradeClose += 1
				End If
			End If
		Next

		If nNumToTradeClose = 0 Then
			MsgBox(TL("There are no open positions for this throttle trade."), MsgBoxStyle.OkOnly, "Close - " & sTitle)
			Exit Sub
		End If

		ReDim Preserve sSymbol(nNumToTradeClose - 1)
		ReDim Preserve sCountry(nNumToTradeClose - 1)
		ReDim Preserve sExchange(nNumToTradeClose - 1)
		ReDim Preserve nSymbolType(nNumToTradeClose - 1)
		ReDim Preserve sName(nNumToTradeClose - 1)

		' Passing False selects the throttle log file and throttle mode for the dialog.
		CloseBasketPositions(False, sTitle, sSymbol, sCountry, sExchange, nSymbolType, sName)
	End Sub

	''' <summary>
	''' The arrays are ByRef because GetTradesToClose replaces them with the user's selection, and
	''' the close loop walks that selection. If the dialog is not confirmed with OK, nothing is
	''' closed or logged. Each close goes through the default broker's default account, and every
	''' symbol's outcome is written to the log, with the broker's message on failure.
	''' </summary>
	Private Sub CloseBasketPositions(ByVal bBasket As Boolean, ByVal sGroup As String, ByRef asSymbol() As String, ByRef asCountry() As String, ByRef asExchange() As String, ByRef anSymbolType() As enuSymbolType, ByRef asName() As String)
		Dim oFrmBasket As New frmTradeBasket
		Dim sMsg As String = Nothing

		Dim sLogFileName As String = TIIf(bBasket, TRADE_BASKET_LOG, TRADE_THROTTLE_LOG)

		oFrmBasket.Init(bBasket, moDataManager, sGroup, asSymbol, asCountry, asExchange, anSymbolType, asName, True, moOTUtility)
		If oFrmBasket.ShowDialog = Windows.Forms.DialogResult.OK Then
			' From here on the arrays hold only the chosen trades, so the loop bound below uses
			' their new length.
			oFrmBasket.GetTradesToClose(asSymbol, asCountry, asExchange, anSymbolType)
			LogTradeThrottle("--- CloseBasketPositions", True, sLogFileName)
			For nSymbol As Integer = 0 To asSymbol.Length - 1
				If goBrokerManager.DefaultBroker.CloseEntirePosition(goBrokerManager.DefaultBroker.DefaultAccount.AccountName, asSymbol(nSymbol), asCountry(nSymbol), asExchange(nSymbol), anSymbolType(nSymbol), False, sMsg) Then
					LogTradeThrottle(String.Format("{0}, {1}: Closed Position", asSymbol(nSymbol), asExchange(nSymbol)), False, sLogFileName)
				Else
					LogTradeThrottle(String.Format("{0}, {1}: Closing Position FAILED: {2}", asSymbol(nSymbol), asExchange(nSymbol), sMsg), False, sLogFileName)
				End If
			Next
		End If
	End Sub
#End Region
#Region " ITradePlanManager.IsXXXTrade "
	''' <summary>
	''' A position counts as a basket or throttle trade when the lookup returns a non-empty ID.
	''' </summary>
	Private Function IsBasketTrade(ByVal sBroker As String, ByVal oPosition As IPosition) As Boolean Implements ITradePlanManager.IsBasketTrade
		Return GetBasketID(sBroker, oPosition).Length > 0
	End Function

	Private Function IsThrottleTrade(ByVal sBroker As String, ByVal oPosition As IPosition) As Boolean Implements ITradePlanManager.IsThrottleTrade
		Return GetThrottleID(sBroker, oPosition).Length > 0
	End Function

	''' <summary>
	''' Rebuilds the same composite key used by SetGroupings and the event handlers, and returns the
	''' mapped basket ID, or an empty string when the position is not in a basket. After a caught
	''' and logged exception it returns Nothing.
	''' </summary>
	Public Function GetBasketID(ByVal sBroker As String, ByVal oPosition As IPosition) As String
		Dim sStack As String = String.Empty
		Try
			Dim sKey As String
			With oPosition
				sKey = CTradePlanUtils.CreateKey(sBroker, .AccountName, .Symbol, .Country, .Exchange, .SymbolType)
			End With
			If mcolBasketTrades.ContainsKey(sKey) Then
				Return mcolBasketTrades(sKey)
			Else
				Return ""
			End If
		Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
			modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sStack, False)
		End Try
		Return Nothing
	End Function

	Public Function GetThrottleID(ByVal sBroker As String, ByVal oPosition As IPosition) As String
		Dim sStack As String = String.Empty
		Try
			Dim sKey As String
			With oPosition
				sKey = CTradePlanUtils.CreateKey(sBroker, .AccountName, .Symbol, .Country, .Exchange, .SymbolType)
			End With
			' The throttle map is checked for Nothing before lookup; the basket lookup above has
			' no such check.
			If Not mcolThrottleTrades Is Nothing AndAlso mcolThrottleTrades.ContainsKey(sKey) Then
				Dim Trade As TypeThrottleTrade = mcolThrottleTrades(sKey)
				Return Trade.sThrottleID
			Else
				Return ""
			End If
		Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
			modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sStack, False)
		End Try
		Return Nothing
	End Function
	''' <summary>
	''' Reads each position's Grouping text. "BASKET:" followed by an ID puts the key into the
	''' basket map; for example "BASKET:Tech" gives ID "Tech". "THROTTLE:" followed by an ID builds
	''' a throttle record from the position's symbol, periodicity, compression and closeable
	''' quantity.
	''' </summary>
	Public Sub SetGroupings(ByVal sBroker As String, ByVal colPositions As IPositionCollection)
		Dim sStack As String = String.Empty
		Try
			Dim sID As String
			Dim sKey As String
			For Each oPos As IPositionManager In colPositions.Positions
				If oPos.Grouping.StartsWith("BASKET:") Then
					sID = oPos.Grouping.Substring("BASKET:".Length)
					sKey = CTradePlanUtils.CreateKey(sBroker, oPos.AccountName, oPos.Symbol, oPos.Country, oPos.Exchange, oPos.SymbolType)
					mcolBasketTrades.Add(sKey, sID)
				ElseIf oPos.Grouping.StartsWith("THROTTLE:") Then
					sID = oPos.Grouping.Substring("THROTTLE:".Length)
					sKey = CTradePlanUtils.CreateKey(sBroker, oPos.AccountName, oPos.Symbol, oPos.Country, oPos.Exchange, oPos.SymbolType)
					Dim oPosition As IPosition = oPos.Position(oPos.Symbol, oPos.SymbolType)
					If Not oPosition Is Nothing Then
						Dim oSymbol As tSymbol
						With oPosition
							oSymbol.sSymbol = .Symbol
							oSymbol.sCountry = .Country
							oSymbol.sExchange = .Exchange
							oSymbol.nSymbolType = .SymbolType

							Dim nAction As IOrder.enuOrderAction
							' The sign of the closeable quantity picks the action: a positive
							' quantity is taken as long and gets BUY, and zero or negative gets
							' SELL.
							If .CloseableQuantity > 0 Then nAction = IOrder.enuOrderAction.BUY Else nAction = IOrder.enuOrderAction.SELL
							AddThrottleTrade(sBroker, .AccountName, oSymbol, Nothing, .Periodicity, .Compression, sID, CInt(.CloseableQuantity), 0, nAction, 0, 0, sKey, True, mcolThrottleTrades, 0, 0)
							' Subscribes this manager to ticks for the symbol, through its
							' IOTDataNotifyTicks implementation, so the throttle trade receives
							' live updates.
							moDataManager.NotifyTicks(.Symbol, .Country, .Exchange, .SymbolType, Me)

						End With
					End If
				End If
			Next
		Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
			modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sStack, False)
		End Try
	End Sub
#End Region


#Region " Trade Basket, Basket Close, and Single Symbol Close Logging "

	''' <summary>
	''' Appends one timestamped line to
	''' AppPath\Brokerage\Logs\&lt;MMddyy&gt;_&lt;sLogFileName&gt;.txt, which gives one file per log
	''' name per day. bEmptyLineFirst puts a blank line before the entry so that separate runs stand
	''' apart in the file.
	''' </summary>
	Private Sub LogTradeThrottle(ByVal sMsg As String, ByVal bEmptyLineFirst As Boolean, ByVal sLogFileName As String)
		Dim sFileSpec As String = AppPath() & "\Brokerage\Logs\" & Format(Now, "MMddyy") & "_" & sLogFileName & ".txt"
		File.AppendAllText(sFileSpec, TIIf(bEmptyLineFirst, ControlChars.NewLine, "") & Format(Now, "MMddyy HH:mm:ss") & ": " & sMsg & ControlChars.NewLine)
	End Sub

#End Region
#Region " Trade Basket "



	''' <summary>
	''' Submits one order per basket trade whose quantity is positive, at the current periodicity
	''' and compression. Each trade needs a data series with records and a last price above zero. An
	''' empty sTradePlan falls back to msDefaultTemplate, and a template name that resolves to
	''' nothing falls back to CreateThrottleTradePlanNone. Every outcome, including skipped trades,
	''' is logged to the basket log. fInvestmentValue and sInvestmentMethod appear only in the
	''' header line of the log.
	''' </summary>
	Private Sub TradeBasket_OnSubmitOrders(ByVal sID As String, ByVal colTrades As SortedList(Of String, TypeThrottleTrade), ByVal sTradePlan As String, ByVal sInvestmentMethod As String, ByVal fInvestmentValue As Single)
		If moOTUtility Is Nothing Then Exit Sub

		Dim sAccount As String = moOTUtility.ProfileName
		Dim nPeriodicity As enuPeriodicity
		Dim nCompression As Short
		Dim dtDTLastBar As DateTime
		Dim dblLastPrice As Double
		Dim nTimeNum As Integer
		Dim sMsg As String = Nothing
		moOTUtility.GetCurrentPC(nPeriodicity, nCompression)
		' Non-time-based periodicities need NTBTradingApproved, and this check returns before the
		' busy cursor is set.
		If IsNonTimeBased(nPeriodicity) Then
			If Not NTBTradingApproved() Then
				Exit Sub
			End If
		End If
		' Busy is paired with Done in the Finally block, so the cursor is restored even if a
		' submission throws.
		goMouse.Busy()
		Try
			If sTradePlan = "" Then sTradePlan = msDefaultTemplate
			LogTradeThrottle(String.Format("--- Trade Basket. InvestmentMethod {0}, Value: {1}%. Template: {2} P/C: {3}/{4}", _
			  sInvestmentMethod, fInvestmentValue, sTradePlan, nPeriodicity, nCompression), True, TRADE_BASKET_LOG)
			For Each Trade As TypeThrottleTrade In colTrades.Values
				If Trade.nQuantity > 0 Then
					Dim oDP As CNSDPBase = moDataManager.GetDP(Trade.oSymbol.sSymbol, Trade.oSymbol.sCountry, Trade.oSymbol.sExchange, Trade.oSymbol.nSymbolType, nPeriodicity, nCompression)
					If Not oDP Is Nothing AndAlso oDP.NumRec > 0 Then
						moDataManager.GetLastBarInfo(oDP, True, nTimeNum, dtDTLastBar, dblLastPrice)
						If dblLastPrice > 0 Then
							Dim oTPT As ITradePlanTemplate = TradePlanTemplate(sTradePlan)
							If oTPT Is Nothing Then
								oTPT = CreateThrottleTradePlanNone(oDP, Trade)
							End If
							Dim sKey As String = CreateKey(Trade)
							' A symbol already in the basket map is refused. The key is added
							' before submission, so order events raised during the submit already
							' see the symbol as a basket trade. On failure the key is removed
							' again, which lets the symbol be tried later.
							If Not mcolBasketTrades.ContainsKey(sKey) Then
								mcolBasketTrades.Add(sKey, sID)
								goProcess.ProcessMajor = TL("%1: Submitting order %2 %3 shares...", Trade.oSymbol.sSymbol, If(Trade.bLong, "BUY", "SELL"), Trade.nQuantity)
								' A long trade submits BUY, and any other trade submits SellShort.
								Dim bStatus As Boolean = CreateThrottleTradePlanAuto(oDP, nTimeNum, dblLastPrice, sAccount, oTPT, goBrokerManager.DefaultBroker.DefaultAccount.AccountName, CType(IIf(Trade.bLong, IOrder.enuOrderAction.BUY, IOrder.enuOrderAction.SellShort), IOrder.enuOrderAction), Trade.nQuantity, False, sMsg)
								If bStatus Then
									goProcess.ProcessMajor = TL("%1: Submit order %2 %3 shares completed.", Trade.oSymbol.sSymbol, If(Trade.bLong, "BUY", "SELL"), Trade.nQuantity)
									' DoEvents lets the progress text repaint between the orders
									' of a long basket.
									Application.DoEvents()
									LogTradeThrottle(String.Format("{0}, {1} Traded Basket Symbol; Group: {2}, Quantity: {3} Price: ${4}", Trade.oSymbol.sSymbol, Trade.oSymbol.sExchange, Trade.oSymbol.sGroup, Trade.nQuantity, dblLastPrice), False, TRADE_BASKET_LOG)
								Else
									goProcess.ProcessMajor = TL("%1: Submit order %2 %3 shares failed - %4.", Trade.oSymbol.sSymbol, If(Trade.bLong, "BUY", "SELL"), Trade.nQuantity, sMsg)
									Application.DoEvents()
									LogTradeThrottle(String.Format("{0}, {1} Trade Basket Symbol FAILED: {2}", Trade.oSymbol.sSymbol, Trade.oSymbol.sExchange, sMsg), False, TRADE_BASKET_LOG)
									mcolBasketTrades.Remove(CreateKey(Trade))
								End If
								goOTProcessCallback.PreventShadows(True)
								Application.DoEvents()

							Else
								LogTradeThrottle(String.Format("{0}, {1} Trade Basket Symbol FAILED: Symbol already being traded", Trade.oSymbol.sSymbol, Trade.oSymbol.sExchange, sMsg), False, TRADE_BASKET_LOG)
							End If
						Else
							LogTradeThrottle(String.Format("{0}, {1} Trade Basket Symbol FAILED: LastPrice Is 0", Trade.oSymbol.sSymbol, Trade.oSymbol.sExchange, sMsg), False, TRADE_BASKET_LOG)
						End If
					Else
						LogTradeThrottle(String.Format("{0}, {1} Trade Basket Symbol FAILED: No DP", Trade.oSymbol.sSymbol, Trade.oSymbol.sExchange), False, TRADE_BASKET_LOG)
					End If
				Else
					LogTradeThrottle(String.Format("{0}, {1} Trade Basket Symbol Ignored: Quantity not positive ({2}).", Trade.oSymbol.sSymbol, Trade.oSymbol.sExchange, Trade.nQuantity), False, TRADE_BASKET_LOG)
				End If

			Next
		Finally
			goMouse.Done()
		End Try
	End Sub

#End Region
#Region " IOrderEventsNotify "
	''' <summary>
	''' Order-event subscriber name, returned as a fixed string.
	''' </summary>
	Private ReadOnly Property OrderEventsNotifyName() As String Implements IOrderEventsNotify.Name
		Get
			Return "CTradePlanManager"
		End Get
	End Property

	''' <summary>
	''' Most order events update the owning trade plan from the order before forwarding to
	''' moOTUtility. OrderReplaceRejected and the history events only forward, and OrderExecuting
	''' and OrderSubmissionError take no action.
	''' </summary>
	Private Sub OrderAcknowledged(ByVal oOrder As IOrder) Implements IOrderEventsNotify.OrderAcknowledged
		UpdateTradePlanFromOrder(oOrder)
		moOTUtility.OrderAcknowledged(oOrder)
	End Sub

	Private Sub OrderExecuting(ByVal oOrder As DravoNo.IOrder) Implements DravoNo.IOrderEventsNotify.OrderExecuting
	End Sub

	Private Sub OrderExecuted(ByVal oOrder As IOrder) Implements IOrderEventsNotify.OrderExecuted
		UpdateTradePlanFromOrder(oOrder)
		moOTUtility.OrderExecuted(oOrder)
	End Sub
	Private Sub OrderReplacePlaced(ByVal oOrder As DravoNo.IOrder) Implements DravoNo.IOrderEventsNotify.OrderReplacePlaced
		UpdateTradePlanFromOrder(oOrder)
		moOTUtility.OrderReplacePlaced(oOrder)
	End Sub

	Private Sub OrderReplaceRejected(ByVal oOrder As DravoNo.IOrder) Implements DravoNo.IOrderEventsNotify.OrderReplaceRejected
		moOTUtility.OrderReplaceRejected(oOrder)
	End Sub

	''' <summary>
	''' The basket mapping is dropped only when no open position remains for that account and
	''' symbol. Removing one order on a position that is still held therefore keeps the symbol in
	''' its basket.
	''' </summary>
	Private Sub OrderRemoved(ByVal oOrder As IOrder) Implements IOrderEventsNotify.OrderRemoved
		UpdateTradePlanFromOrder(oOrder)
		With oOrder
			If Not moClient.OpenPositionCollection.ContainsPosition(.AccountName, .Symbol, .Country, .Exchange, .SymbolType) Then
				Dim sKey As String = CTradePlanUtils.CreateKey(moClient.Broker, .AccountName, .Symbol, .Country, .Exchange, .SymbolType)
				If mcolBasketTrades.ContainsKey(sKey) Then mcolBasketTrades.Remove(sKey)
			End If
		End With
		moOTUtility.OrderRemoved(oOrder)
	End Sub

	Private Sub OrderSubmitted(ByVal oOrder As IOrder) Implements IOrderEventsNotify.OrderSubmitted
		UpdateTradePlanFromOrder(oOrder)
		moOTUtility.OrderSubmitted(oOrder)
	End Sub

	Private Sub OrderSubmissionError(ByVal oOrder As DravoNo.IOrder, ByVal sError As String) Implements DravoNo.IOrderEventsNotify.OrderSubmissionError
	End Sub

	Private Sub OrderHistoryAdded(ByVal oOrder As IOrder) Implements IOrderEventsNotify.OrderHistoryAdded
		moOTUtility.OrderHistoryAdded(oOrder)
	End Sub

	Private Sub OrderHistoryRemoved(ByVal oOrder As IOrder) Implements IOrderEventsNotify.OrderHistoryRemoved
		moOTUtility.OrderHistoryRemoved(oOrder)
	End Sub

#End Region
#Region " IPositionEventsNotify "
	''' <summary>
	''' The trade plan is always updated, but the event reaches moOTUtility only for paper-based
	''' clients; PositionRemoved does the same.
	''' </summary>
	Private Sub PositionAdded(ByVal oPosition As DravoNo.IPosition) Implements DravoNo.IPositionEventsNotify.PositionAdded
		UpdateTradePlanFromPosition(oPosition, False)
		If moClient.PaperBased Then
			moOTUtility.PositionAdded(oPosition)
		End If
	End Sub

	''' <summary>
	''' Closing the position ends basket membership whatever the order state. The key uses
	''' moClient.Broker, which matches the keys built in the order handlers.
	''' </summary>
	Private Sub PositionRemoved(ByVal oPosition As DravoNo.IPosition) Implements DravoNo.IPositionEventsNotify.PositionRemoved
		UpdateTradePlanFromPosition(oPosition, True)
		With oPosition
			mcolBasketTrades.Remove(CTradePlanUtils.CreateKey(moClient.Broker, .AccountName, .Symbol, .Country, .Exchange, .SymbolType))
		End With
		If moClient.PaperBased Then
			moOTUtility.PositionRemoved(oPosition)
		End If
	End Sub
	''' <summary>
	''' Updates are forwarded only while the position still has a non-zero closeable quantity.
	''' </summary>
	Private Sub PositionUpdated(ByVal oPosition As DravoNo.IPosition) Implements DravoNo.IPositionEventsNotify.PositionUpdated
		UpdateTradePlanFromPosition(oPosition, False)
		If oPosition.CloseableQuantity <> 0 Then moOTUtility.PositionUpdated(oPosition)
	End Sub

	''' <summary>
	''' P/L updates refresh the trade plan only and are not forwarded.
	''' </summary>
	Private Sub PositionUpdatedPL(ByVal oPosition As DravoNo.IPosition) Implements DravoNo.IPositionEventsNotify.PositionUpdatedPL
		UpdateTradePlanFromPosition(oPosition, False)
	End Sub

	Private Sub PositionHistoryAdded(ByVal oPosition As DravoNo.IPosition) Implements DravoNo.IPositionEventsNotify.PositionHistoryAdded
		moOTUtility.PositionHistoryAdded(oPosition)
	End Sub

	Private Sub PositionHistoryRemoved(ByVal oPosition As DravoNo.IPosition) Implements DravoNo.IPositionEventsNotify.PositionHistoryRemoved
		moOTUtility.PositionHistoryRemoved(oPosition)
	End Sub

	Private Sub PositionHistoryUpdated(ByVal oPosition As DravoNo.IPosition) Implements DravoNo.IPositionEventsNotify.PositionHistoryUpdated
		moOTUtility.PositionHistoryUpdated(oPosition)
	End Sub

	Private ReadOnly Property Name1() As String Implements IPositionEventsNotify.Name
		Get
			Return "CTradePlanManager"
		End Get
	End Property

#End Region
#Region " IOTDataNotify "
	''' <summary>
	''' Identifier reported to the data notifier; the chart flag below is always False for this
	''' manager.
	''' </summary>
	Public ReadOnly Property Name() As String Implements IOTDataNotify.Name
		Get
			Const sPROC As String = "Name"
			Dim sStack As String = String.Empty
			Try
				Return "TradePlanEngine.CTradePlanManager"
			Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
				modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sStack, False)
			End Try
			Return Nothing
		End Get
	End Property

	Private ReadOnly Property IsChart() As Boolean Implements IOTDataNotify.IsChart
		Get
			Return False
		End Get
	End Property

	Public Sub NotifyBars(ByVal oRTData As IOTRTData, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nNumBars As Integer) Implements IOTDataNotify.NotifyBars
		Const sPROC As String = "NotifyBars"
		Dim sStack As String = String.Empty
		Try
		Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStack)
			modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sStack, False)
		End Try
	End Sub

#End Region

End Class
