Imports DravoNo
Imports EvveRen

''' <summary>
''' The trade plan template editor: one template's long and short plans, each edited in a trade
''' plan editor on its own tab, whether the short plan is a copy of the long one, and which entries
''' the template takes. As a dialog (IsDialog) OK hands the edits back through GetValues; otherwise
''' Save, Save As, the template list and Manage raise the events the trade plan manager handles.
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

    Friend WithEvents cmbTemplates As ComboBox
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
    Private mnTemplateTarget As ITradePlanTemplate.enuTemplateTarget = ITradePlanTemplate.enuTemplateTarget.enuAll

    Public Sub New()
        cmbTemplates = New ComboBox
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
        cmbTemplates.SetBounds(8, 8, 220, 21)
        cmbTemplates.DropDownStyle = ComboBoxStyle.DropDownList
        chkCopyLong.SetBounds(240, 8, 180, 21)
        cmbEntryType.SetBounds(430, 8, 120, 21)
        cmbEntryType.DropDownStyle = ComboBoxStyle.DropDownList
        cmbEntryType.Items.AddRange(New Object() {"Net", "Longs", "Shorts"})
        tabPlans.SetBounds(8, 36, 760, 440)
        tabPlans.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
        ctlLongEditor.Dock = DockStyle.Fill
        ctlShortEditor.Dock = DockStyle.Fill
        tabLong.Controls.Add(ctlLongEditor)
        tabShort.Controls.Add(ctlShortEditor)
        tabPlans.TabPages.Add(tabLong)
        tabPlans.TabPages.Add(tabShort)
        Dim nLeft As Integer = 370
        For Each cmd As Button In New Button() {cmdSave, cmdSaveAs, cmdManage, cmdOK, cmdCancel}
            cmd.SetBounds(nLeft, 484, 75, 25)
            cmd.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            nLeft += 80
        Next
        Me.Controls.AddRange(New Control() {cmbTemplates, chkCopyLong, cmbEntryType, tabPlans, cmdSave, cmdSaveAs, cmdManage, cmdOK, cmdCancel})
        Me.ClientSize = New Size(776, 516)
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
        UpdateTemplateList(colTemplates)
        ctlLongEditor.Initialize(oOrderSupport, oOTUtility, colStops, oIni, 0, delAddParam)
        ctlShortEditor.Initialize(oOrderSupport, oOTUtility, colStops, oIni, 0, delAddParam)
        oIni.Dispose()
        cmdSave.Visible = Not bStrategyEdit
        cmdSaveAs.Visible = Not bStrategyEdit
        cmdManage.Visible = Not bStrategyEdit
        If Not String.IsNullOrEmpty(sStrategyName) Then Me.Text = TL("Trade Plan Template Editor") & " - " & sStrategyName
    End Sub

    ''' <summary>Shows a template: its long and short plans in the editors, with the step and condition selected.</summary>
    Public Sub EditTemplate(ByVal oTemplate As ITradePlanTemplate, ByVal nStep As Integer, ByVal nCondition As Integer, _
                            ByVal bNewTemplate As Boolean, ByVal nEntryType As ITradePlan.enuEntryType, ByVal bDialog As Boolean, ByVal bFulcrum As Boolean)
        If oTemplate Is Nothing Then Exit Sub
        mbLoading = True
        moTemplate = oTemplate
        mbNewTemplate = bNewTemplate
        mbDialog = bDialog
        mnTemplateTarget = oTemplate.Target
        cmbTemplates.SelectedIndex = cmbTemplates.Items.IndexOf(oTemplate.TemplateName)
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

    Public Sub UpdateTemplateList(ByVal colTemplates As List(Of String))
        Dim sSelected As Object = cmbTemplates.SelectedItem
        mbLoading = True
        cmbTemplates.Items.Clear()
        If colTemplates IsNot Nothing Then
            For Each sName As String In colTemplates
                cmbTemplates.Items.Add(sName)
            Next
        End If
        If sSelected IsNot Nothing Then cmbTemplates.SelectedIndex = cmbTemplates.Items.IndexOf(sSelected)
        mbLoading = False
    End Sub

    Public Sub AddTemplate(ByVal oTemplate As ITradePlanTemplate)
        mbLoading = True
        If Not cmbTemplates.Items.Contains(oTemplate.TemplateName) Then cmbTemplates.Items.Add(oTemplate.TemplateName)
        cmbTemplates.SelectedItem = oTemplate.TemplateName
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

    Public Sub Shutdown()
        mbShutdown = True
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub cmbTemplates_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbTemplates.SelectedIndexChanged
        If mbLoading OrElse cmbTemplates.SelectedItem Is Nothing Then Exit Sub
        RaiseEvent OnLoadTemplate(CStr(cmbTemplates.SelectedItem))
    End Sub

    Private Sub chkCopyLong_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkCopyLong.CheckedChanged
        tabShort.Enabled = Not chkCopyLong.Checked
    End Sub

    ''' <summary>A new template is saved under a name (Save As); a loaded one is written over.</summary>
    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSave.Click
        If mbNewTemplate OrElse moTemplate Is Nothing Then
            RaiseEvent OnSaveAsTemplate()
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
