Option Strict Off
Option Explicit On

Imports C1.Win.C1Chart

' Stand-in for ComponentOne's 3D chart for Windows Forms (C1.Win.C1Chart3D), which can't be had
' here. A Windows Forms control that draws the grid of values it is given as a surface (or bars,
' or points) seen from the view's rotation, its cells filled with the colour of their contour
' zone, and finds the grid point under the mouse. Line patterns are the 2D chart's. The
' designer's property bag is kept but not used.

''' <summary>
''' A 3D chart of one chart group.
''' </summary>
Public Class C1Chart3D
    Inherits Control
    Implements System.ComponentModel.ISupportInitialize

    Public Property PropBag() As String
    Public ReadOnly Property ChartArea() As New Chart3DArea
    Public ReadOnly Property Header() As New Title
    Public ReadOnly Property Footer() As New Title
    Public ReadOnly Property ChartGroups() As New List(Of Chart3DGroup)

    Public Sub New()
        DoubleBuffered = True
        ResizeRedraw = True
        BackColor = Color.White
        ChartGroups.Add(New Chart3DGroup(Me))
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
    ''' Draws the grid into rcBounds, the far cells first, with the axis titles, the header and
    ''' the footer.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics, ByVal rcBounds As Rectangle)
        Dim oGroup As Chart3DGroup = ChartGroups(0)
        Dim nLine As Integer = CInt(Font.GetHeight(g)) + 2
        Dim nFooter As Integer = If(Footer.Visible, nLine * Footer.Text.Split(ControlChars.Lf).Length, 0)

        g.FillRectangle(New SolidBrush(BackColor), rcBounds)
        If Header.Visible Then g.DrawString(Header.Text, Font, Brushes.Black, rcBounds.Left + 4, rcBounds.Top + 4)
        If Footer.Visible Then g.DrawString(Footer.Text, Font, Brushes.Black, rcBounds.Left + 4, rcBounds.Bottom - nFooter)
        g.DrawString(ChartArea.AxisX.Text & " / " & ChartArea.AxisY.Text & " / " & ChartArea.AxisZ.Text, Font, Brushes.Gray, rcBounds.Left + 4, rcBounds.Top + 4 + If(Header.Visible, nLine, 0))
        oGroup.ChartData.Layout(Rectangle.FromLTRB(rcBounds.Left + 20, rcBounds.Top + 2 * nLine + 10, rcBounds.Right - 20, rcBounds.Bottom - nFooter - 10))

        Dim oData As Chart3DData = oGroup.ChartData
        Dim colCells As New List(Of Tuple(Of Double, PointF(), Double))
        For i As Integer = 0 To oData.Columns - 1
            For j As Integer = 0 To oData.Rows - 1
                If oGroup.ChartType = Chart3DTypeEnum.Surface Then
                    If i < oData.Columns - 1 AndAlso j < oData.Rows - 1 AndAlso oData.HasValue(i, j) AndAlso oData.HasValue(i + 1, j) AndAlso oData.HasValue(i, j + 1) AndAlso oData.HasValue(i + 1, j + 1) Then
                        Dim aCorners() As Integer = {i, j, i + 1, j, i + 1, j + 1, i, j + 1}
                        Dim apt(3) As PointF
                        Dim fDepth As Double, fZ As Double
                        For k As Integer = 0 To 3
                            apt(k) = oData.Pixel(aCorners(2 * k), aCorners(2 * k + 1), fDepth)
                            fZ += oData.Z(aCorners(2 * k), aCorners(2 * k + 1)) / 4
                        Next
                        colCells.Add(Tuple.Create(fDepth, apt, fZ))
                    End If
                ElseIf oData.HasValue(i, j) Then
                    Dim fDepth As Double
                    Dim pt As PointF = oData.Pixel(i, j, fDepth)
                    Dim ptBase As PointF = oData.Pixel(i, j, fDepth, True)
                    colCells.Add(Tuple.Create(fDepth, If(oGroup.ChartType = Chart3DTypeEnum.Bar, {pt, ptBase}, {pt}), oData.Z(i, j)))
                End If
            Next
        Next

        For Each oCell In colCells.OrderByDescending(Function(o) o.Item1)
            Dim oColor As Color = oGroup.Contour.ZoneColor(oCell.Item3, oData.ZMin, oData.ZMax)
            Select Case oCell.Item2.Length
                Case 4
                    g.FillPolygon(New SolidBrush(oColor), oCell.Item2)
                    g.DrawPolygon(New Pen(oGroup.Elevation.MeshTopColor), oCell.Item2)
                Case 2
                    g.DrawLine(New Pen(oColor, 5), oCell.Item2(0), oCell.Item2(1))
                Case Else
                    g.FillEllipse(New SolidBrush(oColor), oCell.Item2(0).X - 3, oCell.Item2(0).Y - 3, 6, 6)
            End Select
        Next
    End Sub

End Class

Public Enum Chart3DTypeEnum
    Bar = 0
    Surface = 1
    Scatter = 2
End Enum

Public Enum TextRotationEnum
    AutomaticText = 0
    HorizontalText = 1
End Enum

Public Enum ZoneMethodEnum
    Contours = 0
    Zones = 1
End Enum

Public Class Chart3DArea
    Public ReadOnly Property View() As New Chart3DView
    Public ReadOnly Property AxisX() As New Chart3DAxis
    Public ReadOnly Property AxisY() As New Chart3DAxis
    Public ReadOnly Property AxisZ() As New Chart3DAxis
End Class

''' <summary>
''' The view: RotationZ turns the grid about the vertical axis, RotationX is the elevation of the
''' eye (90 looks from straight above), in degrees.
''' </summary>
Public Class Chart3DView
    Public Property RotationX() As Single = 45
    Public Property RotationZ() As Single = 45
    Public Property TextRotation() As TextRotationEnum
End Class

Public Class Chart3DAxis
    Inherits Axis

    Public Property AnnoRotated() As Boolean
End Class

Public Class Chart3DGroup
    Friend Sub New(ByVal oChart As C1Chart3D)
        ChartData = New Chart3DData(oChart)
    End Sub

    Public Property ChartType() As Chart3DTypeEnum = Chart3DTypeEnum.Surface
    Public ReadOnly Property ChartData() As Chart3DData
    Public ReadOnly Property Contour() As New Chart3DContour
    Public ReadOnly Property Elevation() As New Chart3DElevation
    Public ReadOnly Property Surface() As New Chart3DSurface
End Class

''' <summary>
''' NumLevels zones between the lowest and the highest value, each with its style.
''' </summary>
Public Class Chart3DContour
    Private mnLevels As Integer

    Public Property IsContoured() As Boolean
    Public Property IsZoned() As Boolean
    Public Property ZoneMethod() As ZoneMethodEnum
    Public ReadOnly Property Levels() As New List(Of Chart3DContourLevel)

    Public Property NumLevels() As Integer
        Get
            Return mnLevels
        End Get
        Set(ByVal nValue As Integer)
            mnLevels = nValue
            While Levels.Count < nValue
                Levels.Add(New Chart3DContourLevel)
            End While
        End Set
    End Property

    Friend Function ZoneColor(ByVal fZ As Double, ByVal fMin As Double, ByVal fMax As Double) As Color
        If Not IsZoned OrElse mnLevels = 0 Then Return Color.LightGray
        Dim nLevel As Integer = If(fMax > fMin, CInt(Math.Floor((fZ - fMin) / (fMax - fMin) * mnLevels)), 0)
        Return Levels(Math.Max(0, Math.Min(mnLevels - 1, nLevel))).Style.FillColor
    End Function
End Class

Public Class Chart3DContourLevel
    Public ReadOnly Property Style() As New Chart3DContourStyle
End Class

Public Class Chart3DContourStyle
    Public ReadOnly Property LineStyle() As New ChartLineStyle
    Public Property FillColor() As Color = Color.LightGray
End Class

Public Class Chart3DElevation
    Public Property MeshTopColor() As Color = Color.Black
    Public Property MeshBottomColor() As Color = Color.Black
End Class

Public Class Chart3DSurface
    Public Property ColumnMeshFilter() As Integer
    Public Property RowMeshFilter() As Integer
End Class

''' <summary>
''' Values on a regular grid: column i is at X = x0 + i * dx, row j at Y = y0 + j * dy. Cells
''' holding Hole are not drawn.
''' </summary>
Public Class Chart3DDataSetGrid
    Public Sub New(ByVal x0 As Double, ByVal y0 As Double, ByVal dx As Double, ByVal dy As Double, ByVal afZ As Array)
        Me.X0 = x0
        Me.Y0 = y0
        Me.DX = dx
        Me.DY = dy
        Values = afZ
    End Sub

    Public ReadOnly Property X0() As Double
    Public ReadOnly Property Y0() As Double
    Public ReadOnly Property DX() As Double
    Public ReadOnly Property DY() As Double
    Public ReadOnly Property Values() As Array
    Public Property Hole() As Double = Double.NaN
End Class

''' <summary>
''' The grid shown, and where the last Draw put each of its points.
''' </summary>
Public Class Chart3DData
    Private ReadOnly moChart As C1Chart3D
    Private moGrid As Chart3DDataSetGrid
    Private mrcPlot As Rectangle

    Friend Sub New(ByVal oChart As C1Chart3D)
        moChart = oChart
    End Sub

    Public Property SetGrid() As Chart3DDataSetGrid
        Get
            Return moGrid
        End Get
        Set(ByVal oGrid As Chart3DDataSetGrid)
            moGrid = oGrid
            moChart.Invalidate()
        End Set
    End Property

    Friend ReadOnly Property Columns() As Integer
        Get
            Return If(moGrid Is Nothing, 0, moGrid.Values.GetLength(0))
        End Get
    End Property

    Friend ReadOnly Property Rows() As Integer
        Get
            Return If(moGrid Is Nothing OrElse moGrid.Values.Rank < 2, 0, moGrid.Values.GetLength(1))
        End Get
    End Property

    Friend Function Z(ByVal i As Integer, ByVal j As Integer) As Double
        Return CDbl(moGrid.Values.GetValue(i, j))
    End Function

    Friend Function HasValue(ByVal i As Integer, ByVal j As Integer) As Boolean
        Return Z(i, j) <> moGrid.Hole
    End Function

    Friend Property ZMin() As Double
    Friend Property ZMax() As Double

    Friend Sub Layout(ByVal rcPlot As Rectangle)
        Dim colZ As New List(Of Double)
        mrcPlot = rcPlot
        For i As Integer = 0 To Columns - 1
            For j As Integer = 0 To Rows - 1
                If HasValue(i, j) Then colZ.Add(Z(i, j))
            Next
        Next
        ZMin = If(colZ.Count > 0, colZ.Min(), 0)
        ZMax = If(colZ.Count > 0, colZ.Max(), 1)
    End Sub

    ''' <summary>
    ''' The pixel of grid point (i, j) (at the bottom of the box with bBase), and its depth: the
    ''' larger, the farther from the eye.
    ''' </summary>
    Friend Function Pixel(ByVal i As Integer, ByVal j As Integer, ByRef fDepth As Double, Optional ByVal bBase As Boolean = False) As PointF
        Dim fX As Double = If(Columns > 1, 2.0 * i / (Columns - 1) - 1, 0)
        Dim fY As Double = If(Rows > 1, 2.0 * j / (Rows - 1) - 1, 0)
        Dim fZ As Double = If(bBase OrElse ZMax <= ZMin, -1, 2 * (Z(i, j) - ZMin) / (ZMax - ZMin) - 1)
        Dim fTurn As Double = moChart.ChartArea.View.RotationZ * Math.PI / 180
        Dim fTilt As Double = moChart.ChartArea.View.RotationX * Math.PI / 180
        Dim fXr As Double = fX * Math.Cos(fTurn) - fY * Math.Sin(fTurn)
        Dim fYr As Double = fX * Math.Sin(fTurn) + fY * Math.Cos(fTurn)
        Dim fScale As Double = Math.Min(mrcPlot.Width, mrcPlot.Height) / 3.2
        fDepth = fYr * Math.Cos(fTilt) - fZ * Math.Sin(fTilt)
        Return New PointF(CSng(mrcPlot.Left + mrcPlot.Width / 2 + fXr * fScale),
                          CSng(mrcPlot.Top + mrcPlot.Height / 2 - (fYr * Math.Sin(fTilt) + fZ * Math.Cos(fTilt)) * fScale))
    End Function

    ''' <summary>
    ''' The X, Y and value of the grid point drawn within 10 pixels of (nX, nY); False when none is.
    ''' </summary>
    Public Function CoordToDataCoord(ByVal nX As Integer, ByVal nY As Integer, ByRef x As Single, ByRef y As Single, ByRef z As Single) As Boolean
        Dim fBest As Double = 10
        Dim bFound As Boolean
        For i As Integer = 0 To Columns - 1
            For j As Integer = 0 To Rows - 1
                If Not HasValue(i, j) Then Continue For
                Dim fDepth As Double
                Dim pt As PointF = Pixel(i, j, fDepth)
                Dim fDistance As Double = Math.Sqrt((pt.X - nX) ^ 2 + (pt.Y - nY) ^ 2)
                If fDistance <= fBest Then
                    fBest = fDistance
                    bFound = True
                    x = CSng(moGrid.X0 + i * moGrid.DX)
                    y = CSng(moGrid.Y0 + j * moGrid.DY)
                    z = CSng(Me.Z(i, j))
                End If
            Next
        Next
        Return bFound
    End Function
End Class
