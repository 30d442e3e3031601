' Provides a dialog that edits a fulcrum: its trade plan template, its long and short position
' formulas, and the arming and trading rules held in an embedded settings control. Initialize
' loads cloned fulcrum and template objects, and all edits go to those objects. The caller reads
' them back through GetValues after the dialog closes with OK. The formula buttons and the OK
' check both save each formula as a strategy script and compile it. The hosted template editor's
' events are answered using only the stops whose code compiles. A delegate argument or the
' read-only flag turns OK into a plain close that returns Cancel.
Imports DravoNo
Imports DravoNo.modLocalize
Imports VTUtility100
Imports EvveRen
Imports VTVBA100
Imports System.Runtime.InteropServices 'runs native exception filter

Friend Class frmBlockFulcrum

    Inherits DravoNo.frmBase

    Friend Event OnLoadTemplate(ByVal sTemplate As String, ByVal sStrategyName As String)

    ''' <summary>
    ''' GetValues reads this control's inner controls directly, so their list indexes and text boxes
    ''' form the contract for turning the screen state back into fulcrum properties.
    ''' </summary>
    Private WithEvents ctlFulcrumSettings As New ctlFulcrumSettings
    ''' <summary>
    ''' One editor instance lives as long as the form, and its stop-creation, template-loading and
    ''' plan-cloning events are answered by the handlers below.
    ''' </summary>
    Private WithEvents moTemplateEditor As New frmTemplateEditor

    'Temporary objects used to pass back references
    Private moTradePlanManager As DravoNo.ITradePlanManager
    Private moFulcrum As DravoNo.IFulcrum
    Private moTemplate As DravoNo.ITradePlanTemplate
    Private mlistTemplates As List(Of String)
    Private moOTUtility As DravoNo.IOTUtility
    Private mnEntryType As DravoNo.ITradePlan.enuEntryType
    Private msPath As String
    Private msUniqueID As String
    ''' <summary>
    ''' When set, the form opens in parameter mode. Cancel is hidden, the plan-source and position
    ''' frames are disabled, OK is captioned Close, and pressing it closes with Cancel without
    ''' validating.
    ''' </summary>
    Private mdelAddParam As DravoNo.CStrategyBlockBase.DelegateAddStrategyFinderParameter
    ''' <summary>
    ''' Must be set before the form loads, because the Load handler reads it to relabel OK and hide
    ''' Cancel.
    ''' </summary>
    Private mbBlockReadOnly As Boolean

    ''' <summary>Whether the fulcrum is shown for reading only (its strategy block is locked).</summary>
    Friend Property BlockReadOnly() As Boolean
        Get
            Return mbBlockReadOnly
        End Get
        Set(ByVal value As Boolean)
            mbBlockReadOnly = value
        End Set
    End Property

    Private Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As IntPtr) As Long

    ''' <summary>
    ''' The backing values run from 0 for no error up to 3, in declaration order.
    ''' </summary>
    Friend Enum enuFulcrumValidationError As Integer
        enuNoError = 0
        enuFireOnSubmit
        enuTradingCushionInvalid
        enuFulcrumCushionInvalid
    End Enum

    ''' <summary>
    ''' Must run before the form is shown, since every handler relies on the utility, manager, path
    ''' and unique ID stored here.
    ''' </summary>
    Friend Sub Initialize(ByVal oTradePlanManager As DravoNo.ITradePlanManager, ByVal listTemplates As List(Of String), ByVal oFulcrum As DravoNo.IFulcrum, ByVal oTemplate As DravoNo.ITradePlanTemplate, ByVal sPositionLong As String, ByVal sPositionShort As String, ByVal nEntryType As DravoNo.ITradePlan.enuEntryType, ByVal oOTUtility As DravoNo.IOTUtility, ByVal sPath As String, ByVal sUniqueID As String, ByVal delAddParam As DravoNo.CStrategyBlockBase.DelegateAddStrategyFinderParameter)

        moTradePlanManager = oTradePlanManager
        ' Edits go to the object Clone returns, and GetValues later hands that same object back to
        ' the caller.
        moFulcrum = oFulcrum.Clone
        moOTUtility = oOTUtility
        mnEntryType = nEntryType
        msPath = sPath
        msUniqueID = sUniqueID

        ' The template is cloned against the filtered stop list from GetCompiledStops, which
        ' creates every SDK stop once, so this call grows with the number of stops.
        moTemplate = oTemplate.Clone(GetCompiledStops, moOTUtility)
        mlistTemplates = listTemplates
        mdelAddParam = delAddParam

        ' The formula text passes through TL before it is displayed.
        txtLongPosition.Text = TL(sPositionLong)
        txtShortPosition.Text = TL(sPositionShort)

        Dim bManual As Boolean = moFulcrum.TradeCondition = DravoNo.IFulcrum.enuFulcrumTradeCondition.enuManual
        Dim bTemplate As Boolean = moFulcrum.TradeCondition = DravoNo.IFulcrum.enuFulcrumTradeCondition.enuTemplate

        ' Parameter mode locks the template source and the position formulas, so only the embedded
        ' settings stay editable.
        If mdelAddParam IsNot Nothing Then
            cmdCancel.Visible = False
            fraTPSource.Enabled = False
            fraFulcrumPosition.Enabled = False
        End If

        lblTradePlan.Text = TL(moFulcrum.TradePlan)

        chkRespectDirection.Checked = moFulcrum.RespectSignalDirection

        ' The settings control receives the cloned fulcrum, so its initial display matches what
        ' GetValues will overwrite.
        ctlFulcrumSettings.Initialize(moFulcrum, True, delAddParam)

    End Sub

    ''' <summary>
    ''' Copies the screen state onto moFulcrum and returns it, along with the current template,
    ''' formula texts and entry type. The CInt and CSng conversions of text boxes throw on
    ''' non-numeric text, so call this only after OK, once ValidateInput has passed the settings
    ''' control's own check.
    ''' </summary>
    Friend Sub GetValues(ByRef oFulcrum As DravoNo.IFulcrum, ByRef oTemplate As DravoNo.ITradePlanTemplate, ByRef sPositionLong As String, ByRef sPositionShort As String, ByRef nEntryType As DravoNo.ITradePlan.enuEntryType)

        oFulcrum = moFulcrum
        oFulcrum.TradePlan = moTemplate.TemplateName
        oFulcrum.RespectSignalDirection = chkRespectDirection.Checked
        ' The arm and trade lists map a selected index straight onto enum values, so their item
        ' order must match the enum order.
        oFulcrum.ArmedRule = CType(ctlFulcrumSettings.lstArmWhen.SelectedIndex, DravoNo.IFulcrum.enuFulcrumArmedRule)
        oFulcrum.TradeRule = CType(ctlFulcrumSettings.lstTradeWhen.SelectedIndex, DravoNo.IFulcrum.enuFulcrumTradeRule)
        oFulcrum.AlwaysActive = ctlFulcrumSettings.optActiveIndefinite.Checked
        oFulcrum.PeriodsActive = CInt(ctlFulcrumSettings.txtPeriodsActive.Text)
        oFulcrum.ReActivateCount = CInt(ctlFulcrumSettings.txtReActivateCount.Text)
        oFulcrum.AdjustPosition = ctlFulcrumSettings.chkAdjust.Checked
        oFulcrum.TradingCushionActive = ctlFulcrumSettings.chkTradingCushion.Checked
        oFulcrum.TradingCushion = CSng(ctlFulcrumSettings.txtTradingCushion.Text)
        ' The unit combos are shifted by one, so index 0 becomes offset unit 1 and index 2 becomes
        ' offset unit 3.
        oFulcrum.TradingCushionUnit = CType(ctlFulcrumSettings.cmbTradingCushionUnits.SelectedIndex + 1, DravoNo.IOrder.enuOffsetUnit)
        oFulcrum.FulcrumCushionActive = ctlFulcrumSettings.chkFulcrumCushion.Checked
        oFulcrum.FulcrumCushion = CSng(ctlFulcrumSettings.txtFulcrumCushion.Text)
        oFulcrum.FulcrumCushionUnit = CType(ctlFulcrumSettings.cmbFulcrumCushionUnits.SelectedIndex + 1, DravoNo.IOrder.enuOffsetUnit)
        oFulcrum.ATRPeriods = CInt(ctlFulcrumSettings.txtATRPeriods.Text)
        oFulcrum.ArmWithinZone = ctlFulcrumSettings.chkArmWithinZone.Checked

        oTemplate = moTemplate
        sPositionLong = txtLongPosition.Text
        sPositionShort = txtShortPosition.Text
        nEntryType = mnEntryType
    End Sub

    ''' <summary>
    ''' Pushes moFulcrum's current values back into the settings control, for example after the
    ''' caller changes the fulcrum while the form is open.
    ''' </summary>
    Friend Sub RefreshValues()

        ctlFulcrumSettings.RefreshValues(moFulcrum)

    End Sub

    Protected Overrides Sub InitializeNSComponents()

        ' The settings control takes its size from a placeholder label on the form designer.
        ctlFulcrumSettings.SetControlSize(lblctlFulcrumSettings)

    End Sub

    Protected Overrides Sub TranslateForm()
        Me.Text = TL("Fulcrum")
        ' The caption reads Close in parameter mode, matching cmdOK_Click, where that mode closes
        ' without validation.
        cmdOK.Text = TIIf(mdelAddParam Is Nothing, TL("OK"), TL("Close"))
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Dim sProcedure As String = String.Empty

        Try

            ' Read-only is checked first, so a locked block never reaches validation, compilation
            ' or a template save.
            If mbBlockReadOnly = True Then
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                Me.Close()
                Exit Sub
            End If

            If mdelAddParam IsNot Nothing Then
                Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
                Me.Close()
                Exit Sub
            End If

            ' The dialog closes with OK only after all checks pass. A failed check has already
            ' shown its message and leaves the form open for correction.
            If ValidateInput() Then

                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Close()

            End If

        Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcedure)

            ' The exception filter runs before the stack unwinds and receives sProcedure. Its text
            ' is appended to the logged stack under the native-exception heading, and the same
            ' pattern repeats in each handler below.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProcedure, True)

        End Try

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        Dim sProcedure As String = String.Empty

        Try

            Me.Close()

        Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcedure)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProcedure, True)

        End Try

    End Sub

    Private Sub frmBlockFulcrum_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim sProcedure As String = String.Empty

        Try

            ' Read-only mode leaves a single button captioned Cancel, which cmdOK_Click then
            ' treats as a cancel.
            If mbBlockReadOnly = True Then
                cmdOK.Text = TL("Cancel")
                cmdCancel.Visible = False
            End If


        Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcedure)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProcedure, True)

        End Try

    End Sub

    Private Sub cmdLongFormula_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLongFormula.Click

        Dim sProcedure As String = String.Empty

        Try

            ' True selects the long formula and False selects the short one, in both EditFormula
            ' and ValidateVBAFormula.
            EditFormula(True)

        Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcedure)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProcedure, True)

        End Try

    End Sub

    Private Sub cmdShortFormula_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdShortFormula.Click

        Dim sProcedure As String = String.Empty

        Try

            EditFormula(False)

        Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcedure)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProcedure, True)

        End Try

    End Sub

    Private Sub cmdEditTemplate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEditTemplate.Click

        Dim sProcedure As String = String.Empty

        Dim sPlan As String
        Dim sStrategyName As String
        Dim sortStops As SortedList
        Dim oResult As DialogResult
        Dim oWIWindow As DravoNo.IWindowInfo

        Try

            ' The label holds the TL-translated plan name set in Initialize or after editing, and
            ' that displayed text becomes the fulcrum's TradePlan.
            sPlan = lblTradePlan.Text

            moFulcrum.TradePlan = sPlan

            ' The strategy name is the file name without its extension, so a path ending in
            ' Breakout.vts gives Breakout.
            sStrategyName = System.IO.Path.GetFileNameWithoutExtension(msPath)

            sortStops = GetCompiledStops()

            ' MainWindowDetails fills oWIWindow, and its Handle is passed to the editor's
            ' Initialize call.
            moOTUtility.MainWindowDetails(oWIWindow)
            moTemplateEditor.StartPosition = FormStartPosition.CenterScreen

            moTemplateEditor.Initialize(EvveRen.COrderUtils.GetBaseOrderSupport(), moOTUtility, sortStops, mlistTemplates, True, True, sStrategyName, oWIWindow.Handle, Nothing)
            ' The editor works on a further clone, so moTemplate stays unchanged unless the editor
            ' returns OK.
            moTemplateEditor.EditTemplate(moTemplate.Clone(sortStops, moOTUtility), Nothing, Nothing, Nothing, mnEntryType, True, True)
            oResult = moTemplateEditor.ShowDialog()

            If oResult = DialogResult.OK Then
                ' GetValues replaces both moTemplate and mnEntryType, and the fulcrum and label
                ' then follow the new template name.
                moTemplateEditor.GetValues(moTemplate, mnEntryType)

                moFulcrum.TradePlan = moTemplate.TemplateName
                lblTradePlan.Text = TL(moFulcrum.TradePlan)

            End If



        Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcedure)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProcedure, True)

        End Try

    End Sub


    ''' <summary>
    ''' Answers the editor's request for a stop by name. The name is looked up in the compiled-stop
    ''' list, and the stored value is passed to CreateStop.
    ''' </summary>
    Private Sub moTemplateEditor_OnCreateStop(ByRef oStop As DravoNo.CStopBase, ByVal sName As String) Handles moTemplateEditor.OnCreateStop

        Dim sProcedure As String = String.Empty

        Dim sortStops As SortedList

        Try

            sortStops = GetCompiledStops()
            oStop = moOTUtility.CreateStop(CStr(sortStops.Item(sName)))

        Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcedure)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProcedure, True)

        End Try

    End Sub

    ''' <summary>
    ''' Fetches the named template from the manager and reloads the editor with it. Only the name is
    ''' copied onto moTemplate and the fulcrum here, and the full template reaches moTemplate only
    ''' if the editor later returns OK.
    ''' </summary>
    Private Sub moTemplateEditor_OnLoadTemplate(ByVal sTemplate As String) Handles moTemplateEditor.OnLoadTemplate

        Dim sProcedure As String = String.Empty

        Dim oTemplate As DravoNo.ITradePlanTemplate
        Dim sortStops As SortedList

        Try

            oTemplate = moTradePlanManager.TradePlanTemplate(sTemplate)
            moTemplate.TemplateName = sTemplate
            moFulcrum.TradePlan = sTemplate

            sortStops = GetCompiledStops()

            moTemplateEditor.EditTemplate(oTemplate, Nothing, Nothing, Nothing, mnEntryType, True, True)

        Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcedure)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProcedure, True)

        End Try

    End Sub

    ''' <summary>
    ''' Clones plans for the editor against the compiled-stop list, the same way Initialize clones
    ''' the template.
    ''' </summary>
    Private Sub moTemplateEditor_OnCloneTradePlan(ByVal oSourcePlan As DravoNo.ITradePlan, ByRef oClone As DravoNo.ITradePlan) Handles moTemplateEditor.OnCloneTradePlan

        Dim sProcedure As String = String.Empty

        Try

            oClone = oSourcePlan.Clone(GetCompiledStops, moOTUtility)

        Catch ex As System.Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sProcedure)

            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sProcedure, True)

        End Try

    End Sub

    ''' <summary>
    ''' Checks run in this order: plan name, at least one formula, each formula's compile or the
    ''' entry-type requirement, the settings control, and finally the template's existence. The
    ''' first failure shows a message and stops.
    ''' </summary>
    Private Function ValidateInput() As Boolean

        Dim sError As String
        Dim sSourceTemplate As DravoNo.ITradePlanTemplate

        If moFulcrum.TradePlan Is Nothing OrElse moFulcrum.TradePlan.Length = 0 Then
            MsgBox(TL("You must specify a Trade Plan."), MsgBoxStyle.Exclamation, TL("Fulcrum"))
            Return False
        End If

        If txtLongPosition.Text.Trim.Length = 0 AndAlso txtShortPosition.Text.Trim.Length = 0 Then
            MsgBox(TL("You must specify a long or a short fulcrum position."), MsgBoxStyle.Exclamation, TL("Fulcrum"))
            Return False
        End If

        ' An empty long formula is allowed unless the entry type is Longs, and the short check
        ' below mirrors this rule for Shorts. Both formulas may be filled whatever the entry type.
        If txtLongPosition.Text.Trim.Length > 0 Then
            If ValidateVBAFormula(True) = False Then Return False
        Else
            If mnEntryType = ITradePlan.enuEntryType.Longs Then
                MsgBox(TL("You must specify a long fulcrum position when the trade plan is set to Longs."), MsgBoxStyle.Exclamation, TL("Fulcrum"))
                Return False
            End If
        End If

        If txtShortPosition.Text.Trim.Length > 0 Then
            If ValidateVBAFormula(False) = False Then Return False
        Else
            If mnEntryType = ITradePlan.enuEntryType.Shorts Then
                MsgBox(TL("You must specify a short fulcrum position when the trade plan is set to Shorts."), MsgBoxStyle.Exclamation, TL("Fulcrum"))
                Return False
            End If
        End If


        If ctlFulcrumSettings.ValidateInput(sError) = False Then
            MsgBox(TL(sError), MsgBoxStyle.Exclamation, TL("Fulcrum"))
            Return False
        End If


        ' The template is looked up by the fulcrum's plan name. If it is missing, the user may
        ' skip saving, and the input is still accepted in that case.
        sSourceTemplate = moTradePlanManager.TradePlanTemplate(moFulcrum.TradePlan)

        If sSourceTemplate Is Nothing Then

            If MsgBox(TL("The trade plan template could not be found.  Would you like to save a copy?"), CType(Microsoft.VisualBasic.MsgBoxStyle.YesNo + Microsoft.VisualBasic.MsgBoxStyle.Exclamation, Microsoft.VisualBasic.MsgBoxStyle), TL("Fulcrum")) = MsgBoxResult.No Then
                Return True
            End If

            ' A failed save keeps the dialog open. A successful save or an existing template lets
            ' OK proceed.
            If moTradePlanManager.SaveTemplate(moTemplate, sError) = False Then
                Return False
            End If

        End If


        Return True

    End Function

    ''' <summary>
    ''' Saves one formula as a strategy script and compiles the strategy's script project. The
    ''' script name joins the strategy name, unique ID and side, so Breakout, ID 7 and long give
    ''' ScriptNameFix of Breakout_7_Long.
    ''' </summary>
    Private Function ValidateVBAFormula(ByVal bLong As Boolean) As Boolean
        Dim oE As CIDE.VBAErrorMsg()
        Dim sError As String
        Dim sType As String = CStr(IIf(bLong, "Long", "Short"))
        Dim sScriptSource As String
        Dim sScriptContents As String
        Dim sStrategyName As String
        Dim sVBAScriptName As String

        sStrategyName = System.IO.Path.GetFileNameWithoutExtension(msPath)
        sVBAScriptName = CIDE.ScriptNameFix(sStrategyName & "_" & msUniqueID & "_" & sType)

        If bLong Then
            sScriptContents = txtLongPosition.Text
        Else
            sScriptContents = txtShortPosition.Text
        End If

        ' "Return " is prefixed so the formula text is compiled as the expression the script
        ' returns. A formula that is a full statement will not compile.
        sScriptSource = CIDE.SaveScript(DravoNo.enumVBAScriptType.Strategy, sStrategyName, sVBAScriptName, "Return " & sScriptContents, True)

        'Compile these scripts outside of an organizer
        CIDE.GetInstance.Compile(DravoNo.enuVBACompileProject.enuStrategyScript, sStrategyName, False, False, False, True, Nothing, sError)

        ' Any non-blank compiler text counts as failure, even if it comes from another script in
        ' the same strategy project.
        If sError Is Nothing = False AndAlso sError.Trim.Length > 0 Then

            oE = CIDE.GetFailedFileVBAErrorMsg(sError)
            ' Scripts that failed are deleted before the message is shown, so the failed formula
            ' survives only in its text box.
            CIDE.DeleteFailedScripts(oE, DravoNo.enumVBAScriptType.Strategy, sStrategyName)
            sError = CIDE.ConvertErrorMsgIntoString(oE, False, True, "Fulcrum")
            MsgBox(TL("The " & sType & " target has compiling errors: %1", vbNewLine & sError & vbNewLine), MsgBoxStyle.Exclamation, TL("Compile error"))
            Return False

        End If

        Return True

    End Function

    ''' <summary>
    ''' Builds a new list holding only the SDK stops whose created instance reports Compiled. For
    ''' example, four stops with one uncompiled give three entries, with keys and values copied
    ''' unchanged from the full collection.
    ''' </summary>
    Private Function GetCompiledStops() As SortedList

        Dim sortStops As SortedList
        Dim sortStopsFull As SortedList
        Dim i As Integer
        Dim oStopWork As DravoNo.CStopBase

        sortStops = New SortedList

        sortStopsFull = moOTUtility.GetSDKCollection(DravoNo.IOTUtility.enuSDKCollectionType.Stops)

        sortStops.Clear()
        For i = 0 To sortStopsFull.Count - 1
            oStopWork = moOTUtility.CreateStop(CStr(sortStopsFull.GetByIndex(i)))
            ' A stop that CreateStop cannot build returns Nothing and is left out rather than
            ' raising an error.
            If oStopWork Is Nothing = False AndAlso oStopWork.Compiled = True Then
                sortStops.Add(sortStopsFull.GetKey(i), sortStopsFull.GetByIndex(i))
            End If
            ' Each probe instance is disposed whether or not it compiled, since only its key and
            ' value are kept.
            If oStopWork Is Nothing = False Then oStopWork.Dispose()
        Next i

        Return sortStops

    End Function

    ''' <summary>
    ''' Opens the formula builder for one side. On OK, it stores the text, saves the script under
    ''' the same name ValidateVBAFormula uses, and compiles it at once so errors show early.
    ''' </summary>
    Private Sub EditFormula(ByVal bLong As Boolean)

        Dim dlg As New VTVBA100.frmFormulaBuilder
        Dim sError As String
        Dim sSignalDesignerScriptSource As String
        Dim sType As String = CStr(IIf(bLong, "Long", "Short"))
        Dim sSignalDesignerContents As String
        Dim sSignalDesignerStrategyName As String
        Dim sSignalDesignerVBAScriptName As String

        sSignalDesignerStrategyName = System.IO.Path.GetFileNameWithoutExtension(msPath)
        sSignalDesignerVBAScriptName = CIDE.ScriptNameFix(sSignalDesignerStrategyName & "_" & msUniqueID & "_" & sType)

        dlg.Initialize(TL("Add " & sType & "Position Formula"), Editor.Enums.UserType.enuStrategy)
        dlg.ShowSaveToLibraryButton = False
        dlg.ShowSymbolButton = False

        If bLong Then
            dlg.FormulaText = txtLongPosition.Text
        Else
            dlg.FormulaText = txtShortPosition.Text
        End If

        ' A cancelled builder leaves the text box and any saved script untouched.
        If dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then

            If bLong Then
                txtLongPosition.Text = dlg.FormulaText
                sSignalDesignerScriptSource = CIDE.SaveScript(DravoNo.enumVBAScriptType.Strategy, sSignalDesignerStrategyName, sSignalDesignerVBAScriptName, "Return " & txtLongPosition.Text, True)

            Else
                txtShortPosition.Text = dlg.FormulaText
                sSignalDesignerScriptSource = CIDE.SaveScript(DravoNo.enumVBAScriptType.Strategy, sSignalDesignerStrategyName, sSignalDesignerVBAScriptName, "Return " & txtShortPosition.Text, True)
            End If

            'Compile these scripts outside of an organizer
            Call CIDE.GetInstance.Compile(DravoNo.enuVBACompileProject.enuStrategyScript, sSignalDesignerStrategyName, False, False, False, True, Nothing, sError)

            ' A compile error is reported, but the new text stays in the box. ValidateInput
            ' recompiles it on OK and blocks the close until it builds.
            If sError Is Nothing = False AndAlso sError.Trim.Length > 0 Then
                Dim oE As CIDE.VBAErrorMsg()
                oE = CIDE.GetFailedFileVBAErrorMsg(sError)
                CIDE.DeleteFailedScripts(oE, DravoNo.enumVBAScriptType.Strategy, sSignalDesignerStrategyName)
                sError = CIDE.ConvertErrorMsgIntoString(oE, False, True, "AI")
                MsgBox(TL("The target has compiling errors: %1", vbNewLine & sError & vbNewLine), MsgBoxStyle.Exclamation, TL("Compile error"))
            End If

        End If

        ' The builder is disposed on both the OK and the cancel paths, because it was created
        ' locally for this one edit.
        dlg.Dispose()

    End Sub

End Class
