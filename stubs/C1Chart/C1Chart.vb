Option Strict Off
Option Explicit On

' Stand-in for ComponentOne's 2D chart for Windows Forms (C1.Win.C1Chart), which can't be had here.
' A Windows Forms control that draws the series it is given as points (and lines) between two
' axes, with a footer, and finds the point under the mouse. The designer's property bag is kept
' but not used.

''' <summary>
''' An XY chart of one chart group.
''' </summary>
Public Class C1Chart
    Inherits Control
    Implements System.ComponentModel.ISupportInitialize

    Public Property PropBag() As String
    Public ReadOnly Property ChartArea() As New Area
    Public ReadOnly Property Header() As New Title
    Public ReadOnly Property Footer() As New Title
    Public ReadOnly Property ChartGroups() As New List(Of ChartGroup)

    Public Sub New()
        DoubleBuffered = True
        ResizeRedraw = True
        BackColor = Color.White
        ' This stub makes a single chart group, while C1Chart has two, Group0 and Group1.
        ChartGroups.Add(New ChartGroup(Me))
    End Sub

    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Draw(e.Graphics, ClientRectangle)
    End Sub

    ''' <summary>
    ''' Draws the chart into rcBounds: the axes with their ranges and titles, each series, the
    ''' header and the footer.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics, ByVal rcBounds As Rectangle)
        Dim oGroup As ChartGroup = ChartGroups(0)
        Dim nLine As Integer = CInt(Font.GetHeight(g)) + 2
        Dim nFooter As Integer = If(Footer.Visible, nLine * Math.Max(1, Footer.Text.Split(ControlChars.Lf).Length), 0)
        Dim nHeader As Integer = If(Header.Visible, nLine, 0)

        g.FillRectangle(New SolidBrush(BackColor), rcBounds)
        oGroup.PlotArea = Rectangle.FromLTRB(rcBounds.Left + 60, rcBounds.Top + 10 + nHeader, rcBounds.Right - 15, rcBounds.Bottom - 2 * nLine - 10 - nFooter)
        If oGroup.PlotArea.Width <= 0 OrElse oGroup.PlotArea.Height <= 0 Then Exit Sub
        ChartArea.AxisX.SetRange(oGroup.ChartData.SeriesList, True)
        ChartArea.AxisY.SetRange(oGroup.ChartData.SeriesList, False)

        Dim rcPlot As Rectangle = oGroup.PlotArea
        g.DrawRectangle(Pens.Gray, rcPlot)
        ' This stub always draws five evenly spaced ticks, while C1Chart spaces its ticks by the
        ' axis unit settings.
        For nTick As Integer = 0 To 4
            Dim fX As Double = ChartArea.AxisX.ShownMin + (ChartArea.AxisX.ShownMax - ChartArea.AxisX.ShownMin) * nTick / 4
            Dim fY As Double = ChartArea.AxisY.ShownMin + (ChartArea.AxisY.ShownMax - ChartArea.AxisY.ShownMin) * nTick / 4
            Dim ptX As PointF = oGroup.ToPixel(fX, ChartArea.AxisY.ShownMin)
            Dim ptY As PointF = oGroup.ToPixel(ChartArea.AxisX.ShownMin, fY)
            g.DrawLine(Pens.Gray, ptX.X, rcPlot.Bottom, ptX.X, rcPlot.Bottom + 4)
            g.DrawString(fX.ToString("G4"), Font, Brushes.Black, ptX.X - 12, rcPlot.Bottom + 5)
            g.DrawLine(Pens.Gray, rcPlot.Left - 4, ptY.Y, rcPlot.Left, ptY.Y)
            g.DrawString(fY.ToString("G4"), Font, Brushes.Black, rcBounds.Left + 2, ptY.Y - nLine \ 2)
        Next
        g.DrawString(ChartArea.AxisX.Text, Font, Brushes.Black, rcPlot.Left + rcPlot.Width \ 2 - 30, rcPlot.Bottom + nLine + 6)
        g.DrawString(ChartArea.AxisY.Text, Font, Brushes.Black, rcPlot.Left + 4, rcPlot.Top + 2)
        If Header.Visible Then g.DrawString(Header.Text, Font, Brushes.Black, rcBounds.Left + 4, rcBounds.Top + 4)
        If Footer.Visible Then g.DrawString(Footer.Text, Font, Brushes.Black, rcBounds.Left + 4, rcBounds.Bottom - nFooter)

        g.SetClip(rcPlot)
        For Each oSeries As ChartDataSeries In oGroup.ChartData.SeriesList
            Dim aptPoints() As PointF = oGroup.Points(oSeries)
            If oSeries.LineStyle.Pattern <> LinePatternEnum.None AndAlso aptPoints.Length > 1 Then
                g.DrawLines(New Pen(oSeries.LineStyle.Color), aptPoints)
            End If
            For Each pt As PointF In aptPoints
                DrawSymbol(g, oSeries.SymbolStyle, pt)
            Next
        Next
        g.ResetClip()
    End Sub

    Private Shared Sub DrawSymbol(ByVal g As Graphics, ByVal oStyle As ChartSymbolStyle, ByVal pt As PointF)
        Dim f As Single = oStyle.Size / 2.0!
        Dim oBrush As New SolidBrush(oStyle.Color)
        Dim oPen As New Pen(oStyle.Color)
        Select Case oStyle.Shape
            Case SymbolShapeEnum.None
            Case SymbolShapeEnum.Dot, SymbolShapeEnum.Circle
                g.FillEllipse(oBrush, pt.X - f, pt.Y - f, 2 * f, 2 * f)
            Case SymbolShapeEnum.Box
                g.FillRectangle(oBrush, pt.X - f, pt.Y - f, 2 * f, 2 * f)
            Case SymbolShapeEnum.Square
                g.DrawRectangle(oPen, pt.X - f, pt.Y - f, 2 * f, 2 * f)
            Case SymbolShapeEnum.Tri
                g.FillPolygon(oBrush, {New PointF(pt.X, pt.Y - f), New PointF(pt.X + f, pt.Y + f), New PointF(pt.X - f, pt.Y + f)})
            Case SymbolShapeEnum.Diamond
                g.FillPolygon(oBrush, {New PointF(pt.X, pt.Y - f), New PointF(pt.X + f, pt.Y), New PointF(pt.X, pt.Y + f), New PointF(pt.X - f, pt.Y)})
            Case Else
                g.DrawLine(oPen, pt.X - f, pt.Y - f, pt.X + f, pt.Y + f)
                g.DrawLine(oPen, pt.X - f, pt.Y + f, pt.X + f, pt.Y - f)
                If oStyle.Shape = SymbolShapeEnum.Star Then g.DrawLine(oPen, pt.X - f, pt.Y, pt.X + f, pt.Y)
        End Select
    End Sub

End Class

Public Enum SymbolShapeEnum
    None = 0
    Dot = 1
    Box = 2
    Tri = 3
    Diamond = 4
    Star = 5
    Cross = 6
    Circle = 7
    Square = 8
End Enum

Public Enum LinePatternEnum
    ''' <summary>
    ''' Only None and Solid exist here, and any pattern but None draws a solid line; C1Chart also
    ''' has dashed and dotted patterns.
    ''' </summary>
    None = 0
    Solid = 1
End Enum

Public Enum CoordinateFocusEnum
    XCoord = 0
    YCoord = 1
    XandYCoord = 2
End Enum

Public Class Title
    Public Property Visible() As Boolean
    Public Property Text() As String = ""
End Class

Public Class Area
    Public ReadOnly Property AxisX() As New Axis
    Public ReadOnly Property AxisY() As New Axis
End Class

''' <summary>
''' An axis: its range is Min to Max, or the data's own where AutoMin/AutoMax.
''' </summary>
Public Class Axis
    Public Property AutoMin() As Boolean = True
    Public Property AutoMax() As Boolean = True
    ''' <summary>
    ''' Setting Min or Max here leaves AutoMin and AutoMax as they are, whereas C1Chart turns the
    ''' matching Auto flag off when Min or Max is set.
    ''' </summary>
    Public Property Min() As Double
    Public Property Max() As Double
    Public Property Text() As String = ""
    Friend Property ShownMin() As Double
    Friend Property ShownMax() As Double

    Friend Sub SetRange(ByVal colSeries As ChartDataSeriesCollection, ByVal bX As Boolean)
        Dim colValues As IEnumerable(Of Double) = colSeries.SelectMany(Function(o) If(bX, o.X.Values, o.Y.Values))
        ' Automatic bounds here are the exact data minimum and maximum with no rounding to axis
        ' units, unlike C1Chart; no data gives 0 to 1, and a range with no width is widened by 1
        ' each way.
        ShownMin = If(AutoMin, If(colValues.Any(), colValues.Min(), 0), Min)
        ShownMax = If(AutoMax, If(colValues.Any(), colValues.Max(), 1), Max)
        If ShownMax <= ShownMin Then
            ShownMin -= 1
            ShownMax += 1
        End If
    End Sub
End Class

Public Class ChartGroup

    Private ReadOnly moChart As C1Chart

    Friend Sub New(ByVal oChart As C1Chart)
        moChart = oChart
        ChartData = New ChartData(oChart)
    End Sub

    Public ReadOnly Property ChartData() As ChartData
    ''' <summary>
    ''' Where the last Draw put the plot.
    ''' </summary>
    Friend Property PlotArea() As Rectangle

    Friend Function ToPixel(ByVal fX As Double, ByVal fY As Double) As PointF
        Dim oX As Axis = moChart.ChartArea.AxisX
        Dim oY As Axis = moChart.ChartArea.AxisY
        Return New PointF(CSng(PlotArea.Left + (fX - oX.ShownMin) / (oX.ShownMax - oX.ShownMin) * PlotArea.Width),
                          CSng(PlotArea.Bottom - (fY - oY.ShownMin) / (oY.ShownMax - oY.ShownMin) * PlotArea.Height))
    End Function

    Friend Function Points(ByVal oSeries As ChartDataSeries) As PointF()
        Dim nCount As Integer = Math.Min(oSeries.X.Values.Length, oSeries.Y.Values.Length)
        Return Enumerable.Range(0, nCount).Select(Function(i) ToPixel(oSeries.X.Values(i), oSeries.Y.Values(i))).ToArray()
    End Function

    ''' <summary>
    ''' The series and point nearest the pixel (x, y) as last drawn, and its distance in pixels;
    ''' False when no point is drawn.
    ''' </summary>
    Public Function CoordToDataIndex(ByVal x As Integer, ByVal y As Integer, ByVal nFocus As CoordinateFocusEnum, ByRef nSeries As Integer, ByRef nPoint As Integer, ByRef nDistance As Integer) As Boolean
        Dim fBest As Double = Double.MaxValue
        If PlotArea.Width <= 0 Then Return False
        For i As Integer = 0 To ChartData.SeriesList.Count - 1
            Dim aptPoints() As PointF = Points(ChartData.SeriesList(i))
            For j As Integer = 0 To aptPoints.Length - 1
                Dim fDX As Double = If(nFocus = CoordinateFocusEnum.YCoord, 0, aptPoints(j).X - x)
                Dim fDY As Double = If(nFocus = CoordinateFocusEnum.XCoord, 0, aptPoints(j).Y - y)
                If Math.Sqrt(fDX * fDX + fDY * fDY) < fBest Then
                    fBest = Math.Sqrt(fDX * fDX + fDY * fDY)
                    nSeries = i
                    nPoint = j
                End If
            Next
        Next
        If fBest = Double.MaxValue Then Return False
        nDistance = CInt(fBest)
        Return True
    End Function

End Class

Public Class ChartData
    Friend Sub New(ByVal oChart As C1Chart)
        SeriesList = New ChartDataSeriesCollection(oChart)
    End Sub

    Public ReadOnly Property SeriesList() As ChartDataSeriesCollection
End Class

Public Class ChartDataSeriesCollection
    Inherits List(Of ChartDataSeries)

    Private ReadOnly moChart As C1Chart

    Friend Sub New(ByVal oChart As C1Chart)
        moChart = oChart
    End Sub

    Public Function AddNewSeries() As ChartDataSeries
        Dim oSeries As New ChartDataSeries(moChart)
        Add(oSeries)
        moChart.Invalidate()
        Return oSeries
    End Function
End Class

Public Class ChartDataSeries
    Friend Sub New(ByVal oChart As C1Chart)
        X = New ChartDataArray(oChart)
        Y = New ChartDataArray(oChart)
    End Sub

    Public ReadOnly Property X() As ChartDataArray
    Public ReadOnly Property Y() As ChartDataArray
    Public ReadOnly Property SymbolStyle() As New ChartSymbolStyle
    Public ReadOnly Property LineStyle() As New ChartLineStyle
End Class

Public Class ChartDataArray
    Private ReadOnly moChart As C1Chart

    Friend Sub New(ByVal oChart As C1Chart)
        moChart = oChart
    End Sub

    Private mafValues() As Double = {}

    ''' <summary>
    ''' The series' values as last copied in.
    ''' </summary>
    Public ReadOnly Property Values() As Double()
        Get
            Return mafValues
        End Get
    End Property

    ''' <summary>
    ''' The series' values from now on: a copy of afValues; the chart is redrawn.
    ''' </summary>
    Public Sub CopyDataIn(ByVal afValues As Array)
        ' CDbl throws on a Date element here, while C1Chart's data arrays accept dates.
        mafValues = afValues.Cast(Of Object).Select(Function(v) CDbl(v)).ToArray()
        moChart.Invalidate()
    End Sub
End Class

Public Class ChartSymbolStyle
    Public Property Color() As Color = Color.Black
    Public Property Shape() As SymbolShapeEnum = SymbolShapeEnum.Dot
    Public Property Size() As Integer = 5
End Class

Public Class ChartLineStyle
    Public Property Color() As Color = Color.Black
    Public Property Pattern() As LinePatternEnum = LinePatternEnum.Solid
End Class
