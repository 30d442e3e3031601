' Handles the settings control's UI events in two modes, chosen by whether mdelAddParam is set.
' With no delegate, the control edits settings: list and combo changes set mbDirty, and switching
' the Long/Short view saves moLongNN and moShortNN first. With a delegate, clicks on fields do not
' edit anything. Instead they pass a parameter name to mdelAddParam, and any change to the
' extra-layer list is put back to the model's value. Every handler has the same Try block, in
' which LogError runs only when FilterNativeException returns True; otherwise the exception keeps
' propagating.
#Region "Imports"
Imports DravoNo
#End Region

Partial Public Class ctlNNSettings
    Inherits ctlBase

#Region "Member Variables"

#End Region

#Region "Event Handlers"
    ''' <summary>
    ''' Switches the form between the long and short network settings, keeping what was entered
    ''' before the view changes.
    ''' </summary>
    Private Sub lstShowSettings_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles lstShowSettings.SelectedIndexChanged

        Const cThisSub As String = "lstShowSettings_SelectedIndexChanged"
        Dim sNativeStack As String = String.Empty

        Try
            ' Before mbInitialized is set, nothing is validated or saved and mbShowLong stays as
            ' it is; only the display refresh below runs.
            If mbInitialized Then
                ' Saving happens before mbShowLong flips, so the values on screen are stored while
                ' the flag still names the network they were shown for. If validation fails, the
                ' flag keeps its old value even though the list now shows the other selection.
                If ValidateNNSettings(False) Then
                    SaveSettings(moLongNN.Inputs, moShortNN.Inputs)

                    'Toggle Long-Short view
                    mbShowLong = (lstShowSettings.SelectedIndex = 0)
                End If
            End If
            ' Runs on every path, including before initialization and after a failed validation,
            ' so the screen is always redrawn from the current state.
            DisplaySettings()
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' In edit mode, picking an extra layer fills in a default neuron count; in parameter mode, the
    ''' selection is put back to what the model holds.
    ''' </summary>
    Private Sub lstExtraLayer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles lstExtraLayer.SelectedIndexChanged

        Const cThisSub As String = "lstExtraLayer_SelectedIndexChanged"
        Dim sNativeStack As String = String.Empty

        Try
            ' No delegate means the user is editing, so the change is applied and the control is
            ' marked dirty.
            If mdelAddParam Is Nothing Then
                ' Index 0 means the extra layer is on. Its default size is two thirds of
                ' txtHiddenNeurons, rounded by CInt. For example, 30 gives 20 and 10 gives 6.67,
                ' which becomes 7. Text that is not a number makes CInt throw, sending control to
                ' the exception filter.
                If lstExtraLayer.SelectedIndex = 0 Then
                    txtHiddenNeuronsEL.Enabled = True
                    txtHiddenNeuronsEL.Text = CStr(CInt(CInt(txtHiddenNeurons.Text) * 2 / 3))
                Else
                    txtHiddenNeuronsEL.Enabled = False
                    txtHiddenNeuronsEL.Text = "0"
                End If
                mbDirty = True
            Else
                ' In parameter mode, the list must not change the model. The selection is reset
                ' from the ExtraLayer flag of whichever network mbShowLong names: True maps to 0
                ' and False maps to 1. The click itself is reported by lstExtraLayer_MouseUp.
                If mbShowLong Then
                    lstExtraLayer.SelectedIndex = CInt(IIf(moLongNN.ExtraLayer, 0, 1))
                Else
                    lstExtraLayer.SelectedIndex = CInt(IIf(moShortNN.ExtraLayer, 0, 1))
                End If
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Enables the out-of-range sample count only for the rescale method it applies to, and marks
    ''' the settings changed.
    ''' </summary>
    Private Sub cmbRescaleMethod_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cmbRescaleMethod.SelectedIndexChanged

        Const cThisSub As String = "cmbRescaleMethod_SelectedIndexChanged"
        Dim sNativeStack As String = String.Empty

        Try
            'Allow the 'Samples Out of Range' field to be enabled only when Rescale Method is "Out of Range"
            txtSamplesOutOfRange.Enabled = cmbRescaleMethod.SelectedIndex = 1
            ' Set in both modes, unlike lstExtraLayer, because this handler does not check
            ' mdelAddParam.
            mbDirty = True
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Handles both symbol option buttons, so clicking either one reports the same parameter,
    ''' "Symbol Network".
    ''' </summary>
    Private Sub optSymbol_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles optAllSymbols.MouseUp, optOneSymbol.MouseUp

        Const cThisSub As String = "optSymbol_MouseUp"
        Dim sNativeStack As String = String.Empty

        Try
            ' In edit mode, mouse clicks on these controls have nothing to report. The option
            ' buttons change through their normal behaviour.
            If mdelAddParam Is Nothing Then Exit Sub
            ' The array has three slots because the upper bound is 2. The first two slots are left
            ' Nothing, and only the third carries the parameter name.
            Dim asParam(2) As String
            asParam(0) = Nothing
            asParam(1) = Nothing
            asParam(2) = "Symbol Network"

            ' Boolean fields in this file all pass True, -1, 0, 1 after the field type. Numeric
            ' fields pass False followed by their own three values.
            mdelAddParam(asParam, enuFieldType.ftBoolean, True, -1, 0, 1)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Handles both the dynamic and static buttons, so either one reports "Dynamic Network".
    ''' </summary>
    Private Sub optDynamic_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles optDynamic.MouseUp, optStatic.MouseUp

        Const cThisSub As String = "optDynamic_MouseUp"
        Dim sNativeStack As String = String.Empty

        Try
            If mdelAddParam Is Nothing Then Exit Sub
            Dim asParam(2) As String
            asParam(0) = Nothing
            asParam(1) = Nothing
            asParam(2) = "Dynamic Network"

            mdelAddParam(asParam, enuFieldType.ftBoolean, True, -1, 0, 1)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Reports the step list as a numeric parameter.
    ''' </summary>
    Private Sub lstDynamicStep_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles lstDynamicStep.MouseUp

        Const cThisSub As String = "lstDynamicStep_MouseUp"
        Dim sNativeStack As String = String.Empty

        Try
            If mdelAddParam Is Nothing Then Exit Sub
            Dim asParam(2) As String
            asParam(0) = Nothing
            asParam(1) = Nothing
            asParam(2) = "Dynamic Step"

            ' Unlike most numeric fields here, which pass 0, 0, 0, this one passes 0, 4, 1.
            mdelAddParam(asParam, enuFieldType.ftNumber, False, 0, 4, 1)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Handles both the cluster and individual buttons, which share the single parameter "Cluster
    ''' Network".
    ''' </summary>
    Private Sub optCluster_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles optCluster.MouseUp, optIndividual.MouseUp

        Const cThisSub As String = "optCluster_MouseUp"
        Dim sNativeStack As String = String.Empty

        Try
            If mdelAddParam Is Nothing Then Exit Sub
            Dim asParam(2) As String
            asParam(0) = Nothing
            asParam(1) = Nothing
            asParam(2) = "Cluster Network"

            mdelAddParam(asParam, enuFieldType.ftBoolean, True, -1, 0, 1)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Reports the individuals count as a numeric parameter. Like the other fields that apply to
    ''' both networks, its name has no Long or Short prefix.
    ''' </summary>
    Private Sub txtNumIndividuals_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles txtNumIndividuals.MouseUp

        Const cThisSub As String = "txtNumIndividuals_MouseUp"
        Dim sNativeStack As String = String.Empty

        Try
            If mdelAddParam Is Nothing Then Exit Sub
            Dim asParam(2) As String
            asParam(0) = Nothing
            asParam(1) = Nothing
            asParam(2) = "Number of Individuals"

            mdelAddParam(asParam, enuFieldType.ftNumber, False, 0, 0, 0)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Reports the bar count as a numeric parameter, with no Long/Short prefix.
    ''' </summary>
    Private Sub txtBarsPriorTo_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles txtBarsPriorTo.MouseUp

        Const cThisSub As String = "txtBarsPriorTo_MouseUp"
        Dim sNativeStack As String = String.Empty

        Try
            If mdelAddParam Is Nothing Then Exit Sub
            Dim asParam(2) As String
            asParam(0) = Nothing
            asParam(1) = Nothing
            asParam(2) = "Number of Bars"

            mdelAddParam(asParam, enuFieldType.ftNumber, False, 0, 0, 0)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Reports the out-of-range sample count. This happens even when cmbRescaleMethod has disabled
    ''' the text box, as far as the box still raises MouseUp.
    ''' </summary>
    Private Sub txtSamplesOutOfRange_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles txtSamplesOutOfRange.MouseUp

        Const cThisSub As String = "txtSamplesOutOfRange_MouseUp"
        Dim sNativeStack As String = String.Empty

        Try
            If mdelAddParam Is Nothing Then Exit Sub
            Dim asParam(2) As String
            asParam(0) = Nothing
            asParam(1) = Nothing
            asParam(2) = "Samples Out of Range"

            mdelAddParam(asParam, enuFieldType.ftNumber, False, 0, 0, 0)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Reports the iteration count as a numeric parameter, shared by both networks.
    ''' </summary>
    Private Sub txtIterations_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles txtIterations.MouseUp

        Const cThisSub As String = "txtIterations_MouseUp"
        Dim sNativeStack As String = String.Empty

        Try
            If mdelAddParam Is Nothing Then Exit Sub
            Dim asParam(2) As String
            asParam(0) = Nothing
            asParam(1) = Nothing
            asParam(2) = "Iterations"

            mdelAddParam(asParam, enuFieldType.ftNumber, False, 0, 0, 0)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' All three precision buttons report the single numeric parameter "Precision", passing 0, 2, 1
    ''' rather than the 0, 0, 0 used by the text fields.
    ''' </summary>
    Private Sub optLowMediumHigh_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles optMedium.MouseUp, optLow.MouseUp, optHigh.MouseUp

        Const cThisSub As String = "optLowMediumHigh_MouseUp"
        Dim sNativeStack As String = String.Empty

        Try
            If mdelAddParam Is Nothing Then Exit Sub
            Dim asParam(2) As String
            asParam(0) = Nothing
            asParam(1) = Nothing
            asParam(2) = "Precision"

            mdelAddParam(asParam, enuFieldType.ftNumber, False, 0, 2, 1)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Reports a per-network parameter, so the name depends on which network's settings are
    ''' showing.
    ''' </summary>
    Private Sub lstTransferFunction_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles lstTransferFunction.MouseUp

        Const cThisSub As String = "lstTransferFunction_MouseUp"
        Dim sNativeStack As String = String.Empty

        Try
            If mdelAddParam Is Nothing Then Exit Sub
            Dim sName As String
            ' The prefix comes from lstShowSettings.SelectedIndex directly, not from mbShowLong.
            ' Index 0 gives "Long Transfer Function" and any other index gives "Short Transfer
            ' Function".
            If lstShowSettings.SelectedIndex = 0 Then sName = "Long" Else sName = "Short"
            sName &= " Transfer Function"
            Dim asParam(2) As String
            asParam(0) = Nothing
            asParam(1) = Nothing
            asParam(2) = sName

            ' Reported as a boolean field, using the same arguments as the option buttons.
            mdelAddParam(asParam, enuFieldType.ftBoolean, True, -1, 0, 1)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Reports the hidden neuron count for the network chosen in lstShowSettings, for example
    ''' "Short Hidden Neurons" when index 1 is selected.
    ''' </summary>
    Private Sub txtHiddenNeurons_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles txtHiddenNeurons.MouseUp

        Const cThisSub As String = "txtHiddenNeurons_MouseUp"
        Dim sNativeStack As String = String.Empty

        Try
            If mdelAddParam Is Nothing Then Exit Sub
            Dim sName As String
            If lstShowSettings.SelectedIndex = 0 Then sName = "Long" Else sName = "Short"
            sName &= " Hidden Neurons"
            Dim asParam(2) As String
            asParam(0) = Nothing
            asParam(1) = Nothing
            asParam(2) = sName

            mdelAddParam(asParam, enuFieldType.ftNumber, False, 0, 0, 0)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Reports the maximum sample count for the selected network. The name gets a Long or Short
    ''' prefix from the same index test.
    ''' </summary>
    Private Sub txtMaxSamples_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles txtMaxSamples.MouseUp

        Const cThisSub As String = "txtMaxSamples_MouseUp"
        Dim sNativeStack As String = String.Empty

        Try
            If mdelAddParam Is Nothing Then Exit Sub
            Dim sName As String
            If lstShowSettings.SelectedIndex = 0 Then sName = "Long" Else sName = "Short"
            sName &= " Max Samples"
            Dim asParam(2) As String
            asParam(0) = Nothing
            asParam(1) = Nothing
            asParam(2) = sName

            mdelAddParam(asParam, enuFieldType.ftNumber, False, 0, 0, 0)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Reports the extra layer's neuron count for the selected network. The suffix "EL" is added
    ''' after the shared "Hidden Neurons" text.
    ''' </summary>
    Private Sub txtHiddenNeuronsEL_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles txtHiddenNeuronsEL.MouseUp

        Const cThisSub As String = "txtHiddenNeuronsEL_MouseUp"
        Dim sNativeStack As String = String.Empty

        Try
            If mdelAddParam Is Nothing Then Exit Sub
            Dim sName As String
            If lstShowSettings.SelectedIndex = 0 Then sName = "Long" Else sName = "Short"
            sName &= " Hidden Neurons EL"
            Dim asParam(2) As String
            asParam(0) = Nothing
            asParam(1) = Nothing
            asParam(2) = sName

            mdelAddParam(asParam, enuFieldType.ftNumber, False, 0, 0, 0)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Works together with lstExtraLayer_SelectedIndexChanged. In parameter mode, the click reports
    ''' "Long Extra Layer" or "Short Extra Layer" here, while the index change it causes is reverted
    ''' there.
    ''' </summary>
    Private Sub lstExtraLayer_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
        Handles lstExtraLayer.MouseUp

        Const cThisSub As String = "lstExtraLayer_MouseUp"
        Dim sNativeStack As String = String.Empty

        Try
            If mdelAddParam Is Nothing Then Exit Sub
            Dim sName As String
            If lstShowSettings.SelectedIndex = 0 Then sName = "Long" Else sName = "Short"
            sName &= " Extra Layer"
            Dim asParam(2) As String
            asParam(0) = Nothing
            asParam(1) = Nothing
            asParam(2) = sName

            ' Sent as a boolean field even though the control is a list, matching how the
            ' extra-layer choice maps to the model's ExtraLayer flag.
            mdelAddParam(asParam, enuFieldType.ftBoolean, True, -1, 0, 1)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & _
                "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeStack, True)
        End Try
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Gives callers the mbDirty flag set by the event handlers. Nothing in this file ever clears
    ''' it.
    ''' </summary>
    Public ReadOnly Property Dirty() As Boolean
        Get
            Const cThisProc As String = "Dirty"
            Dim sNativeStack As String = String.Empty

            Try

                Return mbDirty

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeStack)
                ' Unlike the handlers, this call passes False as the last argument. If the filter
                ' catches an exception, the Get ends without reaching Return, so the property
                ' yields False.
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & ControlChars.NewLine & ControlChars.NewLine & _
                    "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeStack, False)
            End Try
        End Get
    End Property
#End Region

End Class
