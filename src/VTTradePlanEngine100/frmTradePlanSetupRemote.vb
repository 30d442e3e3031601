' Runs an order-setup dialog where the user picks a trade plan template and enters a quantity for
' a chart. The owner must call Initialize before showing the form: it fills the template list, and
' selecting an entry there raises OnTemplateLoad; it also stores the chart geometry that Load uses
' to center and reparent the form. Submit, Cancel and any attempt to close report back through
' OnSessionClosed, and the owner then reads the quantity and plan through GetValues. The form only
' really closes once Shutdown has set the flag that the Closing handler checks.
Imports DravoNo

Friend Class frmTradePlanSetupRemote
    Inherits DravoNo.frmBase

    ''' <summary>
    ''' Raised from the template list's selection handler each time the selection changes, including
    ''' the first selection made inside Initialize; bLong is always True here.
    ''' </summary>
    Friend Event OnTemplateLoad(ByVal sTemplate As String, ByVal sProfile As String, ByVal bLong As Boolean)


    ''' <summary>
    ''' Raised by Cancel, by Submit after input passes validation, and by the Closing handler when
    ''' it blocks a close.
    ''' </summary>
    Friend Event OnSessionClosed()

    'Chart handle needed to parent the trade dialog
    Dim mnActiveChartHandle As Integer
    ''' <summary>
    ''' Screen geometry of the chart, which Load uses to center the form; it stays zero until
    ''' Initialize runs, so Load before Initialize would center the form on the origin.
    ''' </summary>
    Dim mnActiveChartTop As Integer
    Dim mnActiveChartLeft As Integer
    Dim mnActiveChartWidth As Integer
    Dim mnActiveChartHeight As Integer

    ''' <summary>
    ''' Set only by Shutdown; while False, every close is turned into a hide.
    ''' </summary>
    Dim mbShutdown As Boolean
    ''' <summary>
    ''' Passed unchanged with every OnTemplateLoad event.
    ''' </summary>
    Dim msProfile As String
    Dim moTradePlan As DravoNo.ITradePlan

    ''' <summary>
    ''' Supplies the pair legs for SymbolMatch and the options support that ValidateInput checks.
    ''' </summary>
    Dim moDP As DravoNo.CNSDPBase

    Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Each caption goes through TL; the ampersand marks the button's access key.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        Me.Text = TL("Order")
        Me.fraOrderSetup.Text = TL("Initial Order Settings")
        Me.lblTradePlan.Text = TL("Plan")
        Me.lblQuantity.Text = TL("Quantity:")
        Me.cmdSubmit.Text = TL("&Submit")
        Me.cmdCancel.Text = TL("&Cancel")
    End Sub

    Private Sub frmTradePlanSetupRemote_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sError As String = String.Empty

        Try


            'Center the form
            Me.Location = New Point(mnActiveChartLeft + mnActiveChartWidth \ 2 - Me.Width \ 2, mnActiveChartTop + mnActiveChartHeight \ 2 - Me.Height \ 2)

            'Set the parent window of the new form to the active child chart
            'This treats all the forms as one unit when they are moved around the screen
            Call EvveRen.CFormUtils.SetParentWindow(mnActiveChartHandle, Me.Handle.ToInt32())
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sError)
            ' This catch only runs when FilterNativeException accepts the exception and fills
            ' sError with native details; any other exception propagates to the caller.
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, True)
        End Try

    End Sub

    Private Sub frmTradePlanSetupRemote_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim sError As String = String.Empty

        Try


            'Don't allow this form to be closed until "Shutdown" is called.
            e.Cancel = Not mbShutdown

            'If the user tries to close this form, hide it and fire the session closed event
            If e.Cancel Then
                Call Hide()

                RaiseEvent OnSessionClosed()
            End If
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sError)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, True)
        End Try

    End Sub

    Private Sub lstTemplates_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTemplates.SelectedIndexChanged
        Dim sError As String = String.Empty

        Try


            ' The list holds only the strings added in Initialize, so CStr just returns the
            ' selected template name.
            RaiseEvent OnTemplateLoad(CStr(lstTemplates.Items(lstTemplates.SelectedIndex)), msProfile, True)
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sError)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, True)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Dim sError As String = String.Empty

        Try


            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

            'Let the parent know that we are done
            'for now, this will cause the parent to hide the form
            RaiseEvent OnSessionClosed()
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sError)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, True)
        End Try
    End Sub

    Private Sub cmdSubmit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSubmit.Click
        Dim sError As String = String.Empty

        Try


            'Validate input
            If ValidateInput() Then
                Me.DialogResult = System.Windows.Forms.DialogResult.OK

                'Let the parent know that we are done
                'for now, this will cause the parent to hide the form
                RaiseEvent OnSessionClosed()
            End If
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sError)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, True)
        End Try
    End Sub

    ''' <summary>
    ''' msProfile and moTradePlan are assigned before the list is filled, because selecting an entry
    ''' below raises OnTemplateLoad at once and the event must carry the profile.
    ''' </summary>
    Friend Sub Initialize(ByVal listTemplates As List(Of String), ByVal sSelectedTemplate As String, ByVal oTradePlan As DravoNo.ITradePlan, _
                    ByVal fInitialQuantity As Single, _
                    ByVal nActiveChartHandle As Integer, ByVal nActiveChartLeft As Integer, ByVal nActiveChartTop As Integer, _
                    ByVal nActiveChartWidth As Integer, ByVal nActiveChartHeight As Integer, ByVal sProfile As String, ByVal oDP As DravoNo.CNSDPBase)


        moTradePlan = oTradePlan
        moDP = oDP
        msProfile = sProfile

        ' With a null or empty list nothing is selected, no OnTemplateLoad is raised, and the
        ' remaining setup still runs.
        If (Not listTemplates Is Nothing) AndAlso (listTemplates.Count > 0) Then

            For Each sTemplate As String In listTemplates
                Call lstTemplates.Items.Add(sTemplate)
            Next

            'See if a default template has been given
            If Not sSelectedTemplate Is Nothing AndAlso sSelectedTemplate.Length > 0 Then

                'Yes, select this for the initial tick
                lstTemplates.SelectedItem = sSelectedTemplate
            Else
                'No, just select the first one and process
                lstTemplates.SelectedIndex = 0
            End If
        End If

        'Set active chart information for parenting
        mnActiveChartHandle = nActiveChartHandle
        mnActiveChartTop = nActiveChartTop
        mnActiveChartLeft = nActiveChartLeft
        mnActiveChartWidth = nActiveChartWidth
        mnActiveChartHeight = nActiveChartHeight

        ' The quantity box starts from the caller's value; GetValues and ValidateInput read it
        ' back from this text.
        txtQuantity.Text = fInitialQuantity.ToString

        epValidator.SetIconAlignment(Me.txtQuantity, System.Windows.Forms.ErrorIconAlignment.MiddleRight)
    End Sub

    Friend Function SymbolMatch(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As DravoNo.enuSymbolType) As Boolean
        'Return true if the symbol information given matches the information contained in the data node

        'Don't compare symbol types, key values are based on underlying
        If (nSymbolType <> DravoNo.enuSymbolType.BUILDING_BLOCKS AndAlso nSymbolType <> DravoNo.enuSymbolType.CASH_CONTRIBUTION) AndAlso (moTradePlan.TemplateTarget = 2) Then
            ' CBool turns a CompareTo result of 0 into False, and False equals 0, so each test is
            ' true only when the values compare equal; a result of 1 gives True, which is -1, so
            ' it does not match. Each field may match either pair leg on its own.
            If ((CBool(moDP.PairDP1.Symbol.CompareTo(sSymbol)) = 0) OrElse (CBool(moDP.PairDP2.Symbol.CompareTo(sSymbol)) = 0)) Then
                If ((CBool(moDP.PairDP1.Country.CompareTo(sCountry)) = 0) OrElse (CBool(moDP.PairDP2.Country.CompareTo(sCountry)) = 0)) Then
                    If ((CBool(moDP.PairDP1.Exchange.CompareTo(sExchange)) = 0) OrElse (CBool(moDP.PairDP2.Exchange.CompareTo(sExchange)) = 0)) Then
                        If ((CBool(moDP.PairDP1.SymbolType.CompareTo(nSymbolType)) = 0) OrElse (CBool(moDP.PairDP2.SymbolType.CompareTo(nSymbolType)) = 0)) Then
                            Return True
                        End If
                    End If
                End If
            End If
        Else
            ' Every other case, including the excluded symbol types, compares all four fields
            ' against the plan's own single symbol.
            If ((CBool(moTradePlan.Symbol.CompareTo(sSymbol)) = 0) AndAlso (CBool(moTradePlan.Country.CompareTo(sCountry)) = 0) AndAlso (CBool(moTradePlan.Exchange.CompareTo(sExchange)) = 0)) AndAlso (CBool(moTradePlan.SymbolType.CompareTo(nSymbolType)) = 0) Then
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Setting mbShutdown first lets the Closing handler allow the close instead of hiding the
    ''' form.
    ''' </summary>
    Public Sub Shutdown()
        mbShutdown = True

        'Execute a standard VB form close
        Me.Close()
    End Sub

    Friend Property TradePlan() As DravoNo.ITradePlan
        Get
            Return moTradePlan
        End Get
        Set(ByVal Value As DravoNo.ITradePlan)
            moTradePlan = Value
        End Set
    End Property

    Friend Sub GetValues(ByRef fQuantity As Single, ByRef oTradePlan As DravoNo.ITradePlan)
        ' Non-numeric text leaves the caller's fQuantity unchanged, since it is passed ByRef and
        ' only assigned on success.
        If IsNumeric(txtQuantity.Text) Then fQuantity = CSng(txtQuantity.Text)

        oTradePlan = moTradePlan
    End Sub

    Private Function ValidateInput() As Boolean
        ' OrElse skips CSng when the text is not numeric, so bad text shows the error instead of
        ' raising a conversion exception; a quantity of 0 or less is rejected the same way.
        If Not (IsNumeric(txtQuantity.Text)) OrElse (CSng(txtQuantity.Text) <= 0) Then
            epValidator.SetError(Me.txtQuantity, TL("The given quantity is invalid.  Please re-enter."))
            Return False
        ElseIf (moTradePlan.TemplateTarget = DravoNo.ITradePlanTemplate.enuTemplateTarget.OPTIONS) Then
            If (moDP.SupportsOptions = False) Then
                epValidator.SetError(Me.txtQuantity, TL("This options based trade plan cannot be placed on this symbol as it does not support options."))
                Return False
            ElseIf ((CSng(txtQuantity.Text) Mod 100) <> 0) Then
                epValidator.SetError(Me.txtQuantity, TL("You must trade in lot sizes of (%1) to trade options.", CShort(100)))
                Return False
            End If
        End If

        ' Clearing the error text removes the icon left by an earlier failed attempt.
        epValidator.SetError(Me.txtQuantity, String.Empty)
        Return True
    End Function
End Class
