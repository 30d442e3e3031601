' Moves neural network parameters between this control's inputs and two network objects, moLongNN
' and moShortNN; mbShowLong chooses which one SaveSettings and the automatic checkbox act on.
' SaveSettings copies the form values into the chosen network, and SetAutomaticSettings replaces
' them with fixed values derived from the input count and then redisplays. ValidateInput checks
' the text boxes in a fixed order, stops at the first failure, and passes the network-specific
' checks to ValidateNNSettings. Most change handlers set mbDirty. While mdelAddParam is set,
' several option handlers put their control back to the value stored in the networks, so the user
' cannot change it.
Imports System.Runtime.InteropServices
Imports DravoNo.modOTFunctions
Imports DravoNo.modLocalize
Imports VTUtility100.modUtility
Imports VTUtility100.modUtilityMath
Imports VTUtility100.modUtilityExcel

Imports DravoNo.modOTError

Partial Public Class ctlNNSettings
    Inherits DravoNo.ctlBase

    '************************************************************************************
    'SaveSettings - Since the G&L class relies on a class as a Neural Network, this class 
    '               was created to add some brain to the implementation.
    '************************************************************************************
    Public Sub SaveSettings(ByVal nInputsLong As Integer, ByVal nInputsShort As Integer)

        ' Collects the native exception text for the catch filter; it is appended to the stack
        ' trace that gets logged.
        Dim sNativeInfo As String = String.Empty

        ' The catch below uses a When filter, so only exceptions that FilterNativeException
        ' accepts are logged here; any others pass to the caller.
        Try
            Dim oNN As CNeuralNetwork

            ' IIf evaluates both fields and returns Object, which is converted to CNeuralNetwork
            ' late-bound. The long network is chosen when mbShowLong is True, otherwise the short
            ' one.
            oNN = IIf(mbShowLong, moLongNN, moShortNN)

            If mbShowLong Then
                oNN.Inputs = nInputsLong
            Else
                oNN.Inputs = nInputsShort
            End If

            oNN.Automatic = chkAutomatic.Checked
            ' These conversions throw on text that is not numeric, or too large for the target
            ' type. They depend on the values having already passed ValidateNNSettings.
            oNN.HiddenNeurons = CShort(txtHiddenNeurons.Text)
            ' ExtraLayer is True only when the first list entry is selected; any other index,
            ' including -1 for no selection, gives False.
            oNN.ExtraLayer = lstExtraLayer.SelectedIndex = 0
            ' The list index is stored as the enum value, so the order of the list entries must
            ' match the enuTransferFunction values. lstTransferFunction_SelectedIndexChanged uses
            ' the same mapping in reverse.
            oNN.TransferFunction = lstTransferFunction.SelectedIndex
            oNN.HiddenNeuronsTwo = CShort(txtHiddenNeuronsEL.Text)
            oNN.MaxSamples = CInt(txtMaxSamples.Text)
            oNN.Adaptive = optAdaptive.Checked
            oNN.LearningRate = CSng(txtLearningRate.Text)
            oNN.Momentum = CSng(txtMomentum.Text)
            oNN.MaxError = CSng(txtMaxError.Text)

            ' Writes the edited object back to the field it came from, so the field ends up
            ' holding what was edited whether or not IIf handed back a separate copy.
            If mbShowLong Then
                moLongNN = oNN
            Else
                moShortNN = oNN
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' bLong chooses the network here, instead of mbShowLong, so callers can update the side that
    ''' is not shown. nInputs is used only when that network's Automatic flag is already set.
    ''' </summary>
    Public Sub SetAutomaticSettings(ByVal nInputs As Integer, ByVal bLong As Boolean)

        Dim sNativeInfo As String = String.Empty

        Try
            Dim nCoeff As Integer
            Dim oNN As CNeuralNetwork

            oNN = IIf(bLong, moLongNN, moShortNN)

            ' When Automatic is off, nothing on the network changes: not even Inputs takes
            ' nInputs. The write-back and DisplaySettings still run.
            If oNN.Automatic Then
                'Automatic settings are always the same so we can allow dynamic modifications
                oNN.Inputs = nInputs
                ' CShort rounds half to even. For example, 5 inputs give 7.5, which becomes 8, and
                ' 3 inputs give 4.5, which becomes 4.
                oNN.HiddenNeurons = CShort(1.5 * oNN.Inputs)
                oNN.ExtraLayer = False
                oNN.TransferFunction = CNeuralNetwork.enuTransferFunction.enuHyperbolicTangent
                oNN.HiddenNeuronsTwo = 0
                ' Scales the sample limit with hidden neurons times (inputs + 1). For example, 10
                ' inputs give 5 * 15 * 11 = 825, which is kept. 2 inputs give 5 * 3 * 3 = 45,
                ' which is raised to 500.
                nCoeff = 5 * CInt(1.5 * oNN.Inputs) * (oNN.Inputs + 1)
                ' Clamps the result to the range 500 to 20000. For example, 60 inputs give 5 * 90
                ' * 61 = 27450, which is cut down to 20000.
                nCoeff = Math.Min(Math.Max(nCoeff, 500), 20000)
                oNN.MaxSamples = nCoeff
                oNN.Adaptive = True
                oNN.LearningRate = 0.05
                oNN.Momentum = 0.75
                oNN.MaxError = 3
            End If

            If bLong Then
                moLongNN = oNN
            Else
                moShortNN = oNN
            End If

            ' Refreshes the controls from the stored networks. chkAutomatic_CheckedChanged calls
            ' DisplaySettings again right after calling this method.
            DisplaySettings()

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only if every check passes. Each failing check leaves through Exit Function,
    ''' which returns the default False, and so does a caught exception. With bThrowWarnings False,
    ''' the checks run silently, which DirtyEvent relies on.
    ''' </summary>
    Public Function ValidateInput(ByVal bThrowWarnings As Boolean) As Boolean

        Dim sNativeInfo As String = String.Empty

        Try
            ' OrElse skips the conversion when the text is not numeric, so CInt never sees bad
            ' text. IsNumeric accepts decimals, and CInt rounds them: "1.6" becomes 2 and passes.
            If Not IsNumeric(txtNumIndividuals.Text) OrElse CInt(txtNumIndividuals.Text) < 2 Then
                If bThrowWarnings Then MsgBox(TL("The 'Num Individuals' value needs to be a numeric value greater than 1!"), MsgBoxStyle.Exclamation, BLOCK)
                Exit Function
            End If

            If Not IsNumeric(txtBarsPriorTo.Text) OrElse CInt(txtBarsPriorTo.Text) < 1 Then
                If bThrowWarnings Then MsgBox(TL("The 'Data Collection Number of Bars' value needs to be a positive numeric value!"), MsgBoxStyle.Exclamation, BLOCK)
                Exit Function
            End If

            ' IsDate accepts any text the current culture can parse as a date. The value itself is
            ' not range-checked.
            If Not IsDate(txtLastDate.Text) Then
                If bThrowWarnings Then MsgBox(TL("The 'Data Collection Last Date' value needs to be in date format!"), MsgBoxStyle.Exclamation, BLOCK)
                Exit Function
            End If

            If Not IsNumeric(txtWarmup.Text) OrElse CSng(txtWarmup.Text) < 0 Then
                If bThrowWarnings Then MsgBox(TL("The 'Warm up period' value needs to be a positive numeric value!"), MsgBoxStyle.Exclamation, BLOCK)
                Exit Function
            End If

            ' Bins are required only when discretizing. Otherwise invalid text is replaced with
            ' "10". That assignment raises TextChanged and re-enters DirtyEvent, which validates
            ' again and now finds a valid value.
            If Not IsNumeric(txtBins.Text) OrElse CSng(txtBins.Text) < 2 Then
                If chkDicretize.Checked Then
                    If bThrowWarnings Then MsgBox(TL("The 'Number of Bins' value needs to be greater or equal to 2!"), MsgBoxStyle.Exclamation, BLOCK)
                    Exit Function
                Else
                    txtBins.Text = "10"
                End If
            End If

            ' The accepted range is 0 to 49 inclusive, after CInt rounding. For example, "49.4"
            ' becomes 49 and passes, while "49.6" becomes 50 and fails.
            If Not IsNumeric(txtSamplesOutOfRange.Text) OrElse CInt(txtSamplesOutOfRange.Text) < 0 OrElse CInt(txtSamplesOutOfRange.Text) > 49 Then
                If bThrowWarnings Then MsgBox(TL("The 'Percent Samples Within Rescaling Range' value needs to be a positive numeric value between 0 and 49!"), MsgBoxStyle.Exclamation, BLOCK)
                Exit Function
            End If

            ' Unlike the checks above, this failure also clears mbInitialized. That stops
            ' DirtyEvent from auto-saving until something sets mbInitialized again.
            If Not IsNumeric(txtOutlierStDev.Text) OrElse CSng(txtOutlierStDev.Text) < 0 Then
                If bThrowWarnings Then MsgBox(TL("The 'Outlier Standard Deviation' value needs to be a non-negative numeric value!"), MsgBoxStyle.Exclamation, BLOCK)
                mbInitialized = False
                Exit Function
            End If

            ' The network checks run in the middle of the sequence, so a network error is reported
            ' before any problem in the iteration or sample counts.
            If Not ValidateNNSettings(bThrowWarnings) Then Exit Function

            ' These three counts accept zero and above, despite the "positive" wording of the
            ' messages.
            If Not IsNumeric(txtIterations.Text) OrElse CInt(txtIterations.Text) < 0 Then
                If bThrowWarnings Then MsgBox(TL("The 'Max Iterations' value needs to be a positive numeric value!"), MsgBoxStyle.Exclamation, BLOCK)
                Exit Function
            End If

            If Not IsNumeric(txtValidation.Text) OrElse CInt(txtValidation.Text) < 0 Then
                If bThrowWarnings Then MsgBox(TL("The 'Cross-Validation Samples' value needs to be a positive numeric value!"), MsgBoxStyle.Exclamation, BLOCK)
                Exit Function
            End If

            If Not IsNumeric(txtGeneralization.Text) OrElse CInt(txtGeneralization.Text) < 0 Then
                If bThrowWarnings Then MsgBox(TL("The 'Generalization Samples' value needs to be a positive numeric value!"), MsgBoxStyle.Exclamation, BLOCK)
                Exit Function
            End If

            Return True

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' Has no Try block of its own, so an exception raised here is handled by ValidateInput's
    ''' catch. Every failure clears mbInitialized as well as returning False.
    ''' </summary>
    Private Function ValidateNNSettings(ByVal bThrowWarnings As Boolean) As Boolean

        ' Max Samples is checked in every case. The other network fields are checked only when the
        ' input count is above zero.
        If Not IsNumeric(txtMaxSamples.Text) OrElse CInt(txtMaxSamples.Text) < 1 Then
            If bThrowWarnings Then MsgBox(TL("The 'Max Samples' value needs to be a positive numeric value!"), MsgBoxStyle.Exclamation, BLOCK)
            mbInitialized = False
            Exit Function
        End If

        ' With zero inputs, the hidden layer, learning and error settings are not checked at all,
        ' so any text in them is accepted.
        If CInt(txtInputs.Text) > 0 Then
            If Not IsNumeric(txtHiddenNeurons.Text) OrElse CInt(txtHiddenNeurons.Text) < 1 Then
                If bThrowWarnings Then MsgBox(TL("The 'Hidden Neurons' value needs to be a positive numeric value!"), MsgBoxStyle.Exclamation, BLOCK)
                mbInitialized = False
                Exit Function
            End If

            If Not IsNumeric(txtHiddenNeuronsEL.Text) OrElse CInt(txtHiddenNeuronsEL.Text) < 0 Then
                If bThrowWarnings Then MsgBox(TL("The 'Extra Layer Hidden Neurons' value needs to be a non-negative numeric value!"), MsgBoxStyle.Exclamation, BLOCK)
                mbInitialized = False
                Exit Function
            End If

            ' The learning rate must be strictly above zero, whereas Max Error may be exactly
            ' zero.
            If Not IsNumeric(txtLearningRate.Text) OrElse CSng(txtLearningRate.Text) <= 0 Then
                If bThrowWarnings Then MsgBox(TL("The 'Learning Rate' value needs to be a positive numeric value!"), MsgBoxStyle.Exclamation, BLOCK)
                mbInitialized = False
                Exit Function
            End If

            ' Momentum is accepted in the closed range 0 to 1, so both ends pass.
            If Not IsNumeric(txtMomentum.Text) OrElse CSng(txtMomentum.Text) < 0 OrElse CSng(txtMomentum.Text) > 1 Then
                If bThrowWarnings Then MsgBox(TL("The 'Momentum' value needs to be a numeric value between 0 and 1!"), MsgBoxStyle.Exclamation, BLOCK)
                mbInitialized = False
                Exit Function
            End If

            If Not IsNumeric(txtMaxError.Text) OrElse CSng(txtMaxError.Text) < 0 Then
                If bThrowWarnings Then MsgBox(TL("The 'Max Error' value needs to be a non-negative numeric value!"), MsgBoxStyle.Exclamation, BLOCK)
                mbInitialized = False
                Exit Function
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Shared change handler for many inputs. optDynamic and lstTransferFunction also have their
    ''' own handlers, so both run for those controls. chkAutomatic, chkDataMining and the long/short
    ''' options are not in this list; they set mbDirty themselves.
    ''' </summary>
    Private Sub DirtyEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles txtHiddenNeuronsEL.TextChanged, _
                txtMaxSamples.TextChanged, _
                txtLearningRate.TextChanged, _
                txtHiddenNeurons.TextChanged, _
                lstTransferFunction.SelectedIndexChanged, _
                optStatic.CheckedChanged, _
                optDynamic.CheckedChanged, _
                lstDynamicStep.SelectedIndexChanged, _
                optAllSymbols.CheckedChanged, _
                optOneSymbol.CheckedChanged, _
                optCluster.CheckedChanged, _
                optIndividual.CheckedChanged, _
                txtNumIndividuals.TextChanged, _
                optHigh.CheckedChanged, _
                optMedium.CheckedChanged, _
                optLow.CheckedChanged, _
                optAdaptive.CheckedChanged, _
                txtIterations.TextChanged, _
                txtSamplesOutOfRange.TextChanged, _
                txtBarsPriorTo.TextChanged, _
                txtLastDate.TextChanged, _
                txtMaxError.TextChanged, _
                txtMomentum.TextChanged, _
                chkGeneralization.CheckedChanged, _
                txtGeneralization.TextChanged, _
                txtValidation.TextChanged, _
                txtWarmup.TextChanged, _
                txtBins.TextChanged, _
                txtOutlierStDev.TextChanged

        Dim sNativeInfo As String = String.Empty

        Try
            ' Auto-saves only after initialization and only when the whole form validates.
            ' Validation runs silently, so typing a partial value shows no message boxes.
            If mbInitialized Then
                If ValidateInput(False) Then
                    SaveGeneralSettings()
                End If
            End If

            ' The form is marked dirty even when validation fails and nothing is saved.
            mbDirty = True

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub

    Private Sub chkDataMining_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDataMining.CheckedChanged

        Dim sNativeInfo As String = String.Empty

        Try
            ' While data mining is checked, both frames of network and convergence settings are
            ' disabled, and unchecking enables them again. The stored network values are left
            ' unchanged.
            fraNNSettings.Enabled = Not chkDataMining.Checked
            fraConvergenceSettings.Enabled = Not chkDataMining.Checked
            mbDirty = True

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub

    Private Sub chkAutomatic_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutomatic.CheckedChanged

        Dim sNativeInfo As String = String.Empty

        Try
            Dim nInputs As Integer

            ' When the control is not editable, the handler leaves before changing the network or
            ' mbDirty, so setting the checkbox from code does not write through.
            If Not mbEditable Then Exit Sub

            'we need to find out if Automatic as changed
            If mbShowLong Then
                ' The flag has to be stored on the network first, because SetAutomaticSettings
                ' only fills in values when the network's Automatic flag is True.
                moLongNN.Automatic = chkAutomatic.Checked
                nInputs = moLongNN.Inputs
            Else
                moShortNN.Automatic = chkAutomatic.Checked
                nInputs = moShortNN.Inputs
            End If

            ' Unchecking keeps whatever values the network already has; only the enabled state of
            ' the controls changes.
            If chkAutomatic.Checked Then
                SetAutomaticSettings(nInputs, mbShowLong)
                DisplaySettings()
            End If
            EnableControls()
            mbDirty = True

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub

    '************************************************************************************
    'Here are the events needed to add/remove parameters which
    'the Neural Network can return to the Building Blocks controls
    '************************************************************************************
    Private Sub optBoth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optBoth.CheckedChanged

        Dim sNativeInfo As String = String.Empty

        Try
            ' A radio button raises CheckedChanged on both check and uncheck, so each of these
            ' handlers acts only on the checked one. Both networks always get the same TrainFor
            ' value.
            If optBoth.Checked Then
                moLongNN.TrainFor = CNeuralNetwork.enuTrainFor.enuBoth
                moShortNN.TrainFor = CNeuralNetwork.enuTrainFor.enuBoth
            End If

            ' mbDirty is set on both the check and the uncheck event.
            mbDirty = True

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub

    Private Sub optLongs_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optLongs.CheckedChanged

        Dim sNativeInfo As String = String.Empty

        Try
            If optLongs.Checked Then
                moLongNN.TrainFor = CNeuralNetwork.enuTrainFor.enuLong
                moShortNN.TrainFor = CNeuralNetwork.enuTrainFor.enuLong
                ' Index 0 of lstShowSettings stands for the long side, the same convention
                ' lstTransferFunction_SelectedIndexChanged tests. Setting mbShowLong sends later
                ' SaveSettings and automatic edits to moLongNN.
                lstShowSettings.SelectedIndex = 0
                mbShowLong = True
            End If

            mbDirty = True

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub

    Private Sub optShorts_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optShorts.CheckedChanged

        Dim sNativeInfo As String = String.Empty

        Try
            If optShorts.Checked Then
                moLongNN.TrainFor = CNeuralNetwork.enuTrainFor.enuShort
                moShortNN.TrainFor = CNeuralNetwork.enuTrainFor.enuShort
                ' Index 1 is the short side. After this, mbShowLong is False, so SaveSettings
                ' writes to moShortNN.
                lstShowSettings.SelectedIndex = 1
                mbShowLong = False
            End If

            mbDirty = True

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub

    Private Sub optBacktest_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optBacktest.CheckedChanged

        Dim sNativeInfo As String = String.Empty

        Try
            ' The enabled state depends on optCustomDate, not on the backtest option that raised
            ' the event. The last date also stays disabled while mdelAddParam is set.
            txtBarsPriorTo.Enabled = optCustomDate.Checked
            txtLastDate.Enabled = optCustomDate.Checked And (mdelAddParam Is Nothing)
            mbDirty = True

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub

    Private Sub optDynamic_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDynamic.CheckedChanged

        Dim sNativeInfo As String = String.Empty

        Try
            'Resets the option in case it was set by the code from the Delegate and not the User
            If Not mdelAddParam Is Nothing Then
                optDynamic.Checked = moLongNN.Dynamic
                Exit Sub
            End If

            ' Switching to dynamic learning forces the custom date option on. The enable lines
            ' below then turn off the backtest option and the last date box.
            If optDynamic.Checked Then
                'We are going from a static to a dynamic learning
                'Prompt user to enter a static data if not entered
                optCustomDate.Checked = True
            End If

            ' These enable states follow whatever optDynamic is now, so switching back to static
            ' enables the backtest option and date again and disables the step list.
            optBacktest.Enabled = Not optDynamic.Checked
            lstDynamicStep.Enabled = optDynamic.Checked
            lblPriorTo.Enabled = Not optDynamic.Checked
            txtLastDate.Enabled = Not optDynamic.Checked

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub

    Private Sub optCluster_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCluster.CheckedChanged

        Dim sNativeInfo As String = String.Empty

        Try
            ' Without mdelAddParam the user's choice stands. With it, the option is set back to
            ' the long network's Cluster value.
            If (mdelAddParam Is Nothing) Then Exit Sub
            optCluster.Checked = moLongNN.Cluster

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub

    Private Sub optAllSymbols_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAllSymbols.CheckedChanged

        Dim sNativeInfo As String = String.Empty

        Try
            ' The global flag is always read from moLongNN, even when the short settings are
            ' shown.
            If (mdelAddParam Is Nothing) Then Exit Sub
            optAllSymbols.Checked = moLongNN.Global

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub

    Private Sub optPrecision_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optLow.CheckedChanged, optMedium.CheckedChanged, optHigh.CheckedChanged

        Dim sNativeInfo As String = String.Empty

        Try
            ' Checking one radio unchecks the others, which re-enters this handler. Each pass
            ' checks the same stored precision, so the events stop once it is already checked. A
            ' precision with no matching case leaves the radios as they are.
            If (mdelAddParam Is Nothing) Then Exit Sub

            Select Case moLongNN.Precision
                Case CNeuralNetwork.enuPrecision.enuLow : optLow.Checked = True
                Case CNeuralNetwork.enuPrecision.enuMedium : optMedium.Checked = True
                Case CNeuralNetwork.enuPrecision.enuHigh : optHigh.Checked = True
            End Select

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub

    Private Sub lstDynamicStep_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstDynamicStep.SelectedIndexChanged

        Dim sNativeInfo As String = String.Empty

        Try
            If (mdelAddParam Is Nothing) Then Exit Sub

            ' The list order must follow this mapping: 10 days is index 0, then daily, every 2
            ' days, weekly, monthly and rebalancing. Setting the index re-raises the event, which
            ' settles once the index is unchanged.
            Select Case moLongNN.DynamicStep
                Case CNeuralNetwork.enuDynamicStepType.enu10Days : lstDynamicStep.SelectedIndex = 0
                Case CNeuralNetwork.enuDynamicStepType.enuDaily : lstDynamicStep.SelectedIndex = 1
                Case CNeuralNetwork.enuDynamicStepType.enuEvery2Days : lstDynamicStep.SelectedIndex = 2
                Case CNeuralNetwork.enuDynamicStepType.enuWeekly : lstDynamicStep.SelectedIndex = 3
                Case CNeuralNetwork.enuDynamicStepType.enuMonthly : lstDynamicStep.SelectedIndex = 4
                Case CNeuralNetwork.enuDynamicStepType.enuRebalancing : lstDynamicStep.SelectedIndex = 5
            End Select

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub

    Private Sub lstTransferFunction_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstTransferFunction.SelectedIndexChanged

        Dim sNativeInfo As String = String.Empty

        Try
            If (mdelAddParam Is Nothing) Then Exit Sub

            ' Unlike the other locked options, this one reads from whichever network
            ' lstShowSettings currently shows, with index 0 meaning long. It uses the same
            ' index-to-enum mapping as SaveSettings.
            If lstShowSettings.SelectedIndex = 0 Then
                lstTransferFunction.SelectedIndex = moLongNN.TransferFunction
            Else
                lstTransferFunction.SelectedIndex = moShortNN.TransferFunction
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, True)
        End Try

    End Sub

End Class
