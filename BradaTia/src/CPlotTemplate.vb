Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' One plot of a chart template: what is plotted (its ProgID, and SubProgID among several plots of
''' one ProgID, or its kind for stops, patterns and trade plans), the object that plots it, and the
''' chart area it is drawn in.
''' </summary>
Public Class CPlotTemplate

    Public PlotArea As enuPCDChartZone = enuPCDChartZone.PriceChart
    Public Type As enuPlotType
    Public Plottable As CPlottableBase
    Public ProgID As String = ""
    Public SubProgID As Integer

    ''' <summary>
    ''' Makes this an empty plot of kind nType in the price chart.
    ''' </summary>
    Public Sub Reset(ByVal nType As enuPlotType)
        DisposePlottable(Plottable)
        Plottable = Nothing
        Type = nType
        ProgID = ""
        SubProgID = 0
        PlotArea = enuPCDChartZone.PriceChart
    End Sub

    ''' <summary>
    ''' Lets a plotting object go: a plottable, or any object that holds something to dispose.
    ''' </summary>
    Public Shared Sub DisposePlottable(ByVal oPlottable As Object)
        If TypeOf oPlottable Is INSPlottable Then
            CType(oPlottable, INSPlottable).Dispose()
        ElseIf TypeOf oPlottable Is IDisposable Then
            CType(oPlottable, IDisposable).Dispose()
        End If
    End Sub

    Public Function Clone() As CPlotTemplate
        Return DirectCast(MemberwiseClone(), CPlotTemplate)
    End Function

End Class

''' <summary>
''' The plots of a chart template, by key: their kind, ProgID and SubProgID.
''' </summary>
Public Class CPlotTemplateCollectionCore
    Inherits SortedList

    ''' <summary>
    ''' The key of the plot of kind nType (stops, patterns and trade plans are one plot each).
    ''' </summary>
    Public Overloads Function GetKey(ByVal nType As enuPlotType) As String
        Return GetKey(nType, "", 0)
    End Function

    Public Overloads Function GetKey(ByVal nType As enuPlotType, ByVal sProgID As String, ByVal nSubProgID As Integer) As String
        Return CInt(nType).ToString("00") & "|" & sProgID & "|" & nSubProgID.ToString("0000")
    End Function

    Default Public Overloads ReadOnly Property Item(ByVal nIndex As Integer) As CPlotTemplate
        Get
            Return DirectCast(GetByIndex(nIndex), CPlotTemplate)
        End Get
    End Property

    ''' <summary>
    ''' Adds an empty plot of kind nType.
    ''' </summary>
    Public Overloads Function Add(ByVal nType As enuPlotType) As CPlotTemplate
        Return Add(enuPCDChartZone.PriceChart, nType, Nothing, "", 0)
    End Function

    Public Overloads Function Add(ByVal nPlotArea As enuPCDChartZone, ByVal nType As enuPlotType, ByVal oPlottable As Object, ByVal sProgID As String, ByVal nSubProgID As Integer) As CPlotTemplate
        Dim oPlot As New CPlotTemplate With {.PlotArea = nPlotArea, .Type = nType, .Plottable = oPlottable, .ProgID = sProgID, .SubProgID = nSubProgID}
        Add(oPlot)
        Return oPlot
    End Function

    Public Overloads Sub Add(ByVal oPlot As CPlotTemplate)
        MyBase.Add(GetKey(oPlot.Type, oPlot.ProgID, oPlot.SubProgID), oPlot)
    End Sub

    Public Overloads Sub Remove(ByVal nIndex As Integer)
        RemoveAt(nIndex)
    End Sub

End Class
