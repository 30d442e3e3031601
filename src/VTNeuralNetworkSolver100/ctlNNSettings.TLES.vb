' Sets the localized captions and tooltips of the network settings panel. Each string passes
' through TL, so the displayed text follows the active translation.
Imports DravoNo.modLocalize

Partial Public Class ctlNNSettings
    Inherits DravoNo.ctlBase

    ''' <summary>
    ''' Overrides the base control's translation hook. It covers the frame titles, option and label
    ''' captions, and the ToolTip1 hints. Captions for controls not listed here keep their designer
    ''' text.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        '    <loc>
        fraTrainFor.Text = TL("Generate Networks for")
        optLongs.Text = TL("Longs")
        optShorts.Text = TL("Shorts")
        optBoth.Text = TL("Both")
        fraTrainNets.Text = TL("Train Networks")
        optOneSymbol.Text = TL("Individually for each Symbol")
        optAllSymbols.Text = TL("Global for all Symbols in list")
        fraDataPeriod.Text = TL("Data Collection Period")
        optBacktest.Text = TL("Use backtest period")
        lblBars.Text = TL("bars")
        fraNNSettings.Text = TL("Neural Network Settings")
        chkAutomatic.Text = TL("Automatic")
        lblHiddenNeurons.Text = TL("Hidden Neurons:")
        lblHiddenNeuronsEL.Text = TL("Hidden Neurons in Extra Layer:")
        lblIterations.Text = TL("Max Iterations:")
        lblInputs.Text = TL("Inputs:")
        lblExtraLayer.Text = TL("Extra Layer:")
        lblMaxSamples.Text = TL("Max Samples:")
        lblTransferFunction.Text = TL("Transfer Function:")
        optClassic.Text = TL("Use Training Samples with")
        optCrossValidation.Text = TL("Reserve")
        optLow.Text = TL("Low")
        optMedium.Text = TL("Medium")
        optHigh.Text = TL("High Precision")
        ' Tooltips are attached through the shared ToolTip1 component, one translated hint per
        ' control.
        ToolTip1.SetToolTip(chkAutomatic, TL("Automatically configure the network."))
        ToolTip1.SetToolTip(optLongs, TL("Train networks for long signals only."))
        ToolTip1.SetToolTip(optShorts, TL("Train networks for short signals only."))
        ToolTip1.SetToolTip(optBoth, TL("Train networks for long and short signals."))
        ToolTip1.SetToolTip(optBacktest, TL("Train using the backtest period."))
        ToolTip1.SetToolTip(optCustomDate, TL("Train using a custom defined period."))
        ToolTip1.SetToolTip(optOneSymbol, TL("Train a network for each individual symbol."))
        ToolTip1.SetToolTip(optAllSymbols, TL("Train one network for all symbols."))
        ToolTip1.SetToolTip(optLow, TL("Use a low convergence precision."))
        ToolTip1.SetToolTip(optMedium, TL("Use a medium convergence precision."))
        ToolTip1.SetToolTip(optHigh, TL("Use a high convergence precision."))
        '    </loc>
    End Sub
End Class
