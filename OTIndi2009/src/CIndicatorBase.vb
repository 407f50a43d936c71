Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' Base of the chart indicators: their parameters (a period by default), the colour, style and
''' width of each line they draw, and the members a chart and the language call on them.
''' </summary>
Public MustInherit Class CIndicatorBase

  Protected mafParamValue() As Single
  Protected masParamValue() As String
  Protected manParamType() As enuParamType
  Protected manLineColor() As Integer
  Protected manLineStyle() As enuLineStyle
  Protected manLineWidth() As Short

  ''' <summary>
  ''' One period parameter, set before use, and one grey solid line of width 1.
  ''' </summary>
  Public Sub New()
    ReDim mafParamValue(0), masParamValue(0), manParamType(0)
    ReDim manLineColor(0), manLineStyle(0), manLineWidth(0)
    manParamType(0) = enuParamType.enuParamTypePeriod
    manLineColor(0) = DARKGREY
    manLineStyle(0) = enuLineStyle.enuLineStyleSolid
    manLineWidth(0) = 1
  End Sub

  Public ReadOnly Property NumParameters() As Integer
    Get
      Return mafParamValue.Length
    End Get
  End Property

  Public Property ParameterValue(ByVal nIndex As Integer) As Single
    Get
      Return mafParamValue(nIndex)
    End Get
    Set(ByVal Value As Single)
      mafParamValue(nIndex) = Value
    End Set
  End Property

  ''' <summary>
  ''' The text of a string parameter, such as a reference symbol.
  ''' </summary>
  Public Property ParameterValueString(ByVal nIndex As Integer) As String
    Get
      Return masParamValue(nIndex)
    End Get
    Set(ByVal Value As String)
      masParamValue(nIndex) = Value
    End Set
  End Property

  ''' <summary>
  ''' The chosen item of an enumerated parameter, held by name like a string parameter.
  ''' </summary>
  Public Property ParameterValueEnum(ByVal nIndex As Integer) As String
    Get
      Return masParamValue(nIndex)
    End Get
    Set(ByVal Value As String)
      masParamValue(nIndex) = Value
    End Set
  End Property

  Public ReadOnly Property ParameterType(ByVal nIndex As Integer) As enuParamType
    Get
      Return manParamType(nIndex)
    End Get
  End Property

  Public ReadOnly Property NumLines() As Integer
    Get
      Return manLineColor.Length
    End Get
  End Property

  Public Property LineColor(ByVal nLine As Integer) As Integer
    Get
      Return manLineColor(nLine)
    End Get
    Set(ByVal Value As Integer)
      manLineColor(nLine) = Value
    End Set
  End Property

  Public Property LineStyle(ByVal nLine As Integer) As enuLineStyle
    Get
      Return manLineStyle(nLine)
    End Get
    Set(ByVal Value As enuLineStyle)
      manLineStyle(nLine) = Value
    End Set
  End Property

  Public Property LineWidth(ByVal nLine As Integer) As Short
    Get
      Return manLineWidth(nLine)
    End Get
    Set(ByVal Value As Short)
      manLineWidth(nLine) = Value
    End Set
  End Property

  ''' <summary>
  ''' Calculates the indicator over oDP and draws it on oPlot.
  ''' </summary>
  Public MustOverride Sub Plot(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotExBase, ByVal oSignals As CVoteLineBase)

  ''' <summary>
  ''' False, with the reason in sErrorDescription, when a parameter is out of range.
  ''' </summary>
  Public MustOverride Function ValidParameters(ByRef sErrorDescription As String) As Boolean

  ''' <summary>
  ''' Fills the long and short series a strategy filters entries with; bSeperateArrays tells
  ''' whether they differ.
  ''' </summary>
  Public MustOverride Function GetEntryFilterData(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByRef afLongIndicator() As Single, ByRef afShortIndicator() As Single, ByRef bSeperateArrays As Boolean) As Boolean

End Class
