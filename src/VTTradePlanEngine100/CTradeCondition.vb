' Holds one trade-plan condition: a virtual stop, a script rule, a list of orders, or a stop plus
' orders, as the condition type selects. The stop is kept twice, as a live CStopBase and as a
' TypeStopInfo snapshot. UpdateStopInfo copies the live stop into the snapshot, while FromBinary
' and Clone rebuild a stop from a stop collection by name and push the snapshot's parameters into
' it. ToBinary and FromBinary must stay in step field for field. TestStop, TestTickStop and the
' script tests store their outcome in the condition-met flag, which serialization, Clone and
' CompareTo then carry along.
Option Strict On
Option Explicit On

Imports System.IO
Imports DravoNo
Imports EvveRen
Imports VTUtility100

''' <summary>
''' Every interface member is implemented as Private, so callers reach them only through
''' ITradeCondition; ConditionTypeToString is the only member reachable by name, and only within the
''' assembly.
''' </summary>
Public Class CTradeCondition
    Implements DravoNo.ITradeCondition

    ''' <summary>
    ''' Decides which parts exist: Order has only orders, Stop only a virtual stop or rule, and
    ''' VirtualStopAndOrder both. FromBinary, ToBinary, Clone, ConditionSummary and
    ''' ValidateCondition all branch on it.
    ''' </summary>
    Private mnConditionType As ITradeCondition.enuConditionType
    ''' <summary>
    ''' Within a stop-type condition, selects a compiled stop (VirtualType_Stop), a script rule
    ''' (VirtualType_OmniScript) or a custom kind; only VirtualType_Stop has its stop settings
    ''' serialized.
    ''' </summary>
    Private mnVirtualType As ITradeCondition.enuVirtualType
    ''' <summary>
    ''' Live stop, created from the stop collection by name; it stays Nothing when the name is not
    ''' in the collection, and then only mtStopInfo holds the settings.
    ''' </summary>
    Private moStop As CStopBase
    ''' <summary>
    ''' Snapshot of the stop's name, parameters, entry option, close-price flag and unit; this is
    ''' what gets written to the stream, and it survives when no compiled stop can be built.
    ''' </summary>
    Private mtStopInfo As ITradeCondition.TypeStopInfo
    ''' <summary>
    ''' Owned and changed in place: Orders returns this same list, while the OrdersCopy methods
    ''' return new lists that hold the same order objects.
    ''' </summary>
    Private mlistOrders As New List(Of ITradePlanOrder)
    ''' <summary>
    ''' Step to move to once the condition is satisfied; ValidateCondition allows 0 or any later
    ''' step.
    ''' </summary>
    Private mnNextStep As Integer
    ''' <summary>
    ''' Set by TestStop, TestTickStop and TestVBARule, and also serialized and compared, so a test
    ''' result outlives the call that produced it.
    ''' </summary>
    Private mbConditionMet As Boolean
    Private mbSatisfied As Boolean
    ''' <summary>
    ''' Set True by FromBinary; otherwise changed only through the Saved property or Clone.
    ''' </summary>
    Private mbSaved As Boolean
    Private mdDateSatisfied As Date
    Private mdDateModified As Date
    ''' <summary>
    ''' Reached only through its property; neither this field nor mdPriorModifiedEntry is written by
    ''' ToBinary, so both are at their defaults after FromBinary.
    ''' </summary>
    Private mdPriorDateModified As Date
    Private mdModifiedEntry As Double
    Private mdPriorModifiedEntry As Double
    Private mbStopAlwaysActive As Boolean
    Private mbSimBasedTesting As Boolean
    Private mbTestStopInSession As Boolean
    ''' <summary>
    ''' Not serialized; the Adjusting property also reports True when any order is adjusting,
    ''' whatever this flag holds.
    ''' </summary>
    Private mbAdjusting As Boolean
    Private mdAdjustedOffset As Double

    ''' <summary>
    ''' Script rule text; when ToBinary wrote Nothing, FromBinary reads it back as an empty string,
    ''' and CompareTo treats that differently from Nothing.
    ''' </summary>
    Private msVBARule As String

    ''' <summary>
    ''' Reads a condition in the order ToBinary writes it; a change to either must be mirrored in
    ''' the other, or every later field in the stream shifts. oOTUtility builds the stop from what
    ''' colStops holds under the stop's name.
    ''' </summary>
    Private Sub FromBinary(ByVal oReader As BinaryReader, ByVal colStops As SortedList, ByVal oOTUtility As IOTUtility) Implements ITradeCondition.FromBinary
        Dim nLength As Integer
        Dim nNumOrders As Integer
        Dim nIndex As Integer
        Dim oOrder As ITradePlanOrder

        ' The two types come first as Int16 values and decide which optional blocks follow.
        mnConditionType = CType(oReader.ReadInt16, ITradeCondition.enuConditionType)
        mnVirtualType = CType(oReader.ReadInt16, ITradeCondition.enuVirtualType)
        If mnConditionType = ITradeCondition.enuConditionType.ConditionType_Order Or mnConditionType = ITradeCondition.enuConditionType.ConditionType_VirtualStopAndOrder Then
            ' An Int32 count, then each order deserializes itself; the orders are appended to
            ' whatever mlistOrders already holds.
            nNumOrders = oReader.ReadInt32
            For nIndex = 0 To nNumOrders - 1
                oOrder = New CTradePlanOrder()
                oOrder.FromBinary(oReader)
                mlistOrders.Add(oOrder)
            Next
        End If
        If mnConditionType = ITradeCondition.enuConditionType.ConditionType_Stop Or mnConditionType = ITradeCondition.enuConditionType.ConditionType_VirtualStopAndOrder Then
            If mnVirtualType = ITradeCondition.enuVirtualType.VirtualType_Stop Then
                ' The name is stored as a one-byte length followed by that many characters,
                ' matching WriteShortString, so names are at most 255 characters.
                nLength = oReader.ReadByte
                mtStopInfo.sName = New String(oReader.ReadChars(nLength))
                mtStopInfo.nNumParams = oReader.ReadInt32
                ' This one name, compared case-insensitively, is rewritten to a fixed
                ' capitalization before the lookup below, so that spelling is the key searched in
                ' colStops.
                If StrComp(mtStopInfo.sName, "Break even stop", CompareMethod.Text) = 0 Then
                    mtStopInfo.sName = "Break Even Stop"
                End If
                ' The stop is created before the parameters are read, so each parameter can be
                ' pushed into it as it arrives; without a matching entry, moStop keeps whatever it
                ' held before.
                If Not colStops Is Nothing Then
                    If colStops.ContainsKey(mtStopInfo.sName) Then
                        moStop = oOTUtility.CreateStop(CStr(colStops.Item(mtStopInfo.sName)))
                    End If
                End If
                ' The arrays are sized only for a positive count; with zero parameters the loop
                ' below does not run, so they are never indexed.
                If mtStopInfo.nNumParams > 0 Then
                    ReDim mtStopInfo.asParamNames(mtStopInfo.nNumParams - 1)
                    ReDim mtStopInfo.afParamValues(mtStopInfo.nNumParams - 1)
                End If
                ' Each parameter is a short-string name plus a Single. The value reaches the live
                ' stop only if the stop's parameter name at the same index matches
                ' case-insensitively, so a mismatched slot keeps the stop's own value while the
                ' snapshot keeps the stored one.
                For nIndex = 0 To mtStopInfo.nNumParams - 1
                    nLength = oReader.ReadByte
                    mtStopInfo.asParamNames(nIndex) = New String(oReader.ReadChars(nLength))
                    mtStopInfo.afParamValues(nIndex) = oReader.ReadSingle
                    If Not moStop Is Nothing Then
                        If moStop.Compiled Then
                            If StrComp(mtStopInfo.asParamNames(nIndex), moStop.ParameterName(nIndex), CompareMethod.Text) = 0 Then
                                moStop.ParameterValue(nIndex) = mtStopInfo.afParamValues(nIndex)
                            End If
                        End If
                    End If
                Next
                ' These three are read whether or not a stop was created, which keeps the reader
                ' positioned on the common fields that follow.
                mtStopInfo.nEntryCalcOption = CType(oReader.ReadInt32, INSStops.enuEntryCalcOptions)
                mtStopInfo.bUseClosePrice = oReader.ReadBoolean
                mtStopInfo.nUnit = CType(oReader.ReadInt16, enuPriceUnit)
                If Not moStop Is Nothing Then
                    If moStop.Compiled Then
                        moStop.EntryCalcOption = mtStopInfo.nEntryCalcOption
                        moStop.UseClosePrice = mtStopInfo.bUseClosePrice
                        moStop.Unit = mtStopInfo.nUnit
                    End If
                End If
            End If
        End If

        ' Common fields for every condition type, read in the same order ToBinary writes them.
        mdModifiedEntry = oReader.ReadDouble
        mdDateSatisfied = Date.FromOADate(oReader.ReadDouble)
        mdDateModified = Date.FromOADate(oReader.ReadDouble)
        mbConditionMet = oReader.ReadBoolean
        mbSatisfied = oReader.ReadBoolean
        mnNextStep = oReader.ReadInt32
        msVBARule = oReader.ReadString
        mbStopAlwaysActive = oReader.ReadBoolean
        mbSimBasedTesting = oReader.ReadBoolean
        mbTestStopInSession = oReader.ReadBoolean
        ' A condition that has just been loaded counts as saved.
        mbSaved = True

    End Sub

    ''' <summary>
    ''' Writes the fields in the order FromBinary reads them: the types, the orders (Order and
    ''' VirtualStopAndOrder types), the stop's name, parameters and settings (a stop type with
    ''' VirtualType_Stop), then the fields every type has. The stop's settings are taken from the
    ''' stop itself when there is a compiled one.
    ''' </summary>
    Private Sub ToBinary(ByVal oWriter As BinaryWriter) Implements ITradeCondition.ToBinary
        Dim nIndex As Integer

        ' Enums are written as Int16 to match the ReadInt16 calls in FromBinary.
        oWriter.Write(CShort(mnConditionType))
        oWriter.Write(CShort(mnVirtualType))
        If mnConditionType = ITradeCondition.enuConditionType.ConditionType_Order Or mnConditionType = ITradeCondition.enuConditionType.ConditionType_VirtualStopAndOrder Then
            ' The count goes first so FromBinary knows how many orders to read.
            oWriter.Write(mlistOrders.Count)
            For Each oOrder As ITradePlanOrder In mlistOrders
                oOrder.ToBinary(oWriter)
            Next
        End If
        If mnConditionType = ITradeCondition.enuConditionType.ConditionType_Stop Or mnConditionType = ITradeCondition.enuConditionType.ConditionType_VirtualStopAndOrder Then
            If mnVirtualType = ITradeCondition.enuVirtualType.VirtualType_Stop Then
                ' Refreshes the snapshot from a compiled stop first, so edits made on the live
                ' stop are what get written; with no compiled stop, the loaded snapshot is written
                ' unchanged.
                UpdateStopInfo(moStop)
                WriteShortString(oWriter, mtStopInfo.sName)
                oWriter.Write(mtStopInfo.nNumParams)
                For nIndex = 0 To mtStopInfo.nNumParams - 1
                    WriteShortString(oWriter, mtStopInfo.asParamNames(nIndex))
                    oWriter.Write(mtStopInfo.afParamValues(nIndex))
                Next
                oWriter.Write(CInt(mtStopInfo.nEntryCalcOption))
                oWriter.Write(mtStopInfo.bUseClosePrice)
                oWriter.Write(CShort(mtStopInfo.nUnit))
            End If
        End If

        oWriter.Write(mdModifiedEntry)
        ' Dates are written as OLE Automation doubles and read back with Date.FromOADate.
        oWriter.Write(mdDateSatisfied.ToOADate())
        oWriter.Write(mdDateModified.ToOADate())
        oWriter.Write(mbConditionMet)
        oWriter.Write(mbSatisfied)
        oWriter.Write(mnNextStep)
        ' BinaryWriter.Write(String) throws on Nothing, so an absent rule is written as an empty
        ' string and comes back as empty, not Nothing.
        oWriter.Write(If(msVBARule, String.Empty))
        oWriter.Write(mbStopAlwaysActive)
        oWriter.Write(mbSimBasedTesting)
        oWriter.Write(mbTestStopInSession)
    End Sub

    ''' <summary>A text as FromBinary reads a name: its length in one byte, then its characters.</summary>
    Private Shared Sub WriteShortString(ByVal oWriter As BinaryWriter, ByVal sText As String)
        If sText Is Nothing Then sText = String.Empty
        ' Cut to 255 characters so the length fits the single byte; CByte would overflow on a
        ' longer text.
        If sText.Length > 255 Then sText = sText.Substring(0, 255)
        oWriter.Write(CByte(sText.Length))
        ' The characters go through the writer's encoding, and FromBinary reverses this by reading
        ' back nLength characters.
        oWriter.Write(sText.ToCharArray())
    End Sub

    Private Sub Clean() Implements ITradeCondition.Clean
        ' Remove the default hidden order from the condition if it is still 
        ' in default state.

        Dim listDefaultOrders As New List(Of ITradePlanOrder)
        Dim oDefaultOrder As ITradePlanOrder
        Dim nIndex As Integer
        For nIndex = 0 To mlistOrders.Count - 1
            oDefaultOrder = mlistOrders(nIndex)
            ' An order counts as the untouched default only when all four hold: Default action,
            ' zero quantity percent, market type and DAY time in force; changing any one of them
            ' keeps the order.
            If oDefaultOrder.OrderAction = IOrder.enuOrderAction.OrderAction_Default Then
                If oDefaultOrder.QuantityPercent = 0 Then
                    If oDefaultOrder.OrderType = IOrder.enuOrderType.OT_Market Then
                        If oDefaultOrder.OrderTIF = IOrder.enuTimeInForce.TimeInForce_DAY Then
                            listDefaultOrders.Add(oDefaultOrder)
                        End If
                    End If
                End If
            End If
        Next
        For nIndex = 0 To listDefaultOrders.Count - 1
            mlistOrders.Remove(listDefaultOrders(nIndex))
        Next
    End Sub

    ''' <summary>
    ''' Evaluates the stop on bar data and returns whether it fired. nExitRec enters CalculateExit
    ''' through nExitBar and is replaced by the bar the stop returns. Both levels come back rounded
    ''' to the tick size, each taken as the larger of the loss and profit levels. With no compiled
    ''' stop, the ByRef outputs other than bActive and fThreshold keep what the caller passed, and
    ''' the result is the stored condition-met flag.
    ''' </summary>
    Private Function TestStop(ByVal oDP As CNSDPBase, _
                              ByVal oIndicators As CIndicatorLibBase, _
                              ByVal bLong As Boolean, _
                              ByVal nEntryRec As Integer, _
                              ByVal dRecentOrderLevel As Double, _
                              ByVal anLongAdvisor() As Short, _
                              ByVal anShortAdvisor() As Short, _
                              ByVal aoPositions() As CPositionInfo, _
                              ByRef nExitRec As Integer, _
                              ByRef dCurrentStopLevel As Double, _
                              ByRef dNextStopLevel As Double, _
                              ByRef bActive As Boolean, _
                              ByRef fThreshold As Single, _
                              ByRef nExitCode As Integer, _
                              ByRef bDirection As Boolean) As Boolean Implements ITradeCondition.TestStop
        Dim tExitInfo As INSStops.TypeExitInfo
        Dim dOpen As Double

        bActive = False
        fThreshold = 0
        If Not moStop Is Nothing Then
            If moStop.Compiled Then
                If moStop.PositionBased Then
                    ' A position-based stop needs at least one position; without one it reports
                    ' not met and leaves the stored flag alone.
                    If aoPositions Is Nothing OrElse aoPositions.Length = 0 Then
                        Return False
                    End If
                End If
                ' The condition's own setting overrides whatever Active state the stop carried
                ' from earlier use.
                moStop.Active = mbStopAlwaysActive

                tExitInfo.nExitBar = nExitRec

                moStop.CalculateExit(bLong, _
                                     oDP, _
                                     oIndicators, _
                                     nEntryRec, _
                                     CSng(dRecentOrderLevel), _
                                     False, _
                                     anLongAdvisor, _
                                     anShortAdvisor, _
                                     aoPositions, _
                                     tExitInfo)
                ' Max picks whichever level the stop set: a loss level of 98 with a profit level
                ' of 0 gives 98, which RoundPrice then rounds to the tick size.
                dCurrentStopLevel = COrderUtils.RoundPrice(Math.Max(tExitInfo.fCurrentLossLevel, tExitInfo.fCurrentProfitLevel), oDP.TickSize)
                dNextStopLevel = COrderUtils.RoundPrice(Math.Max(tExitInfo.fNextLossLevel, tExitInfo.fNextProfitLevel), oDP.TickSize)
                nExitRec = tExitInfo.nExitBar
                bActive = tExitInfo.bActive
                fThreshold = tExitInfo.fThreshold
                bDirection = tExitInfo.bDirection
                ' The stop counts as fired unless it reports that it was not used or not tested.
                mbConditionMet = ((tExitInfo.nSigExit <> enuStops.STOPS_NOT_USED) And (tExitInfo.nSigExit <> INSStops.enuStops.STOPS_NO_TESTING))
            End If
        End If

        ' For a fired stop that is not position-based, the reported level moves to the exit bar's
        ' open when that open is already at or past the level; on the entry bar itself, the order
        ' level stands in for the open.
        If mbConditionMet And dCurrentStopLevel > 0 And Not moStop Is Nothing Then
            If Not moStop.PositionBased Then
                If nEntryRec = nExitRec Then
                    dOpen = dRecentOrderLevel
                Else
                    dOpen = oDP.Open(nExitRec)
                End If
                ' A long stop-loss or a short profit stop takes an open at or below the level, and
                ' a short stop-loss or a long profit stop takes an open at or above it. Example: a
                ' long stop-loss at 100 on a bar opening at 98 reports 98, and a long profit stop
                ' at 110 on a bar opening at 112 reports 112.
                If bLong And moStop.StopLossType And (CompareDoubles(dOpen, dCurrentStopLevel) <= 0) Then
                    dCurrentStopLevel = dOpen
                Else
                    If Not bLong And moStop.StopLossType And (CompareDoubles(dOpen, dCurrentStopLevel) >= 0) Then
                        dCurrentStopLevel = dOpen
                    Else
                        If bLong And Not moStop.StopLossType And (CompareDoubles(dOpen, dCurrentStopLevel) >= 0) Then
                            dCurrentStopLevel = dOpen
                        Else
                            If Not bLong And Not moStop.StopLossType And (CompareDoubles(dOpen, dCurrentStopLevel) <= 0) Then
                                dCurrentStopLevel = dOpen
                            End If
                        End If
                    End If
                End If
            End If
        End If
        
        
        ' nExitCode is written only when the stop fired, so otherwise the caller's previous value
        ' survives.
        If mbConditionMet Then
            nExitCode = CInt(tExitInfo.nSigExit)
        End If
        Return mbConditionMet
    End Function

    ''' <summary>
    ''' Intrabar form of TestStop: CalculateExit runs in tick mode, and for a price-based stop the
    ''' decision comes from comparing dCurrentClose with the stop's level rather than from the
    ''' stop's own signal. nActiveBar reports the bar CalculateExit gives for the stop becoming
    ''' active.
    ''' </summary>
    Private Function TestTickStop(ByVal oDP As CNSDPBase, _
                                  ByVal oIndicators As CIndicatorLibBase, _
                                  ByVal bLong As Boolean, _
                                  ByVal nEntryRec As Integer, _
                                  ByVal dRecentOrderLevel As Double, _
                                  ByVal dCurrentClose As Double, _
                                  ByVal anLongAdvisor() As Short, _
                                  ByVal anShortAdvisor() As Short, _
                                  ByVal aoPositions() As CPositionInfo, _
                                  ByRef nExitRec As Integer, _
                                  ByRef dCurrentStopLevel As Double, _
                                  ByRef dNextStopLevel As Double, _
                                  ByRef fThreshold As Single, _
                                  ByRef bActive As Boolean, _
                                  ByRef nActiveBar As Integer) As Boolean Implements ITradeCondition.TestTickStop
        Dim tExitInfo As INSStops.TypeExitInfo

        bActive = False
        fThreshold = 0
        If Not moStop Is Nothing Then
            If moStop.Compiled Then
                If moStop.PositionBased Then
                    If aoPositions Is Nothing OrElse aoPositions.Length = 0 Then
                        Return False
                    End If
                End If
                moStop.Active = mbStopAlwaysActive

                tExitInfo.nExitBar = nExitRec
                ' -1 before the call; if CalculateExit leaves it there, the active-bar check below
                ' passes for any exit bar of 0 or more.
                tExitInfo.nActiveBar = -1

                moStop.CalculateExit(bLong, _
                                     oDP, _
                                     oIndicators, _
                                     nEntryRec, _
                                     CSng(dRecentOrderLevel), _
                                     True, _
                                     anLongAdvisor, _
                                     anShortAdvisor, _
                                     aoPositions, _
                                     tExitInfo)
                dCurrentStopLevel = Math.Max(tExitInfo.fCurrentLossLevel, tExitInfo.fCurrentProfitLevel)
                dNextStopLevel = Math.Max(tExitInfo.fNextLossLevel, tExitInfo.fNextProfitLevel)
                nExitRec = tExitInfo.nExitBar
                bActive = tExitInfo.bActive
                nActiveBar = tExitInfo.nActiveBar
                fThreshold = tExitInfo.fThreshold
                ' Rounding is applied to the returned levels only; the close comparisons below use
                ' the unrounded Single levels still held in tExitInfo.
                dCurrentStopLevel = COrderUtils.RoundPrice(dCurrentStopLevel, oDP.TickSize)
                dNextStopLevel = COrderUtils.RoundPrice(dNextStopLevel, oDP.TickSize)
                ' When COrderUtils.HasVirtualDependent reports True for this condition, the levels
                ' are still returned, but the result is False and the stored flag keeps its
                ' previous value.
                If COrderUtils.HasVirtualDependent(Me) Then
                    Return False
                End If

                ' Only an active stop whose active bar comes before the exit bar can fire; in
                ' every other case the flag is cleared.
                If bActive And tExitInfo.nActiveBar < tExitInfo.nExitBar Then
                    If moStop.PriceBased And dCurrentStopLevel <> 0 Then
                        ' The below-side test applies to a long position or an AlwaysBelow stop,
                        ' but AlwaysAbove forces the other branch. Example: long with a loss level
                        ' of 100 and a close of 99.5 is met; with no loss level and a profit level
                        ' of 110, a close of 110 or more is met.
                        If (((bLong) Or (moStop.AlwaysBelow)) And Not (moStop.AlwaysAbove)) Then
                            If tExitInfo.fCurrentLossLevel > 0 Then
                                mbConditionMet = CompareDoubleToSingle(dCurrentClose, tExitInfo.fCurrentLossLevel) <= 0
                            Else
                                mbConditionMet = CompareDoubleToSingle(dCurrentClose, tExitInfo.fCurrentProfitLevel) >= 0
                            End If
                        Else
                            ' Mirror case for shorts and AlwaysAbove stops: met when the close
                            ' reaches or exceeds the loss level, or, when no loss level is set,
                            ' falls to or below the profit level.
                            If tExitInfo.fCurrentLossLevel > 0 Then
                                mbConditionMet = CompareDoubleToSingle(dCurrentClose, tExitInfo.fCurrentLossLevel) >= 0
                            Else
                                mbConditionMet = CompareDoubleToSingle(dCurrentClose, tExitInfo.fCurrentProfitLevel) <= 0
                            End If
                        End If
                    Else
                        ' Stops that are not price-based, or a zero rounded level, fall back to
                        ' the stop's own exit signal, as in TestStop.
                        mbConditionMet = ((tExitInfo.nSigExit <> enuStops.STOPS_NOT_USED) And (tExitInfo.nSigExit <> INSStops.enuStops.STOPS_NO_TESTING))
                    End If
                Else
                    mbConditionMet = False
                End If


            End If
        End If
        Return mbConditionMet
    End Function

    ''' <summary>
    ''' Evaluates a script rule picked by mode, step and condition, and scans it from nEntryRec
    ''' through nExitRec by way of TestVBARule.
    ''' </summary>
    Private Function TestVBA(ByVal oDP As CNSDPBase, _
                             ByVal oIndicators As CIndicatorLibBase, _
                             ByVal nMode As enuMode, _
                             ByVal nStep As Integer, _
                             ByVal nCondition As Integer, _
                             ByVal nEntryRec As Integer, _
                             ByVal anLongScore() As Short, _
                             ByVal anShortScore() As Short, _
                             ByRef nExitRec As Integer) As Boolean Implements ITradeCondition.TestVBA
        Dim oFunction As VTVBA100.CVBAFuncBool
        Dim bStatus As Boolean

        ' The function object is chosen per symbol identity (symbol, country, exchange and symbol
        ' type) as well as by mode, step and condition.
        oFunction = CVBAUtils.FunctionObject(nMode, oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType, nStep, nCondition)
        bStatus = TestVBARule(oFunction, oDP, oIndicators, nEntryRec, anLongScore, anShortScore, nExitRec)

        Return bStatus
    End Function


    ''' <summary>
    ''' Same scan for a strategy script. The script name is an underscore, the strategy name,
    ''' another underscore and the block ID, so strategy Trend with block B1 gives _Trend_B1; that
    ''' name selects the folder, and together with step and condition it selects the function file.
    ''' </summary>
    Private Function TestVBA_Strategy(ByVal sStrategyName As String, _
                                      ByVal sBlockID As String, _
                                      ByVal oDP As CNSDPBase, _
                                      ByVal oIndicators As CIndicatorLibBase, _
                                      ByVal nStep As Integer, _
                                      ByVal nCondition As Integer, _
                                      ByVal nEntryRec As Integer, _
                                      ByVal anLongScore() As Short, _
                                      ByVal anShortScore() As Short, _
                                      ByRef nExitRec As Integer) As Boolean Implements ITradeCondition.TestVBA_Strategy
        Dim sScriptName As String
        Dim sDir As String
        Dim oFunction As VTVBA100.CVBAFuncBool
        Dim bStatus As Boolean

        sScriptName = "_" & sStrategyName & "_" & sBlockID
        ' The directory is the application path plus \VBA plus the script directory that CIDE
        ' returns for this strategy script name.
        sDir = AppPath() & "\VBA" & VTVBA100.CIDE.GetScriptDirectory(enumVBAScriptType.vbaScriptStrategy, sScriptName)
        oFunction = New VTVBA100.CVBAFuncBool(sDir & "\" & CVBAUtils.GetFunctionName(sScriptName, nStep, nCondition))
        bStatus = TestVBARule(oFunction, oDP, oIndicators, nEntryRec, anLongScore, anShortScore, nExitRec)

        Return bStatus

    End Function

    ''' <summary>
    ''' Overload that returns the rule's value for every bar, indexed by bar number from 0 to NumRec
    ''' - 1, without scanning and without touching the condition-met flag.
    ''' </summary>
    Private Function TestVBA_Strategy(ByVal sStrategyName As String, _
                                      ByVal sBlockID As String, _
                                      ByVal oDP As CNSDPBase, _
                                      ByVal oIndicators As CIndicatorLibBase, _
                                      ByVal nStep As Integer, _
                                      ByVal nCondition As Integer, _
                                      ByVal anLongScore() As Short, _
                                      ByVal anShortScore() As Short) As Boolean() Implements ITradeCondition.TestVBA_Strategy
        Dim sScriptName As String
        Dim sDir As String
        Dim oFunction As VTVBA100.CVBAFuncBool
        Dim abResult() As Boolean

        sScriptName = "_" & sStrategyName & "_" & sBlockID
        sDir = AppPath() & "\VBA" & VTVBA100.CIDE.GetScriptDirectory(enumVBAScriptType.vbaScriptStrategy, sScriptName)
        oFunction = New VTVBA100.CVBAFuncBool(sDir & "\" & CVBAUtils.GetFunctionName(sScriptName, nStep, nCondition))
        ' Preallocated with one entry per bar, every entry starting as False.
        ReDim abResult(oDP.NumRec - 1)
        If oFunction Is Nothing Then
            Return abResult
        End If
        oFunction.GetBooleanData(oDP, 0, oDP.NumRec - 1, oIndicators, anLongScore, anShortScore, abResult)
        ' The function object is disposed once its data has been read.
        oFunction.Dispose()
        Return abResult

    End Function


    ''' <summary>
    ''' Draws the stop only when a compiled stop exists. Each line's color, style and width are read
    ''' from the display settings under the section Stop_&lt;name&gt;_0, with keys such as
    ''' LineColor_0. Color and style fall back to the stop's own defaults, and width falls back to
    ''' 1.
    ''' </summary>
    Private Sub Plot(ByVal oDP As CNSDPBase, _
                     ByVal oSignals As CSignalsBase, _
                     ByVal oIndicators As CIndicatorLibBase, _
                     ByVal oSystemPlot As CSystemPlotBase, _
                     ByVal oDisplaySettings As INSDisplaySettings, _
                     ByVal anLongScore() As Short, _
                     ByVal anShortScore() As Short) Implements ITradeCondition.Plot
        Dim nLine As Integer

        If Not moStop Is Nothing Then
            If moStop.Compiled Then
                moStop.Active = mbStopAlwaysActive
                For nLine = 0 To moStop.NumLines - 1
                    ' Colors are stored as Win32 integers, so the default is converted out to that
                    ' form and the stored value converted back.
                    moStop.LineColor(nLine) = ColorTranslator.FromWin32(oDisplaySettings.LineColor("Stop_" & moStop.Name & "_0", "LineColor_" & nLine, ColorTranslator.ToWin32(moStop.LineColorDefault(nLine))))
                    moStop.LineStyle(nLine) = oDisplaySettings.LineStyle("Stop_" & moStop.Name & "_0", "LineStyle_" & nLine, moStop.LineStyleDefault(nLine))
                    moStop.LineWidth(nLine) = oDisplaySettings.LineWidth("Stop_" & moStop.Name & "_0", "LineWidth_" & nLine, 1)
                Next
                moStop.Plot(oDP, oSignals, oIndicators, oSystemPlot, anLongScore, anShortScore)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the stop's name for VirtualType_Stop, OmniScript for a script rule and an empty
    ''' string for a custom kind; an Order-only condition, or a stop type with any other virtual
    ''' type, returns Nothing.
    ''' </summary>
    Private Function ConditionSummary() As String Implements ITradeCondition.ConditionSummary
        Dim sSummary As String

        sSummary = Nothing
        If mnConditionType = ITradeCondition.enuConditionType.ConditionType_Stop Or mnConditionType = ITradeCondition.enuConditionType.ConditionType_VirtualStopAndOrder Then
            Select Case mnVirtualType
                Case ITradeCondition.enuVirtualType.VirtualType_Stop
                    sSummary = mtStopInfo.sName
                Case ITradeCondition.enuVirtualType.VirtualType_OmniScript
                    sSummary = "OmniScript"
                Case ITradeCondition.enuVirtualType.VirtualType_Custom
                    sSummary = ""
            End Select
        End If
        Return sSummary

    End Function

    ''' <summary>
    ''' Joins each order's own summary with a comma and space, then strips the final separator: two
    ''' orders summarised as A and B give "A, B", and no orders give an empty string.
    ''' </summary>
    Private Function OrdersSummary(ByVal bInTrade As Boolean, _
                                   ByVal fInitialQuantity As Single, _
                                   ByVal oDP As CNSDPBase, _
                                   ByVal nRec As Integer, _
                                   ByVal bShortHand As Boolean) As String Implements ITradeCondition.OrdersSummary
        Dim oOrder As ITradePlanOrder
        Dim sSummary As String

        sSummary = ""
        If mlistOrders.Count > 0 Then
            For Each oOrder In mlistOrders
                sSummary = sSummary & oOrder.OrderSummary(bInTrade, fInitialQuantity, oDP, nRec, bShortHand) & ", "
            Next
            sSummary = sSummary.Remove(sSummary.Length - 2, 2)
        End If
        Return sSummary
    End Function


    ''' <summary>
    ''' Builds an independent copy: orders are cloned one by one, and the stop is built anew from
    ''' the stop collection obtained through oOTUtility rather than shared. Nothing comes back when
    ''' oOTUtility or that collection is Nothing.
    ''' </summary>
    Private Function Clone(ByVal colStops As SortedList, ByVal oOTUtility As IOTUtility) As ITradeCondition Implements ITradeCondition.Clone
        Dim oCondition As ITradeCondition
        Dim oOrder As ITradePlanOrder
        Dim oStop As CStopBase
        Dim nIndex As Integer

        oCondition = New CTradeCondition
        If oOTUtility Is Nothing Then
            Return Nothing
        End If
        colStops = oOTUtility.GetSDKCollection(IOTUtility.enuSDKCollectionType.SDKCollectionType_Stops)
        If colStops Is Nothing Then
            Return Nothing
        End If
        oCondition.ConditionType = mnConditionType
        oCondition.VirtualType = mnVirtualType
        If mnConditionType = ITradeCondition.enuConditionType.ConditionType_Order Or mnConditionType = ITradeCondition.enuConditionType.ConditionType_VirtualStopAndOrder Then
            For Each oOrder In mlistOrders
                oCondition.Orders.Add(oOrder.Clone)
            Next
        End If
        If mnConditionType = ITradeCondition.enuConditionType.ConditionType_Stop Or mnConditionType = ITradeCondition.enuConditionType.ConditionType_VirtualStopAndOrder Then
            ' The stored parameters go into the new stop only where the names match by index; the
            ' clone's Stop setter then refreshes the clone's snapshot from that stop.
            If oCondition.VirtualType = ITradeCondition.enuVirtualType.VirtualType_Stop Then
                If Not mtStopInfo.sName Is Nothing Then
                    If mtStopInfo.sName.Length > 0 Then
                        If Not colStops Is Nothing Then
                            If colStops.ContainsKey(mtStopInfo.sName) Then
                                oStop = oOTUtility.CreateStop(CStr(colStops.Item(mtStopInfo.sName)))
                            End If
                        End If
                        If Not oStop Is Nothing Then
                            If oStop.Compiled Then
                                For nIndex = 0 To mtStopInfo.nNumParams - 1
                                    If StrComp(mtStopInfo.asParamNames(nIndex), oStop.ParameterName(nIndex), CompareMethod.Text) = 0 Then
                                        oStop.ParameterValue(nIndex) = mtStopInfo.afParamValues(nIndex)
                                    End If
                                Next
                                oStop.EntryCalcOption = mtStopInfo.nEntryCalcOption
                                oStop.UseClosePrice = mtStopInfo.bUseClosePrice
                                oStop.Unit = mtStopInfo.nUnit
                                oCondition.Stop = oStop
                            Else
                                oCondition.StopInfo = mtStopInfo
                            End If
                        Else
                            oCondition.StopInfo = mtStopInfo
                        End If
                    End If
                End If
            End If
        End If
        ' Copied through the interface properties; PriorDateModified, PriorModifiedEntry and
        ' AdjustedOffset are not among them, so the clone keeps their defaults.
        oCondition.ModifiedEntry = mdModifiedEntry
        oCondition.ConditionMet = mbConditionMet
        oCondition.Satisfied = mbSatisfied
        oCondition.DateSatisfied = mdDateSatisfied
        oCondition.DateModified = mdDateModified
        oCondition.NextStep = mnNextStep
        oCondition.VBARule = msVBARule
        oCondition.StopAlwaysActive = mbStopAlwaysActive
        oCondition.SimBasedTesting = mbSimBasedTesting
        oCondition.TestStopDuringTradingSession = mbTestStopInSession
        oCondition.Adjusting = mbAdjusting
        oCondition.Saved = mbSaved
        Return oCondition

    End Function

    ''' <summary>
    ''' Orders two conditions field by field and stops at the first difference. Each step calls the
    ''' other condition's value CompareTo this one's, so a positive result means the other side's
    ''' value is larger. With bInvertFormulae, the other rule is compared against this rule after
    ''' CVBAUtils.InvertVBAFormula. 0 means every field, the stop and each order at the same
    ''' position matched.
    ''' </summary>
    Private Function CompareTo(ByVal oTradeCondition As ITradeCondition, _
                               ByVal bInvertFormulae As Boolean) As Integer Implements ITradeCondition.CompareTo
        Dim nIndex As Integer
        Dim nResult As Integer

        nResult = oTradeCondition.ConditionMet.CompareTo(mbConditionMet)
        If nResult <> 0 Then
            Return nResult
        End If
        nResult = oTradeCondition.ConditionType.CompareTo(mnConditionType)
        If nResult <> 0 Then
            Return nResult
        End If
        nResult = oTradeCondition.DateModified.CompareTo(mdDateModified)
        If nResult <> 0 Then
            Return nResult
        End If
        nResult = oTradeCondition.DateSatisfied.CompareTo(mdDateSatisfied)
        If nResult <> 0 Then
            Return nResult
        End If
        nResult = oTradeCondition.StopAlwaysActive.CompareTo(mbStopAlwaysActive)
        If nResult <> 0 Then
            Return nResult
        End If
        nResult = oTradeCondition.NextStep.CompareTo(mnNextStep)
        If nResult <> 0 Then
            Return nResult
        End If
        nResult = oTradeCondition.Satisfied.CompareTo(mbSatisfied)
        If nResult <> 0 Then
            Return nResult
        End If
        nResult = oTradeCondition.VirtualType.CompareTo(mnVirtualType)
        If nResult <> 0 Then
            Return nResult
        End If
        nResult = oTradeCondition.SimBasedTesting.CompareTo(mbSimBasedTesting)
        If nResult <> 0 Then
            Return nResult
        End If
        nResult = oTradeCondition.TestStopDuringTradingSession.CompareTo(mbTestStopInSession)
        If nResult <> 0 Then
            Return nResult
        End If
        nResult = oTradeCondition.Saved.CompareTo(mbSaved)
        If nResult <> 0 Then
            Return nResult
        End If
        ' A rule present on only one side gives -1 whichever side has it; Nothing and an empty
        ' string count as different here.
        If ((oTradeCondition.VBARule Is Nothing) And (Not msVBARule Is Nothing)) Or _
            ((msVBARule Is Nothing) And (Not oTradeCondition.VBARule Is Nothing)) Then
            Return -1
        End If
        ' When both rules are Nothing, nResult is still the 0 left by the Saved comparison, and
        ' the checks go on to the stop.
        If (Not oTradeCondition.VBARule Is Nothing) And (Not msVBARule Is Nothing) Then
            If bInvertFormulae Then
                nResult = oTradeCondition.VBARule.CompareTo(CVBAUtils.InvertVBAFormula(msVBARule))
            Else
                nResult = oTradeCondition.VBARule.CompareTo(msVBARule)
            End If
        End If
        If nResult <> 0 Then
            Return nResult
        End If
        ' The same one-sided check applies to the stop: a stop present on only one side gives -1.
        If ((oTradeCondition.Stop Is Nothing) And (Not moStop Is Nothing)) Or _
            ((moStop Is Nothing) And (Not oTradeCondition.Stop Is Nothing)) Then
            Return -1
        End If
        If (Not oTradeCondition.Stop Is Nothing) And (Not moStop Is Nothing) Then
            nResult = oTradeCondition.Stop.CompareTo(moStop)
            If nResult <> 0 Then
                Return nResult
            End If
            ' Beyond the stop's own CompareTo, the unit, entry option and close-price flag are
            ' compared explicitly.
            nResult = oTradeCondition.Stop.Unit.CompareTo(moStop.Unit)
            If nResult <> 0 Then
                Return nResult
            End If
            nResult = oTradeCondition.Stop.EntryCalcOption.CompareTo(moStop.EntryCalcOption)
            If nResult <> 0 Then
                Return nResult
            End If
            nResult = oTradeCondition.Stop.UseClosePrice.CompareTo(moStop.UseClosePrice)
            If nResult <> 0 Then
                Return nResult
            End If
        End If
        nResult = oTradeCondition.Orders.Count.CompareTo(mlistOrders.Count)
        If nResult <> 0 Then
            Return nResult
        End If
        ' Orders are compared pairwise by position, so the same orders held in a different
        ' sequence count as different.
        For nIndex = 0 To oTradeCondition.Orders.Count - 1
            nResult = oTradeCondition.Orders.Item(nIndex).CompareTo(mlistOrders.Item(nIndex))
            If nResult <> 0 Then
                Return nResult
            End If
        Next
        Return nResult

    End Function

    ''' <summary>
    ''' Returns False, with a translated message in sError, for the first rule broken. The condition
    ''' type must be set. NextStep must lie between 0 and nTotalSteps - 1 and, unless it is 0, come
    ''' after the current step. A stop condition needs a stop, and on step 0 a price-based stop may
    ''' not take its level from the entry. A script condition needs a non-empty rule.
    ''' </summary>
    Private Function ValidateCondition(ByVal nCurrentStep As Integer, _
                                       ByVal nCurrentCondition As Integer, _
                                       ByVal nTotalSteps As Integer, _
                                       ByVal bCustom As Boolean, _
                                       ByRef sError As String) As Boolean Implements ITradeCondition.ValidateCondition
        If mnConditionType = ITradeCondition.enuConditionType.ConditionType_None Then
            sError = TL("A condition in your plan does not have a virtual stop or order.") & vbCrLf & TL("Make sure it is either removed or setup properly before saving the trade plan.")
            Return False
        Else
            ' Example with nTotalSteps 5 and nCurrentStep 2: NextStep 0, 3 and 4 pass, while 1, 2
            ' and 5 fail.
            If (mnNextStep > nTotalSteps - 1) Or ((mnNextStep <= nCurrentStep) And mnNextStep <> 0) Then
                sError = TL("A step in your plan has an invalid Next Step value.") & vbCrLf & TL("Make sure it refers to a valid step number.")
                Return False
            Else
                If (mnConditionType = ITradeCondition.enuConditionType.ConditionType_Stop) Or (mnConditionType = ITradeCondition.enuConditionType.ConditionType_VirtualStopAndOrder) Then
                    If mnVirtualType = ITradeCondition.enuVirtualType.VirtualType_Stop Then
                        If moStop Is Nothing Then
                            sError = TL("No stop is set for a stop based condition.")
                            Return False
                        Else
                            If nCurrentStep = 0 Then
                                If moStop.PriceBased And moStop.EntryCalcOption = INSStops.enuEntryCalcOptions.EntryCalcOption_EntryLevel Then
                                    sError = TL("A condition in your plan is invalid because you cannot base the stop level on entry level as you are not entered at that point.")
                                    Return False
                                End If
                            End If
                        End If
                    Else
                        If mnVirtualType = ITradeCondition.enuVirtualType.VirtualType_OmniScript Then
                            If msVBARule Is Nothing Then
                                sError = TL("A VBA rule has not been set for a condition in your plan.")
                                Return False
                            Else
                                If msVBARule.Length = 0 Then
                                    sError = TL("A VBA rule has not been set for a condition in your plan.")
                                    Return False
                                End If
                            End If
                        End If
                    End If
                End If
                Return True
                
            End If

        End If

    End Function

    Private Sub RefreshStopInfo() Implements ITradeCondition.RefreshStopInfo
        UpdateStopInfo(moStop)
    End Sub

    ''' <summary>
    ''' True when an order or the stop derives its price from current market data. For an order,
    ''' that means a stop or limit offset with a unit other than none or a specific price and a
    ''' direction other than unspecified or at market. For the stop, it means a named stop whose
    ''' entry option is not EntryLevel.
    ''' </summary>
    Private Function NeedsCurrentData() As Boolean Implements ITradeCondition.NeedsCurrentData
        Dim oOrder As ITradePlanOrder
        Dim oStopInfo As ITradeCondition.TypeStopInfo
        
        If Me.ConditionType = ITradeCondition.enuConditionType.ConditionType_VirtualStopAndOrder Or Me.ConditionType = ITradeCondition.enuConditionType.ConditionType_Order Then
            For Each oOrder In mlistOrders
                If COrderUtils.IsStopOrder(oOrder.OrderType) Then
                    ' An offset given as a specific price never makes this True, whatever its
                    ' direction; a stop or limit order with no offset unit doesn't either.
                    If Not (oOrder.StopOffsetUnit = IOrder.enuOffsetUnit.OFFSET_UNIT_NONE Or oOrder.StopOffsetUnit = IOrder.enuOffsetUnit.OFFSET_UNIT_SPECIFIC_PRICE) Then
                        If oOrder.StopOffsetDirection <> IOrder.enuOffsetDirection.OFFSET_DIRECTION_UNSPECIFIED Then
                            If oOrder.StopOffsetDirection <> IOrder.enuOffsetDirection.OFFSET_DIRECTION_AT_MARKET Then
                                Return True
                            End If
                        End If
                    End If
                End If
                If COrderUtils.IsLimitOrder(oOrder.OrderType) Then
                    If Not (oOrder.LimitOffsetUnit = IOrder.enuOffsetUnit.OFFSET_UNIT_NONE Or oOrder.LimitOffsetUnit = IOrder.enuOffsetUnit.OFFSET_UNIT_SPECIFIC_PRICE) Then
                        If oOrder.LimitOffsetDirection <> IOrder.enuOffsetDirection.OFFSET_DIRECTION_UNSPECIFIED Then
                            If oOrder.LimitOffsetDirection <> IOrder.enuOffsetDirection.OFFSET_DIRECTION_AT_MARKET Then
                                Return True
                            End If
                        End If
                    End If
                End If

            Next
        End If
        If Me.ConditionType = ITradeCondition.enuConditionType.ConditionType_VirtualStopAndOrder Or Me.ConditionType = ITradeCondition.enuConditionType.ConditionType_Stop Then
            oStopInfo = Me.StopInfo
            ' Only a stop with a name counts, so a snapshot that was never filled in does not.
            If Not oStopInfo.sName Is Nothing Then
                If StopInfo.nEntryCalcOption <> INSStops.enuEntryCalcOptions.EntryCalcOption_EntryLevel Then
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Filled orders are skipped, so a condition whose adjustable orders have all filled returns
    ''' False.
    ''' </summary>
    Private Function HasAdjustableOrders() As Boolean Implements ITradeCondition.HasAdjustableOrders
        Dim oOrder As ITradePlanOrder
        For Each oOrder In mlistOrders
            If Not oOrder.OrderFilled Then
                If COrderUtils.IsAdjustable(oOrder.OrderType) Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Case-insensitive match that returns the first order found, or Nothing when none matches.
    ''' </summary>
    Private Function OrderByNumber(ByVal sOrderNumber As String) As ITradePlanOrder Implements ITradeCondition.OrderByNumber
        Dim oOrder As ITradePlanOrder

        For Each oOrder In mlistOrders
            If StrComp(oOrder.OrderNumber, sOrderNumber, CompareMethod.Text) = 0 Then
                Return oOrder
            End If
        Next
        Return Nothing
    End Function

    Private Function OrderByToken(ByVal sOrderToken As String) As ITradePlanOrder Implements ITradeCondition.OrderByToken
        Dim oOrder As ITradePlanOrder

        For Each oOrder In mlistOrders
            If StrComp(oOrder.OrderToken, sOrderToken, CompareMethod.Text) = 0 Then
                Return oOrder
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Removes at most the first match; the removal happens after the loop because a List(Of T)
    ''' throws if it is changed during For Each.
    ''' </summary>
    Private Sub RemoveOrderByNumber(ByVal sOrderNumber As String) Implements ITradeCondition.RemoveOrderByNumber
        Dim oFoundOrder As ITradePlanOrder = Nothing

        For Each oOrder As ITradePlanOrder In mlistOrders
            If StrComp(oOrder.OrderNumber, sOrderNumber, CompareMethod.Text) = 0 Then
                oFoundOrder = oOrder
                Exit For
            End If
        Next
        If Not oFoundOrder Is Nothing Then
            mlistOrders.Remove(oFoundOrder)
        End If
    End Sub

    Private Sub RemoveOrderByToken(ByVal sOrderToken As String) Implements ITradeCondition.RemoveOrderByToken
        Dim oFoundOrder As ITradePlanOrder = Nothing

        For Each oOrder As ITradePlanOrder In mlistOrders
            If StrComp(oOrder.OrderToken, sOrderToken, CompareMethod.Text) = 0 Then
                oFoundOrder = oOrder
                Exit For
            End If
        Next
        If Not oFoundOrder Is Nothing Then
            mlistOrders.Remove(oFoundOrder)
        End If
    End Sub

    ''' <summary>
    ''' The new list holds the same order objects, so changes to an order show in mlistOrders, but
    ''' adding to or removing from the returned list does not.
    ''' </summary>
    Private Function SubmittedOrders() As List(Of ITradePlanOrder) Implements ITradeCondition.SubmittedOrders
        Dim oSubmittedOrders As List(Of ITradePlanOrder)
        Dim oOrder As ITradePlanOrder

        oSubmittedOrders = New List(Of ITradePlanOrder)
        For Each oOrder In mlistOrders
            If oOrder.OrderSubmitted Then
                oSubmittedOrders.Add(oOrder)
            End If
        Next
        Return oSubmittedOrders

    End Function

    Private Function ExecutedOrders() As List(Of ITradePlanOrder) Implements ITradeCondition.ExecutedOrders
        Dim oExecutedOrders As List(Of ITradePlanOrder)
        Dim oOrder As ITradePlanOrder

        oExecutedOrders = New List(Of ITradePlanOrder)
        For Each oOrder In mlistOrders
            If oOrder.OrderFilled Then
                oExecutedOrders.Add(oOrder)
            End If
        Next
        Return oExecutedOrders
    End Function

    Private Function LegOrders(ByVal nLegID As Integer) As List(Of ITradePlanOrder) Implements ITradeCondition.LegOrders
        Dim oLegOrders As List(Of ITradePlanOrder)
        Dim oOrder As ITradePlanOrder

        oLegOrders = New List(Of ITradePlanOrder)
        For Each oOrder In mlistOrders
            If oOrder.LegID = nLegID Then
                oLegOrders.Add(oOrder)
            End If
        Next
        Return oLegOrders
    End Function

    ''' <summary>
    ''' Returns the live list: Clone adds to it directly, and any change a caller makes alters this
    ''' condition.
    ''' </summary>
    Private Function Orders() As System.Collections.Generic.List(Of ITradePlanOrder) Implements ITradeCondition.Orders
        Return mlistOrders
    End Function

    Private Function OrdersCopy() As List(Of ITradePlanOrder) Implements ITradeCondition.OrdersCopy
        Dim listOrders As New List(Of ITradePlanOrder)
        listOrders.AddRange(mlistOrders)
        Return listOrders
    End Function

    ''' <summary>
    ''' Groups orders by action in four passes: open long, open short, close long, close short,
    ''' keeping list order within each group. Orders with any other action, such as Default, are
    ''' left out. Example: CloseLong A, OpenShort B, OpenLong C gives C, B, A.
    ''' </summary>
    Private Function OrdersCopyOpeningFirst() As List(Of ITradePlanOrder) Implements ITradeCondition.OrdersCopyOpeningFirst
        Dim listOrders As New List(Of ITradePlanOrder)

        For Each oOrder In mlistOrders
            If oOrder.OrderAction = IOrder.enuOrderAction.OrderAction_OpenLong Then
                listOrders.Add(oOrder)
            End If
        Next
        For Each oOrder In mlistOrders
            If oOrder.OrderAction = IOrder.enuOrderAction.OrderAction_OpenShort Then
                listOrders.Add(oOrder)
            End If
        Next
        For Each oOrder In mlistOrders
            If oOrder.OrderAction = IOrder.enuOrderAction.OrderAction_CloseLong Then
                listOrders.Add(oOrder)
            End If
        Next
        For Each oOrder In mlistOrders
            If oOrder.OrderAction = IOrder.enuOrderAction.OrderAction_CloseShort Then
                listOrders.Add(oOrder)
            End If
        Next
        Return listOrders

    End Function

    ''' <summary>
    ''' Same grouping with the closing actions first: close long, close short, open long, open
    ''' short.
    ''' </summary>
    Private Function OrdersCopyClosingFirst() As System.Collections.Generic.List(Of ITradePlanOrder) Implements ITradeCondition.OrdersCopyClosingFirst
        Dim listOrders As New List(Of ITradePlanOrder)

        For Each oOrder In mlistOrders
            If oOrder.OrderAction = IOrder.enuOrderAction.OrderAction_CloseLong Then
                listOrders.Add(oOrder)
            End If
        Next
        For Each oOrder In mlistOrders
            If oOrder.OrderAction = IOrder.enuOrderAction.OrderAction_CloseShort Then
                listOrders.Add(oOrder)
            End If
        Next
        For Each oOrder In mlistOrders
            If oOrder.OrderAction = IOrder.enuOrderAction.OrderAction_OpenLong Then
                listOrders.Add(oOrder)
            End If
        Next
        For Each oOrder In mlistOrders
            If oOrder.OrderAction = IOrder.enuOrderAction.OrderAction_OpenShort Then
                listOrders.Add(oOrder)
            End If
        Next
        Return listOrders
    End Function

    ''' <summary>
    ''' Groups by side instead: open long, close long, close short, then open short.
    ''' </summary>
    Private Function OrdersCopyLongFirst() As System.Collections.Generic.List(Of ITradePlanOrder) Implements ITradeCondition.OrdersCopyLongFirst
        Dim listOrders As New List(Of ITradePlanOrder)

        For Each oOrder In mlistOrders
            If oOrder.OrderAction = IOrder.enuOrderAction.OrderAction_OpenLong Then
                listOrders.Add(oOrder)
            End If
        Next
        For Each oOrder In mlistOrders
            If oOrder.OrderAction = IOrder.enuOrderAction.OrderAction_CloseLong Then
                listOrders.Add(oOrder)
            End If
        Next
        For Each oOrder In mlistOrders
            If oOrder.OrderAction = IOrder.enuOrderAction.OrderAction_CloseShort Then
                listOrders.Add(oOrder)
            End If
        Next
        For Each oOrder In mlistOrders
            If oOrder.OrderAction = IOrder.enuOrderAction.OrderAction_OpenShort Then
                listOrders.Add(oOrder)
            End If
        Next
        Return listOrders

    End Function

    Private Property ConditionType() As ITradeCondition.enuConditionType Implements ITradeCondition.ConditionType
        Get
            Return mnConditionType
        End Get
        Set(ByVal Value As ITradeCondition.enuConditionType)
            mnConditionType = Value
        End Set
    End Property

    Private Property [VirtualType]() As ITradeCondition.enuVirtualType Implements ITradeCondition.VirtualType
        Get
            Return mnVirtualType
        End Get
        Set(ByVal Value As ITradeCondition.enuVirtualType)
            mnVirtualType = Value
        End Set
    End Property

    Private Property ConditionMet() As Boolean Implements ITradeCondition.ConditionMet
        Get
            Return mbConditionMet
        End Get
        Set(ByVal Value As Boolean)
            mbConditionMet = Value
        End Set
    End Property

    Private Property Satisfied() As Boolean Implements ITradeCondition.Satisfied
        Get
            Return mbSatisfied
        End Get
        Set(ByVal Value As Boolean)
            mbSatisfied = Value
        End Set
    End Property

    Private Property DateSatisfied() As Date Implements ITradeCondition.DateSatisfied
        Get
            Return mdDateSatisfied
        End Get
        Set(ByVal Value As Date)
            mdDateSatisfied = Value
        End Set
    End Property

    Private Property DateModified() As Date Implements ITradeCondition.DateModified
        Get
            Return mdDateModified
        End Get
        Set(ByVal Value As Date)
            mdDateModified = Value
        End Set
    End Property

    Private Property PriorDateModified() As Date Implements ITradeCondition.PriorDateModified
        Get
            Return mdPriorDateModified
        End Get
        Set(ByVal Value As Date)
            mdPriorDateModified = Value
        End Set
    End Property

    Private Property ModifiedEntry() As Double Implements ITradeCondition.ModifiedEntry
        Get
            Return mdModifiedEntry
        End Get
        Set(ByVal Value As Double)
            mdModifiedEntry = Value

        End Set
    End Property

    Private Property PriorModifiedEntry() As Double Implements ITradeCondition.PriorModifiedEntry
        Get
            Return mdPriorModifiedEntry
        End Get
        Set(ByVal Value As Double)
            mdPriorModifiedEntry = Value
        End Set
    End Property

    Private Property [Stop]() As CStopBase Implements ITradeCondition.Stop
        Get
            Return moStop
        End Get
        Set(ByVal Value As CStopBase)
            moStop = Value
            ' Setting the stop also refreshes the snapshot, but only a compiled stop changes it;
            ' setting Nothing keeps the old snapshot.
            UpdateStopInfo(Value)
        End Set
    End Property

    Private Property StopInfo() As ITradeCondition.TypeStopInfo Implements ITradeCondition.StopInfo
        Get
            Return mtStopInfo
        End Get
        Set(ByVal Value As ITradeCondition.TypeStopInfo)
            ' Replaces the snapshot without touching moStop, so the two can differ until the next
            ' UpdateStopInfo.
            mtStopInfo = Value
        End Set
    End Property

    Private Property NextStep() As Integer Implements ITradeCondition.NextStep
        Get
            Return mnNextStep
        End Get
        Set(ByVal Value As Integer)
            mnNextStep = Value
        End Set
    End Property

    Private Property VBARule() As String Implements ITradeCondition.VBARule
        Get
            Return msVBARule
        End Get
        Set(ByVal Value As String)
            msVBARule = Value
        End Set
    End Property

    Private Property StopAlwaysActive() As Boolean Implements ITradeCondition.StopAlwaysActive
        Get
            Return mbStopAlwaysActive
        End Get
        Set(ByVal Value As Boolean)
            mbStopAlwaysActive = Value

        End Set
    End Property

    Private Property SimBasedTesting() As Boolean Implements ITradeCondition.SimBasedTesting
        Get
            Return mbSimBasedTesting
        End Get
        Set(ByVal Value As Boolean)
            mbSimBasedTesting = Value

        End Set
    End Property

    Private Property TestStopDuringTradingSession() As Boolean Implements ITradeCondition.TestStopDuringTradingSession
        Get
            Return mbTestStopInSession
        End Get
        Set(ByVal Value As Boolean)
            mbTestStopInSession = Value

        End Set
    End Property

    Private Property Adjusting() As Boolean Implements ITradeCondition.Adjusting
        Get
            ' True when the flag is set or any order is adjusting; setting the flag to False does
            ' not hide orders that are adjusting.
            If mbAdjusting = False Then
                If IsOrderAdjusting() = False Then
                    Return False
                End If
            End If
            Return True
        End Get
        Set(ByVal value As Boolean)
            mbAdjusting = value
        End Set
    End Property

    Private Property AdjustedOffset() As Double Implements ITradeCondition.AdjustedOffset
        Get
            Return mdAdjustedOffset
        End Get
        Set(ByVal value As Double)
            mdAdjustedOffset = value
        End Set
    End Property

    Private Property Saved() As Boolean Implements ITradeCondition.Saved
        Get
            Return mbSaved
        End Get
        Set(ByVal Value As Boolean)
            mbSaved = Value
        End Set
    End Property

    ''' <summary>
    ''' ConditionType_None and any value not listed fall into the last case, whose text includes the
    ''' numeric value.
    ''' </summary>
    Friend Overloads Shared Function ConditionTypeToString(ByVal nConditionType As ITradeCondition.enuConditionType) As String
        Select Case nConditionType
            Case ITradeCondition.enuConditionType.ConditionType_Stop
                Return "Virtual Condition"
            Case ITradeCondition.enuConditionType.ConditionType_Order
                Return "Order"
            Case ITradeCondition.enuConditionType.ConditionType_VirtualStopAndOrder
                Return "Virtual Condition + Order"
            Case Else
                Return "Unknown condition type(" & CType(nConditionType, Integer) & ")"
        End Select
    End Function

#Region "VBA"

    ''' <summary>
    ''' Shared by the TestVBA methods: it gets the rule's value for every bar, then looks for the
    ''' first True from nEntryRec through nExitRec inclusive. Example: entry 10, exit 20 and a first
    ''' True at bar 14 set nExitRec to 14, set the flag and return True; with no True bar, nExitRec
    ''' and the flag are left alone and False is returned.
    ''' </summary>
    Private Function TestVBARule(ByVal oFunction As VTVBA100.CVBAFuncBool, _
                                 ByVal oDP As CNSDPBase, _
                                 ByVal oIndicators As CIndicatorLibBase, _
                                 ByVal nEntryRec As Integer, _
                                 ByVal anLongScore() As Short, _
                                 ByVal anShortScore() As Short, _
                                 ByRef nExitRec As Integer) As Boolean
        Dim abResult() As Boolean
        Dim nBar As Integer
        Dim bStatus As Boolean

        'Need the Booleandata of the vbaStep
        If Not oFunction Is Nothing Then
            ' abResult is passed without being allocated, so the scan depends on GetBooleanData
            ' filling it; the whole series from 0 to NumRec - 1 is computed, and a False return
            ' skips the scan.
            If oFunction.GetBooleanData(oDP, 0, oDP.NumRec - 1, oIndicators, anLongScore, anShortScore, abResult) Then
                For nBar = nEntryRec To nExitRec
                    If abResult(nBar) Then
                        nExitRec = nBar
                        mbConditionMet = True
                        bStatus = True
                        Exit For
                    End If
                Next
            End If
            ' Disposed whether or not data came back.
            oFunction.Dispose()
        End If
        Return bStatus
    End Function
#End Region

    ''' <summary>
    ''' Copies a compiled stop into the snapshot; Nothing or an uncompiled stop leaves the snapshot
    ''' as it was, which keeps the loaded settings for a stop that could not be built.
    ''' </summary>
    Private Sub UpdateStopInfo(ByVal oStop As CStopBase)
        Dim nIndex As Integer

        If Not oStop Is Nothing Then
            If oStop.Compiled Then
                mtStopInfo.sName = oStop.Name
                If oStop.NumParameters > 0 Then
                    mtStopInfo.nNumParams = oStop.NumParameters
                    ReDim mtStopInfo.asParamNames(mtStopInfo.nNumParams - 1)
                    ReDim mtStopInfo.afParamValues(mtStopInfo.nNumParams - 1)
                    For nIndex = 0 To mtStopInfo.nNumParams - 1
                        mtStopInfo.asParamNames(nIndex) = oStop.ParameterName(nIndex)
                        mtStopInfo.afParamValues(nIndex) = oStop.ParameterValue(nIndex)
                    Next
                Else
                    mtStopInfo.nNumParams = 0
                    ' ReDim to -1 gives empty arrays rather than Nothing, so a zero-parameter
                    ' snapshot still has arrays to read.
                    ReDim mtStopInfo.asParamNames(-1)
                    ReDim mtStopInfo.afParamValues(-1)
                End If
                mtStopInfo.nEntryCalcOption = oStop.EntryCalcOption
                mtStopInfo.bUseClosePrice = oStop.UseClosePrice
                mtStopInfo.nUnit = oStop.Unit
            End If
        End If
    End Sub

    ''' <summary>
    ''' Determine if any order is adjusting
    ''' </summary>
    Private Function IsOrderAdjusting() As Boolean
        For Each oOrder In mlistOrders
            If oOrder.Adjusting Then
                Return True
            End If
        Next
        Return False
    End Function
End Class
