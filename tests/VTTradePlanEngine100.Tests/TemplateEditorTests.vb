Imports System.IO
Imports C1.Win.C1TrueDBGrid
Imports DravoNo
Imports VTTradePlanEngine100

''' <summary>
''' The trade plan template editor and template manager as the engine opens them (EditTemplate and
''' the editor's Manage), on the brokerage that the program's start makes, with one stop plug-in
''' installed.
''' </summary>
Public Class TemplateEditorTests
    Inherits ProgramTest

    Private Const FIXED_STOP_ID As String = "Tests.FixedStop"
    Private ReadOnly moMain As New Form

    ''' <summary>A stop plug-in: a fixed distance from the entry, in points.</summary>
    Private Class CFixedStop
        Inherits CStopBase
        Public Sub New()
            msName = "Fixed Stop"
            mafParamValue = New Single() {2}
            masParamName = New String() {"Distance"}
            manParamType = New enuParamType() {enuParamType.PRICE}
        End Sub
    End Class

    ''' <summary>The program's start with its main window, and one stop plug-in installed.</summary>
    Public Sub New()
        VTUtility100.modUtilityMain.goMainWindow = New VTCore100.CWindowInfo(moMain)
        DravoNo.modMain.gdelCreatePlottable = Function(sProgID) If(sProgID = FIXED_STOP_ID, New CFixedStop, Nothing)
        moCoreLib.GetSDKCollection(IOTUtility.enuSDKCollectionType.SDKCollectionType_Stops)("Fixed Stop") = FIXED_STOP_ID
        StartBrokerage()
    End Sub

    Public Overrides Sub Dispose()
        MyBase.Dispose()
        moMain.Dispose()
    End Sub

    ''' <summary>When a form of type T shows (a dialog, whose ShowDialog waits; Form: a message box), oAnswer deals with it.</summary>
    Private Shared Sub Answer(Of T As Form)(ByVal oAnswer As Action(Of T))
        Dim oTimer As New Timer With {.Interval = 100}
        AddHandler oTimer.Tick, Sub()
                                    Dim oForm As T = Application.OpenForms.OfType(Of T)().LastOrDefault(Function(f) f.Visible AndAlso (GetType(T) IsNot GetType(Form) OrElse f.GetType().Name = "MessageBoxForm"))
                                    If oForm Is Nothing Then Exit Sub
                                    oTimer.Dispose()
                                    oAnswer(oForm)
                                End Sub
        oTimer.Start()
    End Sub

    ''' <summary>The text of the message box that shows (its title, then its message) once oAction has run.</summary>
    Private Shared Function Message(ByVal oAction As Action) As String
        Dim sText As String = Nothing
        Answer(Of Form)(Sub(oBox)
                            sText = oBox.Text & ": " & MessageText(oBox)
                            oBox.Close()
                        End Sub)
        oAction()
        Return sText
    End Function

    ''' <summary>
    ''' Types a value into a grid's cell as the user does: a click on the cell selects its row, and
    ''' the edit is checked, kept and written to the grid's data.
    ''' </summary>
    Private Shared Sub EditCell(ByVal oGrid As C1TrueDBGrid, ByVal nRow As Integer, ByVal sColumn As String, ByVal oValue As Object)
        Dim oCell As DataGridViewCell = oGrid.Rows(nRow).Cells(oGrid.Columns(sColumn).DataField)
        Dim oBounds As Drawing.Rectangle = oGrid.GetCellDisplayRectangle(oCell.ColumnIndex, nRow, False)
        oGrid.CurrentCell = oCell
        GetType(Control).GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oGrid, {New MouseEventArgs(MouseButtons.Left, 1, oBounds.X + 2, oBounds.Y + 2, 0)})
        oGrid.BeginEdit(True)
        If TypeOf oGrid.CurrentCell Is IDataGridViewEditingCell Then
            CType(oGrid.CurrentCell, IDataGridViewEditingCell).EditingCellFormattedValue = oValue
        Else
            oGrid.EditingControl.Text = CStr(oValue)
        End If
        oGrid.EndEdit()
        oGrid.UpdateData()
    End Sub

    ''' <summary>The rows of a grid as shown: the shown columns' text.</summary>
    Private Shared Function Shown(ByVal oGrid As C1TrueDBGrid) As List(Of String)
        Return oGrid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join(" | ", r.Cells.Cast(Of DataGridViewCell)().Where(Function(c) c.OwningColumn.Visible).Select(Function(c) CStr(c.FormattedValue)))).ToList()
    End Function

    Private Shared Function RowOf(ByVal oGrid As C1TrueDBGrid, ByVal sColumn As String, ByVal sValue As String) As Integer
        Return oGrid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(sColumn).Value) = sValue).Index
    End Function

    ''' <summary>The editor's Manage opens the template manager, whose New makes a template of the name typed.</summary>
    Private Shared Sub NewTemplate(ByVal oEditor As frmTemplateEditor, ByVal sName As String)
        Answer(Of frmTemplateManager)(Sub(oManager)
                                          Answer(Of frmTemplate)(Sub(oName)
                                                                     oName.txtName.Text = sName
                                                                     oName.cmdOK.PerformClick()
                                                                 End Sub)
                                          oManager.cmdNew.PerformClick()
                                      End Sub)
        oEditor.cmdManage.PerformClick()
    End Sub

    ''' <summary>
    ''' A template made in the editor that the trade manager's window opens (Edit beside its template
    ''' list; New in the editor's template manager): a step whose entry condition has the stop with
    ''' its distance changed, and the step's order. Save writes it and the window offers it; after
    ''' the next start the template manager lists it and opens it in the editor with the same steps.
    ''' </summary>
    <Fact>
    Public Sub ATemplateMadeInTheEditorIsSavedAndANewTemplateManagerReadsItBack()
        Dim oManager As ITradePlanManager = moBrokerManager.TradePlanManager
        Dim sError As String = String.Empty
        Dim colSteps As List(Of String) = Nothing
        Dim colListed As List(Of String) = Nothing, colRead As List(Of String) = Nothing

        VTUtility100.modUtilityMain.goGlobals.Mode = enuMode.REAL_MODE
        oManager.ShowQuickTrade(Nothing)
        Dim oQuick As frmTradeQuick = Application.OpenForms.OfType(Of frmTradeQuick)().Single()
        Dim txtSymbol As TextBox = CType(oQuick.Controls.Find("txtOrderSymbol", True).Single(), TextBox)
        txtSymbol.Text = "IBM"
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(txtSymbol, {New KeyEventArgs(Keys.Enter)})
        oQuick.Menu.MenuItems("mnuView").MenuItems(1).PerformClick()
        Dim oTradeManager As frmTradeManager = Application.OpenForms.OfType(Of frmTradeManager)().Single(Function(f) f.Visible)
        Application.DoEvents()
        Assert.Equal("1 | Initial Order |  | ", Shown(oTradeManager.ctlPlanViewer.tdbTradePlan).First())

        Answer(Of frmTemplateEditor)(Sub(oEditor)
                                         NewTemplate(oEditor, "Breakout")
                                         With oEditor.ctlLongEditor
                                             .mnuInsertStep.PerformClick()
                                             EditCell(.tdbVirtuals, RowOf(.tdbVirtuals, "Condition", "Fixed Stop"), "Enabled", True)
                                             EditCell(.tdbStopParams, 0, "Value", "3")
                                             colSteps = Shown(.tdbTPView)
                                         End With
                                         oEditor.cmdSave.PerformClick()
                                         oEditor.cmdOK.PerformClick()
                                     End Sub)
        oTradeManager.cmdEditTemplate.PerformClick()
        Assert.Equal({"1 | Initial Order |  | ", " | Fixed Stop | Buy 100% Limit 1 Points Above Close Day | 2"}, colSteps)
        Assert.Contains("Breakout", oTradeManager.cmbTemplates.Items.Cast(Of String)())
        oTradeManager.Close()
        oQuick.Close()

        oManager = RestartBrokerage()
        Answer(Of frmTemplateEditor)(Sub(oEditor)
                                         Answer(Of frmTemplateManager)(Sub(oTemplates)
                                                                           colListed = oTemplates.lstTemplates.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToList()
                                                                           oTemplates.lstTemplates.Items(colListed.IndexOf("Breakout")).Selected = True
                                                                           oTemplates.cmdEdit.PerformClick()
                                                                       End Sub)
                                         oEditor.cmdManage.PerformClick()
                                         colRead = Shown(oEditor.ctlLongEditor.tdbTPView)
                                         Assert.Equal("3", CStr(oEditor.ctlLongEditor.tdbStopParams.Rows(0).Cells("Value").FormattedValue))
                                         oEditor.cmdCancel.PerformClick()
                                     End Sub)
        oManager.EditTemplate("Default", False, sError)
        Assert.Equal({"Breakout", "Default"}, colListed)
        Assert.Equal(colSteps, colRead)
    End Sub

    ''' <summary>
    ''' The rule of a condition is written in the formula editor and compiled when applied: one
    ''' with a syntax error is refused with the compiler's message, a sound one is taken.
    ''' </summary>
    <Fact>
    Public Sub ARuleWithASyntaxErrorIsRefusedWithTheCompilersMessage()
        Dim sError As String = String.Empty
        Dim sRefused As String = Nothing
        Dim oCondition As ITradeCondition = Nothing

        Answer(Of frmTemplateEditor)(Sub(oEditor)
                                         With oEditor.ctlLongEditor
                                             EditCell(.tdbVirtuals, RowOf(.tdbVirtuals, "Condition", "OmniScript"), "Enabled", True)
                                             Dim oRule As Editor.TextEditorControl = .fraVBAEditor.Controls.OfType(Of Editor.TextEditorControl)().Single()
                                             oRule.Text = "C >"
                                             sRefused = Message(Sub() .cmdApply.PerformClick())
                                             oRule.Text = "AVG(C, 2) > AVG(C, 4)"
                                             .cmdApply.PerformClick()
                                         End With
                                         Dim oTemplate As ITradePlanTemplate = Nothing
                                         oEditor.GetValues(oTemplate, Nothing)
                                         oCondition = oTemplate.LongPlan.Steps(0).Conditions(0)
                                         oEditor.cmdCancel.PerformClick()
                                     End Sub)
        moBrokerManager.TradePlanManager.EditTemplate("Default", False, sError)
        Assert.Equal("VBA Compiler Error: A compiler error was encountered with your VBA Script: 'Trade Plans: Line 1: Expression expected.'", sRefused)
        ' a script condition that acts through its order, which the plan's compile takes
        Assert.Equal(ITradeCondition.enuVirtualType.enuVBA, oCondition.VirtualType)
        Assert.Equal(ITradeCondition.enuConditionType.VBAAction, oCondition.ConditionType)
        Assert.Equal("AVG(C, 2) > AVG(C, 4)", oCondition.VBARule)
    End Sub

    ''' <summary>New in the template manager refuses an empty name: the name stays asked for, and no template is made.</summary>
    <Fact>
    Public Sub ANewTemplateWithAnEmptyNameIsRefused()
        Dim sError As String = String.Empty
        Dim sRefused As String = Nothing
        Dim bAskedAgain As Boolean, bNew As Boolean = True

        Answer(Of frmTemplateEditor)(Sub(oEditor)
                                         Answer(Of frmTemplateManager)(Sub(oManager)
                                                                           Answer(Of frmTemplate)(Sub(oName)
                                                                                                      oName.txtName.Text = "  "
                                                                                                      sRefused = Message(Sub() oName.cmdOK.PerformClick())
                                                                                                      bAskedAgain = oName.Visible
                                                                                                      oName.cmdCancel.PerformClick()
                                                                                                  End Sub)
                                                                           oManager.cmdNew.PerformClick()
                                                                           oManager.cmdClose.PerformClick()
                                                                       End Sub)
                                         oEditor.cmdManage.PerformClick()
                                         bNew = oEditor.NewTemplate
                                         oEditor.cmdCancel.PerformClick()
                                     End Sub)
        moBrokerManager.TradePlanManager.EditTemplate("Default", False, sError)
        Assert.Equal("Template Name: Please enter a template name that can be used as a file name.", sRefused)
        Assert.True(bAskedAgain)
        Assert.False(bNew)
        Assert.Equal({"Default"}, moBrokerManager.TradePlanManager.TemplateNames())
    End Sub

    ''' <summary>
    ''' Delete in the template manager refuses the only template: its file stays, so the next start
    ''' (which takes the first template when the default one has no file) finds it.
    ''' </summary>
    <Fact>
    Public Sub TheLastTemplateIsNotDeletedAndTheNextStartFindsIt()
        Dim sError As String = String.Empty
        Dim sRefused As String = Nothing

        Answer(Of frmTemplateEditor)(Sub(oEditor)
                                         Answer(Of frmTemplateManager)(Sub(oManager)
                                                                           oManager.lstTemplates.Items(0).Selected = True
                                                                           sRefused = Message(Sub() oManager.cmdDelete.PerformClick())
                                                                           oManager.cmdClose.PerformClick()
                                                                       End Sub)
                                         oEditor.cmdManage.PerformClick()
                                         oEditor.cmdCancel.PerformClick()
                                     End Sub)
        moBrokerManager.TradePlanManager.EditTemplate("Default", False, sError)
        Assert.Equal("Trade Plan Template Manager: The last template cannot be deleted.", sRefused)
        Assert.Equal({"Default"}, RestartBrokerage().TemplateNames())
    End Sub

    ''' <summary>
    ''' The condition editor of the trade panel (frmEditCondition) on a plan's stop condition: a
    ''' parameter typed in goes to the condition's stop and is handed back through the delegate.
    ''' </summary>
    <Fact>
    Public Sub EditConditionHandsAChangedStopParameterBackThroughItsDelegate()
        Dim oCondition As ITradeCondition = New CTradeCondition
        Dim colUpdated As New List(Of String)
        oCondition.ConditionType = ITradeCondition.enuConditionType.enuIfThenCondition
        oCondition.VirtualType = ITradeCondition.enuVirtualType.enuStandardStop
        oCondition.Stop = moCoreLib.CreateStop(FIXED_STOP_ID)

        Using oForm As New frmEditCondition
            oForm.Initialize(1, 0, oCondition, Sub(nStep, nCondition) colUpdated.Add(nStep & "," & nCondition))
            oForm.Show()
            Assert.Equal({"Distance (Points): | 2"}, Shown(oForm.tdbEditStopParams).Select(Function(r) r.Substring(r.IndexOf("|") + 2)))
            EditCell(oForm.tdbEditStopParams, 0, "ParameterValue", "4.5")
        End Using
        Assert.Equal(4.5F, oCondition.Stop.ParameterValue(0))
        Assert.Equal({"1,0"}, colUpdated)
    End Sub

    ''' <summary>
    ''' The plan views: the trade plan viewer shows a plan's steps and conditions and reports the
    ''' condition selected; the template chooser of the editor loads the template chosen in it.
    ''' </summary>
    <Fact>
    Public Sub ThePlanViewerShowsAPlansStepsAndTheChooserLoadsTheTemplateChosen()
        Dim oManager As ITradePlanManager = moBrokerManager.TradePlanManager
        Dim oTemplate As ITradePlanTemplate = oManager.TradePlanTemplate("Default")
        Dim sError As String = String.Empty
        Dim colSelected As New List(Of String)
        Dim colShown As List(Of String) = Nothing

        VTUtility100.modUtilityMain.goGlobals.Mode = enuMode.LiveTrading
        Using oForm As New Form, oViewer As New ctlTradePlanViewer
            oForm.Controls.Add(oViewer)
            AddHandler oViewer.OnSelectedConditionChanged, Sub(nStep, nCondition, bLocked) colSelected.Add(nStep & "," & nCondition)
            ' the trade manager's window sets its viewer up each time it is opened for a plan
            For i As Integer = 1 To 2
                oViewer.Initialize(ctlTradePlanViewer.enuViewMode.enuReadOnly, False)
                oViewer.DisplayTradePlan(oTemplate.LongPlan, VTProcess100.modMain.goDPMgr.GetDP("IBM", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, enuPeriodicity.enuPeriodDaily, 1), EvveRen.COrderUtils.DefaultRoute, 1, 0)
                Assert.Equal({"1 | Initial Order |  | ", " |  | Buy 100% Market Day | 2", "2 | Sell 100% Stop 5 Percent Below Prior Fill |  | ", " |  | Sell 100% Stop 103.55 GTC | End"}, Shown(oViewer.tdbTradePlan))
            Next
        End Using
        Assert.Equal({"1,0", "1,0"}, colSelected)

        Dim oBreakout As ITradePlanTemplate = oManager.TradePlanTemplate("Default")
        oBreakout.TemplateName = "Breakout"
        oBreakout.LongPlan.RemoveTradeStep(1)
        Assert.True(oManager.SaveTemplate(oBreakout, sError), sError)
        Answer(Of frmTemplateEditor)(Sub(oEditor)
                                         oEditor.ctlSource.cmbTemplates.SelectedItem = "Breakout"
                                         colShown = Shown(oEditor.ctlLongEditor.tdbTPView)
                                         oEditor.cmdCancel.PerformClick()
                                     End Sub)
        oManager.EditTemplate("Default", False, sError)
        Assert.Equal(2, colShown.Count)
    End Sub

End Class
