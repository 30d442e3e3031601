Partial Friend Class ctlTradePlanSource
    Inherits DravoNo.ctlBase

#Region " Event Declarations "
    '''<Summary>
    '''Raised when the user selects a template to load.
    '''</Summary>
    Friend Event OnLoadTemplate(ByVal sTemplate As String)

    '''<Summary>
    '''Raised when the user wishes to edit the displayed trade plan.
    '''</Summary>
    Friend Event OnEditTradePlan()
#End Region

    ''''<Summary>
    ''''Represents the TradePlan list to load it when needed.
    ''''</Summary>
    Private mlistTemplates As System.Collections.Generic.List(Of String)

    ''''<Summary>
    ''''The name of the trade plan on which the selected trade plan will be based.
    ''''</Summary>
    Private msTradePlanBase As String

    ''''<Summary>
    ''''Determines if the user has access to options trading.
    ''''</Summary>
    Private mbSupportOptions As Boolean

    ''''<Summary>
    ''''Determines if the user has put at least one node in the plan
    ''''</Summary>
    Private mbPlanStarted As Boolean

    ''''<Summary>
    ''''Constant value of "New Template".  Made so we wouldn't have to translate it.
    ''''</Summary>
    Friend Const NEW_TEMPLATE As String = "New Template"

#Region "Constructor"
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
#End Region

#Region " Form Functions "
    Protected Overrides Sub TranslateForm()
        With Me
            fraTPSource.Text = DravoNo.modLocalize.TL("Trade Plan Source", New Object() {})
            lblTemplateBase.Text = DravoNo.modLocalize.TL("Based on:", New Object() {})

            .ttMain.SetToolTip(cmbTemplates, DravoNo.modLocalize.TL("List of trade plan templates to choose from.", New Object() {}))

        End With
    End Sub

    Private Sub ctlTradePlanSource_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sExceptionInfo As String = String.Empty

        Try

            ' Load is raised once, before the first display, so mbPlanStarted must be set through
            ' Initialize before then. The base template can only be changed before the plan has a
            ' node.
            cmbTemplates.Enabled = Not mbPlanStarted

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sExceptionInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExceptionInfo, True)
        End Try
    End Sub

    Private Sub ctlTradePlanSource_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Dim sExceptionInfo As String = String.Empty

        Try
            'check if our drop down box is offscreen.

            If (cmbTemplates.Left + cmbTemplates.Width) > (fraTPSource.Width - cmbTemplates.Margin.Right) Then
                cmbTemplates.Width = fraTPSource.Width - cmbTemplates.Margin.Right - cmbTemplates.Left
            End If

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sExceptionInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExceptionInfo, True)
        End Try

    End Sub

    ''' <summary>
    ''' Attached with AddHandler, not Handles. Every method that changes the items detaches it
    ''' first, so only user choices raise OnLoadTemplate. The detach always comes before the attach,
    ''' which keeps a single subscription.
    ''' </summary>
    Private Sub cmbTemplates_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sExceptionInfo As String = String.Empty

        Try

            RaiseEvent OnLoadTemplate(CStr(cmbTemplates.Items(cmbTemplates.SelectedIndex)))

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sExceptionInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExceptionInfo, True)
        End Try
    End Sub

    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sExceptionInfo As String = String.Empty

        Try

            RaiseEvent OnEditTradePlan()

        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sExceptionInfo)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExceptionInfo, True)
        End Try
    End Sub
#End Region

#Region " TradePlanTemplate Properties and Procedures"
    ''''<Summary>
    ''''Initializes the form and loads the Information for the Template
    ''''</Summary>
    ''''<Param name="listTemplates">List of templates which have been saved for the user's account.  Already organized so the 
    ''''chosen template resides at the top.</Param>
    ''''<Param name="sTradePlanBase">Template with which the current trade plan starts.</Param>
    Friend Sub Initialize(ByVal listTemplates As List(Of String), ByVal sTradePlanBase As String, ByVal bPlanStarted As Boolean, ByVal bSupportsOptions As Boolean)
        ' The list is kept by reference, so AddTemplate and RemoveTemplate also change the
        ' caller's list.
        mlistTemplates = listTemplates
        msTradePlanBase = sTradePlanBase
        mbSupportOptions = bSupportsOptions
        mbPlanStarted = bPlanStarted

        'Load templates
        LoadTemplates()
    End Sub

    ''''<Summary>
    ''''Determines if the template name already exists.
    ''''</Summary>
    ''''<Param name="sName">The name which will be tested if it exists.</Param>
    Friend Function TemplateExists(ByVal sName As String) As Boolean

        ' Case-insensitive, and it searches the full list, including templates hidden from the
        ' combo.
        For Each sTPName As String In mlistTemplates
            If StrComp(sTPName, sName, vbTextCompare) = 0 Then
                Return True
            End If
        Next

        Return False
    End Function

    ''''<Summary>
    ''''Changes the selected TemplateName.
    ''''</Summary>
    ''''<Param name="sName">The name of the template we will be switching to.</Param>
    Friend Sub SelectTemplateByName(ByVal sName As String)
        ' The match ignores case, but the list's own spelling is passed on, so the combo's
        ' case-sensitive lookup can find it. An unknown name changes nothing. A listed but hidden
        ' name selects the first item. Exit Sub still runs Finally, so the handler is reattached.
        RemoveHandler cmbTemplates.SelectedIndexChanged, AddressOf Me.cmbTemplates_SelectedIndexChanged
        Try

            For Each sTPName As String In mlistTemplates
                If StrComp(sTPName, sName, vbTextCompare) = 0 Then
                    Me.SelectedTemplate = sTPName
                    Exit Sub
                End If
            Next
        Finally
            AddHandler cmbTemplates.SelectedIndexChanged, AddressOf Me.cmbTemplates_SelectedIndexChanged
        End Try
    End Sub

    ''''<Summary>
    ''''Adds the template given to the list of templates and to the combo boxes in the control.
    ''''</Summary>
    ''''<Param name="sTemplate">The template to add to the lists and to the control.</Param>
    Friend Sub AddTemplate(ByVal sTemplate As String)
        RemoveHandler cmbTemplates.SelectedIndexChanged, AddressOf Me.cmbTemplates_SelectedIndexChanged
        Try
            ' The list takes the name even if it is already present; the combo adds it only once.
            ' The Show Templates filter is not applied here.
            mlistTemplates.Add(sTemplate)
            If cmbTemplates.Items.Contains(sTemplate) = False Then
                cmbTemplates.Items.Add(sTemplate)
            End If
        Finally
            AddHandler cmbTemplates.SelectedIndexChanged, AddressOf Me.cmbTemplates_SelectedIndexChanged
        End Try
    End Sub

    ''''<Summary>
    ''''Removes a template from the list of templates and the combo boxes in the control.
    ''''</Summary>
    ''''<Param name="sName">The template to remove from the lists and to the control.</Param>
    Friend Sub RemoveTemplate(ByVal sName As String)
        RemoveHandler cmbTemplates.SelectedIndexChanged, AddressOf Me.cmbTemplates_SelectedIndexChanged
        Try
            ' List.Remove drops only the first case-sensitive match, so a duplicate added earlier
            ' stays in the list.
            mlistTemplates.Remove(sName)
            cmbTemplates.Items.Remove(sName)
        Finally
            AddHandler cmbTemplates.SelectedIndexChanged, AddressOf Me.cmbTemplates_SelectedIndexChanged
        End Try
    End Sub

    ''''<Summary>
    ''''Updates the list of templates and reloads it.
    ''''</Summary>
    ''''<Param name="listTemplates">List of templates to update to</Param>
    Friend Sub UpdateTemplateList(ByVal listTemplates As List(Of String))
        mlistTemplates = listTemplates
        LoadTemplates()
    End Sub

    ''''<Summary>
    ''''Gets or sets the Template we're currently working on.
    ''''</Summary>
    ''''<Returns>The name of a template.  In the list, the sName will be selected.
    ''''If one isn't found, the topmost template will be selected.</Returns>
    ''''<Param name="sName">The template that needs to be selected.</Param>
    Friend Property SelectedTemplate() As String
        Get
            ' Requires a selection: SelectedIndex -1 makes the indexer throw
            ' ArgumentOutOfRangeException.
            Dim sTemplate As String = CStr(cmbTemplates.Items(cmbTemplates.SelectedIndex))
            Return sTemplate
        End Get
        Set(ByVal sName As String)
            ' The base is stored even when the name is not shown, so the next LoadTemplates keeps
            ' it visible and selects it. Unlike the other methods, this setter leaves the handler
            ' attached, so setting it directly can raise OnLoadTemplate. An empty combo makes
            ' index 0 throw.
            msTradePlanBase = sName
            If cmbTemplates.Items.Contains(sName) Then
                cmbTemplates.SelectedItem = sName
            Else
                cmbTemplates.SelectedIndex = 0
            End If
        End Set
    End Property

    ''''<Summary>
    ''''Loads all the templates which we can choose from.
    ''''</Summary>
    Private Sub LoadTemplates()

        Dim bShowTemplates As Boolean
        Dim oIni As New VTUtility100.CIni(EvveRen.CDBUtils.BrokerageDBPath, _
                                          EvveRen.CDBUtils.INITableName)

        RemoveHandler cmbTemplates.SelectedIndexChanged, AddressOf Me.cmbTemplates_SelectedIndexChanged
        Try

            cmbTemplates.Items.Clear()
            ' A missing key reads as False, which shows every template.
            bShowTemplates = oIni.LoadData("Trade Plan Templates", "Show Templates", False)

            For Each sTPName As String In mlistTemplates
                ' With Show Templates on, only names whose TemplateShow_ key is True are listed,
                ' plus the base. E.g. list A, B, C, only TemplateShow_B set and base C gives B and
                ' C.
                If (bShowTemplates = True And _
                    oIni.LoadData("Trade Plan Templates", "TemplateShow_" & sTPName, False) = True) OrElse _
                    bShowTemplates = False OrElse _
                    StrComp(sTPName, msTradePlanBase, vbTextCompare) = 0 Then
                    cmbTemplates.Items.Add(sTPName)
                End If
            Next

            oIni.Dispose()

            ' The filter matches the base ignoring case, but this check needs the exact spelling;
            ' otherwise the first item is selected. That also throws when nothing was listed.
            If cmbTemplates.Items.Contains(msTradePlanBase) = True Then
                cmbTemplates.SelectedItem = msTradePlanBase
            Else
                cmbTemplates.SelectedIndex = 0
            End If
        Finally
            AddHandler cmbTemplates.SelectedIndexChanged, AddressOf Me.cmbTemplates_SelectedIndexChanged
        End Try

    End Sub
#End Region

End Class
