' Backs a settings panel that edits two neural network configurations, one for long signals and
' one for short. Initialize copies both incoming networks through InitNetwork, fills the list
' controls, and shows one network through DisplaySettings. From then on, edits live only in the
' copies held in moLongNN and moShortNN. ChangeInput can update their input counts at any time,
' and GetValues writes the controls back into both copies and hands them to the caller. List
' indexes stand for enum values, so the item order added in Initialize must match the mappings in
' DisplaySettings and SaveGeneralSettings.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports DravoNo
Imports DravoNo.CStrategyBlockBase

Partial Public Class ctlNNSettings
    Inherits DravoNo.ctlBase

    ''' <summary>
    ''' Must run before GetValues or ChangeInput, since those use moLongNN and moShortNN. After
    ''' storing the inputs it fills the lists before DisplaySettings selects items in them, then
    ''' applies the editable, data mining and parameter-delegate rules in that order, each able to
    ''' disable controls the previous step enabled.
    ''' </summary>
    Public Sub Initialize(ByVal oLongNN As CNeuralNetwork, ByVal oShortNN As CNeuralNetwork, _
                          ByVal bShowLong As Boolean, ByVal bEditable As Boolean, ByVal bResearch As Boolean, _
                          ByVal delAddParam As DelegateAddStrategyFinderParameter)
        Dim sNA As String = String.Empty

        Try
            mdelAddParam = delAddParam

            ' These references are replaced by fresh copies in InitNetwork below, so later edits
            ' never write into the objects passed in.
            moLongNN = oLongNN
            moShortNN = oShortNN
            mbShowLong = bShowLong
            mbEditable = bEditable
            mbResearch = bResearch

            ' Editing rights are set per frame here; the network and convergence frames can be
            ' disabled again below when data mining is checked.
            fraTrainFor.Enabled = mbEditable
            fraTrainNets.Enabled = mbEditable
            fraDataPeriod.Enabled = mbEditable
            fraData.Enabled = mbEditable
            fraNNSettings.Enabled = mbEditable
            fraConvergenceSettings.Enabled = mbEditable

            ' Order matters: index 0 (Daily) through 5 (Yearly) must line up with the
            ' enuDynamicStepType cases in DisplaySettings and SaveGeneralSettings.
            lstDynamicStep.Items.Clear()
            lstDynamicStep.Items.Add(TL("Daily"))
            lstDynamicStep.Items.Add(TL("Weekly"))
            lstDynamicStep.Items.Add(TL("Monthly"))
            lstDynamicStep.Items.Add(TL("Quarterly"))
            lstDynamicStep.Items.Add(TL("Biyearly"))
            lstDynamicStep.Items.Add(TL("Yearly"))

            ' RescaleMethod is stored as this combo's index, so None is 0, Linear 1 and Z Score 2.
            cmbRescaleMethod.Items.Clear()
            cmbRescaleMethod.Items.Add(TL("None"))
            cmbRescaleMethod.Items.Add(TL("Linear"))
            cmbRescaleMethod.Items.Add(TL("Z Score"))

            InitNetwork(True, oLongNN)
            InitNetwork(False, oShortNN)

            ' Index 0 stands for the long network and 1 for the short; GetValues turns this index
            ' back into bShowLong.
            lstShowSettings.SelectedIndex = IIf(mbShowLong, 0, 1)
            DisplaySettings()
            ' Cleared once the controls are filled, so the panel starts out unchanged; it is
            ' cleared again at the end of the setup.
            mbDirty = False

            ' Only disables the manual network controls when Automatic is on; when it is off,
            ' their enabled state is left as the frames set it.
            If chkAutomatic.Checked Then EnableControls()

            ' Data mining takes priority over the editable flag: with it checked, both frames stay
            ' disabled even in an editable panel.
            If mbEditable Then
                fraNNSettings.Enabled = Not (chkDataMining.Checked)
                fraConvergenceSettings.Enabled = Not (chkDataMining.Checked)
            End If

            ' With a parameter delegate, the listed controls get a hand cursor, and the training
            ' target, data period and Automatic controls are disabled whatever bEditable says.
            If Not delAddParam Is Nothing Then
                optAllSymbols.Cursor = Cursors.Hand
                optOneSymbol.Cursor = Cursors.Hand
                optStatic.Cursor = Cursors.Hand
                optDynamic.Cursor = Cursors.Hand
                lstDynamicStep.Cursor = Cursors.Hand
                optIndividual.Cursor = Cursors.Hand
                optCluster.Cursor = Cursors.Hand
                txtNumIndividuals.Cursor = Cursors.Hand
                txtBarsPriorTo.Cursor = Cursors.Hand
                txtSamplesOutOfRange.Cursor = Cursors.Hand
                lstTransferFunction.Cursor = Cursors.Hand
                txtHiddenNeurons.Cursor = Cursors.Hand
                txtMaxSamples.Cursor = Cursors.Hand
                txtHiddenNeuronsEL.Cursor = Cursors.Hand
                lstExtraLayer.Cursor = Cursors.Hand
                txtIterations.Cursor = Cursors.Hand
                optLow.Cursor = Cursors.Hand
                optMedium.Cursor = Cursors.Hand
                optHigh.Cursor = Cursors.Hand
                fraTrainFor.Enabled = False
                optBacktest.Enabled = False
                optCustomDate.Enabled = False
                chkAutomatic.Enabled = False
                txtLastDate.Enabled = False
            End If

            mbDirty = False
            mbInitialized = True
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNA)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNA, False)
        End Try
    End Sub

    ''' <summary>
    ''' Only clears mbInitialized; the network copies and control values stay as they are.
    ''' </summary>
    Public Sub Terminate()
        Dim sNA As String = String.Empty

        Try
            mbInitialized = False
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNA)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNA, False)
        End Try
    End Sub

    ''' <summary>
    ''' Fills every control from one network, the long one when mbShowLong is set and otherwise the
    ''' short one. Numbers pass through TL before going into text boxes.
    ''' </summary>
    Private Sub DisplaySettings()
        Dim oNN As CNeuralNetwork

        If mbShowLong Then oNN = moLongNN Else oNN = moShortNN

        txtInputs.Text = TL(oNN.Inputs)
        If oNN.Automatic Then
            chkAutomatic.Checked = True
        Else
            chkAutomatic.Checked = False
        End If

        txtHiddenNeurons.Text = TL(oNN.HiddenNeurons)
        txtHiddenNeuronsEL.Text = TL(oNN.HiddenNeuronsTwo)

        ' Index 0 means an extra layer is used; EnableControls tests the same index.
        lstExtraLayer.SelectedIndex = IIf(oNN.ExtraLayer, 0, 1)
        ' TransferFunction is used directly as the list index, so it must fall within the list's
        ' items or the assignment throws.
        lstTransferFunction.SelectedIndex = oNN.TransferFunction
        txtMaxSamples.Text = TL(oNN.MaxSamples)

        txtIterations.Text = TL(oNN.Epochs)

        ' A Precision outside 0 to 2 matches no case and leaves the radio buttons as they were.
        Select Case oNN.Precision
            Case 0 : optLow.Checked = True
            Case 1 : optMedium.Checked = True
            Case 2 : optHigh.Checked = True
        End Select

        Select Case oNN.TrainFor
            Case CNeuralNetwork.enuTrainFor.enuBoth : optBoth.Checked = True
            Case CNeuralNetwork.enuTrainFor.enuLong : optLongs.Checked = True
            Case CNeuralNetwork.enuTrainFor.enuShort : optShorts.Checked = True
        End Select

        ' Each pair of radio buttons is set from one Boolean, the second button taking its
        ' negation.
        optBacktest.Checked = oNN.BackTest
        optCustomDate.Checked = Not (oNN.BackTest)

        optAllSymbols.Checked = oNN.Global
        optOneSymbol.Checked = Not (oNN.Global)

        optStatic.Checked = Not (oNN.Dynamic)
        optDynamic.Checked = oNN.Dynamic

        optIndividual.Checked = Not (oNN.Cluster)
        optCluster.Checked = oNN.Cluster

        txtNumIndividuals.Text = TL(oNN.NumIndividuals)

        ' A step value with no case leaves the list's current selection unchanged.
        Select Case oNN.DynamicStep
            Case CNeuralNetwork.enuDynamicStepType.enuDaily : lstDynamicStep.SelectedIndex = 0
            Case CNeuralNetwork.enuDynamicStepType.enuWeekly : lstDynamicStep.SelectedIndex = 1
            Case CNeuralNetwork.enuDynamicStepType.enuMonthly : lstDynamicStep.SelectedIndex = 2
            Case CNeuralNetwork.enuDynamicStepType.enuQuarterly : lstDynamicStep.SelectedIndex = 3
            Case CNeuralNetwork.enuDynamicStepType.enuBiyearly : lstDynamicStep.SelectedIndex = 4
            Case CNeuralNetwork.enuDynamicStepType.enuYearly : lstDynamicStep.SelectedIndex = 5
        End Select

        txtBarsPriorTo.Text = TL(oNN.BarsPriorTo)
        txtLastDate.Text = TL(oNN.LastDate)
        txtWarmup.Text = TL(oNN.WarmUp)
        chkDicretize.Checked = oNN.Discretize
        txtBins.Text = TL(oNN.NumBins)

        chkDataMining.Checked = oNN.DataMining
        cmbRescaleMethod.SelectedIndex = oNN.RescaleMethod
        txtSamplesOutOfRange.Text = TL(oNN.SamplesOutOfRange)
        optAdaptive.Checked = oNN.Adaptive
        optConstant.Checked = Not (oNN.Adaptive)
        txtLearningRate.Text = TL(oNN.LearningRate)
        txtMomentum.Text = TL(oNN.Momentum)

        txtMaxError.Text = TL(oNN.MaxError)
        txtOutlierStDev.Text = TL(oNN.OutlierStDev)

        optClassic.Checked = Not (oNN.Validation)
        optCrossValidation.Checked = oNN.Validation

        txtValidation.Text = TL(oNN.ValidationSamples)

        chkGeneralization.Checked = oNN.Generalization
        txtGeneralization.Text = TL(oNN.GeneralizationSamples)

    End Sub

    ''' <summary>
    ''' Disables the manual network, learning rate and error controls when Automatic is checked and
    ''' enables them otherwise.
    ''' </summary>
    Private Sub EnableControls()
        lstExtraLayer.Enabled = Not chkAutomatic.Checked
        lstTransferFunction.Enabled = Not chkAutomatic.Checked
        txtHiddenNeurons.Enabled = Not chkAutomatic.Checked
        txtHiddenNeuronsEL.Enabled = Not chkAutomatic.Checked
        txtMaxSamples.Enabled = Not chkAutomatic.Checked
        ' Overrides the assignment two lines up: the extra-layer neuron box is enabled only when
        ' Automatic is off and the extra layer list sits on index 0. For example, with Automatic
        ' off and index 1 it stays disabled.
        txtHiddenNeuronsEL.Enabled = Not chkAutomatic.Checked And lstExtraLayer.SelectedIndex = 0
        optAdaptive.Enabled = Not chkAutomatic.Checked
        optConstant.Enabled = Not chkAutomatic.Checked
        txtLearningRate.Enabled = Not chkAutomatic.Checked
        txtMomentum.Enabled = Not chkAutomatic.Checked
        txtMaxError.Enabled = Not chkAutomatic.Checked

    End Sub

    ''' <summary>
    ''' Returns the internal copies after writing the controls into them; the caller's objects get
    ''' the copies made in Initialize, not the originals.
    ''' </summary>
    Public Sub GetValues(ByRef oLongNN As CNeuralNetwork, ByRef oShortNN As CNeuralNetwork, ByRef bShowLong As Boolean)
        Dim sNA As String = String.Empty

        Try

            ' SaveSettings runs first, so for any field both methods write, the shared values from
            ' SaveGeneralSettings win.
            SaveSettings(moLongNN.Inputs, moShortNN.Inputs)
            SaveGeneralSettings()
            oLongNN = moLongNN
            oShortNN = moShortNN
            ' Reverses the mapping from Initialize: index 0 gives True (long), anything else
            ' False.
            bShowLong = (lstShowSettings.SelectedIndex = 0)
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNA)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNA, False)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a new CNeuralNetwork and copies each listed property from oNN into it, so the panel
    ''' never edits the object it was given. Any property added to CNeuralNetwork must be added to
    ''' both branches to survive the copy.
    ''' </summary>
    Private Sub InitNetwork(ByVal bLong As Boolean, ByVal oNN As CNeuralNetwork)
        If bLong Then
            moLongNN = New CNeuralNetwork
            moLongNN.Inputs = oNN.Inputs
            moLongNN.HiddenNeurons = oNN.HiddenNeurons
            moLongNN.ExtraLayer = oNN.ExtraLayer
            moLongNN.TransferFunction = oNN.TransferFunction
            moLongNN.HiddenNeuronsTwo = oNN.HiddenNeuronsTwo
            moLongNN.MaxSamples = oNN.MaxSamples
            moLongNN.Epochs = oNN.Epochs
            moLongNN.TrainFor = oNN.TrainFor
            moLongNN.Global = oNN.Global
            moLongNN.Dynamic = oNN.Dynamic
            moLongNN.DynamicStep = oNN.DynamicStep
            moLongNN.Cluster = oNN.Cluster
            moLongNN.NumIndividuals = oNN.NumIndividuals
            moLongNN.BarsPriorTo = oNN.BarsPriorTo
            moLongNN.LastDate = oNN.LastDate
            moLongNN.BackTest = oNN.BackTest
            moLongNN.Precision = oNN.Precision
            moLongNN.Validation = oNN.Validation
            moLongNN.ValidationSamples = oNN.ValidationSamples
            moLongNN.Generalization = oNN.Generalization
            moLongNN.GeneralizationSamples = oNN.GeneralizationSamples
            moLongNN.Automatic = oNN.Automatic
            moLongNN.Path = oNN.Path
            moLongNN.Adaptive = oNN.Adaptive
            moLongNN.LearningRate = oNN.LearningRate
            moLongNN.Momentum = oNN.Momentum
            moLongNN.MaxError = oNN.MaxError
            moLongNN.OutlierStDev = oNN.OutlierStDev
            moLongNN.WarmUp = oNN.WarmUp
            moLongNN.Discretize = oNN.Discretize
            moLongNN.NumBins = oNN.NumBins
            moLongNN.DataMining = oNN.DataMining
            moLongNN.RescaleMethod = oNN.RescaleMethod
            moLongNN.SamplesOutOfRange = oNN.SamplesOutOfRange
        Else
            moShortNN = New CNeuralNetwork
            moShortNN.Inputs = oNN.Inputs
            moShortNN.SamplesOutOfRange = oNN.SamplesOutOfRange
            moShortNN.HiddenNeurons = oNN.HiddenNeurons
            moShortNN.ExtraLayer = oNN.ExtraLayer
            moShortNN.TransferFunction = oNN.TransferFunction
            moShortNN.HiddenNeuronsTwo = oNN.HiddenNeuronsTwo
            moShortNN.MaxSamples = oNN.MaxSamples
            moShortNN.Epochs = oNN.Epochs
            moShortNN.TrainFor = oNN.TrainFor
            moShortNN.Global = oNN.Global
            moShortNN.Dynamic = oNN.Dynamic
            moShortNN.DynamicStep = oNN.DynamicStep
            moShortNN.Cluster = oNN.Cluster
            moShortNN.NumIndividuals = oNN.NumIndividuals
            moShortNN.BarsPriorTo = oNN.BarsPriorTo
            moShortNN.LastDate = oNN.LastDate
            moShortNN.BackTest = oNN.BackTest
            moShortNN.Precision = oNN.Precision
            moShortNN.Validation = oNN.Validation
            moShortNN.ValidationSamples = oNN.ValidationSamples
            moShortNN.Generalization = oNN.Generalization
            moShortNN.GeneralizationSamples = oNN.GeneralizationSamples
            moShortNN.Automatic = oNN.Automatic
            moShortNN.Path = oNN.Path
            moShortNN.Adaptive = oNN.Adaptive
            moShortNN.LearningRate = oNN.LearningRate
            moShortNN.Momentum = oNN.Momentum
            moShortNN.MaxError = oNN.MaxError
            moShortNN.OutlierStDev = oNN.OutlierStDev
            moShortNN.WarmUp = oNN.WarmUp
            moShortNN.Discretize = oNN.Discretize
            moShortNN.NumBins = oNN.NumBins
            moShortNN.DataMining = oNN.DataMining
            moShortNN.RescaleMethod = oNN.RescaleMethod
            moShortNN.SamplesOutOfRange = oNN.SamplesOutOfRange
        End If
    End Sub

    ''' <summary>
    ''' Writes the same control values into both networks, so the two copies always share these
    ''' settings. Per-network values such as hidden neurons, transfer function, learning rate and
    ''' momentum are not written here.
    ''' </summary>
    Private Sub SaveGeneralSettings()
        'Store general settings in long AND short network

        Select Case True
            ' Select Case True takes the first checked radio button; if none is checked, TrainFor
            ' keeps its previous value.
            Case optBoth.Checked : moLongNN.TrainFor = CNeuralNetwork.enuTrainFor.enuBoth
            Case optLongs.Checked : moLongNN.TrainFor = CNeuralNetwork.enuTrainFor.enuLong
            Case optShorts.Checked : moLongNN.TrainFor = CNeuralNetwork.enuTrainFor.enuShort
            Case Else
        End Select

        moLongNN.Global = optAllSymbols.Checked
        moLongNN.Dynamic = optDynamic.Checked
        ' A selected index of -1 matches no case and leaves DynamicStep unchanged.
        Select Case lstDynamicStep.SelectedIndex
            Case 0 : moLongNN.DynamicStep = CNeuralNetwork.enuDynamicStepType.enuDaily
            Case 1 : moLongNN.DynamicStep = CNeuralNetwork.enuDynamicStepType.enuWeekly
            Case 2 : moLongNN.DynamicStep = CNeuralNetwork.enuDynamicStepType.enuMonthly
            Case 3 : moLongNN.DynamicStep = CNeuralNetwork.enuDynamicStepType.enuQuarterly
            Case 4 : moLongNN.DynamicStep = CNeuralNetwork.enuDynamicStepType.enuBiyearly
            Case 5 : moLongNN.DynamicStep = CNeuralNetwork.enuDynamicStepType.enuYearly
        End Select
        moLongNN.Cluster = optCluster.Checked
        ' Text box contents are assigned straight to the properties through VB's implicit
        ' conversion, so text that cannot convert raises an exception out of this method.
        moLongNN.NumIndividuals = txtNumIndividuals.Text
        moLongNN.BackTest = optBacktest.Checked
        moLongNN.BarsPriorTo = txtBarsPriorTo.Text
        moLongNN.LastDate = txtLastDate.Text
        moLongNN.Epochs = txtIterations.Text
        moLongNN.WarmUp = txtWarmup.Text
        moLongNN.Discretize = chkDicretize.Checked
        moLongNN.NumBins = txtBins.Text

        moLongNN.DataMining = chkDataMining.Checked
        moLongNN.RescaleMethod = cmbRescaleMethod.SelectedIndex
        moLongNN.SamplesOutOfRange = txtSamplesOutOfRange.Text
        moLongNN.OutlierStDev = txtOutlierStDev.Text

        ' Uses the same 0 to 2 encoding that DisplaySettings reads back; if no button is checked,
        ' Precision is kept.
        Select Case True
            Case optLow.Checked : moLongNN.Precision = 0
            Case optMedium.Checked : moLongNN.Precision = 1
            Case optHigh.Checked : moLongNN.Precision = 2
            Case Else
        End Select
        moLongNN.Validation = optCrossValidation.Checked
        moLongNN.ValidationSamples = txtValidation.Text
        moLongNN.Generalization = chkGeneralization.Checked
        moLongNN.GeneralizationSamples = txtGeneralization.Text

        'now for short network
        Select Case True
            Case optBoth.Checked : moShortNN.TrainFor = CNeuralNetwork.enuTrainFor.enuBoth
            Case optLongs.Checked : moShortNN.TrainFor = CNeuralNetwork.enuTrainFor.enuLong
            Case optShorts.Checked : moShortNN.TrainFor = CNeuralNetwork.enuTrainFor.enuShort
            Case Else
        End Select
        moShortNN.Global = optAllSymbols.Checked
        moShortNN.Dynamic = optDynamic.Checked
        Select Case lstDynamicStep.SelectedIndex
            Case 0 : moShortNN.DynamicStep = CNeuralNetwork.enuDynamicStepType.enuDaily
            Case 1 : moShortNN.DynamicStep = CNeuralNetwork.enuDynamicStepType.enuWeekly
            Case 2 : moShortNN.DynamicStep = CNeuralNetwork.enuDynamicStepType.enuMonthly
            Case 3 : moShortNN.DynamicStep = CNeuralNetwork.enuDynamicStepType.enuQuarterly
            Case 4 : moShortNN.DynamicStep = CNeuralNetwork.enuDynamicStepType.enuBiyearly
            Case 5 : moShortNN.DynamicStep = CNeuralNetwork.enuDynamicStepType.enuYearly
        End Select

        moShortNN.Cluster = optCluster.Checked
        moShortNN.NumIndividuals = txtNumIndividuals.Text
        moShortNN.BackTest = optBacktest.Checked
        moShortNN.BarsPriorTo = txtBarsPriorTo.Text
        moShortNN.LastDate = txtLastDate.Text
        moShortNN.Epochs = txtIterations.Text
        moShortNN.WarmUp = txtWarmup.Text
        moShortNN.Discretize = chkDicretize.Checked
        moShortNN.NumBins = txtBins.Text
        moShortNN.DataMining = chkDataMining.Checked
        moShortNN.RescaleMethod = cmbRescaleMethod.SelectedIndex
        moShortNN.SamplesOutOfRange = txtSamplesOutOfRange.Text
        moShortNN.OutlierStDev = txtOutlierStDev.Text

        Select Case True
            Case optLow.Checked : moShortNN.Precision = 0
            Case optMedium.Checked : moShortNN.Precision = 1
            Case optHigh.Checked : moShortNN.Precision = 2
            Case Else
        End Select
        moShortNN.Validation = optCrossValidation.Checked
        moShortNN.ValidationSamples = txtValidation.Text
        moShortNN.Generalization = chkGeneralization.Checked
        moShortNN.GeneralizationSamples = txtGeneralization.Text
    End Sub

    ''' <summary>
    ''' Updates only the input counts of the two copies. GetValues later passes these counts to
    ''' SaveSettings, so calls made between Initialize and GetValues carry through.
    ''' </summary>
    Public Sub ChangeInput(ByVal nInputsLong As Integer, ByVal nInputsShort As Integer)
        Dim sNA As String = String.Empty

        Try
            moLongNN.Inputs = nInputsLong
            moShortNN.Inputs = nInputsShort

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNA)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNA, False)
        End Try
    End Sub

End Class
