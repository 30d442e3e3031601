Option Strict Off
Option Explicit On

''' <summary>
''' The settings of one neural network of a strategy block (the long or the short one), as
''' ctlNNSettings edits them. The network itself is trained elsewhere; this holds what to train.
''' </summary>
Public Class CNeuralNetwork

    ''' <summary>Which signals the networks are generated for.</summary>
    Public Enum enuTrainFor
        enuBoth = 0
        enuLong = 1
        enuShort = 2
    End Enum

    ''' <summary>Convergence precision; 0 Low, 1 Medium, 2 High as ctlNNSettings stores it.</summary>
    Public Enum enuPrecision
        enuLow = 0
        enuMedium = 1
        enuHigh = 2
    End Enum

    ''' <summary>The value is the index of lstTransferFunction ("Tanh", "Sigmoid").</summary>
    Public Enum enuTransferFunction
        enuHyperbolicTangent = 0
        enuSigmoid = 1
    End Enum

    ''' <summary>
    ''' How often a dynamic network is retrained. The first six follow the items of lstDynamicStep
    ''' (Daily ... Yearly); enu10Days, enuEvery2Days and enuRebalancing are the further names the
    ''' parameter-mode handler of that list uses.
    ''' </summary>
    Public Enum enuDynamicStepType
        enuDaily = 0
        enuWeekly = 1
        enuMonthly = 2
        enuQuarterly = 3
        enuBiyearly = 4
        enuYearly = 5
        enu10Days = 6
        enuEvery2Days = 7
        enuRebalancing = 8
    End Enum

    Public Property Inputs As Integer
    Public Property HiddenNeurons As Short
    Public Property ExtraLayer As Boolean
    Public Property TransferFunction As enuTransferFunction
    Public Property HiddenNeuronsTwo As Short
    Public Property MaxSamples As Integer
    Public Property Epochs As Integer
    Public Property TrainFor As enuTrainFor
    Public Property [Global] As Boolean
    Public Property Dynamic As Boolean
    Public Property DynamicStep As enuDynamicStepType
    Public Property Cluster As Boolean
    Public Property NumIndividuals As Integer
    Public Property BarsPriorTo As Integer
    Public Property LastDate As Date
    Public Property BackTest As Boolean
    Public Property Precision As enuPrecision
    Public Property Validation As Boolean
    Public Property ValidationSamples As Integer
    Public Property Generalization As Boolean
    Public Property GeneralizationSamples As Integer
    Public Property Automatic As Boolean
    Public Property Path As String
    Public Property Adaptive As Boolean
    Public Property LearningRate As Single
    Public Property Momentum As Single
    Public Property MaxError As Single
    Public Property OutlierStDev As Single
    Public Property WarmUp As Single
    Public Property Discretize As Boolean
    Public Property NumBins As Integer
    Public Property DataMining As Boolean
    ''' <summary>0 None, 1 Linear, 2 Z Score (the index of cmbRescaleMethod).</summary>
    Public Property RescaleMethod As Integer
    ''' <summary>Percent of samples allowed outside the rescaling range, 0 to 49.</summary>
    Public Property SamplesOutOfRange As Integer

End Class
