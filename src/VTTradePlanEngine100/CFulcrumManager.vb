' Keeps the fulcrums of one broker client: lines drawn between two chart anchors that arm when
' price reaches a cushion band around the line, and then fire a trade plan when price crosses a
' trading level. Stored fulcrums are loaded from the brokerage database into two sorted lists, one
' mapping a symbol key to fulcrum IDs and one mapping each ID to its fulcrum, and the manager
' registers for each symbol's data. ProcessFulcrums runs on ticks and analysis votes once the list
' form's OnActivateFulcrums event has switched processing on. Editor and list form events drive
' creating, editing, cancelling and deleting; every change passes through CalculateFulcrumLevels
' and AnalyzeFulcrum before it is written to the database, the list and the chart graph. Only one
' edit session exists at a time: a non-Nothing moFulcrumEditor marks it, and each handler that
' ends a session clears it.
Imports System.Runtime.InteropServices
Imports DravoNo
Imports EvveRen
Imports VTUtility100

Public Class CFulcrumManager
   Implements IFulcrumManager, IOTDataNotify, INSAnalyzeNotify, IDisposable

#Region "Constants"

   ''' <summary>
   ''' All settings keys live under one section and are shared by LoadFulcrumDefaults and
   ''' UpdateFulcrumDefaults; changing a key string leaves previously saved defaults unread, and
   ''' loading then uses the built-in fallback values instead.
   ''' </summary>
   Private Const INI_SECTION_FULCRUM_SETTINGS As String = "Fulcrum Settings"
   Private Const INI_ITEM_ARMED_RULE As String = "Armed Rule"
   Private Const INI_ITEM_TRADE_RULE As String = "Trade Rule"
   Private Const INI_ITEM_ALWAYS_ACTIVE As String = "Always Active"
   Private Const INI_ITEM_ATR_PERIODS As String = "ATR Periods"
   Private Const INI_ITEM_PERIODS_ACTIVE As String = "Periods Active"
   Private Const INI_ITEM_FULCRUM_CUSHION As String = "Fulcrum Cushion"
   Private Const INI_ITEM_FULCRUM_CUSHION_UNIT As String = "Fulcrum Cushion Unit"
   Private Const INI_ITEM_FULCRUM_CUSHION_ACTIVE As String = "Fulcrum Cushion Active"
   Private Const INI_ITEM_TRADING_CUSHION As String = "Trading Cushion"
   Private Const INI_ITEM_TRADING_CUSHION_UNIT As String = "Trading Cushion Unit"
   Private Const INI_ITEM_TRADING_CUSHION_ACTIVE As String = "Trading Cushion Active"
   Private Const INI_ITEM_REACTIVATE_COUNT As String = "ReActivate Count"
   Private Const INI_ITEM_ARM_WITHIN_ZONE As String = "Arm Within Zone"

#End Region

#Region "Member Variables"

   ''' <summary>
   ''' Broker client whose Name scopes the stored fulcrums and whose default account is given to new
   ''' ones; NotifyTick and NotifyVote also ask it whether the current utility mode is supported
   ''' before any processing.
   ''' </summary>
   Private moClient As IBrokerClient
   Private moOTUtility As IOTUtility
   Private moTradePlanManager As ITradePlanManager
   Private moDataManager As IDataManager
   Private moAnalyzeManager As IAnalyzeManager

   ''' <summary>
   ''' Non-Nothing while an edit session is open; AddFulcrum and EditFulcrum refuse to start a
   ''' second session and bring this one to the front instead. Because it is WithEvents, setting it
   ''' to Nothing also detaches the editor handlers below.
   ''' </summary>
   Private WithEvents moFulcrumEditor As frmEditFulcrum
   Private WithEvents moFulcrumList As frmFulcrumList
   ''' <summary>
   ''' Only set while the modal dialog in EditStrategyFulcrum is shown, then disposed and cleared.
   ''' </summary>
   Private WithEvents moFulcrumBlock As frmBlockFulcrum

   ''' <summary>
   ''' Database gateway for this client's fulcrums; every persisted change goes through its
   ''' AddFulcrum, UpdateFulcrum, RemoveFulcrum or RemoveFulcrums.
   ''' </summary>
   Private moFulcrumData As CFulcrumData

   ''' <summary>
   ''' Maps a CFulcrumUtil.CollectionKey built from symbol, country, exchange and symbol type to an
   ''' ArrayList of fulcrum IDs, so a tick for one symbol finds its fulcrums without scanning all of
   ''' them; AddToCache and RemoveFromCache keep it in step with mcolFulcrums.
   ''' </summary>
   Private mcolFulcrumTracker As SortedList
   ''' <summary>
   ''' Maps FulcrumID to the live IFulcrum object. The same SortedList instance is handed to the
   ''' list form at construction and returned by Fulcrums, so changes made here are seen there
   ''' without copying.
   ''' </summary>
   Private mcolFulcrums As SortedList

   ''' <summary>
   ''' Gate for ProcessFulcrums. It starts False and changes only through the list form's
   ''' OnActivateFulcrums event, so no fulcrum is evaluated or fired until that event turns
   ''' processing on.
   ''' </summary>
   Private mbActive As Boolean
   Private mbDisposed As Boolean

#End Region

#Region "Construction"

   ''' <summary>
   ''' Sets up the fulcrums of a broker client: their data in the brokerage database (sDBPath),
   ''' the caches filled from it, the list window, and the data and analysis registrations that
   ''' bring the ticks ProcessFulcrums works on.
   ''' </summary>
   Public Sub New(ByVal oClient As IBrokerClient, ByVal oTradePlanManager As ITradePlanManager, ByVal oOTUtility As IOTUtility, _
                  ByVal oDataManager As IDataManager, ByVal oAnalyzeManager As IAnalyzeManager, ByVal sDBPath As String)

      moClient = oClient
      moTradePlanManager = oTradePlanManager
      moOTUtility = oOTUtility
      moDataManager = oDataManager
      moAnalyzeManager = oAnalyzeManager
      mcolFulcrumTracker = New SortedList
      mcolFulcrums = New SortedList
      moFulcrumData = New CFulcrumData(sDBPath)

      ' General data and analysis registrations come first; per-symbol data registrations follow
      ' inside AddToCache as each stored fulcrum is loaded.
      If moDataManager IsNot Nothing Then moDataManager.AddNotify(Me)
      If moAnalyzeManager IsNot Nothing Then moAnalyzeManager.Notify(Me)
      ' Without a client nothing is loaded and both caches stay empty; LoadFulcrums is keyed by
      ' the client name, so each broker sees only its own fulcrums.
      If moClient IsNot Nothing Then InitializeCache(moFulcrumData.LoadFulcrums(moClient.Name))

      moFulcrumList = New frmFulcrumList
      ' The list form receives the very SortedList used as the ID cache, and only after loading,
      ' so it starts with every stored fulcrum and sees later cache changes.
      moFulcrumList.Initialize(mcolFulcrums, 0)

   End Sub

#End Region

#Region "IDisposable"

   Public Sub Dispose() Implements IDisposable.Dispose

      Dispose(True)
      GC.SuppressFinalize(Me)

   End Sub

   ''' <summary>
   ''' Standard dispose pattern: the forms, the database object and the registrations are released
   ''' only when called through Dispose, and mbDisposed makes repeated calls do nothing.
   ''' </summary>
   Protected Overridable Sub Dispose(ByVal bDisposing As Boolean)

      If Not mbDisposed Then
         If bDisposing Then

            ' The list form is shut down before being disposed, and both managers are unregistered
            ' so that no further tick or vote reaches a disposed instance.
            If moFulcrumList IsNot Nothing Then
               moFulcrumList.Shutdown()
               moFulcrumList.Dispose()
            End If

            If moFulcrumData IsNot Nothing Then
               moFulcrumData.Dispose()
            End If

            If moAnalyzeManager IsNot Nothing Then
               moAnalyzeManager.UnNotify(Me)
            End If

            If moDataManager IsNot Nothing Then
               moDataManager.RemoveNotify(Me)
            End If

            moFulcrumList = Nothing
            moFulcrumData = Nothing
            moDataManager = Nothing
            moAnalyzeManager = Nothing

         End If
      End If

      mbDisposed = True

   End Sub

#End Region

#Region "Editor Events"

   ''' <summary>
   ''' Runs when the editor confirms a new fulcrum. The fulcrum starts Active at the last bar: its
   ''' activation date is that bar's date and its full PeriodsActive window remains. Levels and the
   ''' arming test use the last bar alone, because activation and current record are the same, so
   ''' AnalyzeFulcrum may already mark it Armed before it is saved.
   ''' </summary>
   Private Sub moFulcrumEditor_OnAddFulcrum() Handles moFulcrumEditor.OnAddFulcrum

      Dim sNativeInfo As String = String.Empty
      Dim bNew As Boolean
      Dim bSaveDefaults As Boolean
      Dim dLastDate As Date
      Dim dLastPrice As Double
      Dim fOrderCushionLevel As Single
      Dim nLastRec As Integer
      Dim oDP As CNSDPBase
      Dim oFulcrum As IFulcrum
      Dim oGraph As IOTGraph

      Try

         moFulcrumEditor.GetValues(oFulcrum, oGraph, oDP, bSaveDefaults, bNew)
         ' Clearing the editor field right after reading its values ends the session. A new
         ' AddFulcrum or EditFulcrum can then open, and ActiveFulcrumExists and FulcrumState no
         ' longer report the editor's copy.
         moFulcrumEditor = Nothing

         moDataManager.GetLastBarInfo(oDP, False, nLastRec, dLastDate, dLastPrice)

         oFulcrum.State = IFulcrum.enuFulcrumState.enuActive
         oFulcrum.DateActivated = dLastDate
         oFulcrum.PeriodsRemaining = oFulcrum.PeriodsActive

         CalculateFulcrumLevels(oFulcrum, oDP, dLastDate, nLastRec)
         AnalyzeFulcrum(oFulcrum, oDP, nLastRec, nLastRec, False, fOrderCushionLevel)

         ' Graph tagging, chart registration, the list entry and caching happen only when the
         ' database add succeeds. The tag is read from FulcrumID after that add, and UpdateFulcrum
         ' and the public UpdateGraph later find the fulcrum again through this tag.
         If moFulcrumData.AddFulcrum(oFulcrum) Then
            oGraph.SetTag(oFulcrum.FulcrumID)
            moOTUtility.AddGraph(oFulcrum.Symbol, oFulcrum.Country, oFulcrum.Exchange, oFulcrum.SymbolType, oFulcrum.Periodicity, oFulcrum.Compression, oGraph)
            UpdateGraph(oDP, oGraph, oFulcrum, False)
            moFulcrumList.AddFulcrum(oFulcrum)
            ' AddToCache also registers this manager for the symbol's data, so from here on
            ' ProcessFulcrums evaluates the fulcrum.
            AddToCache(oFulcrum)
            moOTUtility.ChangeGraph(oFulcrum.Symbol, oFulcrum.Country, oFulcrum.Exchange, oFulcrum.SymbolType, oFulcrum.Periodicity, oFulcrum.Compression, oGraph)
         End If

         ' When requested, the confirmed settings become the defaults that LoadFulcrumDefaults
         ' applies to the next new fulcrum.
         If bSaveDefaults Then
            UpdateFulcrumDefaults(oFulcrum)
         End If

         ' Graph property 227 is set to True when a session opens in AddFulcrum or EditFulcrum;
         ' each path that ends a session sets it back to False.
         oGraph.SetProperties(227, False)
         moOTUtility.RefreshChart(oFulcrum.Symbol, oFulcrum.Country, oFulcrum.Exchange, oFulcrum.SymbolType)

      Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
      End Try

   End Sub

   ''' <summary>
   ''' Runs when the editor is cancelled. A new fulcrum was never saved, so its drawn graph is
   ''' deleted and the chart refreshed. For an existing fulcrum the editor worked on a clone, so
   ''' redrawing the graph from the unchanged cached object through the public UpdateGraph discards
   ''' the edits on screen.
   ''' </summary>
   Private Sub moFulcrumEditor_OnCancelEdit() Handles moFulcrumEditor.OnCancelEdit

      Dim sNativeInfo As String = String.Empty
      Dim bNew As Boolean
      Dim bSaveDefaults As Boolean
      Dim oDP As CNSDPBase
      Dim oFulcrum As IFulcrum
      Dim oGraph As IOTGraph

      Try

         moFulcrumEditor.GetValues(oFulcrum, oGraph, oDP, bSaveDefaults, bNew)
         moFulcrumEditor = Nothing

         If bNew Then
            moOTUtility.DeleteGraph(oFulcrum.Symbol, oFulcrum.Country, oFulcrum.Exchange, oFulcrum.SymbolType, oFulcrum.Periodicity, oFulcrum.Compression, oGraph)
            moOTUtility.RefreshChart(oFulcrum.Symbol, oFulcrum.Country, oFulcrum.Exchange, oFulcrum.SymbolType)
            Exit Sub
         End If

         If oGraph IsNot Nothing Then
            oGraph.SetProperties(227, False)
            ' The public overload finds the fulcrum by the graph tag in mcolFulcrums, which still
            ' holds the values from before the edit.
            UpdateGraph(oDP, oGraph)
            moOTUtility.RefreshChart(oFulcrum.Symbol, oFulcrum.Country, oFulcrum.Exchange, oFulcrum.SymbolType)
         End If

      Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
      End Try

   End Sub

   ''' <summary>
   ''' Runs when the editor confirms changes to an existing fulcrum; the editor is closed and
   ''' released first. If the fulcrum is still cached, CopyProperties is called on the edited clone
   ''' with the cached instance as argument, and from then on the cached instance is reactivated if
   ''' needed, stamped with the last bar date, recalculated, analysed over that bar, saved and
   ''' redrawn. If the fulcrum was removed meanwhile, nothing is saved and only the chart is
   ''' refreshed.
   ''' </summary>
   Private Sub moFulcrumEditor_OnUpdateFulcrum() Handles moFulcrumEditor.OnUpdateFulcrum

      Dim sNativeInfo As String = String.Empty
      Dim bNew As Boolean
      Dim bSaveDefaults As Boolean
      Dim dLastDate As Date
      Dim dLastPrice As Double
      Dim fOrderCushionLevel As Single
      Dim nLastRec As Integer
      Dim oDP As CNSDPBase
      Dim oFulcrum As IFulcrum
      Dim oEditFulcrum As IFulcrum
      Dim oGraph As IOTGraph

      Try

         moFulcrumEditor.GetValues(oEditFulcrum, oGraph, oDP, bSaveDefaults, bNew)
         moFulcrumEditor.Close()
         moFulcrumEditor = Nothing

         moDataManager.GetLastBarInfo(oDP, False, nLastRec, dLastDate, dLastPrice)

         If mcolFulcrums.Contains(oEditFulcrum.FulcrumID) Then

            oFulcrum = CType(mcolFulcrums(oEditFulcrum.FulcrumID), IFulcrum)
            oEditFulcrum.CopyProperties(oFulcrum)

            ' AnalyzeFulcrum evaluates only Active or Armed fulcrums, so a fulcrum that is not
            ' active is set back to Active.
            If Not oFulcrum.Active Then
               oFulcrum.State = IFulcrum.enuFulcrumState.enuActive
            End If

            ' Every confirmed edit restarts the activation window at the last bar; ProcessFulcrums
            ' counts PeriodsRemaining from this date.
            oFulcrum.DateActivated = dLastDate

            CalculateFulcrumLevels(oFulcrum, oDP, dLastDate, nLastRec)
            AnalyzeFulcrum(oFulcrum, oDP, nLastRec, nLastRec, False, fOrderCushionLevel)

            moFulcrumData.UpdateFulcrum(oFulcrum)
            moFulcrumList.UpdateFulcrum(oFulcrum)
            ' bEditing True makes UpdateGraph compute the end of the drawing from DateActivated
            ' plus PeriodsActive, even when the fulcrum is not active.
            UpdateGraph(oDP, oGraph, oFulcrum, True)

            If bSaveDefaults Then
               UpdateFulcrumDefaults(oFulcrum)
            End If

         End If

         If oGraph IsNot Nothing Then
            oGraph.SetProperties(227, False)
         End If

         moOTUtility.RefreshChart(oEditFulcrum.Symbol, oEditFulcrum.Country, oEditFulcrum.Exchange, oEditFulcrum.SymbolType)

      Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
      End Try

   End Sub

   ''' <summary>
   ''' Validation raised by the editor before it submits, with the result returned through the ByRef
   ''' enum. The edited fulcrum's levels are computed as of the last bar, with cushions measured at
   ''' its activation bar: the last bar for a new fulcrum, otherwise the bar matching its
   ''' DateActivated. Two ordering checks run before any analysis, and a fulcrum that would fire at
   ''' once is reported as enuFireOnSubmit rather than rejected.
   ''' </summary>
   Private Sub moFulcrumEditor_OnValidate(ByRef nValidationError As frmBlockFulcrum.enuFulcrumValidationError) Handles moFulcrumEditor.OnValidate

      Dim sNativeInfo As String = String.Empty
      Dim bNew As Boolean
      Dim bSaveDefaults As Boolean
      Dim dLastDate As Date
      Dim dLastPrice As Double
      Dim fOrderCushionLevel As Single
      Dim nActivatedRec As Integer
      Dim nLastRec As Integer
      Dim nAction As IOrder.enuOrderAction
      Dim oDP As CNSDPBase
      Dim oFulcrum As IFulcrum
      Dim oGraph As IOTGraph

      Try

         nAction = IOrder.enuOrderAction.enuNone
         ' Preset so that only the checks below can change the reported result.
         nValidationError = frmBlockFulcrum.enuFulcrumValidationError.enuNoError

         moFulcrumEditor.GetValues(oFulcrum, oGraph, oDP, bSaveDefaults, bNew)

         moDataManager.GetLastBarInfo(oDP, False, nLastRec, dLastDate, dLastPrice)

         If bNew Then
            nActivatedRec = nLastRec
         Else
            nActivatedRec = oDP.FindRecordByDate(oFulcrum.DateActivated)
         End If

         CalculateFulcrumLevels(oFulcrum, oDP, dLastDate, nActivatedRec)

         ' The trading band must reach at least as far above the line as the fulcrum band.
         ' Example: if the fulcrum upper level comes out at 100.5 and the trading upper level at
         ' 100.25, the trading cushion is rejected; with 101 the check passes.
         If oFulcrum.TradingUpperCushionLevel < oFulcrum.FulcrumUpperCushionLevel Then
            nValidationError = frmBlockFulcrum.enuFulcrumValidationError.enuTradingCushionInvalid
            Exit Sub
         End If

         ' The fulcrum upper cushion level must not lie below the line itself; for example, a line
         ' at 100 with a fulcrum upper level of 99.8 is rejected as an invalid fulcrum cushion.
         If oFulcrum.FulcrumUpperCushionLevel > oFulcrum.TradingUpperCushionLevel Or oFulcrum.FulcrumUpperCushionLevel < oFulcrum.FulcrumLevel Then
            nValidationError = frmBlockFulcrum.enuFulcrumValidationError.enuFulcrumCushionInvalid
            Exit Sub
         End If

         ' AnalyzeFulcrum runs on the editor's own object, so besides returning the action it may
         ' mark that object Armed and set its ArmedCondition.
         nAction = AnalyzeFulcrum(oFulcrum, oDP, nActivatedRec, nLastRec, False, fOrderCushionLevel)

         If nAction <> IOrder.enuOrderAction.enuNone Then
            nValidationError = frmBlockFulcrum.enuFulcrumValidationError.enuFireOnSubmit
         End If

      Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
      End Try

   End Sub

   ''' <summary>
   ''' Live preview while the editor's values change: levels are recalculated in the same way as in
   ''' OnValidate and the graph is redrawn with bEditing True. Nothing is saved and the session
   ''' stays open.
   ''' </summary>
   Private Sub moFulcrumEditor_OnUpdateGraph() Handles moFulcrumEditor.OnUpdateGraph

      Dim sNativeInfo As String = String.Empty
      Dim bNew As Boolean
      Dim bSaveDefaults As Boolean
      Dim dLastDate As Date
      Dim dLastPrice As Double
      Dim nActivatedRec As Integer
      Dim nLastRec As Integer
      Dim oDP As CNSDPBase
      Dim oFulcrum As IFulcrum
      Dim oGraph As IOTGraph

      Try

         moFulcrumEditor.GetValues(oFulcrum, oGraph, oDP, bSaveDefaults, bNew)

         moDataManager.GetLastBarInfo(oDP, False, nLastRec, dLastDate, dLastPrice)

         If bNew Then
            nActivatedRec = nLastRec
         Else
            nActivatedRec = oDP.FindRecordByDate(oFulcrum.DateActivated)
         End If

         CalculateFulcrumLevels(oFulcrum, oDP, dLastDate, nActivatedRec)

         If oGraph IsNot Nothing Then
            UpdateGraph(oDP, oGraph, oFulcrum, True)
            moOTUtility.RefreshChart(oFulcrum.Symbol, oFulcrum.Country, oFulcrum.Exchange, oFulcrum.SymbolType)
         End If

      Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
      End Try

   End Sub

#End Region

#Region "List Events"

   Private Sub moFulcrumList_OnDeleteFulcrum(ByVal nFulcrumID As Integer) Handles moFulcrumList.OnDeleteFulcrum

      Dim sNativeInfo As String = String.Empty

      Try
         DeleteFulcrum(nFulcrumID)
      Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
      End Try

   End Sub

   ''' <summary>
   ''' Deletes every cached fulcrum that is not active. The IDs are gathered first and deleted in a
   ''' second loop, because DeleteFulcrum removes entries from mcolFulcrums, which must not change
   ''' while it is being enumerated.
   ''' </summary>
   Private Sub moFulcrumList_OnDeleteAllFulcrums(ByVal bExpired As Boolean) Handles moFulcrumList.OnDeleteAllFulcrums

      Dim sNativeInfo As String = String.Empty
      Dim colFulcrumIDs As ArrayList
      Dim nFulcrumID As Integer
      Dim oFulcrum As IFulcrum

      Try

         colFulcrumIDs = New ArrayList

         For Each oFulcrum In mcolFulcrums.Values
            If Not oFulcrum.Active Then
               colFulcrumIDs.Add(oFulcrum.FulcrumID)
            End If
         Next

         For Each nFulcrumID In colFulcrumIDs
            DeleteFulcrum(nFulcrumID)
         Next

      Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
      End Try

   End Sub

   ''' <summary>
   ''' Opens the editor for a listed fulcrum only when symbol information and a data object for its
   ''' periodicity and compression are both available; otherwise nothing happens.
   ''' </summary>
   Private Sub moFulcrumList_OnEditFulcrum(ByVal nFulcrumID As Integer) Handles moFulcrumList.OnEditFulcrum

      Dim sNativeInfo As String = String.Empty
      Dim oDP As CNSDPBase
      Dim oFulcrum As IFulcrum
      Dim oSymbol As INSSymbol

      Try

         If Not mcolFulcrums.Contains(nFulcrumID) Then
            Exit Sub
         End If

         oFulcrum = CType(mcolFulcrums(nFulcrumID), IFulcrum)

         If moOTUtility.GetSymbolInfo(oFulcrum.Symbol, oFulcrum.Country, oSymbol) Then
            oDP = moDataManager.GetDP(oFulcrum.Symbol, oFulcrum.Country, oFulcrum.Exchange, oFulcrum.SymbolType, oFulcrum.Periodicity, oFulcrum.Compression)
            If oDP IsNot Nothing Then
               EditFulcrum(nFulcrumID, oSymbol, oDP, moOTUtility.ProfileName)
            End If
         End If

      Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
      End Try

   End Sub

   ''' <summary>
   ''' Switches the main chart to the symbol and bar settings carried by the clicked grid row.
   ''' </summary>
   Private Sub moFulcrumList_OnGridDoubleClick(ByVal sender As Object, ByVal e As frmFulcrumList.GridClickEventArgs) Handles moFulcrumList.OnGridDoubleClick

      Dim sNativeInfo As String = String.Empty

      Try
         moOTUtility.ReplaceChart(e.sSymbol, e.sCountry, e.sExchange, e.nSymbolType, e.nPeriodicity, e.nCompression)
      Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
      End Try

   End Sub

   ''' <summary>
   ''' mbActive is changed only here; ProcessFulcrums does nothing while it is False.
   ''' </summary>
   Private Sub moFulcrumList_OnActivateFulcrums(ByVal bActive As Boolean) Handles moFulcrumList.OnActivateFulcrums

      Dim sNativeInfo As String = String.Empty

      Try
         mbActive = bActive
      Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
      End Try

   End Sub

#End Region

#Region "IFulcrumManager"

   ''' <summary>
   ''' Returns True when a cached fulcrum for the symbol is Active or, failing that, when the open
   ''' editor holds a fulcrum for the same symbol, country, exchange and type. Names are compared
   ''' case-insensitively, and the editor's fulcrum counts whatever its state, so a fulcrum still
   ''' being created already counts as existing for that symbol.
   ''' </summary>
   Public Function ActiveFulcrumExists(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean Implements IFulcrumManager.ActiveFulcrumExists

      Dim bExists As Boolean = ActiveInCache(sSymbol, sCountry, sExchange, nSymbolType)
      Dim bDummy As Boolean
      Dim oFulcrum As IFulcrum

      If Not bExists And moFulcrumEditor IsNot Nothing Then

         ' Only the fulcrum is needed: Nothing is passed for the graph and data arguments, and
         ' both flags go into one throwaway variable.
         moFulcrumEditor.GetValues(oFulcrum, Nothing, Nothing, bDummy, bDummy)

         If oFulcrum IsNot Nothing Then
            bExists = StrComp(sSymbol, oFulcrum.Symbol, CompareMethod.Text) = 0 And _
                      StrComp(sCountry, oFulcrum.Country, CompareMethod.Text) = 0 And _
                      StrComp(sExchange, oFulcrum.Exchange, CompareMethod.Text) = 0 And _
                      nSymbolType.CompareTo(oFulcrum.SymbolType) = 0
         End If

      End If

      Return bExists

   End Function

   ''' <summary>
   ''' Starts a new fulcrum from a graph the user has just drawn. Unsupported symbol types, missing
   ''' data or an editor that is already open end the call, and the drawn graph is deleted so no
   ''' untracked line stays on the chart. Otherwise the fulcrum receives the account and symbol
   ''' identity, its two anchors from the graph, the stored defaults and the default trade plan, and
   ''' then the editor opens. Nothing is saved until the editor raises OnAddFulcrum.
   ''' </summary>
   Public Sub AddFulcrum(ByVal oGraph As IOTGraph, ByVal oSymbol As INSSymbol, ByVal oDP As CNSDPBase, ByVal dCreationDate As Date, ByVal sProfile As String) Implements IFulcrumManager.AddFulcrum

      Dim dLastDate As Date
      Dim dLastPrice As Double
      Dim colTemplates As List(Of String)
      Dim nLastRec As Integer
      Dim oFulcrum As IFulcrum = New CFulcrum
      Dim oOrderSupport As IOrderSupport
      Dim oWindowInfo As IWindowInfo

      If oDP Is Nothing Then Exit Sub
      If oDP.NumRec <= 0 Then Exit Sub
      If oSymbol Is Nothing Then Exit Sub

      If oSymbol.SymbolType = enuSymbolType.enuSpread OrElse oSymbol.SymbolType = enuSymbolType.enuOptionSpread Then
         moOTUtility.DeleteGraph(oSymbol.Symbol, oSymbol.Country, oSymbol.Exchange, oSymbol.SymbolType, oDP.Periodicity, oDP.Compression, oGraph)
         MsgBox(TL("Spreads are not supported with Fulcrums at this time. "), MsgBoxStyle.Information, TL("Could not create Fulcrum"))
         Exit Sub
      End If

      If oSymbol.SymbolType = enuSymbolType.enuCustom Or oSymbol.SymbolType = enuSymbolType.enuComposite Or oSymbol.SymbolType = enuSymbolType.enuSynthetic Then
         moOTUtility.DeleteGraph(oSymbol.Symbol, oSymbol.Country, oSymbol.Exchange, oSymbol.SymbolType, oDP.Periodicity, oDP.Compression, oGraph)
         MsgBox(TL("Could not obtain symbol information for the symbol. " & vbCrLf & "Ensure this is not a composite chart or custom symbol of some kind."), MsgBoxStyle.Information, TL("Could not create Fulcrum"))
         Exit Sub
      End If

      ' Only one edit session can exist, so the open editor is brought forward and the new drawing
      ' is discarded.
      If moFulcrumEditor IsNot Nothing Then
         moFulcrumEditor.WindowState = FormWindowState.Normal
         moFulcrumEditor.BringToFront()
         moOTUtility.DeleteGraph(oSymbol.Symbol, oSymbol.Country, oSymbol.Exchange, oSymbol.SymbolType, oDP.Periodicity, oDP.Compression, oGraph)
         Exit Sub
      End If

      oFulcrum.Broker = moClient.Name
      oFulcrum.AccountName = moClient.DefaultAccount.AccountName
      oFulcrum.Symbol = oSymbol.Symbol
      oFulcrum.Country = oSymbol.Country
      oFulcrum.Exchange = oSymbol.Exchange
      oFulcrum.SymbolType = oSymbol.SymbolType
      oFulcrum.Periodicity = oDP.Periodicity
      oFulcrum.Compression = oDP.Compression

      ' Busy cursor from here on; every later exit path calls Done, including the
      ' level-calculation failure below.
      DravoNo.modMain.goMouse.Busy()

      ' The same clearing of a completed plan happens whenever a fulcrum is restarted, in
      ' EditFulcrum and in the automatic reactivation in ProcessFulcrums.
      moTradePlanManager.ClearCompletedPlan(oFulcrum.AccountName, oFulcrum.Symbol, oFulcrum.Country, oFulcrum.Exchange, oFulcrum.SymbolType)

      oGraph.SetProperties(227, True)

      ' The two anchor points of the drawn line are read as date and price pairs;
      ' CalculateFulcrumLevels passes them to COrderUtils.CalculateFulcrumLevel to get the line's
      ' level at a given date.
      oFulcrum.Date1 = CDate(oGraph.GetProperties(209))
      oFulcrum.Price1 = CSng(oGraph.GetProperties(212))
      oFulcrum.Date2 = CDate(oGraph.GetProperties(210))
      oFulcrum.Price2 = CSng(oGraph.GetProperties(213))

      ' Defaults are loaded after the anchors and before the levels, because the cushion settings
      ' they supply determine the cushion levels.
      LoadFulcrumDefaults(oFulcrum)

      oFulcrum.TradePlan = moTradePlanManager.DefaultTemplate

      oOrderSupport = moClient.OrderSupport()

      ' Data that supports options may use any template; otherwise the editor offers only stock
      ' templates.
      If oDP.SupportsOptions Then
         colTemplates = moTradePlanManager.TemplateNames()
      Else
         colTemplates = moTradePlanManager.TemplateNames(ITradePlanTemplate.enuTemplateTarget.enuStocks)
      End If

      moDataManager.GetLastBarInfo(oDP, False, nLastRec, dLastDate, dLastPrice)

      ' If no level can be derived from the anchors, the drawing is discarded and no editor opens.
      If Not CalculateFulcrumLevels(oFulcrum, oDP, dLastDate, nLastRec) Then
         moOTUtility.DeleteGraph(oSymbol.Symbol, oSymbol.Country, oSymbol.Exchange, oSymbol.SymbolType, oDP.Periodicity, oDP.Compression, oGraph)
         DravoNo.modMain.goMouse.Done()
         Exit Sub
      End If

      ' Initial trade direction: when the line is at or above the last price (the comparison
      ' within 0.00001 returns zero or more), the fulcrum trades long, otherwise short. Example: a
      ' line at 50.00 with a last price of 49.80 gives Long, and a last price of 50.20 gives
      ' Short.
      If modMathUtils.CompareSingleToDouble(oFulcrum.FulcrumLevel, dLastPrice, 0.00001) >= 0 Then
         oFulcrum.TradeCondition = IFulcrum.enuFulcrumTradeCondition.enuLong
      Else
         oFulcrum.TradeCondition = IFulcrum.enuFulcrumTradeCondition.enuShort
      End If

      moOTUtility.MainChartDetails(oWindowInfo)

      moFulcrumEditor = New frmEditFulcrum
      moFulcrumEditor.Initialize(moTradePlanManager, colTemplates, oOrderSupport, oDP, oSymbol, oFulcrum, oGraph, moClient.Name, moClient.DefaultAccount.AccountName, oWindowInfo.Handle, sProfile, True, nLastRec)

      DravoNo.modMain.goMouse.Done()

      moFulcrumEditor.Show()

   End Sub

   Public Sub BringEditorToFront() Implements IFulcrumManager.BringEditorToFront

      If moFulcrumEditor IsNot Nothing Then
         moFulcrumEditor.WindowState = FormWindowState.Normal
         moFulcrumEditor.BringToFront()
      End If

   End Sub

   ''' <summary>
   ''' Handles a fulcrum graph that was moved or resized on the chart. It first decides whether the
   ''' graph belongs to the open editor (same symbol and same tag); if not, the fulcrum is found in
   ''' the cache by the graph tag, and False is returned when the tag is unknown. The graph's
   ''' anchors, cushion sizes and units are copied into the fulcrum, its active window is derived
   ''' again from the graph's end position, and levels and arming are recomputed before the result
   ''' goes to the editor, a reopened editor, or the database.
   ''' </summary>
   Public Function UpdateFulcrum(ByVal oDP As CNSDPBase, ByVal oGraph As IOTGraph) As Boolean Implements IFulcrumManager.UpdateFulcrum

      Dim bSaveDefaults As Boolean
      Dim bEditing As Boolean
      Dim bNew As Boolean
      Dim dLastDate As Date
      Dim dLastPrice As Double
      Dim fOrderCushionLevel As Single
      Dim nLastRec As Integer
      Dim oEditGraph As IOTGraph
      Dim oFulcrum As IFulcrum
      Dim oSymbol As INSSymbol
      Dim nActivatedRec As Integer
      Dim nFulcrumID As Integer
      Dim nEndTBO As Integer

      If oDP Is Nothing OrElse oDP.NumRec <= 0 Then Return False
      If oGraph Is Nothing Then Return False

      DravoNo.modMain.goMouse.Busy()

      If moFulcrumEditor IsNot Nothing Then

         moFulcrumEditor.GetValues(oFulcrum, oEditGraph, Nothing, bSaveDefaults, bNew)

         ' The editor may hold no fulcrum or graph; bEditing then stays False and the graph is
         ' treated as belonging to a saved fulcrum.
         If Not oFulcrum Is Nothing And Not oEditGraph Is Nothing Then
            bEditing = StrComp(oDP.Symbol, oFulcrum.Symbol, CompareMethod.Text) = 0 And _
                       StrComp(oDP.Country, oFulcrum.Country, CompareMethod.Text) = 0 And _
                       StrComp(oDP.Exchange, oFulcrum.Exchange, CompareMethod.Text) = 0 And _
                       oDP.SymbolType.CompareTo(oFulcrum.SymbolType) = 0 And _
                       CInt(oEditGraph.GetTag()) = CInt(oGraph.GetTag())
         End If

      End If

      If Not bEditing Then
         nFulcrumID = CInt(oGraph.GetTag())
         If Not mcolFulcrums.Contains(nFulcrumID) Then
            DravoNo.modMain.goMouse.Done()
            Return False
         End If
         oFulcrum = CType(mcolFulcrums(nFulcrumID), IFulcrum)
      End If

      moDataManager.GetLastBarInfo(oDP, False, nLastRec, dLastDate, dLastPrice)

      oFulcrum.Date1 = CDate(oGraph.GetProperties(209))
      oFulcrum.Price1 = CSng(oGraph.GetProperties(212))
      oFulcrum.Date2 = CDate(oGraph.GetProperties(210))
      oFulcrum.Price2 = CSng(oGraph.GetProperties(213))

      oFulcrum.FulcrumCushion = CSng(oGraph.GetProperties(217))
      oFulcrum.TradingCushion = CSng(oGraph.GetProperties(216))
      oFulcrum.FulcrumCushionUnit = CType(oGraph.GetProperties(219), IOrder.enuOffsetUnit)
      oFulcrum.TradingCushionUnit = CType(oGraph.GetProperties(218), IOrder.enuOffsetUnit)

      ' A new fulcrum in the editor is activated at the last bar; any other fulcrum is located by
      ' its stored DateActivated.
      If bEditing And bNew Then
         nActivatedRec = nLastRec
      Else
         nActivatedRec = oDP.FindRecordByDate(oFulcrum.DateActivated)
      End If

      ' Graph property 228 holds the TBO where the drawing ends, as written by UpdateGraph.
      ' PeriodsActive is the distance from the activation bar's TBO to that end, and
      ' PeriodsRemaining subtracts the bars already passed. Example: an activation TBO of 120 and
      ' an end TBO of 128 give 8 periods; with the last record 3 bars after activation, 5 remain,
      ' and the count never goes below 0.
      If oFulcrum.Active And Not oFulcrum.AlwaysActive Then
         nEndTBO = CInt(oGraph.GetProperties(228))
         oFulcrum.PeriodsActive = nEndTBO - oDP.TBO(nActivatedRec)
         oFulcrum.PeriodsRemaining = Math.Max(oFulcrum.PeriodsActive - (nLastRec - nActivatedRec), 0)
      End If

      ' Moving the line makes earlier arming stale, so an Armed fulcrum drops back to Active and
      ' AnalyzeFulcrum decides arming again against the new levels.
      If oFulcrum.State = IFulcrum.enuFulcrumState.enuArmed Then
         oFulcrum.State = IFulcrum.enuFulcrumState.enuActive
      End If

      CalculateFulcrumLevels(oFulcrum, oDP, dLastDate, nActivatedRec)
      AnalyzeFulcrum(oFulcrum, oDP, nActivatedRec, nLastRec, False, fOrderCushionLevel)

      DravoNo.modMain.goMouse.Done()

      ' While editing, the editor shows the new values. An inactive saved fulcrum is opened in the
      ' editor, where EditFulcrum restarts it. An active one is saved and its list row updated
      ' directly.
      If bEditing Then
         moFulcrumEditor.RefreshValues()
      ElseIf Not oFulcrum.Active Then
         If moOTUtility.GetSymbolInfo(oFulcrum.Symbol, oFulcrum.Country, oSymbol) Then
            EditFulcrum(oFulcrum.FulcrumID, oSymbol, oDP, moOTUtility.ProfileName)
         End If
      Else
         moFulcrumData.UpdateFulcrum(oFulcrum)
         moFulcrumList.UpdateFulcrum(oFulcrum)
      End If

      Return True

   End Function

   ''' <summary>
   ''' Opens the editor on a clone of a cached fulcrum, so the cached object stays untouched until
   ''' OnUpdateFulcrum applies the edits. Returns False without opening anything when the data is
   ''' empty, the symbol is missing, an editor is already open, the ID is unknown, or the fulcrum is
   ''' inactive while an active trade plan exists for its symbol.
   ''' </summary>
   Public Function EditFulcrum(ByVal nFulcrumID As Integer, ByVal oSymbol As INSSymbol, ByVal oDP As CNSDPBase, ByVal sProfile As String) As Boolean Implements IFulcrumManager.EditFulcrum

      Dim dLastDate As Date
      Dim dLastPrice As Double
      Dim nLastRec As Integer
      Dim colTemplates As List(Of String)
      Dim oFulcrum As IFulcrum
      Dim oGraph As IOTGraph
      Dim oOrderSupport As IOrderSupport
      Dim oWindowInfo As IWindowInfo

      If oDP Is Nothing OrElse oDP.NumRec <= 0 Then Return False
      If oSymbol Is Nothing Then Return False

      If moFulcrumEditor IsNot Nothing Then
         moFulcrumEditor.WindowState = FormWindowState.Normal
         moFulcrumEditor.BringToFront()
         Return False
      End If

      If Not mcolFulcrums.Contains(nFulcrumID) Then
         Return False
      End If

      oFulcrum = CType(mcolFulcrums(nFulcrumID), IFulcrum).Clone()

      ' Editing an inactive fulcrum restarts it, which is refused while a trade plan for the same
      ' account and symbol is still running.
      If Not oFulcrum.Active And moTradePlanManager.HasActiveTradePlan(oFulcrum.AccountName, oFulcrum.Symbol, oFulcrum.Country, oFulcrum.Exchange, oFulcrum.SymbolType) Then
         MsgBox(TL("You cannot edit and activate a fulcrum when an active Trade Plan exists for this symbol: '%1'.", oFulcrum.Symbol), MsgBoxStyle.Information, TL("Active Trade Plan Exists"))
         Return False
      End If

      DravoNo.modMain.goMouse.Busy()

      ' The graph is found by the fulcrum's ID; when none exists the editor still opens with
      ' Nothing, and the cancel, update and preview handlers then skip their graph steps.
      oGraph = moOTUtility.GetGraph(oFulcrum.Symbol, oFulcrum.Country, oFulcrum.Exchange, oFulcrum.SymbolType, oFulcrum.Periodicity, oFulcrum.Compression, enuGraphType.enuFulcrum, nFulcrumID)
      If oGraph IsNot Nothing Then
         oGraph.SetProperties(227, True)
      End If

      oOrderSupport = moClient.OrderSupport()

      If oDP.SupportsOptions Then
         colTemplates = moTradePlanManager.TemplateNames()
      Else
         colTemplates = moTradePlanManager.TemplateNames(ITradePlanTemplate.enuTemplateTarget.enuStocks)
      End If

      moDataManager.GetLastBarInfo(oDP, False, nLastRec, dLastDate, dLastPrice)

      ' Restart setup for an inactive fulcrum: the window begins again at the last bar, the expiry
      ' date is cleared and any completed plan is cleared, just as in the automatic reactivation
      ' in ProcessFulcrums.
      If Not oFulcrum.Active Then
         oFulcrum.DateActivated = dLastDate
         oFulcrum.DateExpired = Nothing
         moTradePlanManager.ClearCompletedPlan(oFulcrum.AccountName, oFulcrum.Symbol, oFulcrum.Country, oFulcrum.Exchange, oFulcrum.SymbolType)
      End If

      moOTUtility.MainWindowDetails(oWindowInfo)

      moFulcrumEditor = New frmEditFulcrum
      moFulcrumEditor.Initialize(moTradePlanManager, colTemplates, oOrderSupport, oDP, oSymbol, oFulcrum, oGraph, moClient.Name, oFulcrum.AccountName, oWindowInfo.Handle, sProfile, False, nLastRec)

      DravoNo.modMain.goMouse.Done()

      moFulcrumEditor.Show()

      Return True

   End Function

   ''' <summary>
   ''' Removes a fulcrum from the chart, the cache, the list and the database, and returns True. A
   ''' negative ID refers to the unsaved fulcrum in the editor (FulcrumState reports it with nID
   ''' -1), so in that case the editor is closed. The list and database removals run even when the
   ''' ID is not cached.
   ''' </summary>
   Public Function DeleteFulcrum(ByVal nFulcrumID As Integer) As Boolean Implements IFulcrumManager.DeleteFulcrum

      Dim oFulcrum As IFulcrum

      If nFulcrumID < 0 AndAlso moFulcrumEditor IsNot Nothing Then
         moFulcrumEditor.Close()
      End If

      If mcolFulcrums.Contains(nFulcrumID) Then
         oFulcrum = CType(mcolFulcrums(nFulcrumID), IFulcrum)
         moOTUtility.RemoveFulcrum(oFulcrum.Symbol, oFulcrum.Country, oFulcrum.Exchange, oFulcrum.SymbolType, oFulcrum.FulcrumID)
         ' RemoveFromCache also drops the symbol's data registration when this was the symbol's
         ' last fulcrum.
         RemoveFromCache(nFulcrumID)
         moOTUtility.RefreshChart(oFulcrum.Symbol, oFulcrum.Country, oFulcrum.Exchange, oFulcrum.SymbolType)
      End If

      moFulcrumList.RemoveFulcrum(nFulcrumID)
      moFulcrumData.RemoveFulcrum(nFulcrumID)

      Return True

   End Function

   ''' <summary>
   ''' Drops every fulcrum of this client. The first fulcrum in each tracker entry supplies the
   ''' symbol to unregister, giving one call per symbol key; then both caches, the client's database
   ''' rows and the list are cleared. Returns False only when there is no client.
   ''' </summary>
   Public Function ClearFulcrums() As Boolean Implements IFulcrumManager.ClearFulcrums

      If moClient Is Nothing Then Return False

      Dim colFulcrumIDs As ArrayList
      Dim oFulcrum As IFulcrum

      For Each colFulcrumIDs In mcolFulcrumTracker.Values
         If colFulcrumIDs IsNot Nothing AndAlso colFulcrumIDs.Count > 0 Then
            oFulcrum = CType(mcolFulcrums(CInt(colFulcrumIDs(0))), IFulcrum)
            If oFulcrum IsNot Nothing Then
               moDataManager.UnNotify(oFulcrum.Symbol, oFulcrum.Country, oFulcrum.Exchange, oFulcrum.SymbolType, Me)
            End If
         End If
      Next

      mcolFulcrumTracker.Clear()
      mcolFulcrums.Clear()
      moFulcrumData.RemoveFulcrums(moClient.Name)
      moFulcrumList.ClearFulcrums()

      Return True

   End Function

   Public Sub ShowFulcrumList() Implements IFulcrumManager.ShowFulcrumList

      If moFulcrumList IsNot Nothing Then
         moFulcrumList.WindowState = FormWindowState.Normal
         moFulcrumList.Show()
         moFulcrumList.BringToFront()
      End If

   End Sub

   ''' <summary>
   ''' Closes the editor only when its fulcrum belongs to the given symbol, country, exchange and
   ''' type, compared as in ActiveFulcrumExists.
   ''' </summary>
   Public Sub CloseEditSession(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) Implements IFulcrumManager.CloseEditSession

      Dim bDummy As Boolean
      Dim oFulcrum As IFulcrum

      If moFulcrumEditor IsNot Nothing Then

         moFulcrumEditor.GetValues(oFulcrum, Nothing, Nothing, bDummy, bDummy)

         If StrComp(sSymbol, oFulcrum.Symbol, CompareMethod.Text) = 0 And _
            StrComp(sCountry, oFulcrum.Country, CompareMethod.Text) = 0 And _
            StrComp(sExchange, oFulcrum.Exchange, CompareMethod.Text) = 0 And _
            nSymbolType.CompareTo(oFulcrum.SymbolType) = 0 Then
            moFulcrumEditor.Close()
         End If

      End If

   End Sub

   Public Sub CloseAnyEditSession() Implements IFulcrumManager.CloseAnyEditSession

      If moFulcrumEditor IsNot Nothing Then
         moFulcrumEditor.Close()
      End If

   End Sub

   ''' <summary>
   ''' Fills tStateInfo for a symbol with one entry per Active cached fulcrum. The editor's fulcrum
   ''' is added as well when it matches the symbol and is either unsaved or inactive, flagged
   ''' bEditing and given nID -1. Nothing is added unless ActiveFulcrumExists is True. When only the
   ''' editor's fulcrum makes it True, the cache loop runs zero times because GetFromCache returns
   ''' 0.
   ''' </summary>
   Public Sub FulcrumState(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByRef tStateInfo As ITradePlan.TypeTradePlanState) Implements IFulcrumManager.FulcrumState

      Dim aoFulcrums() As IFulcrum
      Dim bDummy As Boolean
      Dim nIndex As Integer
      Dim nCount As Integer
      Dim oEditFulcrum As IFulcrum
      Dim tFulcrum As ITradePlan.TypeTradePlanStateFulcrum

      If ActiveFulcrumExists(sSymbol, sCountry, sExchange, nSymbolType) Then

         tStateInfo.bFulcrum = True

         nCount = GetFromCache(sSymbol, sCountry, sExchange, nSymbolType, aoFulcrums)

         For nIndex = 0 To nCount - 1
            If aoFulcrums(nIndex).Active Then
               tFulcrum = New ITradePlan.TypeTradePlanStateFulcrum
               tFulcrum.bArmed = aoFulcrums(nIndex).State = IFulcrum.enuFulcrumState.enuArmed
               tFulcrum.nArmedCondition = aoFulcrums(nIndex).ArmedCondition
               tFulcrum.nTradeCondition = aoFulcrums(nIndex).TradeCondition
               tFulcrum.fLevel = aoFulcrums(nIndex).FulcrumLevel
               tFulcrum.fUpperTradingLevel = aoFulcrums(nIndex).TradingUpperCushionLevel
               tFulcrum.fLowerTradingLevel = aoFulcrums(nIndex).TradingLowerCushionLevel
               tFulcrum.nPeriodicity = aoFulcrums(nIndex).Periodicity
               tFulcrum.nCompression = aoFulcrums(nIndex).Compression
               tFulcrum.nID = aoFulcrums(nIndex).FulcrumID
               tStateInfo.AddFulcrum(tFulcrum)
            End If
         Next

         If moFulcrumEditor IsNot Nothing Then

            moFulcrumEditor.GetValues(oEditFulcrum, Nothing, Nothing, bDummy, bDummy)

            ' An active cached fulcrum that is being edited is already reported from the cache
            ' above, so only unsaved or inactive editor copies are added here, which avoids a
            ' duplicate entry.
            If Not oEditFulcrum Is Nothing AndAlso (Not mcolFulcrums.Contains(oEditFulcrum.FulcrumID) Or Not oEditFulcrum.Active) Then
               If StrComp(sSymbol, oEditFulcrum.Symbol, CompareMethod.Text) = 0 And _
                  StrComp(sCountry, oEditFulcrum.Country, CompareMethod.Text) = 0 And _
                  StrComp(sExchange, oEditFulcrum.Exchange, CompareMethod.Text) = 0 And _
                  nSymbolType.CompareTo(oEditFulcrum.SymbolType) = 0 Then

                  tFulcrum = New ITradePlan.TypeTradePlanStateFulcrum
                  tFulcrum.bEditing = True
                  tFulcrum.bArmed = oEditFulcrum.State = IFulcrum.enuFulcrumState.enuArmed
                  tFulcrum.nArmedCondition = oEditFulcrum.ArmedCondition
                  tFulcrum.nTradeCondition = oEditFulcrum.TradeCondition
                  tFulcrum.fLevel = oEditFulcrum.FulcrumLevel
                  tFulcrum.fUpperTradingLevel = oEditFulcrum.TradingUpperCushionLevel
                  tFulcrum.fLowerTradingLevel = oEditFulcrum.TradingLowerCushionLevel
                  tFulcrum.nPeriodicity = oEditFulcrum.Periodicity
                  tFulcrum.nCompression = oEditFulcrum.Compression
                  tFulcrum.nID = -1
                  tStateInfo.AddFulcrum(tFulcrum)

               End If
            End If

         End If

      End If

   End Sub

   Public Function FulcrumLoaded(ByVal nFulcrumID As Integer) As Boolean Implements IFulcrumManager.FulcrumLoaded

      If mcolFulcrums Is Nothing Then Return False

      Return mcolFulcrums.Contains(nFulcrumID)

   End Function

   ''' <summary>
   ''' Public redraw by graph: the fulcrum is found by the graph's tag, and False is returned for a
   ''' missing graph or an unknown tag.
   ''' </summary>
   Public Function UpdateGraph(ByVal oDP As CNSDPBase, ByVal oGraph As IOTGraph) As Boolean Implements IFulcrumManager.UpdateGraph

      Dim oFulcrum As IFulcrum

      If oGraph Is Nothing Then Return False

      If Not mcolFulcrums.Contains(CInt(oGraph.GetTag())) Then Return False

      oFulcrum = CType(mcolFulcrums(CInt(oGraph.GetTag())), IFulcrum)

      Return UpdateGraph(oDP, oGraph, oFulcrum, False)

   End Function

   ''' <summary>
   ''' Returns the live ID-to-fulcrum list, not a copy, so any change the caller makes changes the
   ''' cache.
   ''' </summary>
   Public Function Fulcrums() As SortedList Implements IFulcrumManager.Fulcrums

      Return mcolFulcrums

   End Function

   ''' <summary>
   ''' Shows the strategy block dialog modally. The ByRef fulcrum, template, positions and entry
   ''' type are overwritten only when the dialog ends with OK, and the dialog is disposed either
   ''' way; the return value tells the caller whether to use the new values.
   ''' </summary>
   Public Function EditStrategyFulcrum(ByRef oFulcrum As IFulcrum, ByRef oTemplate As ITradePlanTemplate, ByRef nEntryType As ITradePlan.enuEntryType, ByRef sPositionLong As String, ByRef sPositionShort As String, ByVal sPath As String, ByVal sUniqueID As String, ByVal delAddParam As CStrategyBlockBase.DelegateAddStrategyFinderParameter, ByVal bBlockReadOnly As Boolean) As Boolean Implements IFulcrumManager.EditStrategyFulcrum

      Dim bOK As Boolean
      Dim colTemplates As List(Of String) = moTradePlanManager.TemplateNames()

      moFulcrumBlock = New frmBlockFulcrum
      moFulcrumBlock.BlockReadOnly = bBlockReadOnly
      moFulcrumBlock.Initialize(moTradePlanManager, colTemplates, oFulcrum, oTemplate, sPositionLong, sPositionShort, nEntryType, moOTUtility, sPath, sUniqueID, delAddParam)

      bOK = moFulcrumBlock.ShowDialog() = DialogResult.OK

      If bOK Then
         moFulcrumBlock.GetValues(oFulcrum, oTemplate, sPositionLong, sPositionShort, nEntryType)
      End If

      moFulcrumBlock.Dispose()
      moFulcrumBlock = Nothing

      Return bOK

   End Function

   Public Function InitializeFulcrum() As IFulcrum Implements IFulcrumManager.InitializeFulcrum

      Return New CFulcrum

   End Function

   ''' <summary>
   ''' Derives cushion levels directly from two position prices instead of a drawn line. The long
   ''' position sets the upper fulcrum and trading levels, and the short position sets the lower
   ''' ones. The anchor dates become the bar before nRec and nRec itself, so nRec must be at least
   ''' 1.
   ''' </summary>
   Public Sub EstablishFulcrumLevels(ByVal oDP As CNSDPBase, ByVal nRec As Integer, ByVal fPositionLong As Single, ByVal fPositionShort As Single, ByRef oFulcrum As IFulcrum) Implements IFulcrumManager.EstablishFulcrumLevels

      CalculateLevels(oDP, nRec, fPositionLong, True, oFulcrum)
      CalculateLevels(oDP, nRec, fPositionShort, False, oFulcrum)

      oFulcrum.Date1 = oDP.Date(nRec - 1)
      oFulcrum.Date2 = oDP.Date(nRec)

   End Sub

#End Region

#Region "IOTDataNotify"

   Public ReadOnly Property Name() As String Implements IOTDataNotify.Name
      Get
         Return "FulcrumManager"
      End Get
   End Property

   Public ReadOnly Property IsChart() As Boolean Implements IOTDataNotify.IsChart
      Get
         Return False
      End Get
   End Property

   ''' <summary>
   ''' Bar and change notices are accepted but not used; fulcrum evaluation is driven only by ticks
   ''' and analysis votes.
   ''' </summary>
   Public Sub NotifyBars(ByVal oRTData As IOTRTData, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nNumBars As Integer) Implements IOTDataNotify.NotifyBars

   End Sub

   Public Sub NotifyChange(ByVal oRTData As IOTRTData, ByVal nMessage As enuDataChangedType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) Implements IOTDataNotify.NotifyChange

   End Sub

   ''' <summary>
   ''' Ticks are ignored when the client does not support the current utility mode; otherwise the
   ''' tick's data object is checked against all fulcrums of its symbol.
   ''' </summary>
   Public Sub NotifyTick(ByVal oRTData As IOTRTData, ByVal bTrade As Boolean, ByVal bLastTick As Boolean) Implements IOTDataNotify.NotifyTick

      If Not moClient.SupportedMode(moOTUtility.Mode) Then Exit Sub

      ProcessFulcrums(oRTData)

   End Sub

#End Region

#Region "INSAnalyzeNotify"

   Private ReadOnly Property INSAnalyzeNotify_Name() As String Implements INSAnalyzeNotify.Name
      Get
         Return "FulcrumManager"
      End Get
   End Property

   ''' <summary>
   ''' An analysis vote triggers the same evaluation as a tick for the voted symbol. Votes on
   ''' periodicities below daily are skipped unless simulation mode is on, and nothing runs without
   ''' a cached data object for the symbol. The vote's own periodicity is not passed on, so each
   ''' fulcrum is still evaluated at its own periodicity and compression.
   ''' </summary>
   Public Sub NotifyVote(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sProfile As String, ByVal sStrategy As String, ByVal nCurrentSignal As Integer, ByVal nCurrentAdv As Short, ByVal nPreviousSignal As Integer, ByVal nPreviousAdv As Short, ByVal nCurrentSignalOP As Integer, ByVal nPreviousSignalOP As Integer, ByVal nCurrentSignalEnum As enuSignals, ByVal nPrevSignalEnum As enuSignals) Implements INSAnalyzeNotify.NotifyVote

      Dim oRTData As IOTRTData = Nothing

      If nPeriodicity < enuPeriodicity.enuDaily AndAlso Not moOTUtility.SimMode() Then Exit Sub

      If Not moClient.SupportedMode(moOTUtility.Mode) Then Exit Sub

      If moDataManager.ContainsDataObject(sSymbol, sCountry, sExchange, nSymbolType) Then
         oRTData = moDataManager.GetDataObject(sSymbol, sCountry, sExchange, nSymbolType)
         If oRTData IsNot Nothing Then
            ProcessFulcrums(oRTData)
         End If
      End If

   End Sub

   Public Sub NotifyPattern(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sProfile As String, ByRef tPatternInfo() As TypePatternInfo) Implements INSAnalyzeNotify.NotifyPattern

   End Sub

   Public Sub NotifyThrottle() Implements INSAnalyzeNotify.NotifyThrottle

   End Sub

#End Region

#Region "Calculations"

   ''' <summary>
   ''' Computes one side's cushion levels from a position price. Each cushion is multiplied by a
   ''' unit: the ATR at nRec over ATRPeriods, the position itself for percent, or 1 for points; any
   ''' other unit leaves the unit at 0, which puts the level on the position. Example in points: a
   ''' position of 50 with a fulcrum cushion of 0.5 and a trading cushion of 1 gives upper levels of
   ''' 50.5 and 51 for a long, and lower levels of 49.5 and 49 for a short. In percent mode a
   ''' cushion of 0.02 on 50 adds 1.
   ''' </summary>
   Private Sub CalculateLevels(ByVal oDP As CNSDPBase, ByVal nRec As Integer, ByVal fPosition As Single, ByVal bLong As Boolean, ByRef oFulcrum As IFulcrum)

      Dim fFulcrumUnit As Single

      Select Case oFulcrum.FulcrumCushionUnit
         Case IOrder.enuOffsetUnit.enuATR
            fFulcrumUnit = oDP.ATREx(nRec, oFulcrum.ATRPeriods)
         Case IOrder.enuOffsetUnit.enuPercent
            fFulcrumUnit = fPosition
         Case IOrder.enuOffsetUnit.enuPoints
            fFulcrumUnit = 1
      End Select

      Dim fTradingUnit As Single

      Select Case oFulcrum.TradingCushionUnit
         Case IOrder.enuOffsetUnit.enuATR
            fTradingUnit = oDP.ATREx(nRec, oFulcrum.ATRPeriods)
         Case IOrder.enuOffsetUnit.enuPercent
            fTradingUnit = fPosition
         Case IOrder.enuOffsetUnit.enuPoints
            fTradingUnit = 1
      End Select

      If bLong Then
         oFulcrum.FulcrumUpperCushionLevel = fPosition + oFulcrum.FulcrumCushion * fFulcrumUnit
         oFulcrum.TradingUpperCushionLevel = fPosition + oFulcrum.TradingCushion * fTradingUnit
      Else
         oFulcrum.FulcrumLowerCushionLevel = fPosition - oFulcrum.FulcrumCushion * fFulcrumUnit
         oFulcrum.TradingLowerCushionLevel = fPosition - oFulcrum.TradingCushion * fTradingUnit
      End If

   End Sub

   ''' <summary>
   ''' Writes the fulcrum's settings onto its graph and sets where the drawing ends in property 228,
   ''' the value UpdateFulcrum reads back as the end TBO.
   ''' </summary>
   Private Function UpdateGraph(ByVal oDP As CNSDPBase, ByVal oGraph As IOTGraph, ByVal oFulcrum As IFulcrum, ByVal bEditing As Boolean) As Boolean

      Dim dLastDate As Date
      Dim dLastPrice As Double
      Dim nLastRec As Integer
      Dim nActivatedRec As Integer
      Dim nExpiredRec As Integer
      Dim nEndTBO As Integer

      If oGraph Is Nothing Then Return False
      If oFulcrum Is Nothing Then Return False

      moDataManager.GetLastBarInfo(oDP, False, nLastRec, dLastDate, dLastPrice)

      oGraph.SetProperties(223, oFulcrum.TradeCondition)
      oGraph.SetProperties(221, oFulcrum.FulcrumCushionActive)
      oGraph.SetProperties(220, oFulcrum.TradingCushionActive)
      oGraph.SetProperties(217, oFulcrum.FulcrumCushion)
      oGraph.SetProperties(216, oFulcrum.TradingCushion)
      oGraph.SetProperties(219, oFulcrum.FulcrumCushionUnit)
      oGraph.SetProperties(218, oFulcrum.TradingCushionUnit)
      oGraph.SetProperties(222, oFulcrum.ATRPeriods)
      oGraph.SetProperties(224, oFulcrum.DateActivated)
      oGraph.SetProperties(225, oFulcrum.DateExpired)
      ' True for a saved fulcrum (ID above 0) that is no longer active.
      oGraph.SetProperties(226, Not oFulcrum.Active And oFulcrum.FulcrumID > 0)

      ' End of the drawing: for an always-active fulcrum, the last bar. For an active or edited
      ' fulcrum, its activation bar's TBO plus PeriodsActive, so an activation TBO of 200 with 5
      ' periods ends at 205; the last bar is used when DateActivated is not found. For an inactive
      ' fulcrum, the bar of DateExpired, or the last bar when that date is not found.
      If oFulcrum.Active Or bEditing Then
         If oFulcrum.AlwaysActive Then
            nEndTBO = oDP.TBO(nLastRec)
         Else
            nActivatedRec = oDP.FindRecordByDate(oFulcrum.DateActivated)
            If nActivatedRec < 0 Then
               nActivatedRec = nLastRec
            End If
            nEndTBO = oDP.TBO(nActivatedRec) + oFulcrum.PeriodsActive
         End If
      Else
         nExpiredRec = oDP.FindRecordByDate(oFulcrum.DateExpired)
         If nExpiredRec < 0 Then
            nExpiredRec = nLastRec
         End If
         nEndTBO = oDP.TBO(nExpiredRec)
      End If

      oGraph.SetProperties(228, nEndTBO)

      Return True

   End Function

   ''' <summary>
   ''' Sets FulcrumLevel to the line's value at dCalcDate through COrderUtils.CalculateFulcrumLevel
   ''' and builds both cushion bands around it. Offsets are measured at nActivatedRec, so ATR-based
   ''' cushions use the activation bar's ATR, and a disabled cushion collapses its band onto the
   ''' line. Returns False without touching the cushion levels when no level can be computed;
   ''' AddFulcrum then discards the drawing and ProcessFulcrums expires the fulcrum.
   ''' </summary>
   Public Function CalculateFulcrumLevels(ByVal oFulcrum As IFulcrum, ByVal oDP As CNSDPBase, ByVal dCalcDate As Date, ByVal nActivatedRec As Integer) As Boolean Implements IFulcrumManager.CalculateFulcrumLevels

      If COrderUtils.CalculateFulcrumLevel(oDP, oFulcrum.Date1, oFulcrum.Date2, oFulcrum.Price1, oFulcrum.Price2, dCalcDate, oFulcrum.FulcrumLevel) Then

         If oFulcrum.FulcrumCushionActive Then
            oFulcrum.FulcrumUpperCushionLevel = CSng(COrderUtils.GetPriceFromOffset(oDP, nActivatedRec, oFulcrum.ATRPeriods, oFulcrum.FulcrumCushion, IOrder.enuOffsetDirection.enuAbove, oFulcrum.FulcrumCushionUnit, oFulcrum.FulcrumLevel, False))
            oFulcrum.FulcrumLowerCushionLevel = CSng(COrderUtils.GetPriceFromOffset(oDP, nActivatedRec, oFulcrum.ATRPeriods, oFulcrum.FulcrumCushion, IOrder.enuOffsetDirection.enuBelow, oFulcrum.FulcrumCushionUnit, oFulcrum.FulcrumLevel, False))
         Else
            oFulcrum.FulcrumUpperCushionLevel = oFulcrum.FulcrumLevel
            oFulcrum.FulcrumLowerCushionLevel = oFulcrum.FulcrumLevel
         End If

         If oFulcrum.TradingCushionActive Then
            oFulcrum.TradingUpperCushionLevel = CSng(COrderUtils.GetPriceFromOffset(oDP, nActivatedRec, oFulcrum.ATRPeriods, oFulcrum.TradingCushion, IOrder.enuOffsetDirection.enuAbove, oFulcrum.TradingCushionUnit, oFulcrum.FulcrumLevel, False))
            oFulcrum.TradingLowerCushionLevel = CSng(COrderUtils.GetPriceFromOffset(oDP, nActivatedRec, oFulcrum.ATRPeriods, oFulcrum.TradingCushion, IOrder.enuOffsetDirection.enuBelow, oFulcrum.TradingCushionUnit, oFulcrum.FulcrumLevel, False))
         Else
            oFulcrum.TradingUpperCushionLevel = oFulcrum.FulcrumLevel
            oFulcrum.TradingLowerCushionLevel = oFulcrum.FulcrumLevel
         End If

         Return True

      End If

      Return False

   End Function

   ''' <summary>
   ''' Evaluates every fulcrum of the symbol behind oData on each notification while mbActive is
   ''' set. For each fulcrum it may reactivate it, count down or expire its window, and recompute
   ''' levels and arming. When a trigger fires, it marks the fulcrum Fired, expires the symbol's
   ''' other fulcrums and asks the trade plan manager to start the plan; on later passes the state
   ''' moves from Fired to Trading to Expired. Only fulcrums whose state changed are redrawn and
   ''' saved, and the loop stops after a fire.
   ''' </summary>
   Private Sub ProcessFulcrums(ByVal oData As IOTRTData)

      If oData Is Nothing Then Exit Sub

      If Not mbActive Then Exit Sub

      Dim bCalculated As Boolean
      Dim colFulcrumIDs As ArrayList
      Dim dLastDate As Date
      Dim dExpiredDate As Date
      Dim dLastPrice As Double
      Dim fLastClose As Single
      Dim fOrderCushionLevel As Single
      Dim nIndex As Integer
      Dim nActivatedRec As Integer
      Dim nLastRec As Integer
      Dim nFulcrumID As Integer
      Dim nAction As IOrder.enuOrderAction
      Dim oAlert As VTBrokerageUI100.frmAlert
      Dim oOriginal As IFulcrum
      Dim oDP As CNSDPBase
      Dim oFulcrum As IFulcrum
      Dim oGraph As IOTGraph
      Dim sError As String
      Dim sKey As String

      If oData IsNot Nothing Then
         sKey = CFulcrumUtil.CollectionKey(oData.Symbol, oData.Country, oData.Exchange, oData.SymbolType)
      Else
         sKey = CFulcrumUtil.CollectionKey(CFulcrumUtil.AllSymbols, CFulcrumUtil.DefaultCountry, CFulcrumUtil.DefaultExchange, CFulcrumUtil.DefaultSymbolType)
      End If

      If Not mcolFulcrumTracker.Contains(sKey) Then Exit Sub

      If mcolFulcrumTracker(sKey) Is Nothing Then Exit Sub

      colFulcrumIDs = CType(mcolFulcrumTracker(sKey), ArrayList)

      For nIndex = 0 To colFulcrumIDs.Count - 1

         bCalculated = False

         nFulcrumID = CInt(colFulcrumIDs(nIndex))
         oFulcrum = CType(mcolFulcrums(nFulcrumID), IFulcrum)
         ' A clone taken before any change is compared with the fulcrum at the end, to decide
         ' whether the graph, database and list need updating.
         oOriginal = oFulcrum.Clone()

         ' Expired fulcrums are skipped unless they still have reactivations left.
         If Not oFulcrum.State = IFulcrum.enuFulcrumState.enuExpired Or oFulcrum.ReActivateCount > 0 Then

            ' Fulcrums whose periodicity and compression the data server has not loaded are left
            ' for a later pass.
            If Not VTProcess100.modMain.goDataServer.PCLoaded(New CPeriod(oFulcrum.Periodicity, oFulcrum.Compression)) Then
               Continue For
            End If

            oDP = CType(oData.DP(oFulcrum.Periodicity, oFulcrum.Compression), CNSDPBase)

            If oDP IsNot Nothing AndAlso oDP.NumRec > 0 Then

               moDataManager.GetLastBarInfo(oDP, False, nLastRec, dLastDate, dLastPrice)

               ' Reactivate the fulcrum if reactivations remain
               If Not oFulcrum.Active AndAlso oFulcrum.ReActivateCount > 0 AndAlso Not moTradePlanManager.HasActiveTradePlan(oFulcrum.AccountName, oFulcrum.Symbol, oFulcrum.Country, oFulcrum.Exchange, oFulcrum.SymbolType) Then
                  oFulcrum.State = IFulcrum.enuFulcrumState.enuActive
                  oFulcrum.DateActivated = dLastDate
                  oFulcrum.DateExpired = Nothing
                  oFulcrum.ReActivateCount -= 1
                  moTradePlanManager.ClearCompletedPlan(oFulcrum.AccountName, oFulcrum.Symbol, oFulcrum.Country, oFulcrum.Exchange, oFulcrum.SymbolType)
               End If

               If oFulcrum.Active Then

                  fLastClose = oDP.Close(nLastRec)
                  ' The expiry date defaults to the last bar; below it is replaced by the last bar
                  ' of the window when the window runs out.
                  dExpiredDate = dLastDate

                  ' Stamped on every pass while the fulcrum is active, even when a running trade
                  ' plan then prevents analysis.
                  oFulcrum.DateLastAnalyzed = dLastDate

                  ' While a trade plan for the same account and symbol runs, the fulcrum keeps its
                  ' state and is not analysed.
                  If Not moTradePlanManager.HasActiveTradePlan(oFulcrum.AccountName, oFulcrum.Symbol, oFulcrum.Country, oFulcrum.Exchange, oFulcrum.SymbolType) Then

                     nActivatedRec = oDP.FindRecordByDate(oFulcrum.DateActivated)

                     ' When DateActivated is not found in the data, nothing further changes on
                     ' this pass.
                     If nActivatedRec >= 0 Then

                        If Not oFulcrum.AlwaysActive Then
                           ' Window countdown: the remaining periods are PeriodsActive minus the
                           ' bars since activation. Example: with PeriodsActive 5 and activation
                           ' at record 100, one period remains at record 104; at record 105 none
                           ' remain and the fulcrum expires dated at record 104, the last bar of
                           ' its window.
                           oFulcrum.PeriodsRemaining = Math.Max(oFulcrum.PeriodsActive - (nLastRec - nActivatedRec), 0)
                           If oFulcrum.PeriodsRemaining = 0 Then
                              dExpiredDate = oDP.Date(nActivatedRec + oFulcrum.PeriodsActive - 1)
                              oFulcrum.State = IFulcrum.enuFulcrumState.enuExpired
                           End If
                        End If

                        ' Checked again because the countdown may have just expired the fulcrum;
                        ' bCalculated then stays False, and the expiry below uses the window's end
                        ' date.
                        If oFulcrum.Active Then

                           bCalculated = CalculateFulcrumLevels(oFulcrum, oDP, dLastDate, nActivatedRec)

                           If bCalculated Then

                              nAction = AnalyzeFulcrum(oFulcrum, oDP, nActivatedRec, nLastRec, False, fOrderCushionLevel)

                              ' A fire marks the fulcrum Fired with the current bar as its expiry
                              ' date before the plan is created, so later ticks do not fire it
                              ' again: AnalyzeFulcrum acts only on Active or Armed fulcrums.
                              If nAction <> IOrder.enuOrderAction.enuNone Then

                                 oFulcrum.State = IFulcrum.enuFulcrumState.enuFired
                                 oFulcrum.DateExpired = dLastDate

                                 CType(moOTUtility, IFulcrumNotify).FulcrumFired(oFulcrum)

                                 ' Only one fulcrum per symbol may fire; every other fulcrum of
                                 ' the symbol is expired on the same date.
                                 DisableAllOtherFulcrums(colFulcrumIDs, dLastDate, oFulcrum.FulcrumID)

                                 ' fOrderCushionLevel from AnalyzeFulcrum is the trading level
                                 ' that was crossed and is passed to CreateTradePlanFromFulcrum. A
                                 ' failure is logged and shown in an alert; the fulcrum stays
                                 ' Fired either way.
                                 If Not moTradePlanManager.CreateTradePlanFromFulcrum(oDP, nLastRec, fOrderCushionLevel, moOTUtility.ProfileName, oFulcrum.TradePlan, oFulcrum.AccountName, nAction, oFulcrum.InitialQuantity, False, sError) Then

                                    CLogUtils.LogIt(String.Format("{0}, {1}: Fulcrum failed to start trade plan (FulcrumID: {2}, Trade Plan: {3}, Error: {4})", oFulcrum.Symbol, oFulcrum.Exchange, oFulcrum.FulcrumID, oFulcrum.TradePlan, sError), CLogUtils.enuLogFrequency.enuAlways)

                                    oAlert = New VTBrokerageUI100.frmAlert
                                    oAlert.ShowAlert(TL("Processing Trade Plan for Fulcrum Failed!"), TL("Processing Trade Plan for '%1' Fulcrum failed with reason: '%2'.", oFulcrum.Symbol, LTrim(sError)), 60)

                                 Else

                                    CLogUtils.LogIt(String.Format("{0}, {1}: Fulcrum started trade plan (FulcrumID: {2}, Trade Plan: {3})", oFulcrum.Symbol, oFulcrum.Exchange, oFulcrum.FulcrumID, oFulcrum.TradePlan), CLogUtils.enuLogFrequency.enuAlways)

                                 End If

                              End If

                           End If

                        End If

                        ' Reached both when the levels could not be calculated and when the window
                        ' ran out above; in either case the fulcrum ends Expired with
                        ' dExpiredDate.
                        If Not bCalculated Then
                           oFulcrum.State = IFulcrum.enuFulcrumState.enuExpired
                           oFulcrum.DateExpired = dExpiredDate
                        End If

                     End If

                  End If

               Else

                  ' Branch for a fulcrum that is not active: a Fired fulcrum becomes Trading on
                  ' the next pass, and a Trading fulcrum expires once no trade plan runs for its
                  ' symbol and no reactivations remain.
                  If oFulcrum.State = IFulcrum.enuFulcrumState.enuFired Then
                     oFulcrum.State = IFulcrum.enuFulcrumState.enuTrading
                  End If

                  If oFulcrum.State = IFulcrum.enuFulcrumState.enuTrading AndAlso Not moTradePlanManager.HasActiveTradePlan(oFulcrum.AccountName, oFulcrum.Symbol, oFulcrum.Country, oFulcrum.Exchange, oFulcrum.SymbolType) AndAlso oFulcrum.ReActivateCount = 0 Then
                     oFulcrum.State = IFulcrum.enuFulcrumState.enuExpired
                  End If

               End If

               ' Only changed fulcrums cost a chart refresh and a database write.
               If CType(oFulcrum, IComparable).CompareTo(oOriginal) <> 0 Then

                  oGraph = moOTUtility.GetGraph(oFulcrum.Symbol, oFulcrum.Country, oFulcrum.Exchange, oFulcrum.SymbolType, oFulcrum.Periodicity, oFulcrum.Compression, enuGraphType.enuFulcrum, oFulcrum.FulcrumID)

                  If oGraph IsNot Nothing Then
                     UpdateGraph(oDP, oGraph, oFulcrum, False)
                     moOTUtility.RefreshChart(oFulcrum.Symbol, oFulcrum.Country, oFulcrum.Exchange, oFulcrum.SymbolType)
                  End If

                  moFulcrumData.UpdateFulcrum(oFulcrum)
                  moFulcrumList.UpdateFulcrum(oFulcrum)

               End If

               ' After a fire the other fulcrums of the symbol are already expired, so the loop
               ' stops here.
               If oFulcrum.State = IFulcrum.enuFulcrumState.enuFired Then
                  Exit Sub
               End If

            End If

         End If

      Next

   End Sub

   ''' <summary>
   ''' Decides whether a fulcrum triggers an order between its activation record and nCurrentRec;
   ''' only Active or Armed fulcrums are tested. A Both condition tests longs and then shorts, so a
   ''' short trigger wins when both fire in the range. Any side that armed sets the state to Armed
   ''' and ArmedCondition to that side or Both; if neither armed, the state is left as it was.
   ''' fOrderCushionLevel is written only when a trigger fires.
   ''' </summary>
   Public Function AnalyzeFulcrum(ByVal oFulcrum As IFulcrum, ByVal oDP As CNSDPBase, ByVal nActivatedRec As Integer, ByVal nCurrentRec As Integer, ByVal bStrategyBlock As Boolean, ByRef fOrderCushionLevel As Single) As IOrder.enuOrderAction Implements IFulcrumManager.AnalyzeFulcrum

      Dim bArmedLong As Boolean
      Dim bArmedShort As Boolean
      Dim fTradingCushionLevel As Single
      Dim nAction As IOrder.enuOrderAction = IOrder.enuOrderAction.enuNone

      If Not oFulcrum.State = IFulcrum.enuFulcrumState.enuActive And Not oFulcrum.State = IFulcrum.enuFulcrumState.enuArmed Then
         Return IOrder.enuOrderAction.enuNone
      End If

      If oFulcrum.TradeCondition = IFulcrum.enuFulcrumTradeCondition.enuBoth Then

         If TestFulcrumForLongs(oFulcrum, oDP, nActivatedRec, nCurrentRec, bStrategyBlock, bArmedLong, fTradingCushionLevel) Then
            nAction = IOrder.enuOrderAction.enuBuy
            fOrderCushionLevel = fTradingCushionLevel
         End If

         If TestFulcrumForShorts(oFulcrum, oDP, nActivatedRec, nCurrentRec, bStrategyBlock, bArmedShort, fTradingCushionLevel) Then
            nAction = IOrder.enuOrderAction.enuSellShort
            fOrderCushionLevel = fTradingCushionLevel
         End If

      ElseIf oFulcrum.TradeCondition = IFulcrum.enuFulcrumTradeCondition.enuLong Then

         If TestFulcrumForLongs(oFulcrum, oDP, nActivatedRec, nCurrentRec, bStrategyBlock, bArmedLong, fTradingCushionLevel) Then
            nAction = IOrder.enuOrderAction.enuBuy
            fOrderCushionLevel = fTradingCushionLevel
         End If

      ElseIf oFulcrum.TradeCondition = IFulcrum.enuFulcrumTradeCondition.enuShort Then

         If TestFulcrumForShorts(oFulcrum, oDP, nActivatedRec, nCurrentRec, bStrategyBlock, bArmedShort, fTradingCushionLevel) Then
            nAction = IOrder.enuOrderAction.enuSellShort
            fOrderCushionLevel = fTradingCushionLevel
         End If

      End If

      If bArmedLong Or bArmedShort Then

         oFulcrum.State = IFulcrum.enuFulcrumState.enuArmed

         Select Case True
            Case bArmedLong And bArmedShort
               oFulcrum.ArmedCondition = IFulcrum.enuFulcrumTradeCondition.enuBoth
            Case bArmedLong
               oFulcrum.ArmedCondition = IFulcrum.enuFulcrumTradeCondition.enuLong
            Case bArmedShort
               oFulcrum.ArmedCondition = IFulcrum.enuFulcrumTradeCondition.enuShort
         End Select

      End If

      Return nAction

   End Function

   ''' <summary>
   ''' Walks each bar from nActivatedRec to nCurrentRec and returns True at the first bar where an
   ''' armed long triggers, with fTradingCushionLevel set to that bar's level. At each bar the line
   ''' level is recomputed for the bar's date. The arming band uses the fulcrum cushion, or else the
   ''' trading cushion, or else the line itself, with offsets measured at the activation bar. The
   ''' trading level lies the trading cushion above the line. Once armed, bArmed stays set for the
   ''' rest of the walk and is returned to the caller.
   ''' </summary>
   Private Function TestFulcrumForLongs(ByVal oFulcrum As IFulcrum, ByVal oDP As CNSDPBase, ByVal nActivatedRec As Integer, ByVal nCurrentRec As Integer, ByVal bStrategyBlock As Boolean, ByRef bArmed As Boolean, ByRef fTradingCushionLevel As Single) As Boolean

      If oFulcrum.TradeCondition = IFulcrum.enuFulcrumTradeCondition.enuShort Then
         Return False
      End If

      bArmed = False

      Dim fPrevClose As Single
      Dim fLevel As Single
      Dim fLowerLevel As Single
      Dim fUpperLevel As Single
      Dim fPrevTradingLevel As Single
      Dim nRec As Integer

      For nRec = nActivatedRec To nCurrentRec

         ' In live mode the previous bar's close is used. For a strategy block the current bar's
         ' close is used, and fPrevTradingLevel is then set to the current level as well.
         fPrevClose = oDP.Close(CInt(IIf(bStrategyBlock, nRec, nRec - 1)))

         If COrderUtils.CalculateFulcrumLevel(oDP, oFulcrum.Date1, oFulcrum.Date2, oFulcrum.Price1, oFulcrum.Price2, oDP.Date(nRec), fLevel) Then

            If oFulcrum.FulcrumCushionActive Then
               fLowerLevel = CSng(COrderUtils.GetPriceFromOffset(oDP, nActivatedRec, oFulcrum.ATRPeriods, oFulcrum.FulcrumCushion, IOrder.enuOffsetDirection.enuBelow, oFulcrum.FulcrumCushionUnit, fLevel, False))
               fUpperLevel = CSng(COrderUtils.GetPriceFromOffset(oDP, nActivatedRec, oFulcrum.ATRPeriods, oFulcrum.FulcrumCushion, IOrder.enuOffsetDirection.enuAbove, oFulcrum.FulcrumCushionUnit, fLevel, False))
            ElseIf oFulcrum.TradingCushionActive Then
               fLowerLevel = CSng(COrderUtils.GetPriceFromOffset(oDP, nActivatedRec, oFulcrum.ATRPeriods, oFulcrum.TradingCushion, IOrder.enuOffsetDirection.enuBelow, oFulcrum.TradingCushionUnit, fLevel, False))
               fUpperLevel = CSng(COrderUtils.GetPriceFromOffset(oDP, nActivatedRec, oFulcrum.ATRPeriods, oFulcrum.TradingCushion, IOrder.enuOffsetDirection.enuAbove, oFulcrum.TradingCushionUnit, fLevel, False))
            Else
               fLowerLevel = fLevel
               fUpperLevel = fLevel
            End If

            If oFulcrum.TradingCushionActive Then
               fTradingCushionLevel = CSng(COrderUtils.GetPriceFromOffset(oDP, nActivatedRec, oFulcrum.ATRPeriods, oFulcrum.TradingCushion, IOrder.enuOffsetDirection.enuAbove, oFulcrum.TradingCushionUnit, fLevel, False))
            Else
               fTradingCushionLevel = fLevel
            End If

            If bStrategyBlock Then
               fPrevTradingLevel = fTradingCushionLevel
            End If

            If Not bArmed Then
               ' Close arming rule: the prior close must be in the band. In live mode the
               ' activation bar is skipped, because its prior bar predates activation.
               If oFulcrum.ArmedRule = IFulcrum.enuFulcrumArmedRule.enuClose Then
                  If bStrategyBlock OrElse nRec > nActivatedRec Then
                     bArmed = Armed(oFulcrum, fPrevClose, fLowerLevel, fUpperLevel, True)
                  End If
               ElseIf nRec = nActivatedRec Then
                  ' At the activation bar under the other rule, arming carries over from an
                  ' earlier pass (a stored Armed state with a long or Both condition); otherwise
                  ' that bar's close is tested.
                  bArmed = (oFulcrum.State = IFulcrum.enuFulcrumState.enuArmed AndAlso (oFulcrum.ArmedCondition = IFulcrum.enuFulcrumTradeCondition.enuBoth OrElse oFulcrum.ArmedCondition = IFulcrum.enuFulcrumTradeCondition.enuLong))
                  If Not bArmed Then
                     bArmed = Armed(oFulcrum, oDP.Close(nRec), fLowerLevel, fUpperLevel, True)
                  End If
               ElseIf oFulcrum.ArmWithinZone Then
                  bArmed = Armed(oFulcrum, oDP.Close(nRec), fLowerLevel, fUpperLevel, True)
               Else
                  ' After the activation bar, a long arms when the bar's low reaches the band, or
                  ' its close when arming is restricted to the zone. Example: with a band of 99.5
                  ' to 100.5, a low of 100.2 arms it, since 100.2 is at or below 100.5.
                  bArmed = Armed(oFulcrum, oDP.Low(nRec), fLowerLevel, fUpperLevel, True)
               End If
            End If

            If bArmed Then
               ' Close trade rule: the prior close must be at or above the prior bar's trading
               ' level. In live mode this is skipped at the activation bar, where that level has
               ' not been recorded yet. Under the other rule the activation bar needs its close at
               ' or above the level and later bars only their high; for example, a trading level
               ' of 101 and a high of 101.3 fires a buy.
               If oFulcrum.TradeRule = IFulcrum.enuFulcrumTradeRule.enuClose Then
                  If bStrategyBlock OrElse nRec > nActivatedRec Then
                     If fPrevClose >= fPrevTradingLevel Then
                        Return True
                     End If
                  End If
               ElseIf nRec = nActivatedRec And Not bStrategyBlock Then
                  If oDP.Close(nRec) >= fTradingCushionLevel Then
                     Return True
                  End If
               ElseIf oDP.High(nRec) >= fTradingCushionLevel Then
                  Return True
               End If
            End If

         End If

         ' Carries this bar's trading level into the next iteration; when the level could not be
         ' computed for this bar, the previous value is kept.
         fPrevTradingLevel = fTradingCushionLevel

      Next

      Return False

   End Function

   ''' <summary>
   ''' Mirror of TestFulcrumForLongs for shorts. Arming tests the bar's high, or its close within
   ''' the zone, against the lower band edge. The trading level lies the trading cushion below the
   ''' line and is crossed by a close at or below it or by the bar's low.
   ''' </summary>
   Private Function TestFulcrumForShorts(ByVal oFulcrum As IFulcrum, ByVal oDP As CNSDPBase, ByVal nActivatedRec As Integer, ByVal nCurrentRec As Integer, ByVal bStrategyBlock As Boolean, ByRef bArmed As Boolean, ByRef fTradingCushionLevel As Single) As Boolean

      If oFulcrum.TradeCondition = IFulcrum.enuFulcrumTradeCondition.enuLong Then
         Return False
      End If

      bArmed = False

      Dim fPrevClose As Single
      Dim fLevel As Single
      Dim fLowerLevel As Single
      Dim fUpperLevel As Single
      Dim fPrevTradingLevel As Single
      Dim nRec As Integer

      For nRec = nActivatedRec To nCurrentRec

         fPrevClose = oDP.Close(CInt(IIf(bStrategyBlock, nRec, nRec - 1)))

         If COrderUtils.CalculateFulcrumLevel(oDP, oFulcrum.Date1, oFulcrum.Date2, oFulcrum.Price1, oFulcrum.Price2, oDP.Date(nRec), fLevel) Then

            If oFulcrum.FulcrumCushionActive Then
               fLowerLevel = CSng(COrderUtils.GetPriceFromOffset(oDP, nActivatedRec, oFulcrum.ATRPeriods, oFulcrum.FulcrumCushion, IOrder.enuOffsetDirection.enuBelow, oFulcrum.FulcrumCushionUnit, fLevel, False))
               fUpperLevel = CSng(COrderUtils.GetPriceFromOffset(oDP, nActivatedRec, oFulcrum.ATRPeriods, oFulcrum.FulcrumCushion, IOrder.enuOffsetDirection.enuAbove, oFulcrum.FulcrumCushionUnit, fLevel, False))
            ElseIf oFulcrum.TradingCushionActive Then
               fLowerLevel = CSng(COrderUtils.GetPriceFromOffset(oDP, nActivatedRec, oFulcrum.ATRPeriods, oFulcrum.TradingCushion, IOrder.enuOffsetDirection.enuBelow, oFulcrum.TradingCushionUnit, fLevel, False))
               fUpperLevel = CSng(COrderUtils.GetPriceFromOffset(oDP, nActivatedRec, oFulcrum.ATRPeriods, oFulcrum.TradingCushion, IOrder.enuOffsetDirection.enuAbove, oFulcrum.TradingCushionUnit, fLevel, False))
            Else
               fLowerLevel = fLevel
               fUpperLevel = fLevel
            End If

            If oFulcrum.TradingCushionActive Then
               fTradingCushionLevel = CSng(COrderUtils.GetPriceFromOffset(oDP, nActivatedRec, oFulcrum.ATRPeriods, oFulcrum.TradingCushion, IOrder.enuOffsetDirection.enuBelow, oFulcrum.TradingCushionUnit, fLevel, False))
            Else
               fTradingCushionLevel = fLevel
            End If

            If bStrategyBlock Then
               fPrevTradingLevel = fTradingCushionLevel
            End If

            If Not bArmed Then
               If oFulcrum.ArmedRule = IFulcrum.enuFulcrumArmedRule.enuClose Then
                  If bStrategyBlock OrElse nRec > nActivatedRec Then
                     bArmed = Armed(oFulcrum, fPrevClose, fLowerLevel, fUpperLevel, False)
                  End If
               ElseIf nRec = nActivatedRec Then
                  ' Carried-over arming counts for shorts only when the stored ArmedCondition is
                  ' Short or Both.
                  bArmed = (oFulcrum.State = IFulcrum.enuFulcrumState.enuArmed AndAlso (oFulcrum.ArmedCondition = IFulcrum.enuFulcrumTradeCondition.enuBoth OrElse oFulcrum.ArmedCondition = IFulcrum.enuFulcrumTradeCondition.enuShort))
                  If Not bArmed Then
                     bArmed = Armed(oFulcrum, oDP.Close(nRec), fLowerLevel, fUpperLevel, False)
                  End If
               ElseIf oFulcrum.ArmWithinZone Then
                  bArmed = Armed(oFulcrum, oDP.Close(nRec), fLowerLevel, fUpperLevel, False)
               Else
                  ' Example: with a band of 99.5 to 100.5, a high of 99.7 arms a short, since it
                  ' is at or above the lower edge of 99.5.
                  bArmed = Armed(oFulcrum, oDP.High(nRec), fLowerLevel, fUpperLevel, False)
               End If
            End If

            If bArmed Then
               If oFulcrum.TradeRule = IFulcrum.enuFulcrumTradeRule.enuClose Then
                  If bStrategyBlock OrElse nRec > nActivatedRec Then
                     ' Close trade rule for shorts: the prior close must be at or below the prior
                     ' bar's trading level.
                     If fPrevClose <= fPrevTradingLevel Then
                        Return True
                     End If
                  End If
               ElseIf nRec = nActivatedRec And Not bStrategyBlock Then
                  If oDP.Close(nRec) <= fTradingCushionLevel Then
                     Return True
                  End If
               ElseIf oDP.Low(nRec) <= fTradingCushionLevel Then
                  Return True
               End If
            End If

         End If

         fPrevTradingLevel = fTradingCushionLevel

      Next

      Return False

   End Function

   ''' <summary>
   ''' Tests one price against a band. When arming is restricted to the zone and at least one
   ''' cushion is active, the price must lie inside the band for either side. Otherwise a long arms
   ''' when the price is at or below the upper edge, and a short when it is at or above the lower
   ''' edge. Example with a band of 99.5 to 100.5: a price of 99 arms a long only without the zone
   ''' restriction, while 100 arms either way. Returns False when an exception is caught.
   ''' </summary>
   Public Function Armed(ByVal oFulcrum As IFulcrum, ByVal fPrice As Single, ByVal fFulcrumLowerCushionLevel As Single, ByVal fFulcrumUpperCushionLevel As Single, ByVal bLong As Boolean) As Boolean Implements IFulcrumManager.Armed

      Dim sNativeInfo As String = String.Empty
      Dim bResult As Boolean

      Try

         Dim bArmed As Boolean
         ' With no cushion active, both band edges equal the line, so the zone restriction is
         ' ignored and the one-sided test applies.
         Dim bNoCushion As Boolean = Not (oFulcrum.FulcrumCushionActive OrElse oFulcrum.TradingCushionActive)

         If bLong Then
            If oFulcrum.ArmWithinZone And Not bNoCushion Then
               bArmed = (fPrice >= fFulcrumLowerCushionLevel AndAlso fPrice <= fFulcrumUpperCushionLevel)
            Else
               bArmed = fPrice <= fFulcrumUpperCushionLevel
            End If
         ElseIf oFulcrum.ArmWithinZone And Not bNoCushion Then
            bArmed = (fPrice >= fFulcrumLowerCushionLevel AndAlso fPrice <= fFulcrumUpperCushionLevel)
         Else
            bArmed = fPrice >= fFulcrumLowerCushionLevel
         End If

         bResult = bArmed

      Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
      End Try

      Return bResult

   End Function

   ''' <summary>
   ''' Expires every fulcrum in colFulcrumIDs except nExcludeID, saving each one and redrawing its
   ''' graph when one exists. Charts are refreshed once per distinct symbol after the loop; with the
   ''' ID list passed from ProcessFulcrums all entries share one symbol, so at most one refresh
   ''' happens.
   ''' </summary>
   Private Sub DisableAllOtherFulcrums(ByVal colFulcrumIDs As ArrayList, ByVal dDateExpired As Date, ByVal nExcludeID As Integer)

      Dim colSymbols As New SortedList

      If colFulcrumIDs Is Nothing Then Exit Sub

      Dim nIndex As Integer
      Dim nFulcrumID As Integer
      Dim oDP As CNSDPBase
      Dim oFulcrum As IFulcrum
      Dim oGraph As IOTGraph
      Dim sKey As String
      Dim tSym As tSymbol

      For nIndex = 0 To colFulcrumIDs.Count - 1

         nFulcrumID = CInt(colFulcrumIDs(nIndex))

         If nFulcrumID <> nExcludeID Then

            oFulcrum = CType(mcolFulcrums(nFulcrumID), IFulcrum)

            oFulcrum.State = IFulcrum.enuFulcrumState.enuExpired
            oFulcrum.DateExpired = dDateExpired

            moFulcrumData.UpdateFulcrum(oFulcrum)
            moFulcrumList.UpdateFulcrum(oFulcrum)

            oGraph = moOTUtility.GetGraph(oFulcrum.Symbol, oFulcrum.Country, oFulcrum.Exchange, oFulcrum.SymbolType, oFulcrum.Periodicity, oFulcrum.Compression, enuGraphType.enuFulcrum, oFulcrum.FulcrumID)

            If oGraph IsNot Nothing Then

               oDP = moDataManager.GetDP(oFulcrum.Symbol, oFulcrum.Country, oFulcrum.Exchange, oFulcrum.SymbolType, oFulcrum.Periodicity, oFulcrum.Compression)
               UpdateGraph(oDP, oGraph, oFulcrum, False)

               sKey = CFulcrumUtil.CollectionKey(oFulcrum.Symbol, oFulcrum.Country, oFulcrum.Exchange, oFulcrum.SymbolType)

               If Not colSymbols.Contains(sKey) Then
                  tSym = New tSymbol
                  tSym.sName = oFulcrum.Symbol
                  tSym.sCountry = oFulcrum.Country
                  tSym.sExchange = oFulcrum.Exchange
                  tSym.nSymbolType = oFulcrum.SymbolType
                  colSymbols.Add(sKey, tSym)
               End If

            End If

         End If

      Next

      For Each tSym In colSymbols.Values
         moOTUtility.RefreshChart(tSym.sName, tSym.sCountry, tSym.sExchange, tSym.nSymbolType)
      Next

   End Sub

#End Region

#Region "Cache"

   ''' <summary>
   ''' Replaces both caches with the loaded fulcrums; a Nothing or empty list leaves the caches as
   ''' they are.
   ''' </summary>
   Private Sub InitializeCache(ByVal colFulcrums As ArrayList)

      Dim oFulcrum As IFulcrum

      If colFulcrums Is Nothing Then Exit Sub
      If colFulcrums.Count = 0 Then Exit Sub

      mcolFulcrumTracker.Clear()
      mcolFulcrums.Clear()

      For Each oFulcrum In colFulcrums
         AddToCache(oFulcrum)
      Next

   End Sub

   ''' <summary>
   ''' Files a fulcrum under its symbol key and its ID. An ID already listed for the key is not
   ''' added twice, and an ID already cached has its object replaced by this one. The manager
   ''' registers for the symbol's data on every add.
   ''' </summary>
   Private Sub AddToCache(ByVal oFulcrum As IFulcrum)

      Dim colFulcrumIDs As ArrayList
      Dim sKey As String = CFulcrumUtil.CollectionKey(oFulcrum.Symbol, oFulcrum.Country, oFulcrum.Exchange, oFulcrum.SymbolType)

      If mcolFulcrumTracker.Contains(sKey) Then
         If mcolFulcrumTracker(sKey) IsNot Nothing Then
            colFulcrumIDs = CType(mcolFulcrumTracker(sKey), ArrayList)
         Else
            colFulcrumIDs = New ArrayList
         End If
      Else
         colFulcrumIDs = New ArrayList
         mcolFulcrumTracker.Add(sKey, colFulcrumIDs)
      End If

      If Not colFulcrumIDs.Contains(oFulcrum.FulcrumID) Then
         colFulcrumIDs.Add(oFulcrum.FulcrumID)
      End If

      If mcolFulcrums.Contains(oFulcrum.FulcrumID) Then
         mcolFulcrums.Remove(oFulcrum.FulcrumID)
      End If

      mcolFulcrums.Add(oFulcrum.FulcrumID, oFulcrum)

      moDataManager.Notify(oFulcrum.Symbol, oFulcrum.Country, oFulcrum.Exchange, oFulcrum.SymbolType, Me)

   End Sub

   ''' <summary>
   ''' Removes a fulcrum from both maps, building the key from the cached object before that object
   ''' is removed. The symbol key is dropped when its ID list becomes empty, and only then is the
   ''' symbol's data registration removed, so other fulcrums on the same symbol keep receiving
   ''' ticks.
   ''' </summary>
   Private Sub RemoveFromCache(ByVal nFulcrumID As Integer)

      If Not mcolFulcrums.Contains(nFulcrumID) Then Exit Sub

      Dim colFulcrumIDs As ArrayList
      Dim oFulcrum As IFulcrum = CType(mcolFulcrums(nFulcrumID), IFulcrum)

      If oFulcrum Is Nothing Then Exit Sub

      Dim sKey As String = CFulcrumUtil.CollectionKey(oFulcrum.Symbol, oFulcrum.Country, oFulcrum.Exchange, oFulcrum.SymbolType)

      If mcolFulcrumTracker.Contains(sKey) Then
         If mcolFulcrumTracker(sKey) IsNot Nothing Then
            colFulcrumIDs = CType(mcolFulcrumTracker(sKey), ArrayList)
            colFulcrumIDs.Remove(nFulcrumID)
            If colFulcrumIDs.Count = 0 Then
               mcolFulcrumTracker.Remove(sKey)
            End If
         Else
            mcolFulcrumTracker.Remove(sKey)
         End If
      End If

      If Not mcolFulcrumTracker.Contains(sKey) Then
         moDataManager.UnNotify(oFulcrum.Symbol, oFulcrum.Country, oFulcrum.Exchange, oFulcrum.SymbolType, Me)
      End If

      mcolFulcrums.Remove(nFulcrumID)

   End Sub

   ''' <summary>
   ''' True when any fulcrum, whatever its state, is cached for the symbol.
   ''' </summary>
   Private Function ExistsInCache(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean

      Dim sKey As String = CFulcrumUtil.CollectionKey(sSymbol, sCountry, sExchange, nSymbolType)

      Return mcolFulcrumTracker.Contains(sKey)

   End Function

   ''' <summary>
   ''' True as soon as one cached fulcrum of the symbol is Active; False when the key is missing or
   ''' none is active.
   ''' </summary>
   Private Function ActiveInCache(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean

      Dim colFulcrumIDs As ArrayList
      Dim nIndex As Integer
      Dim nFulcrumID As Integer
      Dim oFulcrum As IFulcrum
      Dim sKey As String = CFulcrumUtil.CollectionKey(sSymbol, sCountry, sExchange, nSymbolType)

      If mcolFulcrumTracker.Contains(sKey) Then

         If mcolFulcrumTracker(sKey) Is Nothing Then
            Return False
         End If

         colFulcrumIDs = CType(mcolFulcrumTracker(sKey), ArrayList)

         For nIndex = 0 To colFulcrumIDs.Count - 1
            nFulcrumID = CInt(colFulcrumIDs(nIndex))
            oFulcrum = CType(mcolFulcrums(nFulcrumID), IFulcrum)
            If oFulcrum.Active Then
               Return True
            End If
         Next

      End If

      Return False

   End Function

   ''' <summary>
   ''' Fills aoFulcrums with the symbol's cached fulcrums in tracker order and returns their count;
   ''' when there are none, it returns 0 and leaves the array untouched.
   ''' </summary>
   Private Function GetFromCache(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByRef aoFulcrums() As IFulcrum) As Integer

      Dim colFulcrumIDs As ArrayList
      Dim nIndex As Integer
      Dim nFulcrumID As Integer
      Dim sKey As String = CFulcrumUtil.CollectionKey(sSymbol, sCountry, sExchange, nSymbolType)

      If mcolFulcrumTracker.Contains(sKey) Then

         If mcolFulcrumTracker(sKey) Is Nothing Then
            Return 0
         End If

         colFulcrumIDs = CType(mcolFulcrumTracker(sKey), ArrayList)

         If colFulcrumIDs IsNot Nothing AndAlso colFulcrumIDs.Count > 0 Then

            ReDim aoFulcrums(colFulcrumIDs.Count - 1)

            For nIndex = 0 To colFulcrumIDs.Count - 1
               nFulcrumID = CInt(colFulcrumIDs(nIndex))
               aoFulcrums(nIndex) = CType(mcolFulcrums(nFulcrumID), IFulcrum)
            Next

            Return colFulcrumIDs.Count

         End If

      End If

      Return 0

   End Function

#End Region

#Region "Defaults"

   ''' <summary>
   ''' Applies the stored defaults to a new fulcrum from the settings table in the brokerage
   ''' database, with the third LoadData argument as the fallback value: 5 active periods, a fulcrum
   ''' cushion of 0.5 and a trading cushion of 1.0 (both enabled), no reactivations, not always
   ''' active, no zone restriction, and COrderUtils.DefaultATRPeriods. Enum settings are stored as
   ''' integers and cast back.
   ''' </summary>
   Private Sub LoadFulcrumDefaults(ByVal oFulcrum As IFulcrum)

      Dim oIni As New CIni(CDBUtils.BrokerageDBPath(), CDBUtils.INITableName())

      oFulcrum.ATRPeriods = oIni.LoadData(INI_SECTION_FULCRUM_SETTINGS, INI_ITEM_ATR_PERIODS, COrderUtils.DefaultATRPeriods)
      oFulcrum.ArmedRule = CType(oIni.LoadData(INI_SECTION_FULCRUM_SETTINGS, INI_ITEM_ARMED_RULE, 1), IFulcrum.enuFulcrumArmedRule)
      oFulcrum.TradeRule = CType(oIni.LoadData(INI_SECTION_FULCRUM_SETTINGS, INI_ITEM_TRADE_RULE, 1), IFulcrum.enuFulcrumTradeRule)
      oFulcrum.AlwaysActive = oIni.LoadData(INI_SECTION_FULCRUM_SETTINGS, INI_ITEM_ALWAYS_ACTIVE, False)
      oFulcrum.PeriodsActive = oIni.LoadData(INI_SECTION_FULCRUM_SETTINGS, INI_ITEM_PERIODS_ACTIVE, 5)
      oFulcrum.FulcrumCushion = oIni.LoadData(INI_SECTION_FULCRUM_SETTINGS, INI_ITEM_FULCRUM_CUSHION, 0.5F)
      oFulcrum.FulcrumCushionActive = oIni.LoadData(INI_SECTION_FULCRUM_SETTINGS, INI_ITEM_FULCRUM_CUSHION_ACTIVE, True)
      oFulcrum.FulcrumCushionUnit = CType(oIni.LoadData(INI_SECTION_FULCRUM_SETTINGS, INI_ITEM_FULCRUM_CUSHION_UNIT, 1), IOrder.enuOffsetUnit)
      oFulcrum.TradingCushion = oIni.LoadData(INI_SECTION_FULCRUM_SETTINGS, INI_ITEM_TRADING_CUSHION, 1.0F)
      oFulcrum.TradingCushionActive = oIni.LoadData(INI_SECTION_FULCRUM_SETTINGS, INI_ITEM_TRADING_CUSHION_ACTIVE, True)
      oFulcrum.TradingCushionUnit = CType(oIni.LoadData(INI_SECTION_FULCRUM_SETTINGS, INI_ITEM_TRADING_CUSHION_UNIT, 1), IOrder.enuOffsetUnit)
      oFulcrum.ReActivateCount = oIni.LoadData(INI_SECTION_FULCRUM_SETTINGS, INI_ITEM_REACTIVATE_COUNT, 0)
      oFulcrum.ArmWithinZone = oIni.LoadData(INI_SECTION_FULCRUM_SETTINGS, INI_ITEM_ARM_WITHIN_ZONE, False)

      oIni.Dispose()

   End Sub

   ''' <summary>
   ''' Writes the fulcrum's settings as the new defaults under the same keys, with enums saved as
   ''' integers, so they round-trip through LoadFulcrumDefaults.
   ''' </summary>
   Private Sub UpdateFulcrumDefaults(ByVal oFulcrum As IFulcrum)

      Dim oIni As New CIni(CDBUtils.BrokerageDBPath(), CDBUtils.INITableName())

      oIni.SaveData(INI_SECTION_FULCRUM_SETTINGS, INI_ITEM_ATR_PERIODS, oFulcrum.ATRPeriods)
      oIni.SaveData(INI_SECTION_FULCRUM_SETTINGS, INI_ITEM_ARMED_RULE, CInt(oFulcrum.ArmedRule))
      oIni.SaveData(INI_SECTION_FULCRUM_SETTINGS, INI_ITEM_TRADE_RULE, CInt(oFulcrum.TradeRule))
      oIni.SaveData(INI_SECTION_FULCRUM_SETTINGS, INI_ITEM_ALWAYS_ACTIVE, oFulcrum.AlwaysActive)
      oIni.SaveData(INI_SECTION_FULCRUM_SETTINGS, INI_ITEM_PERIODS_ACTIVE, oFulcrum.PeriodsActive)
      oIni.SaveData(INI_SECTION_FULCRUM_SETTINGS, INI_ITEM_FULCRUM_CUSHION, oFulcrum.FulcrumCushion)
      oIni.SaveData(INI_SECTION_FULCRUM_SETTINGS, INI_ITEM_FULCRUM_CUSHION_ACTIVE, oFulcrum.FulcrumCushionActive)
      oIni.SaveData(INI_SECTION_FULCRUM_SETTINGS, INI_ITEM_FULCRUM_CUSHION_UNIT, CInt(oFulcrum.FulcrumCushionUnit))
      oIni.SaveData(INI_SECTION_FULCRUM_SETTINGS, INI_ITEM_TRADING_CUSHION, oFulcrum.TradingCushion)
      oIni.SaveData(INI_SECTION_FULCRUM_SETTINGS, INI_ITEM_TRADING_CUSHION_ACTIVE, oFulcrum.TradingCushionActive)
      oIni.SaveData(INI_SECTION_FULCRUM_SETTINGS, INI_ITEM_TRADING_CUSHION_UNIT, CInt(oFulcrum.TradingCushionUnit))
      oIni.SaveData(INI_SECTION_FULCRUM_SETTINGS, INI_ITEM_REACTIVATE_COUNT, oFulcrum.ReActivateCount)
      oIni.SaveData(INI_SECTION_FULCRUM_SETTINGS, INI_ITEM_ARM_WITHIN_ZONE, oFulcrum.ArmWithinZone)

      oIni.Dispose()

   End Sub

#End Region

End Class
