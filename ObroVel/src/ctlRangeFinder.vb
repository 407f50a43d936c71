''' <summary>
''' A vertical scale of a field's values with an upper and a lower slider bar that the mouse drags.
''' The sliders give values, or with IsUsingPercentages percentages (0 to 100) of the sorted values.
''' </summary>
Public Class ctlRangeFinder
    Inherits UserControl

    ''' <summary>
    ''' MinValue and MaxValue read only the first and last entries, so the scale is right only when
    ''' the array is ascending.
    ''' </summary>
    Private madblDataPoints() As Double = {}
    ''' <summary>
    ''' Slider values are in scale units (already multiplied by Multiplier, or percentages) and are
    ''' rounded to Precision whenever they pass through OnScale.
    ''' </summary>
    Private mdecUpper As Decimal
    Private mdecLower As Decimal
    ''' <summary>
    ''' This is chosen at mouse-down and kept until mouse-up, so one drag never switches to the
    ''' other slider.
    ''' </summary>
    Private mbUpperDragged As Boolean
    ''' <summary>
    ''' This is True from mouse-down to mouse-up. Without it, mouse moves only reach the base
    ''' control.
    ''' </summary>
    Private mbDragging As Boolean

    Public Property GraphicOpacity() As Short = 255
    Public Property Multiplier() As Double = 1
    Public Property Precision() As Integer
    Public Property RangeColor() As Color = Color.LightSteelBlue
    Public Property RangeLowerBarColor() As Color = Color.DarkSlateBlue
    Public Property RangeUpperBarColor() As Color = Color.DarkSlateBlue
    Public Property RangeType() As enuRangeType
    Public Property IsUsingPercentages() As Boolean

    Public Event LowerValueChanged(ByVal sender As Object, ByVal decNewValue As Decimal)
    Public Event UpperValueChanged(ByVal sender As Object, ByVal decNewValue As Decimal)
    Public Event RangeUpdated(ByVal sender As Object, ByVal e As EventArgs)

    Public Sub New()
        DoubleBuffered = True
        BorderStyle = BorderStyle.FixedSingle
    End Sub

    Public ReadOnly Property MinValue() As Double
        Get
            ' With percentages the scale is 0 to 100 whatever the data holds. An empty array gives
            ' the same 0 to 100 scale.
            If IsUsingPercentages OrElse madblDataPoints.Length = 0 Then Return 0
            Return madblDataPoints(0) * Multiplier
        End Get
    End Property

    Public ReadOnly Property MaxValue() As Double
        Get
            If IsUsingPercentages OrElse madblDataPoints.Length = 0 Then Return 100
            Return madblDataPoints(madblDataPoints.Length - 1) * Multiplier
        End Get
    End Property

    Public Property ValueUpperSlider() As Decimal
        Get
            Return mdecUpper
        End Get
        Set(ByVal Value As Decimal)
            mdecUpper = Value
            Invalidate()
        End Set
    End Property

    Public Property ValueLowerSlider() As Decimal
        Get
            Return mdecLower
        End Get
        Set(ByVal Value As Decimal)
            mdecLower = Value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Puts the sliders on the whole scale.
    ''' </summary>
    Public Sub Initialize()
        SetPositionsFromValues(MinValue, MaxValue, True)
    End Sub

    ''' <summary>
    ''' Nothing becomes an empty array. The sliders then go back to the whole scale, so old slider
    ''' values never carry over to new data.
    ''' </summary>
    Public Sub SetDataPoints(ByVal adblDataPoints() As Double)
        madblDataPoints = If(adblDataPoints, New Double() {})
        Initialize()
    End Sub

    ''' <summary>
    ''' Sets both sliders, each kept on the scale; bLowerFirst keeps the lower value when they cross.
    ''' </summary>
    Public Sub SetPositionsFromValues(ByVal dblLower As Double, ByVal dblUpper As Double, ByVal bLowerFirst As Boolean)
        ' Both values are clamped into MinValue..MaxValue and rounded before they are compared.
        Dim decLower As Decimal = OnScale(dblLower), decUpper As Decimal = OnScale(dblUpper)
        If decLower > decUpper Then
            ' For lower 30 and upper 20, bLowerFirst makes both 30; otherwise both become 20.
            If bLowerFirst Then decUpper = decLower Else decLower = decUpper
        End If
        mdecLower = decLower
        mdecUpper = decUpper
        Invalidate()
    End Sub

    Private Function OnScale(ByVal dblValue As Double) As Decimal
        ' On a 0..100 scale with Precision 1, 123.4 clamps to 100 and 12.37 rounds to 12.4.
        Return CDec(Math.Round(Math.Min(Math.Max(dblValue, MinValue), MaxValue), Precision))
    End Function

    Private Function ValueToY(ByVal decValue As Decimal) As Integer
        ' A flat scale (one value, or all values equal) has no span to divide by, so every value
        ' is drawn on the bottom row.
        If MaxValue <= MinValue Then Return Height - 1
        ' Y grows downward, so the maximum maps to row 0 and the minimum to Height - 1. For Height
        ' 101 and a 0..100 scale, value 25 gives 100 * 0.75 = 75.
        Return CInt((Height - 1) * (1 - (CDbl(decValue) - MinValue) / (MaxValue - MinValue)))
    End Function

    Private Function YToValue(ByVal nY As Integer) As Decimal
        ' This is the inverse of ValueToY. Math.Max keeps a one-pixel-high control from dividing
        ' by zero, and OnScale pulls a pointer outside the control back onto the scale.
        Return OnScale(MinValue + (1 - nY / Math.Max(Height - 1, 1)) * (MaxValue - MinValue))
    End Function

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        ' With only a lower bound the band reaches the top edge; with only an upper bound it
        ' reaches the bottom edge.
        Dim nTop As Integer = If(RangeType = enuRangeType.enuLowerRangeOnly, 0, ValueToY(mdecUpper))
        Dim nBottom As Integer = If(RangeType = enuRangeType.enuUpperRangeOnly, Height - 1, ValueToY(mdecLower))
        Using oRange As New SolidBrush(Color.FromArgb(GraphicOpacity, RangeColor))
            ' A height of at least 1 keeps the band visible when both sliders sit on the same row.
            e.Graphics.FillRectangle(oRange, 0, nTop, Width, Math.Max(nBottom - nTop, 1))
        End Using
        If RangeType <> enuRangeType.enuLowerRangeOnly Then
            Using oBar As New Pen(RangeUpperBarColor, 3)
                e.Graphics.DrawLine(oBar, 0, nTop, Width, nTop)
            End Using
        End If
        If RangeType <> enuRangeType.enuUpperRangeOnly Then
            Using oBar As New Pen(RangeLowerBarColor, 3)
                e.Graphics.DrawLine(oBar, 0, nBottom, Width, nBottom)
            End Using
        End If
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        mbDragging = True
        Select Case RangeType
            Case enuRangeType.enuUpperRangeOnly : mbUpperDragged = True
            Case enuRangeType.enuLowerRangeOnly : mbUpperDragged = False
            ' With two sliders, the one nearer the pointer is dragged, and a tie picks the upper
            ' one.
            Case Else : mbUpperDragged = Math.Abs(e.Y - ValueToY(mdecUpper)) <= Math.Abs(e.Y - ValueToY(mdecLower))
        End Select
        ' The click itself already moves the chosen slider to the pointer.
        OnMouseMove(e)
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        If Not mbDragging Then Exit Sub
        Dim decValue As Decimal = YToValue(e.Y)
        If mbUpperDragged Then
            ' The upper slider cannot go below the lower one unless there is no lower bound, and
            ' the next branch does the same for the lower slider. Setting through the property
            ' repaints, and the value event fires on every move.
            ValueUpperSlider = Math.Max(decValue, If(RangeType = enuRangeType.enuUpperRangeOnly, decValue, mdecLower))
            RaiseEvent UpperValueChanged(Me, mdecUpper)
        Else
            ValueLowerSlider = Math.Min(decValue, If(RangeType = enuRangeType.enuLowerRangeOnly, decValue, mdecUpper))
            RaiseEvent LowerValueChanged(Me, mdecLower)
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        ' RangeUpdated fires once per drag, at release, while the value events fire on every move.
        If mbDragging Then RaiseEvent RangeUpdated(Me, EventArgs.Empty)
        mbDragging = False
    End Sub

End Class
