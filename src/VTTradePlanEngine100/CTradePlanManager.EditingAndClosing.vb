' Lets users edit trade plan templates in a modal editor, answers queries about trade plans, and
' closes or unapplies plans and their positions. All three template-editing paths reuse one editor
' form: it is created once in moTemplateEditorCopy, exposed through moTemplateEditor only while
' its dialog is open, then shut down and released. Queries read moActiveCache, where a plan counts
' as active when it is Started and not Completed, except that Fulcrum plans always count in
' HasActiveTradePlan. Completed plans are instead rebuilt from the brokerage database. Two Boolean
' flags stop EditTradePlan and CloseTradePlan from running again while a call is already in
' progress.
Option Strict Off
Option Explicit On

Imports System.IO

Imports DravoNo
Imports VTReportingEngine100
Imports EvveRen
Imports VTUtility100

Partial Public Class CTradePlanManager
  Implements DravoNo.ITradePlanManager
  Implements DravoNo.IOrderEventsNotify
  Implements DravoNo.IPositionEventsNotify
  Implements DravoNo.IOTDataNotify
  Implements DravoNo.IOTDataNotifyTicks
  Implements DravoNo.INSAnalyzeNotify

  ''' <summary>
  ''' Reentrancy guard for EditTradePlan. It is set inside Try and cleared in Finally, so while it
  ''' is set, any nested call returns False without editing.
  ''' </summary>
  Private m_bEditTradePlanRunning As Boolean
  ''' <summary>
  ''' Reentrancy guard for CloseTradePlan. A nested call made while a close is running returns True
  ''' at once, so callers treat it as success.
  ''' </summary>
  Private m_bCloseTradePlanRunning As Boolean

  ''' <summary>
  ''' Looks up a template by name and opens the shared editor on that same object, not a clone, so
  ''' the dialog works on the stored template directly. Returns True only when the user presses OK.
  ''' sError is set only when the name matches no template.
  ''' </summary>
  Private Function EditTemplate(ByVal sTemplate As String, ByVal bFulcrum As Boolean, ByRef sError As String) As Boolean Implements DravoNo.ITradePlanManager.EditTemplate
    Dim ntmpEntryType As DravoNo.ITradePlan.enuEntryType
    Dim result As System.Windows.Forms.DialogResult
    Dim oMainWindowInfo As DravoNo.IWindowInfo
    Dim oClientOrderSupport As DravoNo.IOrderSupport

    ' While disposing, it returns the default False and leaves sError unchanged.
    If mbDisposing Then Exit Function

    ' Uses the connected client's order rules when there is a client; otherwise it falls back to
    ' the base order support.
    If moClient IsNot Nothing Then
      oClientOrderSupport = moClient.OrderSupport()
    Else
      oClientOrderSupport = COrderUtils.GetBaseOrderSupport()
    End If

    Dim oTemplate As DravoNo.ITradePlanTemplate
    oTemplate = TradePlanTemplate(sTemplate)
    If oTemplate Is Nothing Then
      sError = TL("Template '%1' does not exist or is an empty name!", sTemplate)
      Return False
    End If

    Dim asPublishedTemplates As List(Of String)
    asPublishedTemplates = TemplateNames()

    ' Fills oMainWindowInfo; its Handle is passed to Initialize as the editor's owner window.
    moOTUtility.MainWindowDetails(oMainWindowInfo)

    ' The form is created lazily on first use and kept for later calls, so only the first open
    ' pays its construction cost.
    If moTemplateEditorCopy Is Nothing Then
      moTemplateEditorCopy = New frmTemplateEditor
    End If
    moTemplateEditor = moTemplateEditorCopy

    moTemplateEditor.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    moTemplateEditor.Initialize(oClientOrderSupport, moOTUtility, mcolAllStops, asPublishedTemplates, False, bFulcrum, "", oMainWindowInfo.Handle, Nothing)
    ' This overload always edits with the etNet entry type, and the entry type that GetValues
    ' returns is discarded.
    moTemplateEditor.EditTemplate(oTemplate, 0, 0, False, DravoNo.ITradePlan.enuEntryType.etNet, True, bFulcrum)

    result = moTemplateEditor.ShowDialog()
    If result = System.Windows.Forms.DialogResult.OK Then
      moTemplateEditor.GetValues(oTemplate, ntmpEntryType)
    End If

    ' Shutdown runs whatever the dialog result; clearing moTemplateEditor marks that no editor
    ' dialog is open, while moTemplateEditorCopy still holds the form.
    moTemplateEditor.Shutdown()
    moTemplateEditor = Nothing

    EditTemplate = (result = System.Windows.Forms.DialogResult.OK)
  End Function

  ''' <summary>
  ''' Edits a template the caller already holds. The editor gets a clone, so pressing Cancel leaves
  ''' the caller's object as it was; on OK, GetValues is called with the caller's original object.
  ''' </summary>
  Private Function EditTemplate(ByRef oTemplate As DravoNo.ITradePlanTemplate, ByVal bFulcrum As Boolean) As Boolean Implements DravoNo.ITradePlanManager.EditTemplate
    ' A Nothing template returns False without opening any dialog.
    If oTemplate Is Nothing Then Exit Function

    Dim result As System.Windows.Forms.DialogResult
    Dim oClientOrderSupport As DravoNo.IOrderSupport
    Dim oTempTemplate As DravoNo.ITradePlanTemplate
    Dim ntmpEntryType As DravoNo.ITradePlan.enuEntryType
    Dim oMainWindowInfo As DravoNo.IWindowInfo

    If moClient IsNot Nothing Then
      oClientOrderSupport = moClient.OrderSupport()
    Else
      oClientOrderSupport = COrderUtils.GetBaseOrderSupport()
    End If

    Dim asPublishedTemplates As List(Of String)
    asPublishedTemplates = TemplateNames()

    moOTUtility.MainWindowDetails(oMainWindowInfo)

    ' OTC-216: As an optimization, we want to preserve an instance of the Template Editor UI
    ' primarily to avoid the flash / flicker on initial open up of the Template Editor.
    If moTemplateEditorCopy Is Nothing Then
      moTemplateEditorCopy = New frmTemplateEditor
    End If
    moTemplateEditor = moTemplateEditorCopy

    moTemplateEditor.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    moTemplateEditor.Initialize(oClientOrderSupport, moOTUtility, mcolAllStops, asPublishedTemplates, False, _
                                bFulcrum, "", oMainWindowInfo.Handle, Nothing)
    ' The clone is built from the same stop collection and utility object that the editor was
    ' initialised with.
    oTempTemplate = oTemplate.Clone(mcolAllStops, moOTUtility)
    moTemplateEditor.EditTemplate(oTempTemplate, 0, 0, False, DravoNo.ITradePlan.enuEntryType.etNet, True, bFulcrum)

    result = moTemplateEditor.ShowDialog()
    If result = System.Windows.Forms.DialogResult.OK Then
      moTemplateEditor.GetValues(oTemplate, ntmpEntryType)
    End If

    moTemplateEditor.Shutdown()
    moTemplateEditor = Nothing

    EditTemplate = (result = System.Windows.Forms.DialogResult.OK)
  End Function

  'sStrategyName is confusing here. It does not relate to overlays or trade strategy. It refers to
  'trade plan. We don't have access to the trade plan here in this call.
  Private Function EditTemplate(ByRef oTemplate As DravoNo.ITradePlanTemplate, ByRef nEntryType As DravoNo.ITradePlan.enuEntryType, _
                                ByVal sStrategyName As String, ByVal bFulcrum As Boolean, ByVal delAddParam As CStrategyBlockBase.DelegateAddStrategyFinderParameter, _
                                ByVal bBlockReadOnly As Boolean) As Boolean Implements ITradePlanManager.EditTemplate
    ' Unlike the other overloads, this one passes the strategy name, the parameter-adding delegate
    ' and True to Initialize, and sets BlockReadOnly. nEntryType is both the starting entry type
    ' and, on a user apply, the result. A Nothing template returns False.
    If oTemplate Is Nothing Then Exit Function

    Dim result As System.Windows.Forms.DialogResult
    Dim oClientOrderSupport As DravoNo.IOrderSupport
    Dim oTempTemplate As DravoNo.ITradePlanTemplate
    Dim oMainWindowInfo As DravoNo.IWindowInfo

    ' Always uses the base order support, even when a client is connected.
    oClientOrderSupport = COrderUtils.GetBaseOrderSupport()

    Dim asPublishedTemplates As List(Of String)
    asPublishedTemplates = TemplateNames()

    moOTUtility.MainWindowDetails(oMainWindowInfo)

    If moTemplateEditorCopy Is Nothing Then
      moTemplateEditorCopy = New frmTemplateEditor
    End If
    moTemplateEditor = moTemplateEditorCopy
    ' Set before Initialize and EditTemplate so that the form already has the read-only setting
    ' when it loads the template.
    moTemplateEditor.BlockReadOnly = bBlockReadOnly

    moTemplateEditor.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    moTemplateEditor.Initialize(oClientOrderSupport, moOTUtility, mcolAllStops, asPublishedTemplates, True, _
                                bFulcrum, sStrategyName, oMainWindowInfo.Handle, delAddParam)
    oTempTemplate = oTemplate.Clone(mcolAllStops, moOTUtility)
    moTemplateEditor.EditTemplate(oTempTemplate, 0, 0, False, nEntryType, True, bFulcrum)

    result = moTemplateEditor.ShowDialog()
    If result = System.Windows.Forms.DialogResult.OK Then
      ' When a delegate is supplied, OK still returns True, but neither oTemplate nor nEntryType
      ' is updated from the editor.
      If delAddParam Is Nothing Then
        'We want to catch only the user applies, not callbacks.
        moTemplateEditor.GetValues(oTemplate, nEntryType)
      End If
    End If

    moTemplateEditor.Shutdown()
    moTemplateEditor = Nothing

    EditTemplate = (result = System.Windows.Forms.DialogResult.OK)
  End Function

  ''' <summary>
  ''' Entry point for editing the trade plan on an account. It needs a connected client, refuses to
  ''' run twice at once, and reads the default trade interface from the brokerage INI table before
  ''' handing all the work to EditTradePlanInternal.
  ''' </summary>
  Private Function EditTradePlan(ByVal sAccount As String, ByVal oDP As CNSDPBase, ByVal dCurrentPrice As Double, _
                                 ByVal bAddStop As Boolean, ByRef sError As String) As Boolean Implements DravoNo.ITradePlanManager.EditTradePlan
    ' With no client, or a disconnected one, it returns False and leaves sError unchanged.
    If moClient Is Nothing OrElse Not moClient.Connected Then Exit Function

    ' A second call that arrives while the first is still running, for example from inside its own
    ' UI, is refused with False.
    If m_bEditTradePlanRunning Then Return False

    Dim ret As Boolean

    Try
      m_bEditTradePlanRunning = True

      'define previous trade interface - it doesn't matter whether or not we're showing
      'OptionTrade or not, because the user has the opportunity to set those two off, but only
      'looking either at buttons or at the showtradehistory setting.
      Dim ini As New CIni(CDBUtils.BrokerageDBPath(), CDBUtils.INITableName())
      ' If the key is missing, the default of 1 is used; Option Strict Off lets the loaded value
      ' convert implicitly to enuTradeInterface.
      Dim Default_Trade_Interface As enuTradeInterface = ini.LoadData("Brokerage Options", "Default Trade Interface", 1)
      ini.Dispose()

      ret = EditTradePlanInternal(sAccount, oDP, dCurrentPrice, bAddStop, Default_Trade_Interface, sError)

    Finally
      ' Runs even if EditTradePlanInternal throws; otherwise the flag would stay set and every
      ' later edit would be refused.
      m_bEditTradePlanRunning = False
    End Try

    Return ret
  End Function

  ''' <summary>
  ''' Removes a cached plan only if it is completed: it is dropped from moActiveCache and then
  ''' deleted under the client's name. Plans that are still running, and symbols with no cached
  ''' plan, are left alone. moClient must be set when a completed plan is found.
  ''' </summary>
  Private Sub ClearCompletedPlan(ByVal sAccount As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, _
          ByVal nSymbolType As enuSymbolType) Implements DravoNo.ITradePlanManager.ClearCompletedPlan
    Dim oTradePlan As DravoNo.ITradePlan

    If mbDisposing Then Exit Sub

    If moActiveCache.Contains(sAccount, sSymbol, sCountry, sExchange, nSymbolType) Then
      oTradePlan = moActiveCache.GetPlan(sAccount, sSymbol, sCountry, sExchange, nSymbolType)
      If oTradePlan.Completed Then
        moActiveCache.Remove(sAccount, sSymbol, sCountry, sExchange, nSymbolType)
        DeleteTradePlan(oTradePlan, moClient.Name())
      End If
    End If
  End Sub

  ''' <summary>
  ''' Fulcrum plans count as active whatever their Started and Completed state. Any other plan
  ''' counts only when it is started and not completed, and no plan found means False.
  ''' </summary>
  Private Function HasActiveTradePlan(ByVal sAccount As String, ByVal sSymbol As String, _
          ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean Implements DravoNo.ITradePlanManager.HasActiveTradePlan
    Dim bIsFulcrum As Boolean
    Dim bIsFulcrumOrderSet As Boolean

    If mbDisposing Then Exit Function

    Dim oTradePlan As ITradePlan
    oTradePlan = GetActiveTradePlan(sAccount, sSymbol, sCountry, sExchange, nSymbolType, _
                                    bIsFulcrum, bIsFulcrumOrderSet, -1, -1)
    If oTradePlan IsNot Nothing Then
      If bIsFulcrum Then
        Return True
      End If

      Return (oTradePlan.Started AndAlso (Not oTradePlan.Completed))
    End If

    Return False
  End Function

  ''' <summary>
  ''' Returns only the count of started, uncompleted plans for the account; the symbol arrays filled
  ''' along the way are thrown away.
  ''' </summary>
  Private Function NumActiveTradeplans(ByVal sAccountName As String) As Integer Implements DravoNo.ITradePlanManager.NumActiveTradeplans
    If mbDisposing Then Exit Function

    Dim asSymbol() As String = Nothing
    Dim asCountry() As String = Nothing
    Dim asExchange() As String = Nothing
    Dim anSymbolType() As enuSymbolType = Nothing

    Return ActiveTradeplanSymbols(sAccountName, asSymbol, asCountry, asExchange, anSymbolType)
  End Function

  ''' <summary>
  ''' Fills parallel arrays with the symbol keys of the account's started, uncompleted plans. The
  ''' account match ignores case. Each array is first sized to the whole cache, then trimmed to the
  ''' number of matches; for example, with 5 cached plans of which 2 match, the arrays go from 5
  ''' slots to 2 and the function returns 2. With no matches, ReDim to -1 leaves empty arrays.
  ''' </summary>
  Private Function ActiveTradeplanSymbols(ByVal sAccountName As String, ByRef asSymbols() As String, ByRef asCountries() As String, ByRef asExchanges() As String, ByRef anSymbolTypes() As enuSymbolType) As Integer Implements DravoNo.ITradePlanManager.ActiveTradeplanSymbols
    Dim nLoop As Integer
    Dim nCount As Integer

    'Dim moActiveCache as total cached, started or not
    ReDim asSymbols(moActiveCache.CachedPlans.Count - 1)
    ReDim asCountries(moActiveCache.CachedPlans.Count - 1)
    ReDim asExchanges(moActiveCache.CachedPlans.Count - 1)
    ReDim anSymbolTypes(moActiveCache.CachedPlans.Count - 1)

    For Each oTradePlan As DravoNo.ITradePlan In moActiveCache.CachedPlans
      If oTradePlan.Started AndAlso Not oTradePlan.Completed Then
        If StrComp(oTradePlan.AccountName, sAccountName, vbTextCompare) = 0 Then
          asSymbols(nCount) = oTradePlan.Symbol
          asCountries(nCount) = oTradePlan.Country
          asExchanges(nCount) = oTradePlan.Exchange
          anSymbolTypes(nCount) = oTradePlan.SymbolType
          nCount += 1
        End If
      End If
    Next

    'Cut list to the correct size
    ReDim Preserve asSymbols(nCount - 1)
    ReDim Preserve asCountries(nCount - 1)
    ReDim Preserve asExchanges(nCount - 1)
    ReDim Preserve anSymbolTypes(nCount - 1)

    Return nCount
  End Function

  ''' <summary>
  ''' Returns the cached plan object itself, not a copy, but only when it is started, not completed
  ''' and its account matches case-insensitively; otherwise Nothing.
  ''' </summary>
  Private Function ActiveTradePlan(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As DravoNo.ITradePlan Implements DravoNo.ITradePlanManager.ActiveTradePlan
    If mbDisposing Then Exit Function

    If moActiveCache.Contains(sAccountName, sSymbol, sCountry, sExchange, nSymbolType) Then
      Dim oTradePlan As DravoNo.ITradePlan = moActiveCache.GetPlan(sAccountName, sSymbol, sCountry, sExchange, nSymbolType)

      If oTradePlan.Started AndAlso (Not oTradePlan.Completed) Then
        If StrComp(oTradePlan.AccountName, sAccountName, vbTextCompare) = 0 Then
          Return oTradePlan
        End If
      End If
    End If

    Return Nothing
  End Function

  ''' <summary>
  ''' Returns a clone of the active plan, so the caller can change it without touching the cached
  ''' instance; when no plan is active, Nothing.
  ''' </summary>
  Private Function ActiveTradePlanClone(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As DravoNo.ITradePlan Implements DravoNo.ITradePlanManager.ActiveTradePlanClone
    If mbDisposing Then Exit Function

    Dim tp As DravoNo.ITradePlan = ActiveTradeplan(sAccountName, sSymbol, sCountry, sExchange, nSymbolType)

    If tp Is Nothing Then
      Return Nothing
    Else
      Return tp.Clone(mcolAllStops, moOTUtility)
    End If
  End Function

  ''' <summary>
  ''' Returns the cached plan with no Started or Completed filter and no disposing check, so
  ''' completed plans still in the cache come back as well.
  ''' </summary>
  Private Function TradePlan(ByVal sAccount As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As DravoNo.ITradePlan Implements DravoNo.ITradePlanManager.TradePlan
    If moActiveCache.Contains(sAccount, sSymbol, sCountry, sExchange, nSymbolType) Then
      Return moActiveCache.GetPlan(sAccount, sSymbol, sCountry, sExchange, nSymbolType)
    End If

    Return Nothing
  End Function

  ''' <summary>
  ''' Rebuilds every inactive plan for this brokerage and account from the TradePlans table. Each
  ''' row's key columns plus its binary TradePlanData are turned into a new CTradePlan. Rows whose
  ''' binary data cannot be read are skipped. Returns the number of plans loaded; when none load,
  ''' aoTradePlans is not touched.
  ''' </summary>
  Private Function CompletedPlans(ByVal sAccountName As String, ByRef aoTradePlans() As DravoNo.ITradePlan) As Integer Implements DravoNo.ITradePlanManager.CompletedPlans
    If mbDisposing Then Exit Function

    Dim nCount As Integer
    Dim asSQL As String
    Dim oData As dao.Recordset
    Dim oBinary As BinaryReader
    Dim oTradePlan As DravoNo.ITradePlan
    Dim nPeriodicity As enuPeriodicity
    Dim nSymbolType As enuSymbolType
    Dim nCompression As Short
    Dim sExchange As String
    Dim sCountry As String
    Dim sSymbol As String
    Dim sTPExchange As String

    ' Both the brokerage name and the account name pass through SQLFixup before they are joined
    ' into the query text; Active = False selects completed plans only.
    asSQL = "Select [AccountName], [Symbol], [Country], [Exchange], [SymbolType]," & _
            "        [Periodicity], [Compression], [TPExchange], [TradePlanData] From [TradePlans]" & _
            " Where [TradePlans].[Brokerage] = '" & VTLoadSave100.modGeneral.SQLFixup(moClient.Name) & _
            "' AND       [TradePlans].[AccountName] = '" & VTLoadSave100.modGeneral.SQLFixup(sAccountName) & _
            "' AND       [TradePlans].[Active] = False"

    oData = moBrokerageDB.OpenRecordset(asSQL, dao.RecordsetTypeEnum.dbOpenDynaset)
    Do While Not oData.EOF
      sSymbol = CStr(oData.Fields("Symbol").Value)
      sCountry = CStr(oData.Fields("Country").Value)
      sExchange = CStr(oData.Fields("Exchange").Value)
      nSymbolType = CType(oData.Fields("SymbolType").Value, DravoNo.enuSymbolType)
      nPeriodicity = CType(oData.Fields("Periodicity").Value, DravoNo.enuPeriodicity)
      nCompression = CType(oData.Fields("Compression").Value, Short)
      sTPExchange = CStr(oData.Fields("TPExchange").Value)
      ' A Nothing result means the row has no readable plan data, and such rows are skipped.
      oBinary = EvveRen.CDBUtils.ReadBinaryData(oData.Fields("TradePlanData"))
      If oBinary IsNot Nothing Then
        oTradePlan = New CTradePlan
        oTradePlan.FromBinary(sAccountName, sSymbol, sCountry, sExchange, nSymbolType, _
                              nPeriodicity, nCompression, sTPExchange, mcolAllStops, moOTUtility, oBinary)

        ' The array grows by one slot per plan loaded, so its length always equals nCount.
        ReDim Preserve aoTradePlans(nCount)
        aoTradePlans(nCount) = oTradePlan
        nCount = nCount + 1

        ' The reader is closed only after FromBinary has consumed it.
        oBinary.Close()
      End If
      oData.MoveNext()
    Loop
    oData.Close()

    CompletedPlans = nCount
  End Function

  ''' <summary>
  ''' Closes the trade manager's session only when its plan has not been submitted and it is showing
  ''' the given symbol. The Fulcrum manager is always told, and does its own matching.
  ''' </summary>
  Private Sub CloseEditSession(ByVal sSymbol As String, ByVal sCountry As String, _
                               ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) _
                               Implements DravoNo.ITradePlanManager.CloseEditSession

    If moTradeManager IsNot Nothing Then
      If Not moTradeManager.PlanSubmitted Then
        If moTradeManager.SymbolMatch(sSymbol, sCountry, sExchange, nSymbolType) Then
          moTradeManager_SessionClosed()
        End If
      End If
    End If

    If moFulcrumManager IsNot Nothing Then
      moFulcrumManager.CloseEditSession(sSymbol, sCountry, sExchange, nSymbolType)
    End If
  End Sub

  ''' <summary>
  ''' The TradeQuick session is closed only when the mode is neither simulation nor connected. The
  ''' trade manager's session is closed whatever its symbol or submit state, and the Fulcrum manager
  ''' closes any session of its own.
  ''' </summary>
  Private Sub CloseAnyEditSession() Implements DravoNo.ITradePlanManager.CloseAnyEditSession
    If goGlobals.Mode <> enuMode.enuSimulation AndAlso goGlobals.Mode <> enuMode.enuConnected AndAlso
              moTradeQuick IsNot Nothing Then
      moTradeQuick_SessionClosed()
    End If

    If moTradeManager IsNot Nothing Then
      moTradeManager_SessionClosed()
    End If

    If moFulcrumManager IsNot Nothing Then
      moFulcrumManager.CloseAnyEditSession()
    End If
  End Sub

  ''' <summary>
  ''' Cancels all orders on the underlyer for the cached plan's account and then completes the plan.
  ''' If no plan is cached, it returns True without cancelling anything. If cancelling fails, it
  ''' returns False, the plan is left as it was, and sError holds the client's message.
  ''' </summary>
  Private Function UnapplyTradePlan(ByVal sAccount As String, ByVal sSymbol As String, _
                                    ByVal sCountry As String, ByVal sExchange As String, _
                                    ByVal nSymbolType As enuSymbolType, ByRef sError As String) As Boolean _
                                      Implements DravoNo.ITradePlanManager.UnapplyTradePlan
    Dim oTradePlan As ITradePlan = Nothing

    If moActiveCache.Contains(sAccount, sSymbol, sCountry, sExchange, nSymbolType) Then
      CLogUtils.LogIt(String.Format("{0}, {1}: User is unapplying Trade Plan.", sSymbol, sExchange), CLogUtils.enuLogFrequency.One_Time)
      oTradePlan = moActiveCache.GetPlan(sAccount, sSymbol, sCountry, sExchange, nSymbolType)
      If Not moClient.CancelOrdersByUnderlyer(oTradePlan.AccountName, sSymbol, sCountry, sExchange, nSymbolType, sError) Then
        Return False
      End If

      ' Runs only after every cancel has succeeded, stamping the plan's completion with the
      ' current time.
      CompleteTradePlan(oTradePlan, Nothing, Now, True)
    End If

    Return True
  End Function

  ''' <summary>
  ''' Closes every cached plan without asking for confirmation. It stops at the first failure and
  ''' returns False, with sError from that plan; bRet can only still be True while the loop
  ''' continues.
  ''' </summary>
  Private Function CloseAllTradePlans(ByRef sError As String) As Boolean Implements DravoNo.ITradePlanManager.CloseAllTradePlans
    Dim bRet As Boolean = True

    For Each oPlan As DravoNo.ITradePlan In moActiveCache.CachedPlans
      bRet = bRet And CloseTradePlan(oPlan.AccountName, oPlan.Symbol, oPlan.Country, oPlan.Exchange, oPlan.SymbolType, False, sError)
      If Not bRet Then Return False
    Next
    Return bRet
  End Function

  ''' <summary>
  ''' Closes only the plans whose account matches case-insensitively, stopping at the first failure;
  ''' an empty cache returns True.
  ''' </summary>
  Private Function CloseAllTradePlansInAccount(ByVal sAccount As String, ByRef sError As String) As Boolean Implements ITradePlanManager.CloseAllTradePlansInAccount
    Dim bRet As Boolean = True

    If moActiveCache.CachedPlans.Count > 0 Then
      Dim aoPlans(moActiveCache.CachedPlans.Count - 1) As DravoNo.ITradePlan
      ' Copies the cache into an array first, so the loop walks a fixed list even if closing a
      ' plan changes the cache.
      moActiveCache.CachedPlans.CopyTo(aoPlans, 0)
      For Each oPlan As DravoNo.ITradePlan In aoPlans
        If StrComp(sAccount, oPlan.AccountName, vbTextCompare) = 0 Then
          bRet = bRet And CloseTradePlan(oPlan.AccountName, oPlan.Symbol, oPlan.Country, oPlan.Exchange, oPlan.SymbolType, False, sError)
          If Not bRet Then Return False
        End If
      Next
    End If

    Return bRet
  End Function

  ''' <summary>
  ''' Closes a symbol's position for an account, optionally after a confirmation dialog. If the
  ''' cached plan is not completed, only that plan's positions are closed and the plan is marked
  ''' completed; otherwise every position on the symbol is closed.
  ''' </summary>
  Private Function CloseTradePlan(ByVal sAccount As String, ByVal sSymbol As String, _
        ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal bUI As Boolean, _
                                  ByRef sError As String) As Boolean Implements DravoNo.ITradePlanManager.CloseTradePlan

    ' A call made while another close is running reports success without doing anything.
    If m_bCloseTradePlanRunning Then Return True

    Try
      m_bCloseTradePlanRunning = True

      If bUI Then
        Dim bDontAsk As Boolean
        Dim dlg As frmTradeClose
        Dim nResult As System.Windows.Forms.DialogResult
        Dim oIni As VTUtility100.CIni = New VTUtility100.CIni(EvveRen.CDBUtils.BrokerageDBPath(), EvveRen.CDBUtils.INITableName())
        ' If the key is missing, confirmation is on by default.
        Dim bUseTradeConfirmation As Boolean = oIni.LoadData("Brokerage Options", "Use Trade Confirmation", True)
        oIni.Dispose()

        If bUseTradeConfirmation Then
          dlg = New frmTradeClose
          dlg.Initialize(sSymbol, moOTUtility.ActiveChartHandle)
          nResult = dlg.ShowDialog()
          ' When the user declines, the method returns True even though nothing was closed.
          If nResult <> System.Windows.Forms.DialogResult.OK Then
            Return True
          Else
            dlg.GetValues(bDontAsk)

            ' Ticking "don't ask" turns confirmation off in the INI table, so later UI closes skip
            ' the dialog.
            If bDontAsk Then
              oIni = New VTUtility100.CIni(EvveRen.CDBUtils.BrokerageDBPath(), EvveRen.CDBUtils.INITableName())
              oIni.SaveData("Brokerage Options", "Use Trade Confirmation", False)
              oIni.Dispose()
            End If
          End If
        End If
      End If

      CLogUtils.LogIt(String.Format("{0}, {1}: User is closing all positions on symbol.", sSymbol, sExchange), CLogUtils.enuLogFrequency.One_Time)
      If moActiveCache.Contains(sAccount, sSymbol, sCountry, sExchange, nSymbolType) Then
        Dim tp As ITradePlan = moActiveCache.GetPlan(sAccount, sSymbol, sCountry, sExchange, nSymbolType)
        If Not tp.Completed Then
          CLogUtils.LogIt(String.Format("{0}, {1}: User is closing Trade Plan (Trade Plan: {2}).", sSymbol, sExchange, tp.TradePlanBase), CLogUtils.enuLogFrequency.One_Time)
          ' The plan is marked Completed only after all of its positions have closed; on failure
          ' it stays open and sError explains why.
          If CloseAllPlanPositions(tp, sError) Then
            tp.Completed = True

            Return True
          Else
            Return False
          End If
        End If
      End If

      ' Reached when there is no cached plan or it is already completed, so the symbol's positions
      ' are closed directly.
      Return CloseSymbolPositions(sAccount, sSymbol, sCountry, sExchange, nSymbolType, sError)
    Finally
      ' Clears the guard on every exit, including the early Returns inside Try and any exception.
      m_bCloseTradePlanRunning = False
    End Try

  End Function

End Class
'VTTradePlanEngine100.CTradePlanManager
