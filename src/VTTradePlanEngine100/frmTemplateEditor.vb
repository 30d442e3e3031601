Imports DravoNo
Imports EvveRen

''' <summary>
''' The trade plan template editor: one template's long and short plans, each edited in a trade
''' plan editor on its own tab, whether the short plan is a copy of the long one, and which entries
''' the template takes. As a dialog (IsDialog) OK hands the edits back through GetValues; Save, Save
''' As, the template chooser and Manage raise the events the trade plan manager handles.
''' </summary>
Public Class frmTemplateEditor
    Inherits DravoNo.frmBase

    Public Event OnSaveTemplate(ByVal oTemplate As ITradePlanTemplate)
    Public Event OnSaveAsTemplate()
    Public Event OnUpdateTemplate()
    Public Event OnLoadTemplate(ByVal sTemplate As String)
    Public Event OnManageTemplates()
    Public Event OnCloneTradePlan(ByVal oSourcePlan As ITradePlan, ByRef oClone As ITradePlan)
    Public Event OnCreateStop(ByRef oStop As CStopBase, ByVal sName As String)

    Friend WithEvents ctlSource As ctlTradePlanSource
    Friend WithEvents chkCopyLong As CheckBox
    Friend WithEvents cmbEntryType As ComboBox
    Friend WithEvents tabPlans As TabControl
    Friend WithEvents tabLong As TabPage
    Friend WithEvents tabShort As TabPage
    Friend WithEvents ctlLongEditor As ctlTradePlanEditor
    Friend WithEvents ctlShortEditor As ctlTradePlanEditor
    Friend WithEvents cmdSave As Button
    Friend WithEvents cmdSaveAs As Button
    Friend WithEvents cmdManage As Button
    Friend WithEvents cmdOK As Button
    Friend WithEvents cmdCancel As Button

    Private moTemplate As ITradePlanTemplate
    Private moOTUtility As IOTUtility
    Private mcolStops As SortedList
    Private mbNewTemplate As Boolean
    Private mbDialog As Boolean
    Private mbStrategyEdit As Boolean
    Private mbBlockReadOnly As Boolean
    Private mbLoading As Boolean
    Private mbShutdown As Boolean
    Private mbEditorsInitialized As Boolean
    Private mnTemplateTarget As ITradePlanTemplate.enuTemplateTarget = ITradePlanTemplate.enuTemplateTarget.enuAll

    Public Sub New()
        ctlSource = New ctlTradePlanSource
        chkCopyLong = New CheckBox
        cmbEntryType = New ComboBox
        tabPlans = New TabControl
        tabLong = New TabPage
        tabShort = New TabPage
        ctlLongEditor = New ctlTradePlanEditor
        ctlShortEditor = New ctlTradePlanEditor
        cmdSave = New Button
        cmdSaveAs = New Button
        cmdManage = New Button
        cmdOK = New Button
        cmdCancel = New Button

        Me.SuspendLayout()
        ctlSource.SetBounds(8, 4, 440, 48)
        chkCopyLong.SetBounds(460, 8, 220, 21)
        cmbEntryType.SetBounds(460, 30, 120, 21)
        cmbEntryType.DropDownStyle = ComboBoxStyle.DropDownList
        cmbEntryType.Items.AddRange(New Object() {"Net", "Longs", "Shorts"})
        tabPlans.SetBounds(8, 58, 684, 682)
        tabPlans.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
        ctlLongEditor.Dock = DockStyle.Fill
        ctlShortEditor.Dock = DockStyle.Fill
        tabLong.Controls.Add(ctlLongEditor)
        tabShort.Controls.Add(ctlShortEditor)
        tabPlans.TabPages.Add(tabLong)
        tabPlans.TabPages.Add(tabShort)
        ' The pages take their size from the tab control only once it is shown; the editors' grids
        ' need their room before then, when the first template is put in them.
        tabLong.Bounds = tabPlans.DisplayRectangle
        tabShort.Bounds = tabPlans.DisplayRectangle
        Dim nLeft As Integer = 292
        For Each cmd As Button In New Button() {cmdSave, cmdSaveAs, cmdManage, cmdOK, cmdCancel}
            cmd.SetBounds(nLeft, 748, 75, 25)
            cmd.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            nLeft += 80
        Next
        Me.Controls.AddRange(New Control() {ctlSource, chkCopyLong, cmbEntryType, tabPlans, cmdSave, cmdSaveAs, cmdManage, cmdOK, cmdCancel})
        Me.ClientSize = New Size(700, 780)
        Me.ResumeLayout(False)
    End Sub

    Protected Overrides Sub TranslateForm()
        Me.Text = TL("Trade Plan Template Editor")
        chkCopyLong.Text = TL("Short plan copies the long plan")
        tabLong.Text = TL("Long")
        tabShort.Text = TL("Short")
        cmdSave.Text = TL("Save")
        cmdSaveAs.Text = TL("Save As")
        cmdManage.Text = TL("Manage")
        cmdOK.Text = TL("OK")
        cmdCancel.Text = TL("Cancel")
    End Sub

    ''' <summary>
    ''' Prepares the editors: the order support and stops that the plans may use, the templates
    ''' offered in the list, whether it is a dialog for a strategy's trade plan (bStrategyEdit),
    ''' and the window it is centred over. delAddParam puts the editors in parameter-picking mode.
    ''' </summary>
    Public Sub Initialize(ByVal oOrderSupport As IOrderSupport, ByVal oOTUtility As IOTUtility, ByVal colStops As SortedList, _
                          ByVal colTemplates As List(Of String), ByVal bStrategyEdit As Boolean, ByVal bFulcrum As Boolean, _
                          ByVal sStrategyName As String, ByVal nParentHandle As Integer, _
                          ByVal delAddParam As CStrategyBlockBase.DelegateAddStrategyFinderParameter)
        Dim oIni As New VTUtility100.CIni(CDBUtils.BrokerageDBPath(), CDBUtils.INITableName())
        mbShutdown = False
        moOTUtility = oOTUtility
        mcolStops = colStops
        mbStrategyEdit = bStrategyEdit
        mbLoading = True
        ctlSource.Initialize(If(colTemplates, New List(Of String)), String.Empty, False, goSecurity.AuthorizedOptionsModule)
        mbLoading = False
        ' The editors set up their grids and menus once; a form that is shown again keeps them.
        If Not mbEditorsInitialized Then
            ctlLongEditor.Initialize(oOrderSupport, oOTUtility, colStops, oIni, 0, delAddParam)
            ctlShortEditor.Initialize(oOrderSupport, oOTUtility, colStops, oIni, 0, delAddParam)
            mbEditorsInitialized = True
        End If
        oIni.Dispose()
        cmdSave.Visible = Not bStrategyEdit
        cmdSaveAs.Visible = Not bStrategyEdit
        cmdManage.Visible = Not bStrategyEdit
        If Not String.IsNullOrEmpty(sStrategyName) Then Me.Text = TL("Trade Plan Template Editor") & " - " & sStrategyName
    End Sub

    ''' <summary>
    ''' Shows a template: its long and short plans in the editors, with the step and condition
    ''' selected. A new template that takes the plans of one in the list (bNewTemplate) keeps its own name.
    ''' </summary>
    Public Sub EditTemplate(ByVal oTemplate As ITradePlanTemplate, ByVal nStep As Integer, ByVal nCondition As Integer, _
                            ByVal bNewTemplate As Boolean, ByVal nEntryType As ITradePlan.enuEntryType, ByVal bDialog As Boolean, ByVal bFulcrum As Boolean)
        If oTemplate Is Nothing Then Exit Sub
        mbLoading = True
        If bNewTemplate AndAlso mbNewTemplate AndAlso moTemplate IsNot Nothing AndAlso ctlSource.TemplateExists(oTemplate.TemplateName) Then oTemplate.TemplateName = moTemplate.TemplateName
        moTemplate = oTemplate
        mbNewTemplate = bNewTemplate
        mbDialog = bDialog
        mnTemplateTarget = oTemplate.Target
        ctlSource.SelectTemplateByName(oTemplate.TemplateName)
        Me.Text = TL("Trade Plan Template Editor") & " - " & oTemplate.TemplateName
        chkCopyLong.Checked = oTemplate.CopyLong
        cmbEntryType.SelectedIndex = CInt(nEntryType)
        ctlLongEditor.EditTradePlan(oTemplate.LongPlan, nStep, nCondition, False, mbBlockReadOnly, False)
        ctlShortEditor.EditTradePlan(oTemplate.ShortPlan, nStep, nCondition, False, mbBlockReadOnly, False)
        tabShort.Enabled = Not oTemplate.CopyLong
        cmdOK.Visible = bDialog
        cmdCancel.Visible = bDialog
        mbLoading = False
    End Sub

    ''' <summary>The template as edited, and the entries it takes.</summary>
    Public Sub GetValues(ByRef oTemplate As ITradePlanTemplate, ByRef nEntryType As ITradePlan.enuEntryType)
        If moTemplate Is Nothing Then Exit Sub
        moTemplate.CopyLong = chkCopyLong.Checked
        If moTemplate.CopyLong Then
            Dim oShort As ITradePlan = Nothing
            RaiseEvent OnCloneTradePlan(moTemplate.LongPlan, oShort)
            If oShort IsNot Nothing Then
                oShort.SetPlanDirection(IOrder.enuOrderAction.SellShort)
                oShort.LongSide = False
                moTemplate.ShortPlan = oShort
            End If
        End If
        oTemplate = moTemplate
        If cmbEntryType.SelectedIndex >= 0 Then nEntryType = CType(cmbEntryType.SelectedIndex, ITradePlan.enuEntryType)
    End Sub

    ''' <summary>The templates offered in the chooser, the one being edited still chosen.</summary>
    Public Sub UpdateTemplateList(ByVal colTemplates As List(Of String))
        ctlSource.UpdateTemplateList(colTemplates)
        If moTemplate IsNot Nothing Then ctlSource.SelectTemplateByName(moTemplate.TemplateName)
    End Sub

    ''' <summary>A template saved under its name: offered in the chooser and edited as a saved one.</summary>
    Public Sub AddTemplate(ByVal oTemplate As ITradePlanTemplate)
        mbLoading = True
        If Not ctlSource.TemplateExists(oTemplate.TemplateName) Then ctlSource.AddTemplate(oTemplate.TemplateName)
        ctlSource.SelectTemplateByName(oTemplate.TemplateName)
        Me.Text = TL("Trade Plan Template Editor") & " - " & oTemplate.TemplateName
        moTemplate = oTemplate
        mbNewTemplate = False
        mbLoading = False
    End Sub

    Public ReadOnly Property NewTemplate() As Boolean
        Get
            Return mbNewTemplate
        End Get
    End Property

    Public ReadOnly Property IsDialog() As Boolean
        Get
            Return mbDialog
        End Get
    End Property

    Public ReadOnly Property TemplateTarget() As ITradePlanTemplate.enuTemplateTarget
        Get
            Return mnTemplateTarget
        End Get
    End Property

    ''' <summary>Whether the plans' steps are shown but may not be changed.</summary>
    Public Property BlockReadOnly() As Boolean
        Get
            Return mbBlockReadOnly
        End Get
        Set(ByVal value As Boolean)
            mbBlockReadOnly = value
        End Set
    End Property

    ''' <summary>Keeps the editors' grid layouts and closes the form.</summary>
    Public Sub Shutdown()
        mbShutdown = True
        If mbEditorsInitialized Then
            Dim oIni As New VTUtility100.CIni(CDBUtils.BrokerageDBPath(), CDBUtils.INITableName())
            ' Both editors keep their layouts under the same names: the long plan's, which is shown first, is kept.
            ctlShortEditor.Terminate(oIni)
            ctlLongEditor.Terminate(oIni)
            oIni.Dispose()
        End If
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>The template chosen in the list is loaded into the editors (for a new template, as the plans it starts from).</summary>
    Private Sub ctlSource_OnLoadTemplate(ByVal sTemplate As String) Handles ctlSource.OnLoadTemplate
        If mbLoading Then Exit Sub
        RaiseEvent OnLoadTemplate(sTemplate)
    End Sub

    Private Sub chkCopyLong_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkCopyLong.CheckedChanged
        tabShort.Enabled = Not chkCopyLong.Checked
    End Sub

    ''' <summary>
    ''' A new template is saved under the name it was made with, and is a saved one from then on; a
    ''' loaded one is written over. With no template there is nothing to save but under a name (Save As).
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSave.Click
        Dim oTemplate As ITradePlanTemplate = Nothing
        Dim nEntryType As ITradePlan.enuEntryType
        If moTemplate Is Nothing Then
            RaiseEvent OnSaveAsTemplate()
        ElseIf mbNewTemplate Then
            GetValues(oTemplate, nEntryType)
            RaiseEvent OnSaveTemplate(oTemplate)
            AddTemplate(oTemplate)
        Else
            RaiseEvent OnUpdateTemplate()
        End If
    End Sub

    Private Sub cmdSaveAs_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSaveAs.Click
        RaiseEvent OnSaveAsTemplate()
    End Sub

    Private Sub cmdManage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdManage.Click
        RaiseEvent OnManageTemplates()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        Me.DialogResult = DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Hide()
    End Sub

End Class
