' Contract for a named calculation with parameters, a term and a set of output arrays. Calculate
' fills the arrays from an IOTDP starting at lStartRec. Results are then read per record or as
' whole Single, Integer or Date arrays selected by array index, and trend lines and
' point-and-figure data have their own members. Clone returns another INSCalculations, and the Set
' members write whole arrays or trend lines back.
Imports System.Runtime.InteropServices

<Guid("7DD6FAB2-7DE3-467A-9D2F-AE2ADF1AFDB1")> _
Public Interface INSCalculations

    ReadOnly Property Name() As String
    ReadOnly Property UniqueID() As String
    Property Term() As enuTerm
    ReadOnly Property NumParameters() As Short
    Property ParameterValue(ByVal nIndex As Integer) As Single
    ReadOnly Property NumArrays() As Short
    ReadOnly Property ArrayName(ByVal nArrayIndex As Short) As String
    ReadOnly Property ArrayNumRec(ByVal nArrayIndex As Short) As Integer
    Property SingleData(ByVal nArrayIndex As Short, ByVal lRec As Integer) As Single
    Property IntegerData(ByVal nArrayIndex As Short, ByVal lRec As Integer) As Integer
    Property DateData(ByVal nArrayIndex As Short, ByVal lRec As Integer) As Date
    ReadOnly Property TrendLineDataByRecord(ByVal bUpper As Boolean, ByVal lRec As Integer) As tTrendLine
    ReadOnly Property UpdateOrder() As Integer
    Function ArraySingleData(ByVal nArrayIndex As Short) As Single()
    Function ArrayIntegerData(ByVal nArrayIndex As Short) As Integer()
    Function ArrayDateData(ByVal nArrayIndex As Short) As Date()
    Function TrendLineData(ByVal bUpper As Boolean, ByVal lTrendLineRec As Integer) As tTrendLine
    ''' <summary>
    ''' All five arguments are ByRef outputs, including the jagged afData array; the column and box
    ''' counts come back separately from their arrays.
    ''' </summary>
    Sub PointAndFigureData(ByRef atColumns As CPNFColumn(), ByRef nNumColumns As Integer, ByRef atBoxes As CPNFBox(), ByRef nNumBoxes As Integer, ByRef afData As Single()())
    Sub Calculate(ByVal oDP As IOTDP, ByVal lStartRec As Integer)
    Function Clone() As INSCalculations
    Sub SetArraySingleData(ByVal nArrayIndex As Short, ByRef afData() As Single)
    Sub SetArrayIntegerData(ByVal nArrayIndex As Short, ByRef anData() As Integer)
    Sub SetArrayDateData(ByVal nArrayIndex As Short, ByRef adData() As Date)
    Sub SetTrendLineData(ByVal bUpper As Boolean, ByVal lTrendLineRec As Integer, ByRef nData As tTrendLine)

End Interface
