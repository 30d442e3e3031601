Imports System.Windows.Forms
Imports VTNeuralNetworkSolver100
Imports Xunit

' The settings panel has no host in the program yet; each test hosts it in a plain form.
Public Class ctlNNSettingsTests

    ''' <summary>
    ''' Builds a network with fixed settings, varying only the input count. Tests compare against
    ''' these values: 300 epochs, momentum 0.75 and 10 individuals.
    ''' </summary>
    Private Shared Function NewNetwork(ByVal nInputs As Integer) As CNeuralNetwork
        Dim oNN As New CNeuralNetwork
        oNN.Inputs = nInputs
        oNN.HiddenNeurons = 6
        oNN.HiddenNeuronsTwo = 0
        oNN.MaxSamples = 1000
        oNN.Epochs = 300
        oNN.NumIndividuals = 10
        oNN.BarsPriorTo = 500
        oNN.LastDate = #1/2/2020#
        oNN.BackTest = True
        oNN.Precision = CNeuralNetwork.enuPrecision.enuMedium
        oNN.ValidationSamples = 10
        oNN.GeneralizationSamples = 10
        oNN.LearningRate = 0.05
        oNN.Momentum = 0.75
        oNN.MaxError = 3
        oNN.OutlierStDev = 3
        oNN.WarmUp = 50
        oNN.NumBins = 10
        oNN.SamplesOutOfRange = 10
        Return oNN
    End Function

    Private Shared Function Host(ByVal oLong As CNeuralNetwork, ByVal oShort As CNeuralNetwork, _
                                 ByVal delAddParam As DravoNo.CStrategyBlockBase.DelegateAddStrategyFinderParameter) As ctlNNSettings
        ' The settings control is placed on a form that is shown before Initialize is called.
        ' Initialize receives the long and short networks, three fixed flags and the parameter
        ' delegate, which may be Nothing.
        Dim frm As New Form
        Dim ctl As New ctlNNSettings
        frm.Controls.Add(ctl)
        frm.Show()
        ctl.Initialize(oLong, oShort, True, True, False, delAddParam)
        Return ctl
    End Function

    <Fact>
    Public Sub EditsAreMadeOnCopiesAndGetValuesReturnsThem()
        ' The two networks get different input counts (4 and 5) so a test can tell which one the
        ' panel is showing.
        Dim oLong = NewNetwork(4), oShort = NewNetwork(5)
        Dim ctl = Host(oLong, oShort, Nothing)

        ctl.txtIterations.Text = "450"
        ctl.txtMomentum.Text = "0.5"

        Dim oLongOut As CNeuralNetwork = Nothing, oShortOut As CNeuralNetwork = Nothing, bShowLong As Boolean
        ' GetValues returns the edited networks, which are separate objects from the ones passed
        ' to Initialize.
        ctl.GetValues(oLongOut, oShortOut, bShowLong)

        Assert.NotSame(oLong, oLongOut)
        ' The original long network still has 300 epochs, so the text-box edits changed only the
        ' copies.
        Assert.Equal(300, oLong.Epochs)
        ' Iterations are shared by both networks; momentum belongs to the one shown (long).
        Assert.Equal(450, oLongOut.Epochs)
        Assert.Equal(450, oShortOut.Epochs)
        Assert.Equal(0.5F, oLongOut.Momentum)
        Assert.Equal(0.75F, oShortOut.Momentum)
        ' The long network is the one shown by default.
        Assert.True(bShowLong)
        ' Dirty is set once any text box has been edited.
        Assert.True(ctl.Dirty)
    End Sub

    <Fact>
    Public Sub ValidEditsAreSavedAsTheyHappen()
        Dim ctl = Host(NewNetwork(4), NewNetwork(5), Nothing)
        ' lstShowSettings is a non-public property, so it is read through reflection. Index 1
        ' selects the short network's view.
        Dim lstShowSettings = DirectCast(GetType(ctlNNSettings).GetProperty("lstShowSettings", _
            Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(ctl), ComboBox)

        ctl.txtIterations.Text = "450"
        ' A count of 1 individual is below the minimum of 2 and is refused, so the copy keeps 10.
        ctl.txtNumIndividuals.Text = "1"
        ctl.txtMomentum.Text = "0.5"
        ' Switching to the short network shows its copy: the valid shared edit is already in it,
        ' the refused one (fewer than 2 individuals) and the long network's momentum are not.
        lstShowSettings.SelectedIndex = 1

        ' The inputs box shows 5, which confirms that the short network is now displayed.
        Assert.Equal("5", ctl.txtInputs.Text)
        Assert.Equal("450", ctl.txtIterations.Text)
        Assert.Equal("10", ctl.txtNumIndividuals.Text)
        Assert.Equal("0.75", ctl.txtMomentum.Text)
    End Sub

    <Fact>
    Public Sub OutOfRangeValuesAreRefused()
        Dim ctl = Host(NewNetwork(4), NewNetwork(4), Nothing)
        ' The settings from NewNetwork pass validation as they stand.
        Assert.True(ctl.ValidateInput(False))

        ctl.txtMomentum.Text = "1.5"
        ' Momentum is refused at 1.5 and accepted at 1, so 1 is an allowed upper bound.
        Assert.False(ctl.ValidateInput(False))
        ctl.txtMomentum.Text = "1"
        Assert.True(ctl.ValidateInput(False))

        ctl.txtSamplesOutOfRange.Text = "50"
        ' Samples out of range are refused at 50, although the starting value of 10 passed.
        Assert.False(ctl.ValidateInput(False))
    End Sub

    <Fact>
    Public Sub AutomaticSizingFollowsTheInputs()
        ' Automatic sizing is turned on for the long network, which has 10 inputs.
        Dim oLong = NewNetwork(10)
        oLong.Automatic = True
        Dim ctl = Host(oLong, NewNetwork(4), Nothing)

        ' With 10 inputs, automatic sizing sets 15 hidden neurons.
        ctl.SetAutomaticSettings(10, True)

        Assert.Equal("15", ctl.txtHiddenNeurons.Text)
        ' 5 * 15 * 11 = 825 samples, within the 500..20000 clamp.
        Assert.Equal("825", ctl.txtMaxSamples.Text)
        ' With 2 inputs the computed sample count falls below the lower clamp, so the box shows
        ' the minimum of 500.
        ctl.SetAutomaticSettings(2, True)
        Assert.Equal("500", ctl.txtMaxSamples.Text)
    End Sub

    <Fact>
    Public Sub ParameterModeReportsTheClickedControl()
        Dim asNames As New List(Of String)
        ' The delegate records the third element of the name array it receives, which is the
        ' parameter's display name.
        Dim delAdd As DravoNo.CStrategyBlockBase.DelegateAddStrategyFinderParameter = _
            Sub(vName, nFieldType, bBoolean, fStart, fEnd, fStep) asNames.Add(CStr(vName(2)))
        Dim ctl = Host(NewNetwork(4), NewNetwork(4), delAdd)

        ' OnMouseUp is protected on Control. Invoking it through reflection raises a left-button
        ' release at (2, 2) on the chosen text box without real input.
        Dim miMouseUp = GetType(Control).GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        miMouseUp.Invoke(ctl.txtIterations, New Object() {New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0)})
        miMouseUp.Invoke(ctl.txtHiddenNeurons, New Object() {New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0)})

        ' Iterations are shared by both networks and carry no side prefix. Hidden neurons belong
        ' to the shown network, which is the long one, hence "Long".
        Assert.Equal(New String() {"Iterations", "Long Hidden Neurons"}, asNames.ToArray())
    End Sub

    <Fact>
    Public Sub ParameterModeShowsTheExtraLayerOfTheShownNetwork()
        Dim delAdd As DravoNo.CStrategyBlockBase.DelegateAddStrategyFinderParameter = _
            Sub(vName, nFieldType, bBoolean, fStart, fEnd, fStep)
            End Sub
        Dim oLong = NewNetwork(4)
        ' Only the long network has the extra layer, with 4 neurons in it. The short network keeps
        ' HiddenNeuronsTwo at 0 and no extra layer.
        oLong.ExtraLayer = True
        oLong.HiddenNeuronsTwo = 4
        Dim ctl = Host(oLong, NewNetwork(4), delAdd)
        Dim lstShowSettings = DirectCast(GetType(ctlNNSettings).GetProperty("lstShowSettings", _
            Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(ctl), ComboBox)

        ' Index 0 is "Yes" and 1 "No". The short network has no extra layer, so choosing "Yes"
        ' in its view is put back to "No".
        lstShowSettings.SelectedIndex = 1
        ' Choosing "Yes" while the short network is shown is reverted to index 1, "No".
        ctl.lstExtraLayer.SelectedIndex = 0
        Assert.Equal(1, ctl.lstExtraLayer.SelectedIndex)
    End Sub

End Class
