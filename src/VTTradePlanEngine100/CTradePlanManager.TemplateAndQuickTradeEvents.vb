Option Strict Off
Option Explicit On

Imports DravoNo
Imports DravoNo.modOTError
Imports DravoNo.modMain
Imports DravoNo.modLocalize
Imports VTUtility100
Imports EvveRen

Partial Public Class CTradePlanManager
	Implements ITradePlanManager
	Implements IOrderEventsNotify
    Implements IPositionEventsNotify
	Implements IOTDataNotify
	Implements IOTDataNotifyTicks
	Implements INSAnalyzeNotify

    ''' <summary>
    ''' INI key for the default template name, stored under the "TradePlans" section.
    ''' </summary>
    Private Const INI_ITEM_DEFAULT_PLAN As String = "DefaultPlan"


#Region "moTemplateManager Events"
	Private Sub moTemplateManager_OnCloneTradePlan(ByVal oSourcePlan As ITradePlan, ByRef oClone As ITradePlan) Handles moTemplateManager.OnCloneTradePlan
        Dim sNativeInfo As String = ""

		' oClone is assigned only after Clone returns, so on failure it keeps whatever the caller
		' passed in. Both clone handlers pass the same mcolAllStops and utility to Clone.
		Try 
1010:		oClone = oSourcePlan.Clone(mcolAllStops, moOTUtility)
			
5490:		Exit Sub

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeInfo)
			' The When filter runs before the stack unwinds, so DravoNo.modOTError.GetExceptionPointers still
			' refers to the throwing frame. Exceptions the filter rejects are not caught here and
			' reach the caller. Every handler below uses the same pattern.
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try

    End Sub

	''' <summary>
	''' A Nothing name is ignored. Any other value, empty included, is written to the INI. The write
	''' comes before the field update, so if saving throws, the in-memory default keeps its old
	''' value.
	''' </summary>
	Private Sub moTemplateManager_OnDefaultTemplateChanged(ByVal sDefault As String) Handles moTemplateManager.OnDefaultTemplateChanged
        Dim sNativeInfo As String = ""

25000:	Try 
25500:	If sDefault Is Nothing Then
25502:		Exit Sub
	End If

25510:	With New CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)
25515:		.SaveData("TradePlans", INI_ITEM_DEFAULT_PLAN, sDefault)
25520:		.Dispose()
	End With

25530:	msDefaultTemplate = sDefault

25540:	Exit Sub

	Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeInfo)
25550:		LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
	End Try

    End Sub

    Private Sub moTemplateManager_OnLoadTemplate(ByVal sTemplate As String) Handles moTemplateManager.OnLoadTemplate
        Dim sNativeInfo As String = ""

        Dim oTemplate As ITradePlanTemplate = Nothing

		' The trade manager's symbol type wins only while its plan is unsubmitted. Otherwise the
		' target decides: eNONE gives FX, futures spread gives FUTURE, and any other target gives
		' CUSTOM. Both sides always end with the same type, and TranslatePlan runs only after it
		' is set.
		Try 
1000:		oTemplate = TradePlanTemplate(sTemplate)

1001:       'can't trade if no market specified.  Note that if the target == none,
            'the user is using the managerplan only and each appropriate trade
            'plan has a symbol type already set
1010:		If Not moTradeManager Is Nothing AndAlso moTradeManager.PlanSubmitted = False Then
1020:			oTemplate.LongPlan.SymbolType = moTradeManager.SymbolType
1030:			oTemplate.ShortPlan.SymbolType = oTemplate.LongPlan.SymbolType
			
			'no target selected when creating order
            ElseIf oTemplate.Target = ITradePlanTemplate.enuTemplateTarget.eNONE Then
1050:			oTemplate.LongPlan.SymbolType = enuSymbolType.eFX
1060:			oTemplate.ShortPlan.SymbolType = enuSymbolType.eFX
			
            '2003-02-18: default market type for template is future instead of nothing, 
            'to prevent error if user attempts to edit template without selecting a sym
            ElseIf oTemplate.Target = ITradePlanTemplate.enuTemplateTarget.eFUTURES_SPREAD Then
1070:           oTemplate.LongPlan.SymbolType = enuSymbolType.eFUTURE
1080:           oTemplate.ShortPlan.SymbolType = enuSymbolType.eFUTURE
            Else
			' for the remaining targets use the custom symbol type
1100:			oTemplate.LongPlan.SymbolType = enuSymbolType.eCUSTOM
1110:			oTemplate.ShortPlan.SymbolType = enuSymbolType.eCUSTOM
            End If
1121:       TranslatePlan(oTemplate.LongPlan)
1122:       TranslatePlan(oTemplate.ShortPlan)

			'host will take care of current symbol in GUI
1130:       moTemplateManager.EditTemplate(oTemplate, oTemplate.CopyLong)

1500:	Exit Sub

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try

    End Sub

    ''' <summary>
    ''' The database row is deleted even when the trade manager is closed or its plan is already
    ''' submitted; only the host window update depends on that state.
    ''' </summary>
    Private Sub moTemplateManager_OnRemoveTemplate(ByVal nTarget As ITradePlanTemplate.enuTemplateTarget, ByVal sName As String) Handles moTemplateManager.OnRemoveTemplate
        Dim sNativeInfo As String = ""

		Try 
			'Delete from database table
1000:		DeleteTemplate(sName)

			'remove in host window
1010:		If Not moTradeManager Is Nothing AndAlso moTradeManager.PlanSubmitted = False Then 
1020:			moTradeManager.RemoveTemplate(nTarget, sName)
		End If
	
1040:		Exit Sub

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try

    End Sub

    Private Sub moTemplateManager_OnTemplateCreated(ByRef oTradePlan As ITradePlan) Handles moTemplateManager.OnTemplateCreated
        Dim sNativeInfo As String = ""

25000:	Try 
25030:		TranslatePlan(oTradePlan)

25500:	Exit Sub

	Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeInfo)
25520:		LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
	End Try
    End Sub

    ''' <summary>
    ''' The editor is shut down only when the manager was not opened for strategy editing. The
    ''' manager itself is always shut down and released when present.
    ''' </summary>
    Private Sub moTemplateManager_SessionClosed() Handles moTemplateManager.OnSessionClosed
        Dim sNativeInfo As String = ""


		Try 
1000:		If moTemplateManager Is Nothing = True Then Exit Sub

1001:       '  close the tradeplan form if it's not being used
1002:       If Not moTemplateManager.StrategyEdit Then
1003:           moTemplateEditor.Shutdown()
1004:           moTemplateEditor = Nothing
            End If

			'  Get rid of the template manager
1010:		moTemplateManager.Shutdown()
1020:		moTemplateManager = Nothing


1500:	Exit Sub

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try


    End Sub

#End Region

#Region "moTemplateEditor events"
	''' <summary>
	''' Replaces the spare reference with a fresh form so the disposed instance is no longer held.
	''' </summary>
	Private Sub moTemplateEditor_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles moTemplateEditor.Disposed
        Dim sNativeInfo As String = ""

		Try 
	'  Hack to free memory...
1020:	moTemplateEditorCopy = New frmTemplateEditor

1500:	Exit Sub

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try

    End Sub

    Private Sub moTemplateEditor_OnSaveTemplate(ByVal oTemplate As ITradePlanTemplate) Handles moTemplateEditor.OnSaveTemplate
        Dim sNativeInfo As String = ""

		Try 
			'save the state of the plan
1000:		SaveNewTemplate(oTemplate)

            'the trade window offers it too
1010:		If Not moTradeManager Is Nothing AndAlso moTradeManager.PlanSubmitted = False Then
1020:			moTradeManager.AddTemplate(oTemplate)
		End If

1030:		Exit Sub

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try

    End Sub

    ''' <summary>
    ''' Nothing is saved unless the naming dialog returns OK. The editor's values are read first,
    ''' then the dialog writes its name into TemplateName, so the stored template carries the new
    ''' name. The list is re-read after the save so the template manager sees the added entry.
    ''' </summary>
    Private Sub moTemplateEditor_OnSaveAsTemplate() Handles moTemplateEditor.OnSaveAsTemplate
        Dim sNativeInfo As String = ""

		Try 
1001:       Dim oForm As New frmTemplate
1010:		Dim nResult As DialogResult = oForm.ShowDialog(moTemplateEditor)
1020:		Dim oTemplate As ITradePlanTemplate = Nothing
1022:       Dim nEntryTypeUNUSED As ITradePlan.enuEntryType
1090:		Dim colTemplates As List(Of ITradePlanTemplate)

1500:		If nResult = DialogResult.OK Then
1510:	        moTemplateEditor.GetValues(oTemplate, nEntryTypeUNUSED)
                'update the name
1513:           oForm.GetValues(oTemplate.TemplateName)

                'save the state of the plan
1520:	        SaveNewTemplate(oTemplate)

                'get the current list after the add
1530:	        colTemplates = Templates()

1535:	        If Not moTradeManager Is Nothing AndAlso moTradeManager.PlanSubmitted = False Then 
1540:	            moTradeManager.AddTemplate(oTemplate)
	        End If 
1550:	        If Not moTemplateManager Is Nothing Then
1560:	            moTemplateManager.UpdateTemplateList(colTemplates, msDefaultTemplate)
	        End If 

1570:	        moTemplateEditor.AddTemplate(oTemplate)   'notify the form that a template has been added
	    End If
1600:	    oForm.Dispose()


1700:	Exit Sub

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try

    End Sub

    ''' <summary>
    ''' Saves the edited template and refreshes the manager's copy without saving again. While the
    ''' trade manager's plan is unsubmitted, it also picks the side matching IsLong and runs it
    ''' through CreateSpreadPlan before UpdateTradePlan.
    ''' </summary>
    Private Sub moTemplateEditor_OnUpdateTemplate() Handles moTemplateEditor.OnUpdateTemplate
        Dim sNativeInfo As String = ""

        Dim nEntryTypeUNUSED As ITradePlan.enuEntryType
		Dim oTemplate As ITradePlanTemplate

		Try 
1000:		moTemplateEditor.GetValues(oTemplate, nEntryTypeUNUSED)

            'Save the changes in our database
1010:       UpdateTemplate(oTemplate)

            'Update the template manager list with the new values without actually resaving again
1020:       If Not moTemplateManager Is Nothing Then
1030:           moTemplateManager.UpdateTemplateData(oTemplate)
            End If 

            'Let host know that the template has changed incase the process plan needs updating
1050:       If Not moTradeManager Is Nothing AndAlso moTradeManager.PlanSubmitted = False Then 
1055:           Dim oPlan As ITradePlan
1060:           If moTradeManager.IsLong = True Then
1070:               oPlan = oTemplate.LongPlan
                Else
1100:               oPlan = oTemplate.ShortPlan
                End If 
1110:           CreateSpreadPlan(oPlan, False)
1120:           moTradeManager.UpdateTradePlan(oPlan, oTemplate.CopyLong, True, False)
            End If 

1400:       Exit Sub

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub

    ''' <summary>
    ''' Loads the named template into the editor. The target is taken from the editor only for a new
    ''' template, and both sides are translated before display.
    ''' </summary>
    Private Sub moTemplateEditor_OnLoadTemplate(ByVal sTemplate As String) Handles moTemplateEditor.OnLoadTemplate
        Dim sNativeInfo As String = ""

        Dim oTemplate As ITradePlanTemplate
        Dim nEntryTypeUNUSED As ITradePlan.enuEntryType

		Try 
            'need to maintain information contained in current dlg....
1010:       moTemplateEditor.GetValues(oTemplate, nEntryTypeUNUSED)

            'Get the template they selected
1016:       oTemplate = TradePlanTemplate(sTemplate)

1020:       TranslatePlan(oTemplate.LongPlan)
1021:       TranslatePlan(oTemplate.ShortPlan)

1038:		If moTemplateEditor.NewTemplate Then
                'Allow them to change the target (Not currently used)
1039:           oTemplate.Target = moTemplateEditor.TemplateTarget
            End If

            'Pass them over to the template editor
1045:       moTemplateEditor.EditTemplate(oTemplate, 0, 0, moTemplateEditor.NewTemplate, nEntryTypeUNUSED, moTemplateEditor.IsDialog, False)

1700:       Exit Sub

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub

    ''' <summary>
    ''' Shows the template manager modally. The form in moTemplateManagerCopy is created only the
    ''' first time and reused afterwards. Names are re-read after ShowDialog returns because
    ''' templates may have been added or removed while it was open.
    ''' </summary>
    Private Sub moTemplateEditor_OnManageTemplates() Handles moTemplateEditor.OnManageTemplates
        Dim sNativeInfo As String = ""

        Dim colTemplates As List(Of ITradePlanTemplate)
		Dim colTemplateNames As List(Of String)
		Dim oWindow As IWindowInfo
		Dim oTemplate As ITradePlanTemplate
		Dim nEntryTypeUNUSED As ITradePlan.enuEntryType

		' Nothing opens while mbDisposing is set.
		Try 
1001:       colTemplateNames = New List(Of String)

			'the form may be shutting down while another window still holds the focus
1004:       If mbDisposing Then Exit Sub

			'current definitions, provided to the form for display)
1010:		colTemplates = Templates

			'use this --for centering the dlg on the parent window
1020:		Call moOTUtility.MainWindowDetails(oWindow)
1030:		If moTemplateManagerCopy Is Nothing = True Then
1040:			moTemplateManagerCopy = New frmTemplateManager
		End If
1060:		moTemplateManager = moTemplateManagerCopy
1070:		moTemplateManager.StartPosition = FormStartPosition.CenterScreen
1080:       moTemplateManager.Initialize(Nothing, True, oWindow.Handle)
			'have the dlg show the selection
1090:		moTemplateManager.UpdateTemplateList(colTemplates, msDefaultTemplate)
1100:		moTemplateManager.ShowDialog()

            'after template manager is dismissed 
            'use the result if chosen
1150:       colTemplateNames = TemplateNames()

            ' update the template names in the combo box, note that moTemplateManager changes are automatically
            ' maintained by moTemplateEditor event handler
1154:		moTemplateEditor.UpdateTemplateList(colTemplateNames)

            ' a template chosen there (Edit) or made there (New) is edited next
1160:		If moTemplateManager IsNot Nothing AndAlso moTemplateManager.DialogResult = DialogResult.OK AndAlso moTemplateManager.Template IsNot Nothing Then
1170:			moTemplateEditor.GetValues(oTemplate, nEntryTypeUNUSED)
1180:			moTemplateEditor.EditTemplate(moTemplateManager.Template, 0, 0, moTemplateManager.NewTemplate, nEntryTypeUNUSED, moTemplateEditor.IsDialog, False)
		End If

1500:		Exit Sub

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try

	End Sub

    Private Sub moTemplateEditor_OnCloneTradePlan(ByVal oSourcePlan As ITradePlan, ByRef oClone As ITradePlan) Handles moTemplateEditor.OnCloneTradePlan
        Dim sNativeInfo As String = ""

		Try 
1010:		oClone = oSourcePlan.Clone(mcolAllStops, moOTUtility)

5490:		Exit Sub

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try

    End Sub

    ''' <summary>
    ''' Stop names are keys into mcolAllStops; the stored value, converted to a string, is what
    ''' CreateStop receives.
    ''' </summary>
    Private Sub moTemplateEditor_OnCreateStop(ByRef oStop As CStopBase, ByVal sName As String) Handles moTemplateEditor.OnCreateStop
        Dim sNativeInfo As String = ""

		Try 
			'name is used to create the default stop
1010:		oStop = moOTUtility.CreateStop(CStr(mcolAllStops.Item(sName)))

5090:		Exit Sub

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try

    End Sub
#End Region

#Region "moTradeQuick events"
	''' <summary>
	''' Clears and recreates the spare quick-trade form so the disposed one is never reused.
	''' </summary>
	Private Sub moTradeQuick_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles moTradeQuick.Disposed
        Dim sNativeInfo As String = ""

		Try 
            ' Make sure any references are freed...
5050:       moTradeQuickCopy = Nothing

5060:       moTradeQuickCopy = New frmTradeQuick

5490:		Exit Sub

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try

    End Sub

    ''' <summary>
    ''' Replaces the symbol charts first, then loads data at the quick-trade form's periodicity and
    ''' compression. The last record's close becomes the price, with order action eBuy and type
    ''' eNone. With no data or zero records, a message is shown and nothing is updated.
    ''' </summary>
    Private Sub moTradeQuick_OnSymbolChange(ByVal oSymbol As INSSymbol, ByVal sAccount As String) Handles moTradeQuick.OnSymbolChange
        Dim sNativeInfo As String = ""

        Dim fPrice As Single
        Dim nLastDataLoc As Integer
        Dim oDP As CNSDPBase

		Try 
1010:		If moTradeQuick Is Nothing Then Exit Sub
1020:		If moClient Is Nothing Then Exit Sub

1025:       With oSymbol
                '  Make sure all symbol-specific charts are updated...
1030:           moOTUtility.ReplaceChart(.Symbol, .Country, .Exchange, .SymbolType,
                                         moTradeQuick.Periodicity, moTradeQuick.Compression)

1040:           oDP = moDataManager.GetDP(.Symbol, .Country, .Exchange, .SymbolType, _
                                          moTradeQuick.Periodicity, moTradeQuick.Compression)
            End With
			
1050:       If oDP Is Nothing = False AndAlso oDP.NumRec > 0 Then
1070:           nLastDataLoc = CTradePlanUtils.GetLastRec(oDP)
1080:           fPrice = oDP.Close(nLastDataLoc)
1090:           If goMouse Is Nothing = False Then goMouse.Busy()

                ' Finally restores the cursor even when the update throws.
                Try 
1100:               UpdateQuickTradeInternal(oDP, nLastDataLoc, fPrice, IOrder.enuOrderAction.eBuy, moOTUtility.ProfileName, False, IOrder.enuOrderType.eNone, False, sAccount)
                Finally 
1140:               If goMouse Is Nothing = False Then goMouse.Done()
                End Try
					
            Else
                '  Failed to load the DP
1195:           MsgBox(TL("The data for symbol '%1' could not be loaded.", oSymbol.Symbol), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, TL("Missing Data!"))
            End If

5490:		Exit Sub

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try

    End Sub

	''' <summary>
	''' Results come back through the ByRef nError and sError; if validation throws, they keep the
	''' caller's values.
	''' </summary>
	Private Sub moTradeQuick_OnValidateTradePlan(ByVal oTradePlan As ITradePlan, ByVal oOrderSupport As IOrderSupport, ByRef nError As ITradePlan.enuValidationError, ByRef sError As String) Handles moTradeQuick.OnValidateTradePlan
        Dim sNativeInfo As String = ""

		Try 
            ValidateTradePlan(oTradePlan, oOrderSupport, True, nError, sError)

5500:		Exit Sub

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try

    End Sub

	''' <summary>
	''' Sends a quick-trade order. If an uncompleted plan for the same account and symbol is active,
	''' a clone of it gets a new MARKET condition in its current step. Otherwise any cached plan for
	''' the symbol is dropped and a new custom plan is built around the order. Either way the result
	''' goes to StartTradePlan, which adds it to the cache.
	''' </summary>
	Private Sub moTradeQuick_OSubmitOrder(ByVal oDP As CNSDPBase) Handles moTradeQuick.OnSubmitOrder
        Dim sNativeInfo As String = ""

        Dim bIsLong As Boolean
        Dim fQuantity As Single
        Dim nStep As Integer
        ' Stays 0 when no empty step follows the current one, which makes the code append a new
        ' step.
        Dim nStepNum As Integer
        Dim nLegID As Integer
        Dim oPlan As ITradePlan
        Dim oCondition As ITradeCondition
        Dim oStep As ITradeStep
        ' Target step of the new condition; it either has no conditions of its own or is newly
        ' appended.
        Dim oPostSubmitStep As ITradeStep
        Dim oSupport As IOrderSupport
        Dim oCustomPlan As ITradePlan
        Dim oOrder As ITradePlanOrder
        ' Filled by the form's GetValues together with quantity and order; it must equal the
        ' cached plan's AccountName for that plan to be reused.
        Dim sAccount As String

		' The live plan is never edited in place. Changes go to a clone, so the running plan keeps
		' its state until StartTradePlan takes the new one. The new condition jumps to the first
		' step after the current one that has no conditions. For example, with CurrentStep 1 and
		' four steps, steps 2 and 3 are checked. If both hold conditions, a new empty step is
		' appended as step 4. The plan side then follows the sign of the expected quantity in that
		' target step. It uses the underlyer leg if there is one, else the order's own leg. A zero
		' quantity leaves LongSide unchanged. On the new-plan path, CreateCustomPlan's plan must
		' already hold step 0 with condition 0 and order 0, since the order is written into that
		' slot.
		Try 
			'  Precondition checks
1010:		If moTradeQuick Is Nothing Then Exit Sub
1020:		If moClient Is Nothing Then Exit Sub
		
1030:		moTradeQuick.GetValues(sAccount, fQuantity, oOrder)

			'  First check to see if this will alter an active plan
1040:		With oDP
1050:			oPlan = moActiveCache.GetPlan(sAccount, .Symbol, .Country, .Exchange, .SymbolType)
		End With
	
1070:		If Not oPlan Is Nothing AndAlso oPlan.Completed = False AndAlso oPlan.AccountName = sAccount Then
				'  We will just modify the existing plan
1080:			oCustomPlan = oPlan.Clone(mcolAllStops, moOTUtility)
1090:			oStep = oCustomPlan.Steps(oCustomPlan.CurrentStep)

			    'add the new condition
1095:			oCondition = New CTradeCondition
1096:           oCondition.VirtualType = -1
1097:           oCondition.ConditionType = ITradeCondition.enuConditionType.MARKET
				
				'  Step Number
1110:			For nStep = oCustomPlan.CurrentStep + 1 To oCustomPlan.Steps.Count - 1
1120:				oPostSubmitStep = oCustomPlan.Steps(nStep)
1130:				If oPostSubmitStep.Conditions.Count <= 0 Then
1140:					nStepNum = nStep
1150:					Exit For
				End If
			Next nStep
				
                'no steps
1180:           If nStepNum <= 0 Then
1190:               oPostSubmitStep = New CTradeStep
1200:               oCustomPlan.Steps.Add(oPostSubmitStep)
1210:               nStepNum = oCustomPlan.Steps.Count - 1
                End If

                'the step this condition will transition TO
1260:           oCondition.NextStep = nStepNum

                'the current order to process into the step
                ' its percent is of Quick Trade's own quantity (fQuantity), not this plan's: it keeps the quantity typed
                oOrder.Quantity = Fix(oOrder.QuantityPercent / 100 * fQuantity)
1270:           oCondition.Orders.Add(oOrder)

                'add the condition to the current step so it will be processed when received by the host
1280:           oStep.Conditions.Add(oCondition)

                'make sure if manual order we make the order for the main leg the user
                ' is manually trading if this step is for the underlayer.
1281:           oCustomPlan.IdentifyLegs()
1282:           nLegID = oCustomPlan.UnderlyerLegID
1283:           If nLegID >= 0 Then
1285:               If oCustomPlan.GetExpectedLegQuantity(nLegID, nStepNum) <> 0 Then
1287:                   oCustomPlan.LongSide = (oCustomPlan.GetExpectedLegQuantity(nLegID, nStepNum) > 0)
                    End If
                Else
                    'set the side based on the first legs activity in this step. This allows swaps that 
                    ' follow the activity of the first leg rather then the legs that have an expected difference.
1292:               If oCustomPlan.GetExpectedLegQuantity(oOrder.LegID, nStepNum) <> 0 Then
1293:                   oCustomPlan.LongSide = (oCustomPlan.GetExpectedLegQuantity(oOrder.LegID, nStepNum) > 0)
                    End If
                End If
            Else
				'remove any existing ones from the cache
1300:			With oDP
1310:				moActiveCache.Remove(sAccount, .Symbol, .Country, .Exchange, .SymbolType)
			End With

            ' save the order type when using the "Buy/Sell" actions manually with/without TP, 
            ' this will be used to create the generic automatic TP and remember the last used order type 
            ' when the trigger event occurs
1325:       mnAutomaticOrderType = oOrder.OrderType

            'create a custom plan
1330:       oSupport = moClient.OrderSupport()
1335:           bIsLong = (oOrder.OrderAction = IOrder.enuOrderAction.eBuy OrElse oOrder.OrderAction = IOrder.enuOrderAction.eBuyToCover)
1340:           oCustomPlan = CreateCustomPlan(oSupport, oDP, False, bIsLong)

                'set the initial quantity for shadow orders
1360:           oCustomPlan.AccountName = sAccount
1370:           oCustomPlan.InitialQuantity = fQuantity

                'assign the symbol info so data will be maintained for chart windows
1380:           oCustomPlan.Symbol = oDP.Symbol
1390:           oCustomPlan.Country = oDP.Country
1400:           oCustomPlan.Exchange = oDP.Exchange
1410:           oCustomPlan.SymbolType = oDP.SymbolType
1420:           oCustomPlan.TPExchange = oDP.TradePeriod(oDP.Periodicity, oDP.Compression).Exchange
1430:           oCustomPlan.Periodicity = oDP.Periodicity
1440:           oCustomPlan.Compression = oDP.Compression

                'place the order into the first condition of the plan
1450:           oCustomPlan.Steps.Item(0).Conditions.Item(0).Orders.Item(0) = oOrder
            End If
			'No need to add plan to cache since it will be added at StartTradePlan

			'start the plan
1490:		    StartTradePlan(oCustomPlan, False, True)


1500:		Exit Sub

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try

    End Sub

    ''' <summary>
    ''' Closes any open quick-trade window first. For the default account, an active plan on the
    ''' symbol is edited; otherwise a new plan is created from the last bar, defaulting to a buy. A
    ''' failure message appears only when sMsgBuf is non-empty.
    ''' </summary>
    Private Sub moTradeQuick_OnViewTradeManager(ByVal nTradeInterface As modBrokerageUtility.enuTradeInterface, _
                            ByVal oDP As CNSDPBase) Handles moTradeQuick.OnViewTradeManager
        Dim sNativeInfo As String = ""

        Dim dBarDateUNUSED As Date
		Dim fBarPrice As Double
		Dim nBarDataLOC As Integer
		Dim sMsgBuf As String

		Try 
1000:		If oDP Is Nothing Then Exit Sub
1010:		If oDP.NumRec <= 0 Then Exit Sub

1014:		If goMouse Is Nothing = False Then goMouse.Busy()

			' The Exit Sub statements inside still run Finally, so the busy cursor is always
			' released.
			Try 
                'cleanup any existing window
1015:	            moTradeQuick_SessionClosed()

1020:	            If HasActiveTradePlan(moClient.DefaultAccount.AccountName(), oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType) Then
                    'do edit around our tradeplan
1050:	                If EditTradePlanInternal(moClient.DefaultAccount.AccountName(), oDP, 0, False, nTradeInterface, sMsgBuf) = False Then
1060:		                If Len(sMsgBuf) > 0 Then MsgBox(sMsgBuf, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, TL("Could not edit Trade Plan!"))
1080:		                Exit Sub
	                End If
	            Else

1101:               moDataManager.GetLastBarInfo(oDP, False, nBarDataLOC, dBarDateUNUSED, fBarPrice)
1102:               'create a new tradeplan for editing
1104:               If CreateTradePlanInternal(oDP, nBarDataLOC, fBarPrice, IOrder.enuOrderAction.eBuy, moOTUtility.ProfileName, False, nTradeInterface, False, sMsgBuf) = False Then
1106:                   If Len(sMsgBuf) > 0 Then MsgBox(sMsgBuf, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, TL("Could not create or edit Trade Plan!"))
1108:                   Exit Sub
                    End If
                End If

			Finally 
1290:			If goMouse Is Nothing = False Then goMouse.Done()
			End Try

1500:		Exit Sub

		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
		End Try
	End Sub

#End Region

End Class
