' A dialog for defining an equivalency between two option leg pairs joined by an operator.
' Initialize fills both leg-pair lists from a leg count before the dialog is shown. Save, or Enter
' in the form, runs ValidateInput and closes with an OK result only when a complete, non-identical
' choice was made. The caller then reads the choice into a settings object through GetValues.
Imports DravoNo

Friend Class frmOptionEquivalency
Inherits DravoNo.frmBase

#Region "Form Events and Methods"

    ''' <summary>
    ''' Exit Sub skips the message box on success, so the translated validation error is shown only
    ''' when input is rejected, and the dialog then stays open.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Dim sNativeStack As String = String.Empty
        Dim sError As String

        Try
            If (Me.ValidateInput(sError) = True) Then

                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
                Exit Sub
            End If

            MsgBox(TL(sError), MsgBoxStyle.Information, TL("Option Equivalency Validation"))
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub


    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Dim sNativeStack As String = String.Empty

        Try
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Enter follows the same validate-then-close path as the Save button.
    ''' </summary>
    Private Sub Me_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim sNativeStack As String = String.Empty
        Dim sError As String

        Try
            If e.KeyCode = Keys.Enter Then
                If (Me.ValidateInput(sError) = True) Then

                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                Else
                    MsgBox(TL(sError), MsgBoxStyle.Information, TL("Option Finder Filter Validation"))
                End If
            End If
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStack, True)
        End Try
    End Sub

#End Region

#Region "Protected Methods"

    Protected Overrides Sub TranslateForm()


        Me.Text = TL("Equivalency")
        Me.cmdCancel.Text = TL("&Cancel")
        Me.cmdSave.Text = TL("&Save")

        ttMain.SetToolTip(Me.cmdCancel, TL("Cancel the changes made to Option Equivalency."))
        ttMain.SetToolTip(Me.cmdSave, TL("Save changes made to Option Equivalency."))


    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' Lists each unordered pair of distinct legs once, keeping only nLeg2 &gt; nLeg1. For example,
    ''' nLegCount = 3 yields AB, AC, BC in both lists. A count of 0 or 1 leaves both lists empty.
    ''' </summary>
    Friend Sub Initialize(ByVal nLegCount As Integer)

        Dim nLeg1 As Integer
        Dim nLeg2 As Integer

        Me.cmbLegA.Items.Clear()
        Me.cmbLegB.Items.Clear()

        ' Both combos receive identical items in identical order, so a given index names the same
        ' pair in either list.
        For nLeg1 = 0 To nLegCount - 1
            For nLeg2 = 0 To nLegCount - 1
                If (nLeg2 > nLeg1) Then
                    Me.cmbLegA.Items.Add(CTradePlanUtils.LegIDToAlpha(nLeg1) & CTradePlanUtils.LegIDToAlpha(nLeg2))
                    Me.cmbLegB.Items.Add(CTradePlanUtils.LegIDToAlpha(nLeg1) & CTradePlanUtils.LegIDToAlpha(nLeg2))
                End If
            Next nLeg2
        Next nLeg1

    End Sub

    Friend Sub SetValues(ByVal oSettings As DravoNo.IOptionSearchEquivalency)

    End Sub

    ''' <summary>
    ''' Expects validated input: each combo's text is two letters, one per leg. An empty selection
    ''' would make Substring throw, so call this only after an OK result.
    ''' </summary>
    Friend Sub GetValues(ByVal oSettings As DravoNo.IOptionSearchEquivalency)


        oSettings.LegA1 = CTradePlanUtils.LegIDFromAlpha(Me.cmbLegA.Text.Substring(0, 1))
        oSettings.LegA2 = CTradePlanUtils.LegIDFromAlpha(Me.cmbLegA.Text.Substring(1, 1))
        ' The operator's list position is cast straight to the enum, so the order of cmbOperator's
        ' items must match the enum's values.
        oSettings.LegOperator = CType(Me.cmbOperator.SelectedIndex, DravoNo.IOptionSearchEquivalency.enuLegOperator)
        oSettings.LegB1 = CTradePlanUtils.LegIDFromAlpha(Me.cmbLegB.Text.Substring(0, 1))
        oSettings.LegB2 = CTradePlanUtils.LegIDFromAlpha(Me.cmbLegB.Text.Substring(1, 1))

    End Sub

    ''' <summary>
    ''' Returns False with a translated message in sError, or True when leg A, the operator and leg
    ''' B are all chosen and the two pairs differ.
    ''' </summary>
    Private Function ValidateInput(ByRef sError As String) As Boolean

        If (Me.cmbLegA.SelectedIndex < 0) OrElse _
            (Me.cmbOperator.SelectedIndex < 0) OrElse _
            (Me.cmbLegB.SelectedIndex < 0) Then

            sError = TL("Select values to specify a valid equivalency.")
            Return False
        End If

        ' Because both lists share item order, equal indexes mean the same pair, for example AB
        ' compared with AB.
        If (Me.cmbLegA.SelectedIndex = Me.cmbLegB.SelectedIndex) Then
            sError = TL("Specify two different legs for this equivalency.")
            Return False
        End If

        Return True

    End Function

#End Region

End Class
