' Declares a calculation object that has a name, a unique ID, a term and indexed parameters. It
' computes into indexed arrays from a data provider and exposes them element by element or whole,
' along with trend-line and point-and-figure results. Calculate takes a starting record, and each
' array access names the array by a Short index and the record by an Integer.
Option Strict On
Option Explicit On

<System.Runtime.InteropServices.Guid("F4C3B231-06E8-47BF-A663-01148063BC8F")> _
Public Interface INSCalculations


    ReadOnly Property Name() As String


    ReadOnly Property UniqueID() As String


    Property Term() As enuTerm

    ReadOnly Property NumParameters() As Short

    ''' <summary>
    ''' The parameter index is Integer while NumParameters is Short, so loops bounded by
    ''' NumParameters widen implicitly.
    ''' </summary>
    Property ParameterValue(ByVal nIndex As Integer) As Single

    ReadOnly Property NumArrays() As Short

    ReadOnly Property ArrayName(ByVal nArrayIndex As Short) As String


    ReadOnly Property ArrayNumRec(ByVal nArrayIndex As Short) As Integer


    Property SingleData(ByVal nArrayIndex As Short, ByVal lRec As Integer) As Single


    Property IntegerData(ByVal nArrayIndex As Short, ByVal lRec As Integer) As Integer


    Property DateData(ByVal nArrayIndex As Short, ByVal lRec As Integer) As Date

    ReadOnly Property TrendLineDataByRecord(ByVal bUpper As Boolean, ByVal lRec As Integer) As tTrendLine
    ReadOnly Property UpdateOrder() As Integer

    ''' <summary>
    ''' These whole-array getters pair with the SetArray setters below, which take their arrays
    ''' ByRef.
    ''' </summary>
    Function ArraySingleData(ByVal nArrayIndex As Short) As Single()

    Function ArrayIntegerData(ByVal nArrayIndex As Short) As Integer()

    Function ArrayDateData(ByVal nArrayIndex As Short) As Date()

    Function TrendLineData(ByVal bUpper As Boolean, ByVal lTrendLineRec As Integer) As tTrendLine


    ''' <summary>
    ''' All five arguments are ByRef and serve as outputs, including the jagged afData array.
    ''' </summary>
    Sub PointAndFigureData(ByRef atColumns() As CPNFColumn, _
      ByRef nNumColumns As Integer, _
      ByRef atBoxes() As CPNFBox, _
      ByRef nNumBoxes As Integer, _
      ByRef afData()() As Single)


    Sub Calculate(ByVal oDP As IOTDP, _
         ByVal lStartRec As Integer)


    Function Clone() As INSCalculations


    Sub SetArraySingleData(ByVal nArrayIndex As Short, ByRef afData() As Single)

    Sub SetArrayIntegerData(ByVal nArrayIndex As Short, ByRef anData() As Integer)

    Sub SetArrayDateData(ByVal nArrayIndex As Short, ByRef adData() As Date)

    Sub SetTrendLineData(ByVal bUpper As Boolean, ByVal lTrendLineRec As Integer, ByRef nData As tTrendLine)

End Interface
