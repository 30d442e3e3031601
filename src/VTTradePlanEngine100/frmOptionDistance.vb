' A dialog that lets the user pick a pair of option legs and enter minimum and maximum strike and
' expiration distances, then copies them into an IOptionSearchDistance. The caller fills the
' leg-pair list with Initialize, shows the form, and on an OK result reads the entries with
' GetValues. Save and the Enter key share one path: close with OK only when ValidateInput passes,
' else show its translated message and keep the form open. Cancel closes with a Cancel result.
Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports DravoNo

Friend Class frmOptionDistance
    Inherits frmBase

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Const METHOD_NAME As String = "cmdSave_Click"

        Dim sMsg As String = String.Empty
        Dim sError As String

        Try
            If ValidateInput(sError) Then
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            Else
                ' sError holds the first failed check's message, already translated by
                ' ValidateInput, and is passed through TL again.
                MsgBox(TL(sError), MsgBoxStyle.Information, TL("Option Distance Validation"))
            End If
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sMsg, True)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Const METHOD_NAME As String = "cmdCancel_Click"

        Dim sMsg As String = String.Empty

        Try
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sMsg, True)
        End Try
    End Sub

    Private Sub Me_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Const METHOD_NAME As String = "Me_KeyDown"


        Dim sMsg As String = String.Empty
        Dim sError As String

        Try
            ' Only Return triggers the same validate-and-close path as Save. Other keys are
            ' ignored.
            If e.KeyCode = Windows.Forms.Keys.Return Then
                If ValidateInput(sError) Then
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                Else
                    MsgBox(TL(sError), MsgBoxStyle.Information, TL("Option Distance Validation"))
                End If
            End If
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
                        "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sMsg, True)
        End Try
    End Sub

    Protected Overrides Sub TranslateForm()
        Me.Text = TL("Option Distance")
        Me.cmdCancel.Text = TL("&Cancel")
        Me.cmdSave.Text = TL("&Save")

        ttMain.SetToolTip(Me.cmdCancel, TL("Cancel the changes made to Option Distance."))
        ttMain.SetToolTip(Me.cmdSave, TL("Save changes made to Option Distance."))
    End Sub

    ''' <summary>
    ''' Each unordered pair of distinct legs is listed once, with the lower index first. With
    ''' nLegCount 3 the entries come from legs 0-1, 0-2 and 1-2. With 0 or 1 legs the list stays
    ''' empty, so validation blocks Save.
    ''' </summary>
    Friend Sub Initialize(ByVal nLegCount As Integer)
        cmbLeg.Items.Clear()

        Dim nLeg1 As Integer
        Dim nLeg2 As Integer

        For nLeg1 = 0 To nLegCount - 1
            For nLeg2 = 0 To nLegCount - 1
                ' Requiring nLeg2 above nLeg1 drops self-pairs and reversed duplicates such as
                ' 1-0.
                If nLeg2 > nLeg1 Then
                    cmbLeg.Items.Add(CTradePlanUtils.LegIDToAlpha(nLeg1) + CTradePlanUtils.LegIDToAlpha(nLeg2))
                End If
            Next
        Next
    End Sub

    Friend Sub SetValues(ByVal oSettings As IOptionSearchDistance)

    End Sub


    ''' <summary>
    ''' Each leg is taken as one character of the combo text, so the pair codes must be two
    ''' characters long. CInt throws on non-numeric text, so call this only after the dialog closed
    ''' with OK.
    ''' </summary>
    Friend Sub GetValues(ByVal oSettings As IOptionSearchDistance)
        oSettings.Leg1 = CTradePlanUtils.LegIDFromAlpha(cmbLeg.Text.Substring(0, 1))
        oSettings.Leg2 = CTradePlanUtils.LegIDFromAlpha(cmbLeg.Text.Substring(1, 1))
        oSettings.MinStrikeDistance = CInt(txtMinStrike.Text)
        oSettings.MaxStrikeDistance = CInt(txtMaxStrike.Text)
        oSettings.MinExpirationDistance = CInt(txtMinExpiration.Text)
        oSettings.MaxExpirationDistance = CInt(txtMaxExpiration.Text)
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order and return on the first failure. Equal minimum and maximum pass:
    ''' strike 5 to 5 is accepted, while 6 to 5 is rejected.
    ''' </summary>
    Private Function ValidateInput(ByRef sError As String) As Boolean
        Const METHOD_NAME As String = "ValidateInput"
        Dim nTemp As Integer
        Dim nTemp2 As Integer

        ' SelectedIndex is -1 until the user picks a pair, which also guards the Substring calls
        ' in GetValues.
        If cmbLeg.SelectedIndex < 0 Then
            sError = TL("Select a leg segment.")
            Return False
        End If

        If Integer.TryParse(txtMinStrike.Text, nTemp) = False Then
            sError = TL("The Minimum Strike Distance is incorrect.  Please re-enter.")
            Return False
        End If
        If Integer.TryParse(txtMaxStrike.Text, nTemp2) = False Then
            sError = TL("The Maximum Strike Distance is incorrect.  Please re-enter.")
            Return False
        End If
        If nTemp > nTemp2 Then
            sError = TL("The Maximum Strike Distance must be greater or equal than the Minimum Strike Distance.  Please re-enter.")
            Return False
        End If

        ' nTemp and nTemp2 are reused, so the strike values parsed above are overwritten before
        ' the expiration comparison.
        If Integer.TryParse(txtMinExpiration.Text, nTemp) = False Then
            sError = TL("The Minimum Expiration Distance is incorrect.  Please re-enter.")
            Return False
        End If
        If Integer.TryParse(txtMaxExpiration.Text, nTemp2) = False Then
            sError = TL("The Maximum Expiration Distance is incorrect.  Please re-enter.")
            Return False
        End If
        If nTemp > nTemp2 Then
            sError = TL("The Maximum Expiration Distance must be greater or equal than the Minimum Expiration Distance.  Please re-enter.")
            Return False
        End If

        Return True
    End Function

End Class
