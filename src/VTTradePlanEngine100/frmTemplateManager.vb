Imports DravoNo

''' <summary>
''' The template manager: the list of trade plan templates with their targets, which one is the
''' default, and a summary of the selected one's plans. Edit, Delete and Set Default are handled by
''' the trade plan manager through the events raised here. Edit (the template the manager loads)
''' and New (an empty template under a name the user gives) close the manager with OK, and the
''' template is then edited: Template, and NewTemplate when it is not saved yet.
''' </summary>
Public Class frmTemplateManager
    Inherits DravoNo.frmBase

    Public Event OnCloneTradePlan(ByVal oSourcePlan As ITradePlan, ByRef oClone As ITradePlan)
    Public Event OnDefaultTemplateChanged(ByVal sDefault As String)
    Public Event OnLoadTemplate(ByVal sTemplate As String)
    Public Event OnRemoveTemplate(ByVal nTarget As ITradePlanTemplate.enuTemplateTarget, ByVal sName As String)
    Public Event OnTemplateCreated(ByRef oTradePlan As ITradePlan)
    Public Event OnSessionClosed()

    Friend WithEvents lstTemplates As ListView
    Friend WithEvents txtSummary As TextBox
    Friend WithEvents cmdNew As Button
    Friend WithEvents cmdEdit As Button
    Friend WithEvents cmdDelete As Button
    Friend WithEvents cmdDefault As Button
    Friend WithEvents cmdClose As Button

    Private mcolTemplates As New List(Of ITradePlanTemplate)
    Private msDefault As String = String.Empty
    Private moStrategy As Object
    Private mbShutdown As Boolean
    Private moTemplate As ITradePlanTemplate
    Private mbNewTemplate As Boolean

    Public Sub New()
        lstTemplates = New ListView
        txtSummary = New TextBox
        cmdNew = New Button
        cmdEdit = New Button
        cmdDelete = New Button
        cmdDefault = New Button
        cmdClose = New Button
        lstTemplates.SetBounds(8, 8, 300, 300)
        lstTemplates.View = View.Details
        lstTemplates.FullRowSelect = True
        lstTemplates.MultiSelect = False
        lstTemplates.HideSelection = False
        lstTemplates.Columns.Add("Template", 180)
        lstTemplates.Columns.Add("Target", 100)
        txtSummary.SetBounds(316, 8, 360, 300)
        txtSummary.Multiline = True
        txtSummary.ReadOnly = True
        txtSummary.ScrollBars = ScrollBars.Both
        Dim nLeft As Integer = 276
        For Each cmd As Button In New Button() {cmdNew, cmdEdit, cmdDelete, cmdDefault, cmdClose}
            cmd.SetBounds(nLeft, 316, 75, 25)
            nLeft += 80
        Next
        Me.Controls.AddRange(New Control() {lstTemplates, txtSummary, cmdNew, cmdEdit, cmdDelete, cmdDefault, cmdClose})
        Me.CancelButton = cmdClose
        Me.ClientSize = New Size(684, 348)
    End Sub

    Protected Overrides Sub TranslateForm()
        Me.Text = TL("Trade Plan Template Manager")
        lstTemplates.Columns(0).Text = TL("Template")
        lstTemplates.Columns(1).Text = TL("Target")
        cmdNew.Text = TL("New")
        cmdEdit.Text = TL("Edit")
        cmdDelete.Text = TL("Delete")
        cmdDefault.Text = TL("Set Default")
        cmdClose.Text = TL("Close")
    End Sub

    ''' <summary>oStrategy is the strategy whose templates are managed (Nothing for the trade plan templates); bAllowEdit lets Edit open the editor.</summary>
    Public Sub Initialize(ByVal oStrategy As Object, ByVal bAllowEdit As Boolean, ByVal nParentHandle As Integer)
        mbShutdown = False
        moStrategy = oStrategy
        moTemplate = Nothing
        mbNewTemplate = False
        cmdEdit.Enabled = bAllowEdit
        cmdNew.Enabled = bAllowEdit
    End Sub

    ''' <summary>The template chosen for editing (Edit or New); Nothing when the manager was closed.</summary>
    Public ReadOnly Property Template() As ITradePlanTemplate
        Get
            Return moTemplate
        End Get
    End Property

    ''' <summary>Whether Template was made with New and has not been saved.</summary>
    Public ReadOnly Property NewTemplate() As Boolean
        Get
            Return mbNewTemplate
        End Get
    End Property

    ''' <summary>Whether the manager was opened for a strategy's templates.</summary>
    Public ReadOnly Property StrategyEdit() As Boolean
        Get
            Return moStrategy IsNot Nothing
        End Get
    End Property

    ''' <summary>Shows the templates, the default one marked.</summary>
    Public Sub UpdateTemplateList(ByVal colTemplates As List(Of ITradePlanTemplate), ByVal sDefault As String)
        mcolTemplates = New List(Of ITradePlanTemplate)(colTemplates)
        msDefault = If(sDefault, String.Empty)
        lstTemplates.Items.Clear()
        For Each oTemplate As ITradePlanTemplate In mcolTemplates
            Dim oItem As New ListViewItem(oTemplate.TemplateName)
            oItem.SubItems.Add(oTemplate.Target.ToString())
            If String.Equals(oTemplate.TemplateName, msDefault, StringComparison.OrdinalIgnoreCase) Then oItem.Font = New Font(lstTemplates.Font, FontStyle.Bold)
            lstTemplates.Items.Add(oItem)
        Next
    End Sub

    ''' <summary>Takes a changed template's data into the list.</summary>
    Public Sub UpdateTemplateData(ByVal oTemplate As ITradePlanTemplate)
        Dim nIndex As Integer = mcolTemplates.FindIndex(Function(t) String.Equals(t.TemplateName, oTemplate.TemplateName, StringComparison.OrdinalIgnoreCase))
        If nIndex >= 0 Then
            mcolTemplates(nIndex) = oTemplate
            lstTemplates.Items(nIndex).SubItems(1).Text = oTemplate.Target.ToString()
        Else
            mcolTemplates.Add(oTemplate)
            lstTemplates.Items.Add(New ListViewItem(New String() {oTemplate.TemplateName, oTemplate.Target.ToString()}))
        End If
        ShowSummary(oTemplate, oTemplate.CopyLong)
    End Sub

    ''' <summary>The template that Edit asked the trade plan manager for, loaded and ready: the manager closes and it is edited.</summary>
    Public Sub EditTemplate(ByVal oTemplate As ITradePlanTemplate, ByVal bCopyLong As Boolean)
        If oTemplate Is Nothing Then Exit Sub
        ShowSummary(oTemplate, bCopyLong)
        moTemplate = oTemplate
        mbNewTemplate = False
        Me.DialogResult = DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub ShowSummary(ByVal oTemplate As ITradePlanTemplate, ByVal bCopyLong As Boolean)
        Dim oText As New System.Text.StringBuilder
        If oTemplate Is Nothing Then Exit Sub
        oText.AppendLine(oTemplate.TemplateName)
        AppendPlan(oText, TL("Long"), oTemplate.LongPlan)
        If bCopyLong Then
            oText.AppendLine(TL("Short: the long plan, reversed"))
        Else
            AppendPlan(oText, TL("Short"), oTemplate.ShortPlan)
        End If
        txtSummary.Text = oText.ToString()
    End Sub

    Private Shared Sub AppendPlan(ByVal oText As System.Text.StringBuilder, ByVal sSide As String, ByVal oPlan As ITradePlan)
        If oPlan Is Nothing Then Exit Sub
        oText.AppendLine(sSide & ":")
        For nStep As Integer = 0 To oPlan.Steps.Count - 1
            oText.AppendLine("  " & (nStep + 1).ToString() & ": " & oPlan.GetStepSummary(nStep))
        Next
    End Sub

    Public Sub Shutdown()
        mbShutdown = True
        Me.Close()
        Me.Dispose()
    End Sub

    Private Function SelectedTemplate() As ITradePlanTemplate
        If lstTemplates.SelectedIndices.Count = 0 Then Return Nothing
        Return mcolTemplates(lstTemplates.SelectedIndices(0))
    End Function

    Private Sub lstTemplates_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstTemplates.SelectedIndexChanged
        Dim oTemplate As ITradePlanTemplate = SelectedTemplate()
        If oTemplate IsNot Nothing Then ShowSummary(oTemplate, oTemplate.CopyLong)
    End Sub

    Private Sub cmdEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEdit.Click, lstTemplates.DoubleClick
        Dim oTemplate As ITradePlanTemplate = SelectedTemplate()
        If oTemplate IsNot Nothing Then RaiseEvent OnLoadTemplate(oTemplate.TemplateName)
    End Sub

    ''' <summary>
    ''' A new template under the name the user gives (one the list does not hold): its long plan
    ''' is empty and made ready by the trade plan manager, and its short plan copies the long one.
    ''' </summary>
    Private Sub cmdNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdNew.Click
        Dim sName As String = String.Empty
        Dim oTemplate As ITradePlanTemplate
        Dim oLong As ITradePlan
        Dim oShort As ITradePlan = Nothing

        Using oForm As New frmTemplate
            If oForm.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            oForm.GetValues(sName)
        End Using
        If mcolTemplates.Exists(Function(t) String.Equals(t.TemplateName, sName, StringComparison.OrdinalIgnoreCase)) Then
            MsgBox(TL("A template named '%1' already exists.", sName), MsgBoxStyle.Information, Me.Text)
            Exit Sub
        End If

        oLong = New CTradePlan
        oLong.LongSide = True
        RaiseEvent OnTemplateCreated(oLong)
        RaiseEvent OnCloneTradePlan(oLong, oShort)
        oShort.SetPlanDirection(IOrder.enuOrderAction.SellShort)
        oShort.LongSide = False

        oTemplate = New CTradePlanTemplate
        oTemplate.TemplateName = sName
        oTemplate.Target = ITradePlanTemplate.enuTemplateTarget.enuAll
        oTemplate.CopyLong = True
        oTemplate.LongPlan = oLong
        oTemplate.ShortPlan = oShort

        moTemplate = oTemplate
        mbNewTemplate = True
        Me.DialogResult = DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub cmdDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDelete.Click
        Dim oTemplate As ITradePlanTemplate = SelectedTemplate()
        If oTemplate Is Nothing Then Exit Sub
        ' The trade plan manager's start takes the first template when the default one has no file.
        If mcolTemplates.Count = 1 Then
            MsgBox(TL("The last template cannot be deleted."), MsgBoxStyle.Information, Me.Text)
            Exit Sub
        End If
        If MsgBox(TL("Delete the template '%1'?", oTemplate.TemplateName), MsgBoxStyle.YesNo, Me.Text) <> MsgBoxResult.Yes Then Exit Sub
        RaiseEvent OnRemoveTemplate(oTemplate.Target, oTemplate.TemplateName)
        lstTemplates.Items.RemoveAt(lstTemplates.SelectedIndices(0))
        mcolTemplates.Remove(oTemplate)
        txtSummary.Clear()
    End Sub

    Private Sub cmdDefault_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdDefault.Click
        Dim oTemplate As ITradePlanTemplate = SelectedTemplate()
        If oTemplate Is Nothing Then Exit Sub
        RaiseEvent OnDefaultTemplateChanged(oTemplate.TemplateName)
        UpdateTemplateList(mcolTemplates, oTemplate.TemplateName)
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Hide()
    End Sub

End Class
