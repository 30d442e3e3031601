' Shared helpers for the trade plan engine: converting leg IDs to and from letters, choosing the
' current bar for the running mode, building position snapshots for the current step's expected
' legs, evaluating stop levels, setting order actions, refreshing option chains, and building keys
' and template file locations. GetLastRec is the common anchor: GetStepStartRec and
' GetPositionInfo fall back to it when a date lookup fails. The mode in the shared globals decides
' whether that anchor is the newest bar or the bar for a lab or game market date. GetPositionInfo
' walks the expected legs and hands each leg with a nonzero percent to CreatePositionInfo, which
' fills in stock, future or option details. The options update helpers wrap the options data
' manager with a progress message and a busy cursor.
Imports VTUtility100.CPeriod
Friend Class CTradePlanUtils
    ''' <summary>
    ''' Leg IDs are zero-based positions in this string, so at most 26 legs have letters.
    ''' </summary>
    Private Const ALPHABET_LEGS As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"

    ''' <summary>
    ''' Indexes the character directly, so 0 gives "A" and 2 gives "C". An ID below 0 or above 25
    ''' falls outside the array and throws.
    ''' </summary>
    Friend Shared Function LegIDToAlpha(ByVal nLegID As Integer) As String
        Return ALPHABET_LEGS.ToCharArray()(nLegID)
    End Function

    ''' <summary>
    ''' Case-insensitive reverse of LegIDToAlpha: "c" is uppercased to "C" and found at index 2.
    ''' Anything that is not a single letter of the alphabet matches nothing and gives -1.
    ''' </summary>
    Friend Shared Function LegIDFromAlpha(ByVal sLeg As String) As Integer
        For i As Integer = 0 To ALPHABET_LEGS.ToCharArray().Length - 1
            If ALPHABET_LEGS.ToCharArray()(i) = sLeg.ToUpper Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' An unstarted step whose start date is on or before 1 Jan 1900 counts as having no start yet
    ''' and is anchored at the current bar. Otherwise its start date is looked up, and the current
    ''' bar is used when no record matches.
    ''' </summary>
    Public Shared Function GetStepStartRec(ByVal oStep As DravoNo.ITradeStep, ByVal oDP As DravoNo.CNSDPBase) As Integer

        If Not oStep.Started AndAlso oStep.StartDate <= #1/1/1900# Then
            Return GetLastRec(oDP)
        Else
            Dim n As Integer = EvveRen.COrderUtils.FindRecordByDate(oDP, oStep.StartDate)
            If n < 0 Then
                n = GetLastRec(oDP)
            End If

            Return n
        End If
    End Function
    ''' <summary>
    ''' Returns -1 when the data is missing or empty, or when the mode is none of the listed cases.
    ''' Live, offline and paper modes use the newest record. Paper trading and test account modes
    ''' use the record for the lab market date, and replay game uses the record for the game market
    ''' date. In those three modes the result can be earlier than the newest bar, and it can be
    ''' negative if the date is not found.
    ''' </summary>
    Public Shared Function GetLastRec(ByVal oDP As DravoNo.CNSDPBase) As Integer
        Dim nLastRec As Integer = -1

        If oDP IsNot Nothing AndAlso oDP.NumRec > 0 Then
            Select Case VTUtility100.modUtilityMain.goGlobals.Mode
                Case DravoNo.enuMode.LiveTrading
                    nLastRec = oDP.NumRec - 1

                Case DravoNo.enuMode.Offline
                    nLastRec = oDP.NumRec - 1

                Case DravoNo.enuMode.PaperTrading
                    nLastRec = oDP.FindRecordByDate(VTUtility100.modUtilityMain.goGlobals.LabMarketDate)

                Case DravoNo.enuMode.Paper
                    nLastRec = oDP.NumRec - 1

                Case DravoNo.enuMode.TestAccount
                    nLastRec = oDP.FindRecordByDate(VTUtility100.modUtilityMain.goGlobals.LabMarketDate)

                Case DravoNo.enuMode.ReplayGame
                    nLastRec = oDP.FindRecordByDate(VTUtility100.modUtilityMain.goGlobals.GameMarketDate)
            End Select
        End If

        Return nLastRec
    End Function
    ''' <summary>
    ''' Gives today's date in every mode except test account and replay game, which use the date
    ''' part of their simulated market date.
    ''' </summary>
    Public Shared Function GetOptionsNowDate() As Date
        Select Case VTUtility100.modUtilityMain.goGlobals.Mode
            Case DravoNo.enuMode.LiveTrading
                Return Now.Date

            Case DravoNo.enuMode.Offline
                Return Now.Date

            Case DravoNo.enuMode.PaperTrading
                Return Now.Date

            Case DravoNo.enuMode.Paper
                Return Now.Date

            Case DravoNo.enuMode.TestAccount
                Return VTUtility100.modUtilityMain.goGlobals.LabMarketDate.Date

            Case DravoNo.enuMode.ReplayGame
                Return VTUtility100.modUtilityMain.goGlobals.GameMarketDate.Date

            Case Else
                Return Now.Date
        End Select
    End Function
    ''' <summary>
    ''' Builds one position for each expected leg of the current step that has a nonzero quantity
    ''' percent. It returns an empty list when the plan has no steps or no data, but Nothing when no
    ''' current bar or step start bar can be found, so callers must handle both results.
    ''' </summary>
    Public Shared Function GetPositionInfo(ByVal oTradePlan As DravoNo.ITradePlan, ByVal oDP As DravoNo.CNSDPBase) As List(Of DravoNo.CPositionInfo)

        Dim oPositions As New List(Of DravoNo.CPositionInfo)()

        If oTradePlan.Steps.Count > 0 AndAlso oDP IsNot Nothing AndAlso oDP.NumRec > 0 Then
            Dim nLastRec As Integer = GetLastRec(oDP)
            Dim nStepStartRec As Integer
            Dim oLegs As Dictionary(Of Integer, DravoNo.IOrderClassInfo)
            Dim oStep As DravoNo.ITradeStep
            Dim oLegInfo As DravoNo.IOrderClassInfo
            Dim fInitialQuantity As Single
            Dim dEntryPrice As Double
            Dim oPositionInfo As DravoNo.CPositionInfo

            If nLastRec < 0 Then Return Nothing

            ' The quantity has a floor: options templates use at least 100 and others at least 1.
            ' An initial quantity of 0 therefore becomes 100 or 1, while 250 stays 250.
            If oTradePlan.TemplateTarget = DravoNo.ITradePlanTemplate.enuTemplateTarget.Target_Options Then
                fInitialQuantity = Math.Max(oTradePlan.InitialQuantity, 100.0F)
            Else
                fInitialQuantity = Math.Max(oTradePlan.InitialQuantity, 1.0F)
            End If

            ' A started step is anchored at the bar for its start date. An unstarted step, or one
            ' whose date is not found, uses the current bar.
            oStep = oTradePlan.Steps(oTradePlan.CurrentStep)
            If oStep.Started Then
                nStepStartRec = EvveRen.COrderUtils.FindRecordByDate(oDP, oStep.StartDate)
            Else
                nStepStartRec = nLastRec
            End If
            If nStepStartRec < 0 Then
                nStepStartRec = nLastRec
            End If
            If nStepStartRec < 0 Then Return Nothing

            oLegs = oTradePlan.GetExpectedLegs(oTradePlan.CurrentStep, oDP, nStepStartRec)

            For Each oLegInfo In oLegs.Values
                If oLegInfo.QuantityPercent <> 0 Then
                    ' The entry price is the plan's most recent order level for that leg as of the
                    ' current bar. Legs that CreatePositionInfo cannot build come back as Nothing
                    ' and are left out.
                    dEntryPrice = oTradePlan.GetRecentOrderLevel(oLegInfo.LegID, oDP, nLastRec)
                    oPositionInfo = CreatePositionInfo(oLegInfo, oDP, nStepStartRec, nLastRec, dEntryPrice, fInitialQuantity)
                    If oPositionInfo IsNot Nothing Then
                        oPositions.Add(oPositionInfo)
                    End If
                End If
            Next
        End If

        Return oPositions
    End Function
    ''' <summary>
    ''' Evaluates only non-virtual conditions that carry a stop. For anything else, or for a stop
    ''' that is neither a loss type nor a profit type, the function returns 0.
    ''' </summary>
    Public Shared Function GetConditionLevel(ByVal oCondition As DravoNo.ITradeCondition, ByVal aoPositions() As DravoNo.CPositionInfo, ByVal oDP As DravoNo.CNSDPBase, ByVal oIndicatorLib As DravoNo.CIndicatorLibBase, ByVal bLong As Boolean, ByVal nStepStartRec As Integer, ByVal nEndRec As Integer, ByVal dEntryPrice As Double) As Single

        If oCondition.VirtualType = DravoNo.ITradeCondition.enuVirtualType.VIRTUAL_NONE AndAlso oCondition.Stop IsNot Nothing Then
            Dim oExitInfo As DravoNo.INSStops.TypeExitInfo
            Dim nConditionStartRec As Integer

            oExitInfo.nExitBar = nEndRec

            ' A condition edited after the step began is measured from the bar of its modification
            ' date, so its stop is not evaluated over bars before the change. When that date has
            ' no record, the step start bar is used instead.
            If oCondition.DateModified > oDP.Date(nStepStartRec) Then
                nConditionStartRec = oDP.FindRecordByDate(oCondition.DateModified)
                If nConditionStartRec < 0 Then
                    nConditionStartRec = nStepStartRec
                End If
            Else
                nConditionStartRec = nStepStartRec
            End If
            oCondition.Stop.CalculateExit(bLong, oDP, oIndicatorLib, nConditionStartRec, dEntryPrice, True, Nothing, Nothing, aoPositions, oExitInfo)

            ' Loss stops report the current loss level and profit stops the current profit level,
            ' each rounded to the data's tick size.
            If oCondition.Stop.StopLossType Then
                Return EvveRen.COrderUtils.RoundPrice(oExitInfo.fCurrentLossLevel, oDP.TickSize)
            ElseIf oCondition.Stop.ProfitLevelType Then
                Return EvveRen.COrderUtils.RoundPrice(oExitInfo.fCurrentProfitLevel, oDP.TickSize)
            End If
        End If
    End Function
    ''' <summary>
    ''' Step 0 is the entry, where a long plan buys and a short plan sells short, always for 100
    ''' percent. Later steps close a leg expected at that step: a long leg is sold and a short leg
    ''' is bought to cover. These use the absolute quantity percent, so a leg at -50 gives 50. A leg
    ''' not expected at that step, or one with zero percent, leaves the order unchanged.
    ''' </summary>
    Public Shared Sub SetOrderAction(ByVal oTradePlan As DravoNo.ITradePlan, ByVal oTPOrder As DravoNo.ITradePlanOrder, ByVal nStep As Integer)
        If nStep = 0 Then
            If oTradePlan.LongSide Then
                oTPOrder.OrderAction = DravoNo.IOrder.enuOrderAction.OrderAction_Buy
            Else
                oTPOrder.OrderAction = DravoNo.IOrder.enuOrderAction.OrderAction_SellShort
            End If
            oTPOrder.QuantityPercent = 100
        Else
            ' Legs are requested with no data source and record -1.
            Dim oLegs As Dictionary(Of Integer, DravoNo.IOrderClassInfo) = oTradePlan.GetExpectedLegs(nStep, Nothing, -1)
            If oLegs.ContainsKey(oTPOrder.LegID) Then
                Dim oLeg As DravoNo.IOrderClassInfo = oLegs.Item(oTPOrder.LegID)

                If oLeg.QuantityPercent Then
                    If oLeg.IsLong Then
                        oTPOrder.OrderAction = DravoNo.IOrder.enuOrderAction.OrderAction_Sell
                    Else
                        oTPOrder.OrderAction = DravoNo.IOrder.enuOrderAction.OrderAction_BuyToCover
                    End If
                    oTPOrder.QuantityPercent = Math.Abs(oLeg.QuantityPercent)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets only the symbol and interval fields on a new plan. Account, quantity and steps keep the
    ''' plan's defaults.
    ''' </summary>
    Public Shared Function CreateEmptyPlan(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As DravoNo.enuSymbolType, ByVal nPeriodicity As DravoNo.enuPeriodicity, ByVal nCompression As Short) As DravoNo.ITradePlan
        Dim oTradeplan As DravoNo.ITradePlan = New CTradePlan

        oTradeplan.Symbol = sSymbol
        oTradeplan.Country = sCountry
        oTradeplan.Exchange = sExchange
        oTradeplan.SymbolType = nSymbolType
        oTradeplan.Periodicity = nPeriodicity
        oTradeplan.Compression = nCompression

        Return oTradeplan
    End Function
    ''' <summary>
    ''' True only for symbols longer than two characters that end in "..", compared
    ''' case-insensitively. "ES.." gives True, while ".." alone, Nothing or any other ending gives
    ''' False.
    ''' </summary>
    Public Shared Function IsContinuousContract(ByVal sSymbol As String) As Boolean
        If sSymbol IsNot Nothing AndAlso sSymbol.Length > 2 Then
            Return (StrComp(Right(sSymbol, 2), "..", vbTextCompare) = 0)
        End If
    End Function
    ''' <summary>
    ''' Refreshes only in live trading when the user is entitled to options; in every other case it
    ''' returns True without doing anything. During the refresh a progress message and busy cursor
    ''' are shown and then cleared in Finally. If an exception occurs, it is logged, its message is
    ''' put in sErrors, and the function returns False.
    ''' </summary>
    Public Shared Function UpdateOptionsData(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As DravoNo.enuSymbolType, ByVal bForce As Boolean, ByRef sErrors As String) As Boolean

        sErrors = String.Empty

        If VTUtility100.modUtilityMain.goGlobals.Mode = DravoNo.enuMode.LiveTrading AndAlso VTUtility100.modUtilityMain.goGlobals.EntitledForOptions Then
            If DravoNo.modMain.goProcess IsNot Nothing Then
                DravoNo.modMain.goProcess.ProcessMajor = DravoNo.modLocalize.TL("Updating option chain for '%1'.", sSymbol)
            End If
            If DravoNo.modMain.goMouse IsNot Nothing Then
                DravoNo.modMain.goMouse.Busy()
            End If

            Try
                Return VTUtility100.modUtilityMain.goOptionsDataManager.UpdateOptionable(sSymbol, sCountry, sExchange, nSymbolType, True, True, bForce)
            Catch ex As Exception
                sErrors = ex.Message
                DravoNo.modOTError.LogException(ex, False)
                Return False
            Finally
                If DravoNo.modMain.goProcess IsNot Nothing Then
                    DravoNo.modMain.goProcess.ProcessMajor = String.Empty
                End If
                If DravoNo.modMain.goMouse IsNot Nothing Then
                    DravoNo.modMain.goMouse.Done()
                End If
            End Try
        End If

        Return True
    End Function
    ''' <summary>
    ''' Starts the refresh asynchronously under the same live trading and entitlement condition, and
    ''' returns the async result from the options data manager. It returns Nothing when the
    ''' condition fails, the manager is missing, or starting throws. The progress message and busy
    ''' cursor are cleared as soon as the begin call returns, not when the update finishes.
    ''' </summary>
    Public Shared Function UpdateOptionsDataAsync(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As DravoNo.enuSymbolType, ByVal oState As Object, ByVal oCallback As System.AsyncCallback) As IAsyncResult

        If VTUtility100.modUtilityMain.goGlobals.Mode = DravoNo.enuMode.LiveTrading AndAlso VTUtility100.modUtilityMain.goGlobals.EntitledForOptions Then
            If DravoNo.modMain.goProcess IsNot Nothing Then
                DravoNo.modMain.goProcess.ProcessMajor = DravoNo.modLocalize.TL("Updating option chain for '%1'.", sSymbol)
            End If
            If DravoNo.modMain.goMouse IsNot Nothing Then
                DravoNo.modMain.goMouse.Busy()
            End If

            Try
                If VTUtility100.modUtilityMain.goOptionsDataManager IsNot Nothing Then
                    Return VTUtility100.modUtilityMain.goOptionsDataManager.BeginUpdateOptionable(sSymbol, sCountry, sExchange, nSymbolType, True, True, oState, oCallback)
                End If
            Catch ex As Exception
                DravoNo.modOTError.LogException(ex, False)
            Finally
                If DravoNo.modMain.goProcess IsNot Nothing Then
                    DravoNo.modMain.goProcess.ProcessMajor = String.Empty
                End If
                If DravoNo.modMain.goMouse IsNot Nothing Then
                    DravoNo.modMain.goMouse.Done()
                End If
            End Try
        End If
    End Function
    ''' <summary>
    ''' In live trading the data must support options and already hold a chain, while in other modes
    ''' support alone is enough. Missing data gives False.
    ''' </summary>
    Public Shared Function HasOptionsSupport(ByVal oDP As DravoNo.CNSDPBase) As Boolean
        If oDP Is Nothing Then Return False

        If VTUtility100.modUtilityMain.goGlobals.Mode = DravoNo.enuMode.LiveTrading Then
            If Not oDP.SupportsOptions OrElse oDP.OptionData.HasChain = False Then
                Return False
            Else
                Return True
            End If
        Else
            Return oDP.SupportsOptions
        End If
    End Function
    ''' <summary>
    ''' Recognises the four position-level stops by name, ignoring case. Any other name, or Nothing,
    ''' gives False.
    ''' </summary>
    Public Shared Function IsPositionStop(ByVal oStop As DravoNo.CStopBase) As Boolean
        If oStop Is Nothing Then Return False

        If StrComp(oStop.Name, "Position Fixed Loss Stop", vbTextCompare) <> 0 AndAlso _
            StrComp(oStop.Name, "Position Fixed Profit Stop", vbTextCompare) <> 0 AndAlso _
            StrComp(oStop.Name, "Position Trailing Profit Stop", vbTextCompare) <> 0 AndAlso _
            StrComp(oStop.Name, "Simple Position Trailing Profit Stop", vbTextCompare) <> 0 Then

            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Time-based periodicities are always accepted. A non-time-based one is valid only if its
    ''' periodicity and compression pair appears among the intervals the utility reports as loaded.
    ''' With no utility or no loaded intervals, it is rejected.
    ''' </summary>
    Public Shared Function IsPCValid(ByVal nPeriodicity As DravoNo.enuPeriodicity, ByVal nCompression As Short, ByVal oOTUtility As DravoNo.IOTUtility) As Boolean

        If IsNonTimeBased(nPeriodicity) Then
            If oOTUtility IsNot Nothing Then
                Dim anPeriodicities() As DravoNo.enuPeriodicity = Nothing
                Dim anCompressions() As Short = Nothing
                Dim nNumIntervals As Long

                nNumIntervals = oOTUtility.LoadedPCs(anPeriodicities, anCompressions)
                If nNumIntervals > 0 Then
                    Dim n As Long

                    For n = 0 To nNumIntervals - 1
                        If anPeriodicities(n) = nPeriodicity AndAlso anCompressions(n) = nCompression Then
                            Return True
                        End If
                    Next
                End If
            End If

            ' A valid PC wasn't found, so exit...
            Return False
        End If

        Return True
    End Function
    Public Shared Function CreateKey(ByVal sBroker As String, ByVal sAccount As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As DravoNo.enuSymbolType) As String
        ' Joins the fields with semicolons, with the symbol type as its integer value. For
        ' example, "B", "A1", "XYZ", "US", "N" and type value 1 give "B;A1;XYZ;US;N;1".
        Return sBroker & ";" & sAccount & ";" & sSymbol & ";" & sCountry & ";" & sExchange & ";" & CType(nSymbolType, Integer)
    End Function
    Friend Shared ReadOnly Property TemplatePath() As String
        Get
            ' Template files live in a TradePlans folder under the application path. The trailing
            ' backslash lets a file name be appended directly.
            Return VTUtility100.modAppUtils.AppPath & "\TradePlans\"
        End Get
    End Property
    Friend Shared ReadOnly Property TemplateExtension() As String
        Get
            Return ".ott"
        End Get
    End Property
    Friend Shared ReadOnly Property TemplateTableName() As String
        Get
            Return "TemplateData"
        End Get
    End Property

    ''' <summary>
    ''' Builds a position for stock and future legs from the chart's own symbol, and for option legs
    ''' from the leg's contract. Any other order class, an option leg without a contract, or a
    ''' contract not found in the current chain gives Nothing.
    ''' </summary>
    Private Shared Function CreatePositionInfo(ByVal oLegInfo As DravoNo.IOrderClassInfo, _
                                               ByVal oDP As DravoNo.CNSDPBase, _
                                               ByVal nStepStartRec As Integer, _
                                               ByVal nEndRec As Integer, _
                                               ByVal dEntryPrice As Double, _
                                               ByVal fInitialQuantity As Single) As DravoNo.CPositionInfo
        Dim oPositionInfo As DravoNo.CPositionInfo = Nothing

        If oLegInfo.OrderClass = DravoNo.IOrder.enuOrderClass.OrderClass_Stock OrElse oLegInfo.OrderClass = DravoNo.IOrder.enuOrderClass.OrderClass_Future Then
            oPositionInfo = New DravoNo.CPositionInfo(Nothing, False)

            oPositionInfo.LegID = oLegInfo.LegID
            oPositionInfo.OrderClass = oLegInfo.OrderClass

            oPositionInfo.Symbol = oDP.Symbol
            oPositionInfo.Country = oDP.Country
            oPositionInfo.Exchange = oDP.Exchange
            oPositionInfo.SymbolType = oDP.SymbolType

            oPositionInfo.EntryPrice = dEntryPrice

            oPositionInfo.StockPriceAtEntry = dEntryPrice
            ' Stock and future quantity is the initial quantity scaled by the leg's percent, so
            ' 200 at 50 percent gives 100. A negative percent gives a negative quantity.
            oPositionInfo.Quantity = fInitialQuantity * (oLegInfo.QuantityPercent / 100.0F)

        ElseIf oLegInfo.OrderClass = DravoNo.IOrder.enuOrderClass.enuCall OrElse oLegInfo.OrderClass = DravoNo.IOrder.enuOrderClass.enuPut OrElse _
            oLegInfo.OrderClass = DravoNo.IOrder.enuOrderClass.OrderClass_Option OrElse _
            oLegInfo.OrderClass = DravoNo.IOrder.enuOrderClass.OrderClass_SimulatedOption Then

            If oLegInfo.OptionContract IsNot Nothing Then
                Dim oExpectedContract As DravoNo.IOptionContract = oDP.OptionData.GetOptionContract(oLegInfo.OptionContract.Symbol)
                Dim oDailyDP As DravoNo.CNSDPBase
                Dim oPositions As List(Of DravoNo.CPositionInfo)

                If oExpectedContract IsNot Nothing Then
                    ' Option positions are built on daily bars. Data that is not daily with
                    ' compression 1 fetches its confirmed 1-day data, while such daily data is
                    ' reused as is.
                    If oDP.Periodicity <> DravoNo.enuPeriodicity.Day OrElse oDP.Compression <> 1 Then
                        oDailyDP = oDP.GetDP(DravoNo.enuDPConfirmation.DPConfirmation_Confirmed, DravoNo.enuPeriodicity.Day, 1)
                    Else
                        oDailyDP = oDP
                    End If

                    oPositionInfo = New DravoNo.CPositionInfo(oDailyDP, False)

                    oPositionInfo.LegID = oLegInfo.LegID
                    oPositionInfo.Symbol = oLegInfo.OptionContract.Symbol

                    oPositionInfo.Country = oDP.Country
                    oPositionInfo.Exchange = "CTradeplanManager.CreatePositionInfo: Unknown exchange"
                    oPositionInfo.SymbolType = DravoNo.enuSymbolType.SymbolType_OptionPointer
                    oPositionInfo.EntryPrice = dEntryPrice
                    oPositionInfo.Bid = oExpectedContract.Bid
                    oPositionInfo.Ask = oExpectedContract.Ask
                    oPositionInfo.Volume = oExpectedContract.PrevVolume
                    oPositionInfo.IVActual = oExpectedContract.IV
                    oPositionInfo.OrderClass = oLegInfo.OrderClass
                    oPositionInfo.OptionITM = oLegInfo.OptionITM
                    oPositionInfo.OptionExpiration = oLegInfo.OptionExpiration
                    oPositionInfo.OptionOffsetAmount = oLegInfo.OptionOffsetAmount
                    oPositionInfo.OptionRoll = oLegInfo.OptionRoll
                    oPositionInfo.Contract = oLegInfo.OptionContract
                    ' The initial quantity is divided by the contract unit, scaled by the leg
                    ' percent, truncated toward zero, then multiplied by 100. Example: initial
                    ' 300, unit 100 and 50 percent give 3 × 0.5 = 1.5, which truncates to 1 and
                    ' becomes 100.
                    oPositionInfo.Quantity = Fix(fInitialQuantity / oLegInfo.OptionContract.Unit * (oLegInfo.QuantityPercent / 100.0)) * 100.0

                    ' Get the options model price for the HISTORICAL underlying price.
                    If dEntryPrice <> 0 Then
                        ' We GOT an ENTRY (or exit) PRICE...so create a position from this, 
                        ' then calculate the STOCK price.
                        oPositions = New List(Of DravoNo.CPositionInfo)
                        oPositions.Add(oPositionInfo)

                        ' The total position value, quantity times entry price, is handed to
                        ' PositionValueToPrice with the step start bar, its close and
                        ' StockPriceAtEntry, to work out the underlying price that matches that
                        ' value.
                        VTUtility100.modOptionsUtils.PositionValueToPrice(CType(oPositionInfo.Quantity * dEntryPrice, Single), oPositions, oDP, nStepStartRec, oDP.Close(nStepStartRec), True, oPositionInfo.StockPriceAtEntry, False)
                    Else
                        ' No entry price...so we GOT to use the latest underlying price!
                        oPositionInfo.StockPriceAtEntry = oDP.Close(nEndRec)
                    End If

                    ' However it was found, the underlying price at entry is rounded to 0.01
                    ' rather than to the data's tick size.
                    oPositionInfo.StockPriceAtEntry = EvveRen.COrderUtils.RoundPrice(oPositionInfo.StockPriceAtEntry, 0.01)
                End If
            End If
        End If

        Return oPositionInfo
    End Function
End Class
