Option Strict Off
Option Explicit On

Imports OTVotingEngineResource2009
Imports ObroVia
Imports OTStops2009
Imports OTDataStoreAPI2009
Imports BradaTia
Imports System.Drawing.Drawing2D
Imports OTEditor2009

Partial Friend Class frmStrategyMain
    Inherits ObroVia.frmBase
#Region " Windows Form Designer generated code "
#End Region
    ''' <summary>
    ''' This is also the cap InitDrawing applies to mnVerticalLineOffSet, which ProcessTree uses
    ''' from the third child on.
    ''' </summary>
    Private Const ORIG_VERT_OFFSET As Integer = 34 'this is the offset moving down the vertical line

    Private mdtTimeFrames As DataTable

    Private moDragCursor As Cursor
    Private mnArrowSize As Integer
    Private mnSpacingX As Integer                               'horizontal spacing while laying out the strategy tree
    Private mnSpacingY As Integer                               'vertical spacing while laying out the strategy tree
    Private mnLineSpacingX As Integer                           'horizontal line spacing
    Private mnLineSpacingY As Integer                           'vertical line spacing
    Private mnVerticalLineOffSet As Integer
    Private mnZoomInCount As Integer                            'used in determining how much to offset when the user wants to zoom in/out
    Private mfFontSize As Single

#Region "Flowchart Methods"
    Private Sub cmdProbeBack_Click(sender As Object, e As System.EventArgs) Handles cmdProbeBack.Click
        Dim sNativeStack As String

        sNativeStack = String.Empty
        ' The Catch below uses an exception filter, which runs before the stack unwinds. That is
        ' when GetExceptionPointers can still see the exception in flight. Exceptions for which
        ' the filter returns False are not caught here.
        Try
            ' Record 0 is the first record, so there is nothing to step back to.
            If mnRec <= 0 Then Exit Sub

            Terminate()

            ' Probe mode is re-entered one record earlier with the same paths, tree, time frames
            ' and data objects. Terminate runs first so the current session is closed before the
            ' new one starts.
            InitVoteProbeMode(msStrategyPath, msProfilePath, msResultsPath, moTree, msProfileName, msStrategyName, mcolAllTimeFrames, mcolEnabledTimeFrames, mbAllTimeFrames, Text, moDP, moSignals, moSymbol, moResult, mnRec - 1)

        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, True)
        End Try
    End Sub

    Private Sub tdbTimeFrames_BeforeColUpdate(sender As Object, e As C1.Win.C1TrueDBGrid.BeforeColUpdateEventArgs) Handles tdbTimeframes.BeforeColUpdate
        Dim sNativeStack As String
        Dim sFldName As String

        sNativeStack = String.Empty
        Try
            With tdbTimeframes
                sFldName = e.Column.DataColumn.DataField
                ' The new text is checked against the type of the DataTable column behind this
                ' grid column. On failure the cell text is put back to the old value.
                If Not CGrid.ValidateGridData(e, mdtTimeFrames.Columns(sFldName).DataType, .Columns(e.ColIndex).Text) Then
                    .Columns(e.ColIndex).Text = CStr(e.OldValue)
                    Exit Sub
                End If
            End With
        Catch ex As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack, True)
        End Try
    End Sub
#End Region

#Region " FlowChart Routines "

    ''' <summary>
    ''' The whole tree is laid out in two passes, measuring first and then placing. sUniqueID picks
    ''' one block to show without a description; an empty string picks none.
    ''' </summary>
    Private Sub InitDrawing(ByVal sUniqueID As String)
        Dim nMaxX As Integer
        Dim nMaxY As Integer
        Dim oSize As System.Drawing.Size

        'might need to scroll
        oSize = New System.Drawing.Size(mnCurrentBlockWidth, mnCurrentBlockHeight)

        'validate values to ensure that they do not exceed original settings
        If mnSpacingY > 25 Then mnSpacingY = 25
        ' The spacings, arrow size and line offsets are capped at their original values before
        ' layout; smaller values pass through unchanged.
        If mnSpacingX > 25 Then mnSpacingX = 25
        If mnArrowSize > 4 Then mnArrowSize = 4
        If mnVerticalLineOffSet > ORIG_VERT_OFFSET Then mnVerticalLineOffSet = ORIG_VERT_OFFSET
        If mnLineSpacingX > ORIG_LINE_SPACING_X Then mnLineSpacingX = ORIG_LINE_SPACING_X
        If mnLineSpacingY > ORIG_LINE_SPACING_Y Then mnLineSpacingY = ORIG_LINE_SPACING_Y

        ' Layout is suspended while the blocks are added, and Refresh repaints once they are all
        ' in place.
        pnlFlowChart.SuspendLayout()
        If Not moTree Is Nothing Then
            ' The first pass only measures. With bDetermineSize True no control is added and
            ' nothing goes into mcolStrategies. nMaxX and nMaxY start at zero and are passed ByRef
            ' to collect the extents.
            ProcessTree(moTree, New Point(0, 0), oSize, New Point(mnCurrentBlockWidth + mnSpacingX, 0), True, nMaxX, nMaxY, sUniqueID, 0)
            ' The second pass places the blocks. Children are laid out to the left of their
            ' parent, so the first pass leaves nMaxX at the most negative X reached. Starting the
            ' root at -nMaxX + 10 moves the whole tree right so that the leftmost block lands 10
            ' pixels in. For example, if the leftmost block ended at -310, the root starts at 320
            ' and that block at 10.
            ProcessTree(moTree, New Point(-nMaxX + ORIG_LINE_SPACING_Y, ORIG_LINE_SPACING_Y), oSize, New Point(mnCurrentBlockWidth + mnSpacingX, 0), False, 0, 0, sUniqueID, 0)
        End If
        pnlFlowChart.Refresh()
        pnlFlowChart.ResumeLayout()
    End Sub

    ''' <summary>
    ''' One node and its subtree are laid out recursively, growing leftwards from oPosition.
    ''' oConnectTo is where this block's connecting line ends, relative to the block.
    ''' </summary>
    Private Sub ProcessTree(ByVal oTree As CVotingTree, _
                            ByVal oPosition As Point, _
                            ByVal oSize As Size, _
                            ByVal oConnectTo As Point, _
                            ByVal bDetermineSize As Boolean, _
                            ByRef nMaxX As Integer, _
                            ByRef nMaxY As Integer, _
                            ByVal sUniqueID As String, _
                            ByVal nLevel As Integer)
        Dim i As Integer
        Dim nX As Integer
        Dim nY As Integer
        Dim nVertSize As Integer
        Dim oPos As Point                   'current position
        Dim sDescription As String          'current object description
        Dim oBlock As ctlBlock
        Dim oNewConnect As Point

        oPos = oPosition
        'get the description value
        sDescription = ""

        ' A node without a block is skipped together with all its children.
        If oTree.moBlock Is Nothing Then
            Return
        End If

        nMaxY = 0
        oBlock = New ctlBlock
        sDescription = oTree.moBlock.Description
        'check to see if the block is already in the strategy
        If Len(sUniqueID) > 0 Then
            If oTree.moBlock.UniqueID = sUniqueID Then
                sDescription = ""
            End If
        End If

        'initialize the object
        oBlock.Initialize(
            oTree.moBlock.UniqueID,
            sDescription,
            oConnectTo,
            nLevel,
            Not ((Not Me.mdelAddParam Is Nothing) OrElse (Not mbEditMode)))
        oBlock.Size = oSize 'we set the size because it will add children (if the parent has children)
        oBlock.Location = oPosition
        oBlock.lblType.Font = New System.Drawing.Font(oBlock.Font.FontFamily, mfFontSize, FontStyle.Bold, GraphicsUnit.Point)
        oBlock.lblDescription.Font = New System.Drawing.Font(oBlock.Font.FontFamily, mfFontSize, FontStyle.Regular, GraphicsUnit.Point)

        If oPosition.X < nMaxX Then
            nMaxX = oPosition.X
        End If

        If oPosition.Y > nMaxY Then
            nMaxY = oPosition.Y
        End If

        If Not bDetermineSize Then
            pnlFlowChart.Controls.Add(oBlock)

            AddHandler oBlock.DoubleClick, AddressOf BlockDoubleClick
            AddHandler oBlock.MouseUp, AddressOf BlockMouseUp
            AddHandler oBlock.MouseDown, AddressOf BlockMouseDown
            AddHandler oBlock.MouseMove, AddressOf BlockMouseMove
            AddHandler oBlock.DeleteBlock, AddressOf DeleteBlock
            AddHandler oBlock.CopyBlock, AddressOf BlockCopy
            AddHandler oBlock.PasteBlock, AddressOf BlockPaste
            ' mcolStrategies is a SortedList, so Add throws if the UniqueID is already there. Each
            ' block ID must occur only once in the tree, and the list must not still hold entries
            ' from an earlier placement pass.
            mcolStrategies.Add(oTree.moBlock.UniqueID, oTree.moBlock)
        End If

        'Offset the position to travel down the tree (to the left)
        oPosition.Offset(-(oBlock.Size.Width + mnSpacingX), 0)

        'now recurse through the tree
        For i = 0 To oTree.maoTree.Length - 1
            'determine the connection point for the line (this should be the first position)
            nX = i * mnLineSpacingX
            ' The first two children step down by mnLineSpacingY per index, and every later child
            ' uses the fixed mnVerticalLineOffSet; X always steps by mnLineSpacingX. With the
            ' original spacings 15, 10 and 34, children 0 to 3 get (0,0), (15,10), (30,34) and
            ' (45,34). IIf evaluates both branches and returns Object, hence the CInt.
            nY = CInt(IIf(i < 2, i * mnLineSpacingY, mnVerticalLineOffSet))
            'determine the connection point to use to add a connecting line (should be the center of the current object
            oNewConnect = New Point(oPos.X - oPosition.X + nX, oPos.Y - oPosition.Y + nY)
            GetVerticalSize(oTree.maoTree(i), nVertSize)
            ProcessTree(oTree.maoTree(i), oPosition, oSize, oNewConnect, bDetermineSize, nMaxX, nMaxY, sUniqueID, i)
            ' Only the first child reserves extra height for its own subtree, using nVertSize from
            ' GetVerticalSize. Later siblings move down by one block height plus the spacing.
            If i = 0 Then
                oPosition.Offset(0, oBlock.Size.Height + mnSpacingY + nVertSize)
            Else
                oPosition.Offset(0, oBlock.Size.Height + mnSpacingY)
            End If
        Next i

        'the measuring pass does not keep the block, so release it and its fonts
        If bDetermineSize Then
            oBlock.lblType.Font.Dispose()
            oBlock.lblDescription.Font.Dispose()
            oBlock.Dispose()
        End If

    End Sub

    Private Sub GetVerticalSize(ByVal oTree As CVotingTree, ByRef nSize As Integer)
        Dim i As Integer

        ' nSize is only added to, never reset, across the whole subtree. The first child at each
        ' level adds nothing of its own; each further child adds one block height plus mnSpacingX.
        For i = 0 To oTree.maoTree.Length - 1
            GetVerticalSize(oTree.maoTree(i), nSize)
            If i > 0 Then
                nSize = nSize + (mnCurrentBlockHeight + mnSpacingX)
            End If
        Next i
    End Sub

    ''' <summary>
    ''' This draws the drag outline at the cursor, or erases it if it is already drawn at the same
    ''' spot, and updates whether a drop is allowed.
    ''' </summary>
    Private Sub DrawReversibleRect()
        'handles drawing the reversible block when the user tries to move a block

        Dim nLeft As Integer 'offset to the left (so the cursor is in the middle of the block when it is being dragged)
        Dim nTop As Integer 'offset to the top (so the cursor is in the middle of the block when it is being dragged)
        Dim oUL As Point
        Dim oUR As Point
        Dim oLL As Point
        Dim oLR As Point

        'offset by half the block width and height (unless the block is larger than the normal size
        nTop = mnCurrentBlockHeight \ 2
        nLeft = mnCurrentBlockWidth \ 2

        ' The points are converted to screen coordinates because reversible lines are drawn on the
        ' screen, not on the panel.
        oUL = pnlFlowChart.PointToScreen(New Point(mnX - mnOffsetX, mnY - mnOffsetY))
        oUR = pnlFlowChart.PointToScreen(New Point((mnX - mnOffsetX) + mnCurrentBlockWidth, mnY - mnOffsetY))
        oLL = pnlFlowChart.PointToScreen(New Point((mnX - mnOffsetX), (mnY - mnOffsetY) + mnCurrentBlockHeight))
        oLR = pnlFlowChart.PointToScreen(New Point((mnX - mnOffsetX) + mnCurrentBlockWidth, (mnY - mnOffsetY) + mnCurrentBlockHeight))
        ' DrawReversibleLine inverts screen pixels, so drawing the same outline again with the
        ' same mnX, mnY and offsets erases it. The outline must be drawn a second time to clear it
        ' before any of those values change.
        System.Windows.Forms.ControlPaint.DrawReversibleLine(oUL, oUR, Color.Black)
        System.Windows.Forms.ControlPaint.DrawReversibleLine(oUL, oLL, Color.Black)
        System.Windows.Forms.ControlPaint.DrawReversibleLine(oLL, oLR, Color.Black)
        System.Windows.Forms.ControlPaint.DrawReversibleLine(oUR, oLR, Color.Black)

        ' Only the centre of the dragged outline decides whether a drop is allowed. Outside the
        ' panel bounds DropSupported is cleared and the cursor is left as it is.
        If mnX - mnOffsetX + nLeft >= pnlFlowChart.Left + pnlFlowChart.Width Or mnX - mnOffsetX + nLeft <= pnlFlowChart.Left Or _
           mnY - mnOffsetY + nTop >= pnlFlowChart.Bottom Or mnY - mnOffsetY + nTop <= pnlFlowChart.Top Then
            ObroVia.modMain.goMouse.DropSupported = False
        Else
            ObroVia.modMain.goMouse.DropSupported = True
            System.Windows.Forms.Cursor.Current = moDragCursor
        End If
    End Sub

    Private Sub HighlightBlock(ByVal sBlockID As String)
        Dim oControl As Control
        Dim oGraphics As Graphics
        Dim oPen As Pen
        Dim oSize As New System.Drawing.Size
        Dim oPoint As Point
        Dim oRectangle As New Rectangle
        Dim nWidth As Integer

        For Each oControl In pnlFlowChart.Controls
            'check to see if the control is the one the user clicked on
            If oControl.Name = sBlockID Then
                ' Drawing through CreateGraphics is not kept, so the highlight disappears at the
                ' panel's next repaint. The rectangle starts one pixel outside the block and uses
                ' the standard block size, not the control's own size.
                oGraphics = pnlFlowChart.CreateGraphics()
                oPen = New Pen(Color.Black, 2)
                nWidth = 2
                oSize = New System.Drawing.Size(mnCurrentBlockWidth + nWidth, mnCurrentBlockHeight + nWidth)
                oPoint = New Point(oControl.Location.X - 1, oControl.Location.Y - 1)
                pnlFlowChart.SuspendLayout()
                oRectangle = New Rectangle(oPoint, oSize)
                oGraphics.DrawRectangle(oPen, oRectangle)
                pnlFlowChart.ResumeLayout()
                oPen.Dispose()
                oGraphics.Dispose()
                Exit For
            End If
        Next
    End Sub

    Private Sub DrawConnectingLine(ByVal oBlock As ctlBlock, _
                                   ByVal oGraphics As Graphics, _
                                   ByVal oPen As Pen, _
                                   ByVal nPosX1 As Integer, _
                                   ByVal nPosX2 As Integer, _
                                   ByVal nPosY As Integer)
        With oBlock
            ' A zero ConnectOffsetY draws one straight line from the block's right centre to the
            ' connect point. Otherwise it draws an elbow: right to nPosX1, then vertically to
            ' nPosY.
            If .ConnectOffsetY <> 0 Then
                'draw the line connecting the block to the line
                oGraphics.DrawLine(oPen, .Left + .Width, .Top + .Height \ 2, nPosX1, .Top + .Height \ 2)
                oGraphics.DrawLine(oPen, nPosX1, .Top + .Height \ 2, nPosX1, nPosY)
                ' The horizontal leg to nPosX2 is drawn only for levels 0 and 1. ProcessTree
                ' passes each child's index among its siblings as the level.
                If .Level < 2 Then
                    oGraphics.DrawLine(oPen, nPosX1, nPosY, nPosX2, nPosY)
                End If
            Else
                oGraphics.DrawLine(oPen, .Left + .Width, .Top + .Height \ 2, nPosX2, nPosY)
            End If
        End With
    End Sub

    ''' <summary>
    ''' The brush is created and disposed here; the graphics object belongs to the caller.
    ''' </summary>
    Private Sub DrawSignalForBlock(ByVal oBlock As ctlBlock, ByVal oGraphics As Graphics)
        Dim oPoint(2) As PointF
        Dim nAddValue As Integer = 2
        Dim nArrowSize As Integer
        Dim oBrush As SolidBrush

        oBrush = New SolidBrush(Color.Black)

        ' This simplifies to mnZoomInCount + 5, so a zoom count of 0 gives 5-pixel arrows and 3
        ' gives 8.
        nArrowSize = (mnZoomInCount * 2 + 5) - mnZoomInCount

        'draw the arrow
        With oBlock
            oPoint(0).X = .Left + .Width + nAddValue
            ' CInt rounds half to even, so a size of 5 puts the tip 2 pixels in and a size of 7
            ' puts it 4 pixels in.
            oPoint(1).X = .Left + .Width + nAddValue + CInt(nArrowSize / 2)
            oPoint(2).X = .Left + .Width + nAddValue + nArrowSize
            ' Buy and sell are tested separately, so one block may show both arrows. Buy is a
            ' green upward triangle 2 pixels above the right centre; sell is a red downward one 2
            ' pixels below.
            If .FirstSignal = enuSignals.BuySignal Or .SecondSignal = enuSignals.SecondBuySignal Then
                oPoint(0).Y = CSng(.Top + .Height \ 2 - nAddValue)
                oPoint(1).Y = oPoint(0).Y - nArrowSize
                oPoint(2).Y = oPoint(0).Y

                oBrush.Color = Color.Green
                oGraphics.FillPolygon(oBrush, oPoint)

            End If
            If .FirstSignal = enuSignals.SellSignal Or .SecondSignal = enuSignals.SecondSellSignal Then
                oPoint(0).Y = CSng(.Top + .Height \ 2 + nAddValue)
                oPoint(1).Y = oPoint(0).Y + nArrowSize
                oPoint(2).Y = oPoint(0).Y
                oBrush.Color = Color.Red
                oGraphics.FillPolygon(oBrush, oPoint)
            End If
        End With
        oBrush.Dispose()
    End Sub

    Private Sub DrawChildBlockConnection(ByRef oBlock As ctlBlock, ByRef oGraphics As Graphics, ByRef oPen As Pen)
        'THIS ROUTINE HANDLES DRAWING THE CHILD CONNECTIONS FOR BLOCKS
        'THE SCENARIO FOR A CHILD CONNECTION IS:
        '1. USER TAKES A BLOCK WITHOUT CHILD BLOCKS AND ATTEMPTS TO CONNECT A CHILD BLOCK, OR
        '1. USER TAKES A BLOCK AND PLACES IT TO THE RIGHT OF ANOTHER BLOCK IN THE SAME TREE
        'E.G.
        'SCENARIO 1 A->B
        'SCENARIO 2 A->C->B
        'AND IS ILLUSTRATED BY A LINE CONNECTING THE TWO BLOCKS FROM THE CENTER LEFT SIDE OF THE BLOCK
        'TO THE CENTER RIGHT OF THE PARENT BLOCK AND A SQUARE IN BETWEEN THE LINES TO BREAK THE LINE
        'THE ONE THING THAT CANNOT HAPPEN IS FOR A BLOCK TO ATTEMPT TO ATTACH A CHILD BLOCK THAT IS ALREADY
        'INVOLVED IN THE TREE IN WHICH THE TWO BLOCKS RESIDE

        With oBlock
            'Check that the last parent block does not equal the child block being dragged
            'And make sure that the parent block being dragged onto is not apart of the child block's tree
            'in other words, if the child has children and those children contain the child block being dragged, then exit immediately
            If Not ValidChildConnection() Then Exit Sub

            'Set the pen properties.
            oPen.Dispose()
            oPen = New Pen(Color.Black, 2)

            'now check to make sure that we are not generating an error from a cross-tree connection
            'meaning that if we initially took a child block from one tree and connected it to a different block in that same tree
            'then, we do not want to connect to the block from where it first was taken
            If Len(msLastParentBlockID) > 0 Or moTree.moBlock.UniqueID = oBlock.Name Then
                ' The 10-pixel square is centred on the line at half the spacing. With mnSpacingX
                ' 25 it spans 7 to 17 pixels right of the block.
                DrawLineAndRectangle(oGraphics, _
                                     oPen, _
                                     .Left + .Width, _
                                     .Top + .Height \ 2, _
                                     .Left + .Width + mnSpacingX, _
                                     .Top + .Height \ 2, _
                                     .Left + .Width + mnSpacingX \ 2 - 5, _
                                     .Top + .Height \ 2 - 5, _
                                     ORIG_LINE_SPACING_Y, _
                                     ORIG_LINE_SPACING_Y)

            Else
                'draw a shortened line to allow the connection
                DrawLineAndRectangle(oGraphics, _
                                     oPen, _
                                     .Left + .Width, _
                                     .Top + .Height \ 2, _
                                     .Left + .Width + mnSpacingX \ 2, _
                                     .Top + .Height \ 2, _
                                     .Left + .Width + mnSpacingX \ 2 - 5, _
                                     .Top + .Height \ 2 - 5, _
                                     ORIG_LINE_SPACING_Y, _
                                     ORIG_LINE_SPACING_Y)
                'draw the vertical line
                oGraphics.DrawLine(oPen, _
                                    .Left + .Width + mnSpacingX \ 2, _
                                   .Top + .Height \ 2, _
                                   .Left + .Width + mnSpacingX \ 2, _
                    .Top + .Height \ 2 - mnSpacingY \ 2)
            End If
        End With

    End Sub

    Private Sub DrawParentBlockConnection(ByRef oBlock As ctlBlock, ByRef oGraphics As Graphics, ByRef oPen As Pen)
        'THIS ROUTINE HANDLES DRAWING THE PARENT CONNECTIONS FOR BLOCKS
        'THE SCENARIO FOR A PARENT CONNECTION IS:
        '1. USER TAKES A BLOCK AND ATTEMPTS TO DROP THE BLOCK ONTO A NON PARENT BLOCK TO CREATE A NEW P->C RELATIONSHIP, OR
        '1. USER TAKES A BLOCK AND PLACES IT EVENLY WITH ANOTHER BLOCK AND MAKES THEM TWO PARENTS TOGETHER
        'E.G.
        'SCENARIO 1 A->B
        'SCENARIO 2 A->B  C->D
        'AND IS ILLUSTRATED BY TWO TYPES OF CONNECTIONS.
        '1) IF THERE ARE NO CONNECTIONS, THEN A LINE EXTENDS FROM THE CENTER LEFT OF THE DESTINATION BLOCK (B)
        ' AND A CONNECTION IS MADE DIRECTLY ON A LINE THAT HAS A SQUARE THAT STARTS THE LINE.
        '2) IF THERE ARE CONNECTIONS, THEN A LINE EXTENDS FROM THE CENTER LEFT OF THE DESTINATION BLOCK (B)
        ' A LINE IS THEN CREATED THAT CONNECTS TO THE OTHERS AND THE LINE AND SQUARE GO THROUGH THE OTHER LINES.
        'THE ONE THING THAT CANNOT HAPPEN IS FOR A BLOCK TO ATTEMPT TO JOIN A PARENT THAT IS A CHILD OF ITSELF

        Dim nLineX1 As Integer
        Dim nLineY1 As Integer
        Dim nLineX2 As Integer
        Dim nLineY2 As Integer
        Dim nNumConnections As Integer
        Dim sBlockID As String

        With oBlock
            'now check to make sure that we are not generating an error from a cross-tree connection
            'meaning that if we initially took a child block from one tree and connected it to a different block in that same tree
            'then, we do not want to connect to a parent block as well
            If Len(msLastChildBlockID) > 0 Then Exit Sub
            'Check that the last parent block does not equal the child block being dragged
            'This is applicable to the scenario in which the user takes a block that has already been connected
            'to a child and then moves the block to another child in the same tree thereby just blanket connecting
            'a new R._
            'And to make sure that the parent block being dragged onto is not apart of the child block's tree
            'in other words, if the child has children and those children contain the child block being dragged, then exit immediately
            If Not ValidParentConnection() Then Exit Sub
            'set the pen properties
            oPen.Dispose()
            oPen = New Pen(Color.Black, 2)
            'get the vertical parent of the block
            sBlockID = DetermineVerticalParent()
            ' The lines are only drawn on the block chosen as vertical parent for the current
            ' cursor position; any other block gets the plain left-side stub.
            If sBlockID = .Name Then
                'there should only be two lines connecting to this block (since it is a parent)
                'however, we have to use the vertical parent function since this parameter may not be the
                'final parent position (if it moved out of the vertical range of this block)
                nNumConnections = GetNumConnections(.Name)
                If nNumConnections < 1 Then
                    nLineX1 = .Left
                    nLineX2 = .Left - mnSpacingX \ 2
                    nLineY1 = .Bottom - mnSpacingY + mnLineSpacingY \ 2
                    nLineY2 = .Bottom + mnSpacingY
                Else
                    nLineX1 = .Left
                    nLineX2 = .Left
                    nLineY1 = .Bottom
                    nLineY2 = .Bottom + mnSpacingY
                End If
                If nNumConnections > 0 Then
                    'move over a little bit to the right
                    nLineX1 = nLineX1 + (nNumConnections - 1) * (mnLineSpacingY - 2) + 2
                    nLineX2 = nLineX2 + (nNumConnections - 1) * (mnLineSpacingY - 2) + 2
                    nLineY1 = nLineY1 + (nNumConnections - 1) * (mnLineSpacingY - 2)
                    nLineY2 = nLineY2 + (nNumConnections - 1) * (mnLineSpacingY - 2)
                End If
                ' The line never starts below the block's bottom edge.
                If nLineY1 > .Bottom Then nLineY1 = .Bottom
                ' Only the no-connection case draws the horizontal stub from the left edge.
                ' Otherwise the vertical line starts at the bottom edge itself. The square is
                ' centred on the vertical line and hangs from its lower end.
                If nNumConnections < 1 Then oGraphics.DrawLine(oPen, nLineX1, nLineY1, nLineX2, nLineY1)
                DrawLineAndRectangle(oGraphics, _
                                     oPen, _
                                     nLineX2, _
                                     nLineY1, _
                                     nLineX2, _
                                     nLineY2, _
                                     nLineX2 - 5, _
                                     nLineY2, _
                                     ORIG_LINE_SPACING_Y, _
                                     ORIG_LINE_SPACING_Y)
            Else
                'else there is no parent
                DrawLineAndRectangle(oGraphics, _
                                    oPen, _
                                    .Left, _
                                    .Top + .Height \ 2, _
                                    .Left - mnSpacingX \ 2 + 5, _
                                    .Top + .Height \ 2, _
                                    .Left - mnSpacingX \ 2 - 5, _
                                    .Top + .Height \ 2 - 5, _
                                    ORIG_LINE_SPACING_Y, _
                                    ORIG_LINE_SPACING_Y)
            End If
        End With

    End Sub

    ''' <summary>
    ''' This routine disposes neither the graphics object nor the pen.
    ''' </summary>
    Private Sub DrawLineAndRectangle(ByRef oGraphics As Graphics, _
                                    ByRef oPen As Pen, _
                                    ByVal nLineX1 As Integer, _
                                    ByVal nLineY1 As Integer, _
                                    ByVal nLineX2 As Integer, _
                                    ByVal nLineY2 As Integer, _
                                    ByVal nRectX As Integer, _
                                    ByVal nRectY As Integer, _
                                    ByVal nRectWidth As Integer, _
                                    ByVal nRectHeight As Integer)

        'set the rectangle properties.
        'start by drawing the line
        oGraphics.DrawLine(oPen, nLineX1, nLineY1, nLineX2, nLineY2)

        'then figure out how big to draw the rectangle and draw it
        oGraphics.DrawRectangle(oPen, New Rectangle(nRectX, nRectY, nRectWidth, nRectHeight))
    End Sub

    Private Function ValidChildConnection() As Boolean
        'THIS FUNCTION DETERMINES WHETHER IT IS VALID TO DRAW A CHILD CONNECTION
        'THE SCENARIO FOR IT NOT BEING VALID INCLUDE A USER TAKING A PARENT BLOCK AND DROPPING IT ON A DIRECT CHILD
        'E.G. A->B -> A->B (NO CHILDREN OF A EXIST)
        'OR
        'THE USER MAY TAKE A PARENT BLOCK WITH TWO CHILDREN AND DROP IT ON A NESTED BLOCK IN THE SAME TREE
        'IN WHICH IT RESIDES.
        'E.G. A(Tree 1)->B(Tree 2)->C(Tree 3)->D(Tree 2) -> A(Tree 4)->B(Tree 5)->C(Tree 6)->D(Tree 5)->E(Tree 5)
        'SINCE E IS ALREADY PART OF THE D TREE (TREE 5)

        Dim oCollection As SortedList
        Dim oTree As CVotingTree

        ' With no block being dragged, every connection is allowed. The ID comparisons below
        ' ignore case.
        If Len(msBlockID) > 0 Then
            'check to make sure the blockid is not the same as the lastchildid or the lastparentid
            '           prevents a circular reference
            If StrComp(msBlockID, msLastChildBlockID, CompareMethod.Text) = 0 Or _
            StrComp(msBlockID, msLastParentBlockID, CompareMethod.Text) = 0 Then Return False

            oCollection = moTree.GetTreeCollection()
            ' msBlockID must be a key of the tree collection. SortedList returns Nothing for a
            ' missing key, and the Length access would then fail.
            oTree = CType(oCollection.Item(msBlockID), CVotingTree)
            ' The subtree search only runs when the dragged node has more than one entry in
            ' maoTree.
            If oTree.maoTree.Length > 1 AndAlso ExistsInTree(oTree, msLastChildBlockID, True) Then Return False
        End If

        Return True
    End Function

    Private Function ValidParentConnection() As Boolean
        'THIS FUNCTION DETERMINES WHETHER IT IS VALID TO DRAW A PARENT CONNECTION
        'THE SCENARIO FOR IT NOT BEING VALID INCLUDE A USER TAKING A PARENT BLOCK AND DROPPING IT ON ANOTHER PARENT
        'E.G. A->B -> B->A (IS INVALID)
        'OR
        'THE USER MAY TAKE A PARENT BLOCK WITH TWO CHILDREN AND DROP IT ON A SINGLE PARENT BLOCK THAT HAS TWO CHILDREN
        'E.G. A(Tree 1)->B(Tree 2) -> A(Tree 4)->B(Tree 5)->C

        Dim oCollection As SortedList
        Dim oTree As CVotingTree

        ' Unlike the child check, this comparison uses the = operator, so it follows the project's
        ' Option Compare setting.
        If Len(msBlockID) > 0 Then
            'check to make sure the blockid is not the same as the lastparentid
            '           prevents a circular reference
            If msBlockID = msLastParentBlockID Then Return False

            oCollection = moTree.GetTreeCollection()
            oTree = CType(oCollection.Item(msBlockID), CVotingTree)
            If oTree.maoTree.Length > 1 AndAlso ExistsInTree(oTree, msLastParentBlockID, True) Then Return False
        End If

        Return True
    End Function

    Private Sub SetOffsets(ByVal oBlock As ctlBlock, ByRef nPosX1 As Integer, ByRef nPosX2 As Integer, ByRef nPosY As Integer)
        Dim sngX As Single
        Dim sngY As Single

        'setup the line offsets (user may want to change the offset of the connecting lines)
        sngX = oBlock.ConnectOffsetX - oBlock.Width
        sngY = oBlock.ConnectOffsetY

        'now setup the x1, x2 and the y coordinates of where the line ends up
        nPosX1 = oBlock.Left + oBlock.Width + sngX / 2
        ' Level 0 and 1 blocks end exactly one mnSpacingX to the right, where the parent starts;
        ' deeper levels end at the full connect offset.
        If oBlock.Level < 2 Then
            'first level children just connect directly
            nPosX2 = oBlock.Left + oBlock.Width + mnSpacingX
        Else
            nPosX2 = oBlock.Left + oBlock.Width + sngX
        End If
        nPosY = oBlock.Top + oBlock.Height \ 2 + sngY
    End Sub

    Private Function GetNumConnections(ByVal sUniqueID As String) As Integer
        Dim oCollection As SortedList
        Dim nNum As Integer
        Dim oTree As CVotingTree

        If moTree Is Nothing Then
            Return 0
        End If

        oCollection = moTree.GetTreeCollection()
        ' SortedList returns Nothing for a missing key, so an unknown ID yields 0. An entry with
        ' an empty maoTree yields -1, and a node with three entries yields 2.
        oTree = CType(oCollection.Item(sUniqueID), CVotingTree)

        If Not oTree Is Nothing Then
            'subtract one since the first item doesn't count (it is the parent)
            Return oTree.maoTree.Length - 1
        End If
        Return nNum
    End Function

    ''' <summary>
    ''' This can be called when no drag is active, because the outline is only erased while
    ''' mbDrawRect is set.
    ''' </summary>
    Private Sub ResetMove()
        'reset the variables used for tracking moving a file
        If mbDrawRect Then DrawReversibleRect()
        msAddProgID = ""
        msStartChildBlockID = ""
        msStartParentBlockID = ""
        msLastParentBlockID = ""
        msLastChildBlockID = ""
        mnOffsetX = 0
        mnOffsetY = 0
        ObroVia.modMain.goMouse.Dragging = False
        ObroVia.modMain.goMouse.Reset()
        mbDrawRect = False
        mbDragging = False
    End Sub

    Private Sub DetermineInitialChildParentBlocks(ByRef sChildBlockID As String, ByRef sParentBlockID As String)
        'routine draws connections between blocks if a block is already in the tree and the user
        'moves another block over it (in a path) and drops the block there.
        'e.g. A->B means that the user takes block B and moves it to the right of A without dropping it
        'this routine then determines the parent and child for the connection

        Dim i As Integer
        Dim oControl As Control
        Dim nLeftPos As Integer
        Dim nLeft As Integer
        Dim nTop As Integer

        'offset by half the block width and height (unless the block is larger than the normal size
        nTop = mnCurrentBlockHeight \ 2
        nLeft = mnCurrentBlockWidth \ 2
        'we are only interested in determining the child and parent block once, since this is the starting point for the user
        'if I take a block and move it to the left or to the right to another block in the same tree, then the source and destination blocks are the same
        sChildBlockID = ""
        sParentBlockID = ""

        For i = 0 To pnlFlowChart.Controls.Count - 1
            oControl = pnlFlowChart.Controls(i)
            ' Both tests require the dragged block's centre to lie within half a vertical spacing
            ' above or below this block. Each later match overwrites the earlier one, so the
            ' result depends on the order of pnlFlowChart.Controls.
            If TypeOf oControl Is ctlBlock Then
                'are we over a block?
                If mnY - mnOffsetY + nTop <= oControl.Bottom + mnSpacingY \ 2 And _
                   mnY - mnOffsetY + nTop >= oControl.Top - mnSpacingY \ 2 AndAlso _
                    oControl.Left + nLeft > mnX Then
                    'the first block we come to, start checking for the child block
                    'essentially, this block gets the initial parent block position
                    nLeftPos = oControl.Left
                    ' The child test below compares against nLeftPos as set so far in this loop.
                    ' Until a parent has matched, that value is 0.
                    sParentBlockID = oControl.Name
                End If

                'now determine if the cursor has passed over any child blocks
                If mnY - mnOffsetY + nTop <= oControl.Bottom + mnSpacingY \ 2 And _
                   mnY - mnOffsetY + nTop >= oControl.Top - mnSpacingY \ 2 AndAlso _
                   (oControl.Left + oControl.Width + mnSpacingX >= mnX - nLeft And _
                   oControl.Left + oControl.Width < nLeftPos) Then
                    'the last child block that we come to
                    'will only occur when the position of the mouse is not at least 75% of the way through the parent block
                    sChildBlockID = oControl.Name
                End If
            End If
        Next

    End Sub

    Private Sub DetermineCurrentChildParentBlocks(ByRef sChildBlockID As String, ByRef sParentBlockID As String)
        'routine draws connections between blocks if a block is already in the tree and the user
        'moves another block over it (all the way) and drops the block there.
        'e.g. A->B means that the user takes block B and moves it to the right of A thereby connecting A._
        'this routine then determines the parent and child for the connection

        Dim i As Integer
        Dim oControl As Control
        Dim nLeftPos As Integer
        Dim nLeft As Integer
        Dim nTop As Integer

        'offset by half the block width and height (unless the block is larger than the normal size
        nTop = mnCurrentBlockHeight \ 2
        nLeft = mnCurrentBlockWidth \ 2
        sChildBlockID = ""
        sParentBlockID = ""

        ' A dragged block whose centre lies outside the panel matches nothing, and both IDs stay
        ' empty.
        If mnX - mnOffsetX + nLeft <= pnlFlowChart.Left Or _
                    mnX - mnOffsetX + nLeft >= pnlFlowChart.Left + pnlFlowChart.Width Or _
                   mnY - mnOffsetY + nTop >= pnlFlowChart.Bottom Or _
                    mnY - mnOffsetY + nTop <= pnlFlowChart.Top Then
            Exit Sub
        End If

        For i = 0 To pnlFlowChart.Controls.Count - 1
            oControl = pnlFlowChart.Controls(i)
            ' A parent matches when the dragged block's left edge is at or before this block's
            ' left edge, and its centre is no more than one spacing plus half a block before it. A
            ' child matches when its right edge is left of that parent and within one spacing plus
            ' half a block of the centre.
            If TypeOf oControl Is ctlBlock Then
                'are we over a block?
                If mnY - mnOffsetY + nTop <= oControl.Bottom + mnSpacingY \ 2 And _
                   mnY - mnOffsetY + nTop >= oControl.Top - mnSpacingY \ 2 AndAlso _
                    (oControl.Left + nLeft >= mnX - mnOffsetX + nLeft And _
                    oControl.Left - (mnSpacingX + nLeft) <= mnX - mnOffsetX + nLeft) Then
                    'the first block we come to, start checking for the child block
                    'essentially, this block gets the initial parent block position
                    nLeftPos = oControl.Left
                    sParentBlockID = oControl.Name
                End If

                'now determine if the cursor has passed over any child blocks
                If mnY - mnOffsetY + nTop <= oControl.Bottom + mnSpacingY \ 2 And _
                   mnY - mnOffsetY + nTop >= oControl.Top - mnSpacingY \ 2 AndAlso _
                   (oControl.Left + oControl.Width + (mnSpacingX + nLeft) >= mnX - mnOffsetX + nLeft And _
                   oControl.Left + oControl.Width < nLeftPos) Then
                    'the last child block that we come to
                    'will only occur when the position of the mouse is not at least 75% of the way through the parent block
                    sChildBlockID = oControl.Name
                End If
            End If
        Next
    End Sub

    Private Function DetermineFirstHorizontalParent() As String
        'this block handles selecting the parent
        'there is a chance that the user may attempt to add a block with a vertical block in the chain
        'if the user takes a block and places it in the start of a vertical parent, we do not want to connect
        'the child with any of the vertical children parents (they have to start their own connection point)
        'this routine determines whether the vertical parent is a valid parent for the child being moved
        'if it is not, then we resume checking for the child block
        'remember that this is for the first horizontal parent in the tree starting at the left going to the right
        'that is before the user completely moves the block over the parent
        'this case handles moving a block before a parent
        '"if the cursor is over the child, then the closest parent on the right is the selected parent"
        'E.G. A (parent) -> B (child) -> C (parent)
        'LETS SAY A is a parent of B and B is a parent to C.  User takes block B and moves it to the area
        'before (left) of block A in the same tree.  Block C is still connected to B.

        Dim i As Integer
        Dim oControl As Control
        Dim nLeftPos As Integer
        Dim nParentID As String
        Dim nLeft As Integer
        Dim nTop As Integer
        Dim nVertLeftPos As Integer
        Dim nVertRightPos As Integer
        Dim sVertLeft As String
        Dim sVertRight As String

        sVertLeft = ""
        sVertRight = ""
        nParentID = ""

        'offset by half the block width and height (unless the block is larger than the normal size
        nTop = mnCurrentBlockHeight \ 2
        nLeft = mnCurrentBlockWidth \ 2

        ' A dragged centre at or left of the panel's left edge never has a first horizontal
        ' parent.
        If mnX - mnOffsetX + nLeft <= pnlFlowChart.Left Then
            DetermineFirstHorizontalParent = ""
            Exit Function
        End If

        For i = 0 To pnlFlowChart.Controls.Count - 1
            oControl = pnlFlowChart.Controls(i)
            If TypeOf oControl Is ctlBlock Then
                'make sure the y position of the cursor is in between the block start and end
                'check first to see if the block is to the left of the instance of the connecting block
                'NOTE.  we DO NOT want to determine the parent if the cursor is over the parent UNLESS
                'there are no other vertical parents in the path.  That is the next function's purpose
                'Connect if the block is over the parent at all (except for half the size of the block
                'This is handled because we MUST always look at moving a connecting block to the right to be
                'something special.  It can be connected directly to the parent when the block is at least
                'half of the parent block, but it should NOT be connected when it is on the left side of the
                'parent block, because the probability exists that the gap exists here for another block to enter
                'the chart
                If mnY - mnOffsetY + nTop <= oControl.Bottom + mnSpacingY \ 2 And _
                   mnY - mnOffsetY + nTop >= oControl.Top - mnSpacingY \ 2 AndAlso _
                   (oControl.Left - (mnSpacingY \ 2)) > mnX - mnOffsetX + nLeft Then
                    'the first block we come to, get the position of the block and the parent ID
                    'however, always try to get the most vertical parent (the far left parent on the screen
                    'that is a parent to other parents
                    If nLeftPos = 0 Then nLeftPos = oControl.Left
                    'VERTICAL CONNECTIONS:
                    If oControl.Left <= nLeftPos Then
                        ' nLeftPos is fixed by the first block found to the right of the cursor.
                        ' Any later block at or left of it replaces the ID, so the last such block
                        ' in control order wins.
                        nParentID = oControl.Name
                    End If
                End If
            End If
        Next

        'If our block is already connected to a vertical parent, then don't connect the block
        If Len(nParentID) > 0 Then
            'HORIZONTAL CONNECTIONS:
            sVertLeft = GetLeftVerticalParent(nVertLeftPos)
            sVertRight = GetRightVerticalParent(nVertRightPos)
            ' With a vertical parent on either side, the parent is dropped when the dragged block
            ' starts at or before one spacing left of nLeftPos. Only the existence of those
            ' parents matters here; their returned positions are not used.
            If Len(sVertLeft) > 0 Or Len(sVertRight) > 0 Then
                'If our block is before the parents to the right and left then do not connect
                If mnX - mnOffsetX <= nLeftPos - mnSpacingX Then nParentID = ""
                'NOTE.  If the block is after the parents, then connect the block here
                'otherwise if no vertical parents exist then we want to see if there is another horizontal parent
            End If
        End If

        DetermineFirstHorizontalParent = nParentID
    End Function

    Private Function DetermineFinalHorizontalParent() As String
        'THIS BLOCK HANDLES SELECTING THE PARENT
        'THERE IS A CHANCE THAT THE USER MAY ATTEMPT TO ADD A BLOCK WITH A VERTICAL BLOCK IN THE CHAIN
        'IF THE USER TAKES A BLOCK AND PLACES IT IN THE START OF A VERTICAL PARENT, WE DO NOT WANT TO CONNECT
        'THE CHILD WITH ANY OF THE VERTICAL CHILDREN PARENTS (THEY HAVE TO START THEIR OWN CONNECTION POINT)
        'HERE THE CHILDREN MAY BE MULTIPLE CHILDREN (VERTICALLY), BUT THEY MUST HAVE THE SAME CHILD AS THEIR PARENT
        'OTHERWISE THEY ARE ILLEGAL.  THIS ROUTINE DETERMINES WHETHER THE VERTICAL PARENT IS A VALID PARENT FOR THE
        'CHILD BEING MOVED.  IF IT IS NOT, THEN WE RESUME CHECKING FOR THE CHILD BLOCK
        'REMEMBER THAT THIS IS FOR THE FIRST HORIZONTAL PARENT IN THE TREE STARTING AT THE LEFT GOING TO THE RIGHT
        'THAT IS BEFORE THE USER COMPLETELY MOVES THE BLOCK OVER THE PARENT
        'THIS CASE HANDLES MOVING A BLOCK AFTER A PARENT
        '"IF THE CURSOR IS OVER THE CHILD, THEN THE CLOSEST PARENT ON THE RIGHT IS THE SELECTED PARENT"
        'E.G. A (parent) -> B (child) -> C (parent)
        'LETS SAY A is a parent of B and B is a parent to C.  User takes block B and moves it to the area
        'before (left) of block A in the same tree.  Block C is still connected to B.

        Dim i As Integer
        Dim oControl As Control
        Dim nLeftPos As Integer
        Dim nParentID As String
        Dim nLeft As Integer
        Dim nTop As Integer
        Dim nVParentRightPos As Integer
        Dim nVParentLeftPos As Integer
        Dim nVertParentXPos As Integer
        Dim sVParentLeft As String
        Dim sVParentRight As String

        sVParentLeft = ""
        sVParentRight = ""
        nParentID = ""

        'offset by half the block width and height (unless the block is larger than the normal size
        nTop = mnCurrentBlockHeight \ 2
        nLeft = mnCurrentBlockWidth \ 2

        ' A dragged centre at or beyond the panel's right edge never has a final horizontal
        ' parent.
        If mnX - mnOffsetX + nLeft >= pnlFlowChart.Left + pnlFlowChart.Width Then
            DetermineFinalHorizontalParent = ""
            Exit Function
        End If

        'here we have already figured out that the user has passed a child completely and we are checking
        'for the parent that the user is closest to for end placement of this child
        'here we do not care about finding the first parent, it is the final parent that we seek
        For i = 0 To pnlFlowChart.Controls.Count - 1
            oControl = pnlFlowChart.Controls(i)
            If TypeOf oControl Is ctlBlock Then
                'make sure the y position of the cursor is in between the block start and end
                'check first to see if the block is to the left of the instance of the connecting block
                'NOTE.  we DO NOT want to determine the parent if the cursor is over the parent UNLESS
                'there are no other vertical parents in the path.  That is the next function's purpose
                If mnY - mnOffsetY + nTop <= oControl.Bottom + mnSpacingY \ 2 And _
                   mnY - mnOffsetY + nTop >= oControl.Top - mnSpacingY \ 2 AndAlso _
                   oControl.Left + oControl.Width > nVertParentXPos Then
                    'the first block we come to, get the position of the block and the parent ID
                    'remember that the relationship here is with the horizontal parent and NOT the actual block
                    'in which the user selected (as we are interested in placing the block for a path) and
                    'NOT interested in actually connecting the parents together
                    'the most correct parent is the left-most parent in the path
                    'in other words if we want a right move of a connection, then look for
                    'the left-most parent (first parent to the right)
                    'so just say that if the cursor is after the most closest right-most parent
                    'then get that parent (the parent after it will be a child)
                    'that is, we can just always get the left-most parent as long as it is a parent
                    '(its left side is to the right of a previous parent -- signifying it as a child)
                    nVertParentXPos = oControl.Left + oControl.Width 'block farthest right
                    ' nVertParentXPos only grows, so a block counts only if its right edge lies
                    ' beyond the last one taken. That block becomes the parent once its right edge
                    ' minus half a block is left of the dragged centre. With a block width of 100,
                    ' a block whose right edge is at 300 is taken once the centre passes 250.
                    If nVertParentXPos - nLeft < mnX - mnOffsetX + nLeft Then
                        nParentID = oControl.Name
                        nLeftPos = oControl.Left + oControl.Width
                    End If
                End If
            End If
        Next

        'NOTE.  (this case is handled in the case of right insertion too)
        'If our block is already connected to a vertical parent, then don't connect the block
        If Len(nParentID) > 0 Then
            'if the block is over at least the start of the parent
            sVParentLeft = GetLeftVerticalParent(nVParentRightPos)
            sVParentRight = GetRightVerticalParent(nVParentLeftPos)
            ' With a vertical parent on either side, the parent is dropped once the dragged
            ' block's left edge is a full spacing or more beyond the parent's right edge.
            If Len(sVParentLeft) > 0 Or Len(sVParentRight) > 0 Then
                'If our block is before the parents to the right and left then do not connect
                If mnX - mnOffsetX >= nLeftPos + mnSpacingX Then nParentID = ""
                'NOTE.  If the block is after the parents, then connect the block here
                'otherwise if no vertical parents exist then we want to see if there is another horizontal parent
            End If
        End If

        DetermineFinalHorizontalParent = nParentID
    End Function

    Private Function DetermineVerticalParent() As String
        'this routine determines the parent on the left or the right side if neither exist --> first parent to the left
        'that is, this routine handles verticals
        'E.G. A -> B -> C or A -> B -> D
        '                   ->
        '     A -> C -> E    C -> D -> E
        '            ->              -> E
        '          D -> E
        '     E -> C -> A or     E -> C -> B
        '     -> D -> B               -> B -> A
        'in other words we can have a parent C that results in the E block being either E -> C or
        'an -> B if the parent before it does not exist
        'THE STRATEGY VOTER DATE OF OCTOBER 20 NO LONGER SUPPORTS THIS TYPE OF CONNECTION INTERRELATIONSHIP
        'HOWEVER, WE NEED THIS HERE, SO THAT THE BLOCKS DOWN THE TREE (C,D) CAN CONNECT TO ANOTHER CHILD (E)
        'UNLIKE PREVIOUSLY THOUGH, PARENT BLOCK C CANNOT CONNECT TO BLOCK E.  THIS TYPE OF OPERATION IS RESTRICTED

        Dim nLeftPos As Integer 'X left position of parent on the left
        Dim nRightPos As Integer 'X left position of parent on the right
        Dim nVertParentID As String 'Block ID of best defined parent (useful in the case that neither has been defined yet)
        Dim nLeftParentID As String 'Block ID of parent to the left if it is there
        Dim nRightParentID As String 'Block ID of parent to the right if it is there
        Dim nLeft As Integer
        Dim nTop As Integer

        nVertParentID = ""
        nLeftParentID = ""
        nRightParentID = ""

        'offset by half the block width and height (unless the block is larger than the normal size
        nTop = mnCurrentBlockHeight \ 2
        nLeft = mnCurrentBlockWidth \ 2

        'now check to make sure that our block is in the grid
        If mnX - mnOffsetX + nLeft >= pnlFlowChart.Left + pnlFlowChart.Width Or _
           mnX - mnOffsetX + nLeft <= pnlFlowChart.Left Or _
           mnY - mnOffsetY + nTop >= pnlFlowChart.Bottom Or _
           mnY - mnOffsetY + nTop <= pnlFlowChart.Top Then
            'if it is not we do not want to connect
            DetermineVerticalParent = ""
            Exit Function
        End If

        'get the parents to the right and left
        nLeftParentID = GetLeftVerticalParent(nLeftPos)
        ' Both IDs are empty when no candidate exists, and the equality test below then returns an
        ' empty string.
        nRightParentID = GetRightVerticalParent(nRightPos)

        'now we check to see if the parents are the same
        If nLeftParentID = nRightParentID Then
            'same parent!
            nVertParentID = nLeftParentID
        ElseIf Len(nLeftParentID) > 0 And Len(nRightParentID) = 0 Then
            'there is only a left parent
            nVertParentID = nLeftParentID
        ElseIf Len(nLeftParentID) = 0 And Len(nRightParentID) > 0 Then
            'there is only a right parent
            nVertParentID = nRightParentID
        ElseIf mnX - mnOffsetX + nLeft - nLeftPos < nRightPos - (mnX - mnOffsetX + nLeft) Then
            'here we have both parents (not the same).  Lets see if the left parent is closer than the right parent
            '                       Left connect is visually closer
            nVertParentID = nLeftParentID
        Else
            'here parent on the right is physically closer
            nVertParentID = nRightParentID
        End If

        ' When both sides have different parents, the nearer one wins, measured from the dragged
        ' block's centre to each returned position. A centre of 200 with left 120 and right 260
        ' gives 80 against 60, so the right parent is taken; a tie also goes to the right.
        DetermineVerticalParent = nVertParentID
    End Function

    Private Function GetLeftVerticalParent(ByRef nLeftPos As Integer) As String
        'finds a vertical or horizontal parent (whichever is more appropriate to the left of the cursor and the block)
        'NOTE:  There is one differing element between this function and GetRightVerticalParent.  We always assume
        '       if there is no parent already found and we have not been to a block yet then that parent is the
        '       vertical parent.  Even though we have to check every parent anyway
        Dim i As Integer
        Dim oControl As Control
        Dim nPosDifference As Integer
        Dim nLeft As Integer
        Dim nTop As Integer
        Dim sVertParentID As String 'Block ID of the vertical parent or the horizontal parent -> or "" if nothing
        Dim oCollection As SortedList
        Dim oTree As CVotingTree

        sVertParentID = ""

        'offset by half the block width and height (unless the block is larger than the normal size
        nTop = mnCurrentBlockHeight \ 2
        nLeft = mnCurrentBlockWidth \ 2

        'We want to check every block and see if it is to the left of our reference position.
        'if it is then check to see if it is a parent.  If it is connect to that one.  Naturally, other
        'parents may be considered to the left, but the closest one is what we desire here
        oCollection = moTree.GetTreeCollection()
        ' moTree must be set, and every ctlBlock's Name must be a key in the tree collection.
        ' SortedList returns Nothing for an unknown key, and the block access would then fail.
        For i = 0 To pnlFlowChart.Controls.Count - 1
            oControl = pnlFlowChart.Controls(i)
            ' A candidate lies wholly above the dragged block's centre and, less half a spacing,
            ' starts left of that centre. It must also accept multiple connections.
            If TypeOf oControl Is ctlBlock Then
                'processes the parent found on the left
                'this should cover anything above it and to the right of this parent.
                If mnY - mnOffsetY + nTop > oControl.Bottom AndAlso _
                   oControl.Left - (mnSpacingX \ 2) < mnX - mnOffsetX + nLeft Then
                    'here we have a block that is definitely to the left and its bottom is above the current mouse position
                    'now check to see if it is definitely a parent, here we do not care about size, only
                    'that it can be a parent
                    oTree = CType(oCollection.Item(oControl.Name), CVotingTree)
                    'only check to see if it is a parent and nothing else (we are not concerned with being a child
                    'if we are interested in this as a vertical parent and it takes multiple connections, then
                    'this is the one we have been looking for
                    If oTree.moBlock.AcceptsMultipleConnections Then
                        'if this is the first vertical parent to blocks in its tree, then select this as the parent
                        'or if it is closer to our reference position
                        If nPosDifference = 0 Then nPosDifference = mnX - mnOffsetX + nLeft - oControl.Left
                        ' nPosDifference is lowered to each nearer block's distance, so the closest
                        ' qualifying block wins; among equally close ones the last in control order.
                        If mnX - mnOffsetX + nLeft - oControl.Left <= nPosDifference Then
                            nPosDifference = mnX - mnOffsetX + nLeft - oControl.Left
                            sVertParentID = oControl.Name
                            ' The reported position is half a spacing left of the block, the same
                            ' edge used in the candidate test. If nothing qualifies, nLeftPos
                            ' keeps the caller's value and an empty ID is returned.
                            nLeftPos = oControl.Left - (mnSpacingX \ 2)
                        End If
                    End If
                End If
            End If
        Next

        GetLeftVerticalParent = sVertParentID
    End Function

#End Region

End Class
