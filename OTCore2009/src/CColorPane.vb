Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' The colour rules of one chart pane: its areas, each colouring the pane's background by the first
''' of its criteria rules that holds (the rule, the symbol it is read on, the colour, the function).
''' </summary>
Public Class CColorPane

    ''' <summary>
    ''' One area of the pane and its criteria rules.
    ''' </summary>
    Public Class CPaneArea
        Public Area As Integer
        Private ReadOnly mcolRules As New List(Of Object())

        Public ReadOnly Property NumCriteriaRules() As Integer
            Get
                Return mcolRules.Count
            End Get
        End Property

        Public Sub AddRule(ByVal sRule As String, ByVal sSymbol As String, ByVal oColor As Color, ByVal sFunction As String)
            mcolRules.Add(New Object() {sRule, sSymbol, oColor, sFunction})
        End Sub

        Public ReadOnly Property Rule(ByVal nIndex As Integer) As String
            Get
                Return mcolRules(nIndex)(0)
            End Get
        End Property

        ''' <summary>
        ''' "Current" stands for the chart's own symbol.
        ''' </summary>
        Public ReadOnly Property Symbol(ByVal nIndex As Integer) As String
            Get
                Return mcolRules(nIndex)(1)
            End Get
        End Property

        Public ReadOnly Property Color(ByVal nIndex As Integer) As Color
            Get
                Return mcolRules(nIndex)(2)
            End Get
        End Property

        Public ReadOnly Property [Function](ByVal nIndex As Integer) As String
            Get
                Return mcolRules(nIndex)(3)
            End Get
        End Property
    End Class

    Public ChartZone As enuPCDChartZone
    Public Pane As String = ""
    Private ReadOnly mcolAreas As New List(Of CPaneArea)

    Public Sub New(ByVal nChartZone As enuPCDChartZone, ByVal sPane As String)
        ChartZone = nChartZone
        Pane = sPane
    End Sub

    Public ReadOnly Property NumColorPaneAreas() As Integer
        Get
            Return mcolAreas.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal nIndex As Integer) As CPaneArea
        Get
            Return mcolAreas(nIndex)
        End Get
    End Property

    Public Function AddArea(ByVal nArea As Integer) As CPaneArea
        Dim oArea As New CPaneArea With {.Area = nArea}
        mcolAreas.Add(oArea)
        Return oArea
    End Function

    ''' <summary>
    ''' The pane's name of a chart zone: "Price" for the price chart, "PlotN" for custom zone N.
    ''' </summary>
    Public Shared Function GetChartZonePane(ByVal nChartZone As enuPCDChartZone) As String
        If nChartZone >= enuPCDChartZone.Custom1 AndAlso nChartZone <= enuPCDChartZone.Custom16 Then Return "Plot" & (nChartZone - enuPCDChartZone.Custom1 + 1)
        If nChartZone = enuPCDChartZone.PriceChart Then Return "Price"
        Return ""
    End Function

End Class
