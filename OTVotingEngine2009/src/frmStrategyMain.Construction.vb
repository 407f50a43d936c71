Option Strict Off
Option Explicit On

''' <summary>
''' What the flowchart editor's pieces use and none of them holds.
''' </summary>
Partial Friend Class frmStrategyMain
    Inherits ObroVia.frmBase

    ' Zoom steps taken out; with mnZoomInCount it always adds up to 5.
    Private mnZoomOutCount As Integer

    ''' <summary>
    ''' The flowchart starts at its largest zoom level (mnZoomInCount 5): the spacings at the
    ''' caps InitDrawing keeps them under, and the font of zoom level 5.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        mnCurrentBlockWidth = 100
        mnCurrentBlockHeight = 48
        mnSpacingX = 25
        mnSpacingY = 25
        mnArrowSize = 4
        mnVerticalLineOffSet = ORIG_VERT_OFFSET
        mnLineSpacingX = ORIG_LINE_SPACING_X
        mnLineSpacingY = ORIG_LINE_SPACING_Y
        mfFontSize = 7.5
        mbPaintFlowChart = True
    End Sub

    ''' <summary>
    ''' The arrow head where a block's line meets the block it feeds, at (nPosX2, nPosY).
    ''' </summary>
    Private Sub DrawArrow(ByVal oBlock As ctlBlock, ByVal oGraphics As Graphics, ByVal oPen As Pen, ByVal nPosX1 As Integer, ByVal nPosX2 As Integer, ByVal nPosY As Integer)
        Using oBrush As New SolidBrush(oPen.Color)
            oGraphics.FillPolygon(oBrush, New Point() {New Point(nPosX2, nPosY), New Point(nPosX2 - mnArrowSize * 2, nPosY - mnArrowSize), New Point(nPosX2 - mnArrowSize * 2, nPosY + mnArrowSize)})
        End Using
    End Sub

End Class
