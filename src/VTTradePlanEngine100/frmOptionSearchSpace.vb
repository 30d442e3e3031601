' Lets the user edit a set of option search settings in a modal dialog: a ranking objective,
' highest or lowest, cross-ATM and expiration flags, four integer offsets, and lists of leg
' equivalencies and leg distances. The caller must call Initialize first, then SetValues, then
' show the form, and call GetValues only when it returns OK. Initialize fills the objective combo
' that SetValues selects into. The two private lists hold the working equivalencies and distances.
' LoadEquivalencies and LoadDistances rebuild the list boxes from them in list order, so a
' list-box index is also a list index for the delete buttons.
Imports DravoNo

Friend Class frmOptionSearchSpace
    Inherits DravoNo.frmBase


    ''' <summary>
    ''' Leg count given to Initialize; it decides which frames are enabled and is passed on to the
    ''' child dialogs that build new entries.
    ''' </summary>
    Private mnLegCount As Integer

    ''' <summary>
    ''' Working copies edited by this form; they reach the caller's settings only through GetValues.
    ''' </summary>
    Private mlistEquivalencies As New List(Of DravoNo.IOptionSearchEquivalency)
    Private mlistDistances As New List(Of DravoNo.IOptionSearchDistance)


    ''' <summary>
    ''' Opens a blank equivalency dialog, because SetValues gets Nothing. Only on OK is a new
    ''' COptionSearchEquivalency filled, appended and shown; on Cancel the new object is dropped and
    ''' the list is unchanged.
    ''' </summary>
    Private Sub cmdNewEquivalency_Click(sender As Object, e As EventArgs) Handles cmdNewEquivalency.Click
        Const PROCNAME As String = "cmdNewEquivalency_click"

        Dim sProcName As String = String.Empty

        Try

            Dim objEquiv As DravoNo.IOptionSearchEquivalency
            Dim oFrm As New frmOptionEquivalency
            objEquiv = New COptionSearchEquivalency
            oFrm.Initialize(mnLegCount)
            oFrm.SetValues(Nothing)
            Dim ans As DialogResult = oFrm.ShowDialog(Me)
            If ans = Windows.Forms.DialogResult.OK Then
                oFrm.GetValues(objEquiv)
                mlistEquivalencies.Add(objEquiv)
                LoadEquivalencies()
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sProcName)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & _
                     ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sProcName, True)
        End Try

    End Sub

    ''' <summary>
    ''' Same flow as the new-equivalency button, using the distance dialog and a new
    ''' COptionSearchDistance.
    ''' </summary>
    Private Sub cmdNewDistance_Click(sender As Object, e As EventArgs) Handles cmdNewDistance.Click
        Const PROCNAME As String = "cmdNewDistance_click"

        Dim sProcName As String = String.Empty

        Try

            Dim objDist As DravoNo.IOptionSearchDistance
            Dim oFrm As New frmOptionDistance
            objDist = New COptionSearchDistance
            oFrm.Initialize(mnLegCount)
            oFrm.SetValues(Nothing)
            Dim ans As DialogResult = oFrm.ShowDialog(Me)
            If ans = Windows.Forms.DialogResult.OK Then
                oFrm.GetValues(objDist)
                mlistDistances.Add(objDist)
                LoadDistances()
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sProcName)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & _
                     ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sProcName, True)
        End Try

    End Sub

    ''' <summary>
    ''' Removing at the list-box index is correct only because LoadEquivalencies adds one row per
    ''' list item in list order; with no row selected the index is -1 and the method stops before
    ''' RemoveAt.
    ''' </summary>
    Private Sub cmdDeleteEquivalency_Click(sender As Object, e As EventArgs) Handles cmdDeleteEquivalency.Click
        Const PROCNAME As String = "cmdDeleteEquivalency_click"

        Dim sProcName As String = String.Empty

        Try

            If lstEquivalencies.SelectedIndex < 0 Then
                MsgBox(TL("Select a distance to delete."), MsgBoxStyle.Information, TL("Option Finder Search Space"))
                Exit Sub
            End If

            mlistEquivalencies.RemoveAt(lstEquivalencies.SelectedIndex)
            LoadEquivalencies()

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sProcName)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & _
                     ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sProcName, True)
        End Try

    End Sub

    ''' <summary>
    ''' Relies on the same index alignment between lstDistances and mlistDistances that
    ''' LoadDistances keeps.
    ''' </summary>
    Private Sub cmdDeleteDistance_Click(sender As Object, e As EventArgs) Handles cmdDeleteDistance.Click
        Const PROCNAME As String = "cmdDeleteDistance_click"

        Dim sProcName As String = String.Empty

        Try

            If lstDistances.SelectedIndex < 0 Then
                MsgBox(TL("Select a distance to delete."), MsgBoxStyle.Information, TL("Option Finder Search Space"))
                Exit Sub
            End If

            mlistDistances.RemoveAt(lstDistances.SelectedIndex)
            LoadDistances()

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sProcName)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & _
                     ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sProcName, True)
        End Try

    End Sub

    ''' <summary>
    ''' Setting DialogResult to OK is what tells the caller to read the values back with GetValues.
    ''' It happens only after ValidateInput has checked that all four offset boxes hold integers, so
    ''' the CInt calls in GetValues get parseable text. On failure the form stays open.
    ''' </summary>
    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Const PROCNAME As String = "cmdSave_click"

        Dim sProcName As String = String.Empty

        Dim sError As String

        Try

            If ValidateInput(sError) Then

                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            Else
                MsgBox(TL(sError), MsgBoxStyle.Information, TL("Option Finder Search Space Validation"))
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sProcName)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & _
                     ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sProcName, True)
        End Try

    End Sub

    ''' <summary>
    ''' The Cancel result tells the caller to leave its settings unchanged.
    ''' </summary>
    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Const PROCNAME As String = "cmdCancel_click"

        Dim sProcName As String = String.Empty

        Try

            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sProcName)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & _
                     ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sProcName, True)
        End Try

    End Sub

    ''' <summary>
    ''' Pressing Enter takes the same validate-then-OK path as the Save button. Other keys are
    ''' ignored.
    ''' </summary>
    Private Sub frmOptionFinderFilters_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Const PROCNAME As String = "frmOptionFinderFilters_KeyDown"

        Dim sProcName As String = String.Empty

        Dim sError As String

        Try

            If e.KeyCode = Keys.Enter Then

                If ValidateInput(sError) Then

                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                Else
                    MsgBox(TL(sError), MsgBoxStyle.Information, TL("Option Finder Filter Validation"))
                End If

            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sProcName)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & _
                     ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sProcName, True)
        End Try

    End Sub

    ''' <summary>
    ''' Sets the translated captions and tooltips for the static controls.
    ''' </summary>
    Protected Overrides Sub TranslateForm()

        Me.Text = TL("Option Search Space Settings")

        Me.fraSearchSettings.Text = TL("Search Settings")
        Me.chkAllowExpiration.Text = TL("Allow Expiration within Target Range")
        Me.cmdCancel.Text = TL("&Cancel")
        Me.cmdSave.Text = TL("&Save")

        Me.ttMain.SetToolTip(Me.cmdCancel, TL("Cancel the changes made to Option Search Space Settings."))
        Me.ttMain.SetToolTip(Me.cmdSave, TL("Save changes made to Option Search Space Settings."))

    End Sub

    ''' <summary>
    ''' Must run before SetValues. With 1 leg both frames are disabled, with 2 legs only distances
    ''' are enabled, and from 3 legs on both are enabled.
    ''' </summary>
    Friend Sub Initialize(ByVal nLegCount As Integer)

        ' Adds six entries in enum order, so combo index i is the objective value i; SetValues and
        ' GetValues rely on this to convert directly between SelectedIndex and SearchObjective.
        For i As DravoNo.IOptionSearchSettings.enuOptionSearchObjective = 0 To 5
            cmbSearchObjective.Items.Add(COptionFinder.RankByToShortString(i))
        Next

        cmbSearchObjective.SelectedIndex = 0
        mnLegCount = nLegCount

        fraEquivalencies.Enabled = mnLegCount > 2
        fraDistances.Enabled = mnLegCount > 1

    End Sub

    ''' <summary>
    ''' Copies oSettings into the controls. Equivalencies and distances are appended to the working
    ''' lists, not swapped in, so they are expected to be empty here.
    ''' </summary>
    Friend Sub SetValues(ByVal oSettings As DravoNo.IOptionSearchSettings)

        cmbSearchObjective.SelectedIndex = oSettings.SearchObjective
        optHighest.Checked = oSettings.Highest
        ' The two option buttons are set as opposites, so exactly one reflects Highest.
        optLowest.Checked = Not (oSettings.Highest)
        chkAllowCrossATM.Checked = oSettings.AllowCrossATM
        chkAllowExpiration.Checked = oSettings.AllowExpiration
        txtExpMaxOffset.Text = oSettings.ExpMaxOffset.ToString
        txtExpMinOffset.Text = oSettings.ExpMinOffset.ToString
        txtStrikeMaxOffset.Text = oSettings.StrikeMaxOffset.ToString
        txtStrikeMinOffset.Text = oSettings.StrikeMinOffset.ToString

        mlistEquivalencies.AddRange(oSettings.Equivalencies)
        mlistDistances.AddRange(oSettings.Distances)

        LoadEquivalencies()
        LoadDistances()

    End Sub

    ''' <summary>
    ''' Writes the controls back into oSettings. CInt needs numeric text, which the OK paths have
    ''' checked. Lowest is not stored separately: it is the False value of Highest.
    ''' </summary>
    Friend Sub GetValues(ByVal oSettings As DravoNo.IOptionSearchSettings)

        oSettings.SearchObjective = cmbSearchObjective.SelectedIndex
        oSettings.Highest = optHighest.Checked
        oSettings.AllowCrossATM = chkAllowCrossATM.Checked
        oSettings.AllowExpiration = chkAllowExpiration.Checked
        oSettings.ExpMaxOffset = CInt(txtExpMaxOffset.Text)
        oSettings.ExpMinOffset = CInt(txtExpMinOffset.Text)
        oSettings.StrikeMaxOffset = CInt(txtStrikeMaxOffset.Text)
        oSettings.StrikeMinOffset = CInt(txtStrikeMinOffset.Text)

        ' The caller's settings get the whole edited lists, including any additions and deletions
        ' made in this dialog.
        oSettings.UpdateEquivalencies(mlistEquivalencies)
        oSettings.UpdateDistances(mlistDistances)

    End Sub

    ''' <summary>
    ''' Rebuilds the list box from scratch so rows match mlistEquivalencies one-to-one.
    ''' </summary>
    Private Sub LoadEquivalencies()

        Dim strOperator As String

        lstEquivalencies.Items.Clear()

        For Each objEquiv As DravoNo.IOptionSearchEquivalency In mlistEquivalencies

            With objEquiv
                ' Maps each of the five operator values to its symbol for display.
                Select Case .LegOperator
                    Case DravoNo.IOptionSearchEquivalency.enuLegOperator.LT
                        strOperator = "<"
                    Case DravoNo.IOptionSearchEquivalency.enuLegOperator.LTE
                        strOperator = "<="
                    Case DravoNo.IOptionSearchEquivalency.enuLegOperator.EQ
                        strOperator = "="
                    Case DravoNo.IOptionSearchEquivalency.enuLegOperator.GTE
                        strOperator = ">="
                    Case DravoNo.IOptionSearchEquivalency.enuLegOperator.GT
                        strOperator = ">"
                End Select
                ' A row is the letters for LegA1 and LegA2, the operator, then the letters for
                ' LegB1 and LegB2, for example "<A1A2> <= <B1B2>".
                lstEquivalencies.Items.Add(CTradePlanUtils.LegIDToAlpha(.LegA1) & CTradePlanUtils.LegIDToAlpha(.LegA2) & " " & strOperator & " " & CTradePlanUtils.LegIDToAlpha(.LegB1) & CTradePlanUtils.LegIDToAlpha(.LegB2))
            End With

        Next

    End Sub

    ''' <summary>
    ''' Rebuilds the distance rows in list order so deletes by index stay aligned.
    ''' </summary>
    Private Sub LoadDistances()

        lstDistances.Items.Clear()

        For Each objDist As DravoNo.IOptionSearchDistance In mlistDistances

            With objDist
                ' For strike distances 1 to 5 and expiration distances 0 to 2 the row reads "<leg
                ' letters>: 1<= Strike Dif <= 5; 0<= Exp Dif <= 2".
                lstDistances.Items.Add(CTradePlanUtils.LegIDToAlpha(.Leg1) & CTradePlanUtils.LegIDToAlpha(.Leg2) & ": " & _
                                       .MinStrikeDistance & "<= Strike Dif <= " & .MaxStrikeDistance & "; " & _
                                       .MinExpirationDistance & "<= Exp Dif <= " & .MaxExpirationDistance)
            End With

        Next

    End Sub

    ''' <summary>
    ''' Checks the four offset boxes in a fixed order and reports the first one that is not an
    ''' Integer. The parsed value is discarded, and minimums are not compared with maximums.
    ''' </summary>
    Private Function ValidateInput(ByRef sError As String) As Boolean

        Dim nVal As Integer

        If Not Integer.TryParse(txtExpMaxOffset.Text, nVal) Then
            sError = TL("The Expiration Offset Maximum Value is incorrect.  Please re-enter.")
            Return False
        End If

        If Not Integer.TryParse(txtExpMinOffset.Text, nVal) Then
            sError = TL("The Expiration Offset Minimum Value is incorrect.  Please re-enter.")
            Return False
        End If

        If Not Integer.TryParse(txtStrikeMaxOffset.Text, nVal) Then
            sError = TL("The Strike Offset Maximum Value is incorrect.  Please re-enter.")
            Return False
        End If

        If Not Integer.TryParse(txtStrikeMinOffset.Text, nVal) Then
            sError = TL("The Strike Offset Minimum Value is incorrect.  Please re-enter.")
            Return False
        End If

        Return True

    End Function

End Class
