''' <summary>
''' The base of a series' calculations (COTDPBase.GetCalculation / GetDPCalculation): a named
''' calculation over a series that gives arrays of values with their names, single values and
''' flags; the option profit/loss curves calculation also takes its settings
''' (OptionCurveSettings) and gives the stock prices its curves are drawn over.
''' </summary>
Public MustInherit Class CCalculationsBase

    Public MustOverride Sub Calculate(ByVal oDP As COTDPBase, ByVal nStartRec As Integer)
    Public MustOverride ReadOnly Property NumArrays() As Integer
    Public MustOverride ReadOnly Property ArrayName(ByVal nIndex As Integer) As String
    Public MustOverride ReadOnly Property ArraySingleData(ByVal nIndex As Integer) As Single()
    Public MustOverride ReadOnly Property SingleData(ByVal nIndex As Integer) As Single
    Public MustOverride ReadOnly Property BooleanValue(ByVal nIndex As Integer) As Boolean
    Public MustOverride Property OptionCurveSettings() As TypeOptionCurvesInfo
    Public MustOverride ReadOnly Property OptionCurvesValues() As Single()

    Private mcolParameters As New Dictionary(Of Integer, Single)

    ''' <summary>The calculation's parameters by index (the volatility's multiplier is parameter 0); 0 until set.</summary>
    Public Overridable Property ParameterValue(ByVal nParam As Integer) As Single
        Get
            Dim fValue As Single
            mcolParameters.TryGetValue(nParam, fValue)
            Return fValue
        End Get
        Set(ByVal value As Single)
            mcolParameters(nParam) = value
        End Set
    End Property

End Class
