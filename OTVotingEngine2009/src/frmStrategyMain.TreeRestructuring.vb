' Keeps the strategy flowchart as a tree of CVotingTree nodes rooted at moTree, where each node's
' maoTree array holds its children, and turns a drop position (mnX, mnY with the
' mnOffsetX/mnOffsetY grab offsets) into changes to that tree. Hit-test functions work out where
' the dragged block's center lands among the ctlBlock controls on pnlFlowChart. MoveTree then
' takes the recorded start and last parent/child IDs, validates the move, detaches the block with
' RestructureTree and reattaches it with InsertExistingTree. Slot 0 of a node's children is the
' straight continuation, which is overwritten or dropped when a block moves; higher slots are
' extra branches that stay with the block. Several helpers reassign moTree when the root block is
' moved, replaced or deleted. InitEditMode calls Initialize and then lays out the block palette by
' authorization, and Terminate writes the profile back.
Option Strict Off
Option Explicit On
Imports ObroVia
Imports BradaTia
Imports System.IO

Partial Friend Class frmStrategyMain
    Inherits ObroVia.frmBase
    ''' <summary>
    ''' Finds the multi-connection block whose right edge lies nearest to the dragged block's
    ''' center, among blocks that end above that center. Example: block width 100 gives nOffsetX 50,
    ''' and with mnX 300 and mnOffsetX 20 the center X is 330. A block with right edge 400 has
    ''' distance 70 and one with right edge 350 has distance 20, so the second wins. With mnSpacingX
    ''' 40, nRightPos becomes 370. Returns "" if no block qualifies.
    ''' </summary>
    Private Function GetRightVerticalParent(ByRef nRightPos As Integer) As String

        Dim ctl As Control
        Dim nOffsetX As Integer
        Dim nOffsetY As Integer
        Dim nMinimum As Integer
        Dim nIndex As Integer
        Dim sBlockReturn As String
        Dim colTreeList As SortedList
        Dim frmParent As CVotingTree

        ' Half the current block size turns the drop position into the dragged block's center. The
        ' other hit tests below use the same arithmetic.
        nOffsetY = mnCurrentBlockHeight \ 2
        nOffsetX = mnCurrentBlockWidth \ 2
        sBlockReturn = ""

        colTreeList = moTree.GetTreeCollection

        For nIndex = 0 To pnlFlowChart.Controls.Count - 1
            ctl = pnlFlowChart.Controls(nIndex)
            If TypeOf ctl Is ctlBlock Then
                ' A candidate must end above the center, and its right edge plus half the
                ' horizontal spacing must lie right of the center X. The distance computed below
                ' can therefore be slightly negative.
                If mnY - mnOffsetY + nOffsetY > ctl.Bottom AndAlso ctl.Left + ctl.Width + mnSpacingX \ 2 > mnX - mnOffsetX + nOffsetX Then
                    ' The control's Name is used as the key into the tree collection, so block
                    ' controls must be named by their tree keys.
                    frmParent = CType(colTreeList.Item((ctl.Name)), CVotingTree)
                    If frmParent.moBlock.AcceptsMultipleConnections = True Then
                        ' Zero in nMinimum means no candidate yet. Because the test below uses <=,
                        ' a tie goes to the control that comes later in the panel's collection.
                        If nMinimum = 0 Then nMinimum = ctl.Left + ctl.Width - (mnX - mnOffsetX + nOffsetX)
                        If ctl.Left + ctl.Width - (mnX - mnOffsetX + nOffsetX) <= nMinimum Then
                            nMinimum = ctl.Left + ctl.Width - (mnX - mnOffsetX + nOffsetX)
                            sBlockReturn = ctl.Name
                            ' nRightPos is written only when a candidate is chosen; otherwise the
                            ' caller's value is left untouched.
                            nRightPos = ctl.Left + ctl.Width + (mnSpacingX \ 2)
                        End If
                    End If
                End If
            End If
        Next

        GetRightVerticalParent = sBlockReturn

    End Function

    ''' <summary>
    ''' Picks the block whose vertical band, widened by half mnSpacingY above and below, contains
    ''' the dragged center Y. When several match, the one with the largest right edge wins. The
    ''' given parent is never returned, and the result is "" when nothing matches.
    ''' </summary>
    Private Function DetermineFirstChild(ByVal sParentBlockID As String) As String

        Dim ctl As Control
        Dim nOffsetY As Integer = mnCurrentBlockHeight \ 2
        Dim nIndex As Integer
        Dim nMaximum As Integer
        Dim sReturn As String

        sReturn = ""

        For nIndex = 0 To pnlFlowChart.Controls.Count - 1
            ctl = pnlFlowChart.Controls(nIndex)
            If TypeOf ctl Is ctlBlock Then
                If mnY - mnOffsetY + nOffsetY <= ctl.Bottom + mnSpacingY \ 2 And mnY - mnOffsetY + nOffsetY >= ctl.Top - mnSpacingY \ 2 Then
                    ' nMaximum starts at 0, so only blocks whose right edge is past 0 can match.
                    ' The strict > keeps the earlier control on ties.
                    If ctl.Left + ctl.Width > nMaximum Then
                        If ctl.Name <> sParentBlockID Then
                            sReturn = ctl.Name
                            nMaximum = ctl.Left + ctl.Width
                        End If
                    End If
                End If
            End If
        Next

        DetermineFirstChild = sReturn

    End Function

    ''' <summary>
    ''' True when the raw drop point lies strictly within ORIG_LINE_SPACING_Y of the block's
    ''' original center on both axes. Example: original location (100,200) with a block of 80x40
    ''' gives center (140,220); with a spacing of 10, only X in 131..149 and Y in 211..229 count as
    ''' a false drag.
    ''' </summary>
    Private Function FalseDrag() As Boolean

        Dim nOffsetX As Integer
        Dim nOffsetY As Integer

        nOffsetY = mnCurrentBlockHeight \ 2
        nOffsetX = mnCurrentBlockWidth \ 2

        FalseDrag = CBool(mnX < moBlockOrigLocation.X + nOffsetX + ORIG_LINE_SPACING_Y And mnX > moBlockOrigLocation.X + nOffsetX - ORIG_LINE_SPACING_Y And ((mnY < moBlockOrigLocation.Y + nOffsetY + ORIG_LINE_SPACING_Y And mnY > moBlockOrigLocation.Y + nOffsetY - ORIG_LINE_SPACING_Y)))

    End Function

    ''' <summary>
    ''' Uses the dragged block's center. A point exactly on the panel edge counts as outside because
    ''' of the &gt;= and &lt;= tests. The comparison is against the panel's Left/Top/Bottom in its
    ''' parent's coordinates.
    ''' </summary>
    Private Function OutsideFlowChart() As Boolean

        Dim nOffsetX As Integer
        Dim nOffsetY As Integer

        nOffsetY = mnCurrentBlockHeight \ 2
        nOffsetX = mnCurrentBlockWidth \ 2
        OutsideFlowChart = CBool(mnX - mnOffsetX + nOffsetX >= pnlFlowChart.Left + pnlFlowChart.Width Or mnX - mnOffsetX + nOffsetX <= pnlFlowChart.Left Or mnY - mnOffsetY + nOffsetY >= pnlFlowChart.Bottom Or mnY - mnOffsetY + nOffsetY <= pnlFlowChart.Top)

    End Function

    ''' <summary>
    ''' Resolves the old and new neighbours from the recorded block IDs, then chooses which
    ''' restructuring path applies. bHorizontal is set True when the recorded start parent is the
    ''' node that directly holds the block, or when no holder exists. It is set False when a
    ''' different holder is found, and that holder is then used as the old parent.
    ''' </summary>
    Private Sub MoveTree(ByVal colTreeList As SortedList)

        Dim bRestructered As Boolean
        Dim bHorizontal As Boolean

        Dim oTreeToMove As CVotingTree
        Dim oOldChild As CVotingTree
        Dim oOldParent As CVotingTree
        Dim oNewChild As CVotingTree
        Dim oNewParent As CVotingTree
        Dim oTopParent As CVotingTree

        ' The non-generic SortedList indexer returns Nothing for an absent key, so a missing start
        ' or last ID simply yields Nothing here.
        oTreeToMove = CType(colTreeList.Item(msBlockID), CVotingTree)
        oOldChild = CType(colTreeList.Item((msStartChildBlockID)), CVotingTree)
        If Len(msStartParentBlockID) > 0 Then
            oOldParent = CType(colTreeList.Item((msStartParentBlockID)), CVotingTree)

            ' GetTopParent finds the node whose child array directly contains the moved block.
            oTopParent = GetTopParent(colTreeList, oTreeToMove.moBlock.UniqueID)
            If oTopParent IsNot Nothing Then
                If oOldParent.moBlock.UniqueID = oTopParent.moBlock.UniqueID Then
                    bHorizontal = True
                Else
                    oOldParent = oTopParent
                    bHorizontal = False
                End If
            Else
                bHorizontal = True 'oOldParent is the top parent
            End If
        Else
            ' With no recorded start parent, the holder found by search becomes the old parent.
            ' bHorizontal stays True only when no node holds the block at all.
            oOldParent = GetTopParent(colTreeList, msBlockID)
            If oOldParent IsNot Nothing Then
                bHorizontal = False
            Else
                bHorizontal = True
            End If
        End If
        oNewChild = CType(colTreeList.Item((msLastChildBlockID)), CVotingTree)
        oNewParent = CType(colTreeList.Item((msLastParentBlockID)), CVotingTree)

        ' Validation runs before any mutation, so a rejected move leaves the tree exactly as it
        ' was.
        If ValidateMove(oTreeToMove, oNewChild, oNewParent) = False Then
            Exit Sub
        End If

        ' The block must be detached first; InsertExistingTree relies on slot 0 of the old parent
        ' already holding the old child.
        bRestructered = RestructureTree(oTreeToMove, oOldChild, oOldParent, bHorizontal)
        InsertExistingTree(colTreeList, oTreeToMove, oOldChild, oOldParent, oNewChild, oNewParent, bRestructered)

    End Sub

    ''' <summary>
    ''' Rejects a move that would make the block its own neighbour or put it inside its own carried
    ''' branches. It also rejects appending to a parent that already has children but accepts only
    ''' one connection.
    ''' </summary>
    Private Function ValidateMove(ByVal oTreeToMove As CVotingTree, ByVal oNewChild As CVotingTree, ByVal oNewParent As CVotingTree) As Boolean

        If oNewChild IsNot Nothing Then
            ' ExistsInTree skips the moved block's slot 0 because that child is left behind on a
            ' move. Only the branches in slots 1 and up travel with the block and would form a
            ' cycle. This check is only needed when such branches exist.
            If oTreeToMove.maoTree.Length > 1 AndAlso ExistsInTree(oTreeToMove, oNewChild.moBlock.UniqueID, True) = True Then
                ValidateMove = False
                Exit Function
            End If

            'if the block is inserted before itself.
            If oNewChild.moBlock.UniqueID = oTreeToMove.moBlock.UniqueID Then
                ValidateMove = False
                Exit Function
            End If
        End If
        If oNewParent IsNot Nothing Then
            'check validity of the move. If the tree to move has children and the update to the tim parameters of these children is done the first time
            'this verification is to prevent that the validateMoveTree of the children fails
            If oTreeToMove.maoTree.Length > 1 AndAlso ExistsInTree(oTreeToMove, oNewParent.moBlock.UniqueID, True) = True Then
                ValidateMove = False
                Exit Function
            End If

            'if the block is inserted after itself.
            If oNewParent.moBlock.UniqueID = oTreeToMove.moBlock.UniqueID Then
                ValidateMove = False
                Exit Function
            End If

            ' No new child means an append at the end. An occupied single-connection parent has no
            ' free slot for it.
            If oNewChild Is Nothing AndAlso oNewParent.maoTree.Length <> 0 AndAlso oNewParent.moBlock.AcceptsMultipleConnections = False Then
                ValidateMove = False
                Exit Function
            End If
        End If
        ValidateMove = True
    End Function

    ''' <summary>
    ''' Detaches oTreeToMove from its old position and returns True once the tree has been adjusted.
    ''' It returns False only in the horizontal case with no old parent, where the moved block was
    ''' the root. InsertExistingTree uses that False to re-root.
    ''' </summary>
    Private Function RestructureTree(ByRef oTreeToMove As CVotingTree, ByRef oOldChild As CVotingTree, ByRef oOldParent As CVotingTree, ByVal bHorizontal As Boolean) As Boolean

        ' This case fills the vacated slot 0 of the parent with the old child, which re-links the
        ' chain around the moved block.
        If oOldChild IsNot Nothing And oOldParent IsNot Nothing And bHorizontal = True Then
            'restore the tree horizontal.
            If oOldChild.moBlock.UniqueID <> oTreeToMove.moBlock.UniqueID Then
                'restore horizontal so set back the child.
                oOldParent.maoTree(0) = oOldChild
                RestructureTree = True
                Exit Function
            Else
                ' The old child is the moved block itself. A parent with several children has that
                ' entry replaced or removed by CleanUpTopParent; a parent with a single child is
                ' emptied.
                If oOldParent.maoTree.Length > 1 Then
                    'The parent has more than one child so restruncture the tree
                    CleanUpTopParent(oTreeToMove, oOldParent)
                Else
                    oOldParent.maoTree = New CVotingTree() {}
                End If
                RestructureTree = True
                Exit Function
            End If
        ElseIf oOldParent IsNot Nothing And bHorizontal = True Then
            oOldParent.maoTree = New CVotingTree() {}
            'oOldChild was a toplevel parent
            RestructureTree = True
            Exit Function
        ElseIf bHorizontal = False Then
            ' bHorizontal is False only when MoveTree found a holder, so oOldParent is never
            ' Nothing here.
            If oOldParent.maoTree.Length > 1 Then
                CleanUpTopParent(oTreeToMove, oOldParent)
            Else
                If oOldChild IsNot Nothing Then
                    oOldParent.maoTree(0) = oOldChild
                End If
            End If
            RestructureTree = True
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' Chooses the insertion form from which new neighbours exist. Arguments are ByRef, so a helper
    ''' that reassigns oNewParent changes MoveTree's variable too.
    ''' </summary>
    Private Sub InsertExistingTree(ByRef oTreeList As SortedList, ByRef oTreeToMove As CVotingTree, ByRef oOldChild As CVotingTree, ByRef oOldParent As CVotingTree, ByRef oNewChild As CVotingTree, ByRef oNewParent As CVotingTree, ByVal bRestructered As Boolean)

        If oNewChild IsNot Nothing And oNewParent IsNot Nothing Then
            'insert the treeToMove in-between two existing blocks
            InsertExistingInBetween(oTreeToMove, oOldChild, oOldParent, oNewChild, oNewParent)

        ElseIf oNewParent IsNot Nothing Then
            'insert the treeToMove at the end of the treeList.
            InsertExistingAtEnd(oTreeToMove, oOldChild, oNewParent)
        ElseIf oNewChild IsNot Nothing Then
            'insert the treeToMove at the beginning of the treeList.
            InsertExistingAtBeginning(oTreeList, oTreeToMove, oOldChild, oNewChild, oNewParent)
        ElseIf bRestructered = False Then
            ' There is no target and no restructuring, so the moved block was the root with no
            ' holder. Its old child becomes the root, or the tree is emptied when no child
            ' remains.
            If oOldChild Is Nothing Then
                'This block is the only block left.
                moTree.maoTree = New CVotingTree() {}
                moTree.moBlock = Nothing
            Else
                moTree = oOldChild
            End If
        End If

    End Sub

    ''' <summary>
    ''' Puts oTreeToMove between oNewParent and oNewChild by rewriting both slot 0 entries. If the
    ''' moved block already had children, InitTreeArray keeps the array and slot 0 is overwritten.
    ''' That drops its former continuation while later branches stay attached.
    ''' </summary>
    Private Sub InsertExistingInBetween(ByRef oTreeToMove As CVotingTree, ByRef oOldChild As CVotingTree, ByRef oOldParent As CVotingTree, ByRef oNewChild As CVotingTree, ByRef oNewParent As CVotingTree)

        InitTreeArray(oTreeToMove, 1)
        If oOldParent Is Nothing Then
            oTreeToMove.maoTree(0) = oNewChild
            InitTreeArray(oNewParent, 1)
            oNewParent.maoTree(0) = oTreeToMove
            ' No old parent means the moved block was the root, so its old child takes over as
            ' root.
            moTree = oOldChild
        Else
            oTreeToMove.maoTree(0) = oNewChild
            InitTreeArray(oNewParent, 1)
            oNewParent.maoTree(0) = oTreeToMove
        End If

    End Sub

    ''' <summary>
    ''' Inserts oTreeToMove directly above oNewChild in whatever node holds oNewChild, or above it
    ''' with no holder when oNewChild has none. The root is then fixed up.
    ''' </summary>
    Private Sub InsertExistingAtBeginning(ByRef oTreeList As SortedList, ByRef oTreeToMove As CVotingTree, ByRef oOldChild As CVotingTree, ByRef oNewChild As CVotingTree, ByRef oNewParent As CVotingTree)

        Dim nIndex As Integer

        'insert the treeToMove at the beginning of the treeList.
        oNewParent = GetTopParent(oTreeList, oNewChild.moBlock.UniqueID)
        ' oNewParent is replaced by the holder found here, and because it is ByRef the change is
        ' visible to the callers.
        If oNewParent IsNot Nothing Then
            'This block has a parent. Set the parent to be the parent of the treeToMove.
            For nIndex = 0 To oNewParent.maoTree.Length - 1
                ' The loop does not stop at the first match, so every slot holding oNewChild is
                ' replaced.
                If oNewParent.maoTree(nIndex).moBlock.UniqueID = oNewChild.moBlock.UniqueID Then
                    InitTreeArray(oTreeToMove, 1)
                    oTreeToMove.maoTree(0) = oNewChild
                    oNewParent.maoTree(nIndex) = oTreeToMove
                End If
            Next
        Else
            'This block has no parent: only set the old child to be the treeToMove.
            InitTreeArray(oTreeToMove, 1)
            oTreeToMove.maoTree(0) = oNewChild
        End If
        ' If the new child was the root, the moved block now sits above it and becomes root. If
        ' the moved block itself was root, its old child or the holder takes over.
        If moTree.moBlock.UniqueID = oNewChild.moBlock.UniqueID Then
            moTree = oTreeToMove
        ElseIf moTree.moBlock.UniqueID = oTreeToMove.moBlock.UniqueID Then
            If oOldChild IsNot Nothing Then
                moTree = oOldChild
            ElseIf oNewParent IsNot Nothing Then
                moTree = oNewParent
            End If
        End If

    End Sub

    ''' <summary>
    ''' Removes the moved block's slot 0 continuation and appends the block as a new last child of
    ''' oNewParent. Example: children [A,B,C] become [B,C] before the append.
    ''' </summary>
    Private Sub InsertExistingAtEnd(ByRef oTreeToMove As CVotingTree, ByRef oOldChild As CVotingTree, ByRef oNewParent As CVotingTree)

        Dim nIndex As Integer

        ' Shifts each later child down by one, then shrinks the array by one, which discards the
        ' original slot 0.
        If oTreeToMove.maoTree.Length > 1 Then
            For nIndex = 0 To oTreeToMove.maoTree.Length - 2
                oTreeToMove.maoTree(nIndex) = oTreeToMove.maoTree(nIndex + 1)
            Next
            ReDim Preserve oTreeToMove.maoTree(oTreeToMove.maoTree.Length - 2)
        Else
            oTreeToMove.maoTree = New CVotingTree() {}
        End If


        'insert the treeToMove at the end of the treeList.
        If oNewParent.maoTree.Length = 0 Then
            'This block has no children: only set the parent.
            InitTreeArray(oNewParent, 1)
            oNewParent.maoTree(oNewParent.maoTree.Length - 1) = oTreeToMove
        ElseIf oNewParent.moBlock.AcceptsMultipleConnections = True Then
            ' ReDim Preserve to the old Length grows the array by exactly one slot. Example: 2
            ' children become 3, and index 2 receives the block. A single-connection parent that
            ' already has children gets nothing; MoveTree's validation rejects that case earlier.
            ReDim Preserve oNewParent.maoTree(oNewParent.maoTree.Length)
            oNewParent.maoTree(oNewParent.maoTree.Length - 1) = oTreeToMove
        End If
        ' A moved root hands the root role to its old child.
        If moTree.moBlock.UniqueID = oTreeToMove.moBlock.UniqueID Then
            moTree = oOldChild
        End If

    End Sub

    ''' <summary>
    ''' Builds a node for a newly placed block and links it with the same placement rules used for
    ''' moves. The node is created with one child slot where slot 0 is filled at once, and with none
    ''' for the append case.
    ''' </summary>
    Private Sub InsertNewTree(ByRef oTreeList As SortedList, ByRef oBlock As CStrategyBlockBase, ByVal sUniqueID As String, ByRef oNewChild As CVotingTree, ByRef oNewParent As CVotingTree)

        Dim oTree As CVotingTree

        If oNewChild IsNot Nothing And oNewParent IsNot Nothing Then
            'add the treeToMove between two existing blocks
            oTree = New CVotingTree(oBlock, sUniqueID, 1)
            InsertNewInBetween(oTree, oNewChild, oNewParent)

        ElseIf oNewParent IsNot Nothing Then
            'add the treeToMove at the end of the treeList.
            oTree = New CVotingTree(oBlock, sUniqueID, 0)
            InsertNewAtEnd(oTree, oNewParent)

        ElseIf oNewChild IsNot Nothing Then
            'add the treeToMove at the beginning of the treeList.
            oTree = New CVotingTree(oBlock, sUniqueID, 1)
            InsertNewAtBeginning(oTreeList, oTree, oNewChild)
        Else
            'add the treeToMove above the top-treeToMove.
            oTree = New CVotingTree(oBlock, sUniqueID, 1)
            ' No neighbours means the new block goes above the current root and becomes the new
            ' root.
            oTree.maoTree(0) = moTree
            moTree = oTree
        End If

    End Sub

    ''' <summary>
    ''' Overwrites slot 0 of the parent, so oNewChild is expected to be the parent's current slot 0
    ''' continuation.
    ''' </summary>
    Private Sub InsertNewInBetween(ByRef oNewTree As CVotingTree, ByRef oNewChild As CVotingTree, ByRef oNewParent As CVotingTree)

        'insert the newTree between the newParent and the newChild.
        oNewParent.maoTree(0) = oNewTree
        oNewTree.maoTree(0) = oNewChild

    End Sub

    ''' <summary>
    ''' The new block takes oNewChild's place in its holder. When oNewChild has no holder it was the
    ''' root, so the new block becomes the root.
    ''' </summary>
    Private Sub InsertNewAtBeginning(ByRef oTreeList As SortedList, ByRef oNewTree As CVotingTree, ByRef oNewChild As CVotingTree)

        Dim nIndex As Integer
        Dim oTopParent As CVotingTree

        oTopParent = GetTopParent(oTreeList, oNewChild.moBlock.UniqueID)
        'insert the newTree above the newChild.
        oNewTree.maoTree(0) = oNewChild
        If oTopParent Is Nothing Then
            moTree = oNewTree
        Else
            'replace the newChild in the old parent with the new block.
            For nIndex = 0 To oTopParent.maoTree.Length - 1
                If oTopParent.maoTree(nIndex).moBlock.UniqueID = oNewChild.moBlock.UniqueID Then
                    oTopParent.maoTree(nIndex) = oNewTree
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Uses the same append rule as InsertExistingAtEnd but never changes the root. An occupied
    ''' single-connection parent leaves the new block unlinked.
    ''' </summary>
    Private Sub InsertNewAtEnd(ByRef oNewTree As CVotingTree, ByRef oNewParent As CVotingTree)

        'insert the newTree after the newParent.
        If oNewParent.maoTree.Length = 0 Then
            InitTreeArray(oNewParent, 1)
            oNewParent.maoTree(oNewParent.maoTree.Length - 1) = oNewTree
        ElseIf oNewParent.moBlock.AcceptsMultipleConnections = True Then
            ReDim Preserve oNewParent.maoTree(oNewParent.maoTree.Length)
            oNewParent.maoTree(oNewParent.maoTree.Length - 1) = oNewTree
        End If

    End Sub

    ''' <summary>
    ''' Unlinks oTreeToDelete using its known neighbours. With both a child and a parent, the child
    ''' is moved into the parent's slot 0. A child with no parent leaves the tree unchanged here.
    ''' </summary>
    Private Sub DeleteTree(ByRef oTreeList As SortedList, ByRef oTreeToDelete As CVotingTree, ByRef oChild As CVotingTree, ByRef oParent As CVotingTree)

        If oChild IsNot Nothing Then
            If oParent IsNot Nothing Then
                oParent.maoTree(0) = oChild
            End If
        ElseIf oParent IsNot Nothing Then
            If oParent.maoTree.Length > 1 Then
                'The parent has more than one child so restruncture the tree
                CleanUpTopParent(oTreeToDelete, oParent)
            Else
                oParent.maoTree = New CVotingTree() {}
            End If
        Else
            ' With neither neighbour known, the holder is searched for. If none exists, the
            ' deleted block was the root, and its first child (or an empty tree) replaces it.
            oParent = GetTopParent(oTreeList, oTreeToDelete.moBlock.UniqueID)
            If oParent IsNot Nothing Then
                'there is only one child left (the block above the deleted one). The block gets a new parent as well.
                CleanUpTopParent(oTreeToDelete, oParent)
            Else
                If oTreeToDelete.maoTree.Length > 0 Then
                    moTree = oTreeToDelete.maoTree(0)
                Else
                    moTree.maoTree = New CVotingTree() {}
                    moTree.moBlock = Nothing
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Scans the trees in the SortedList's key order and returns the first whose direct children
    ''' include sBlockID, or Nothing. Deeper descendants are not searched.
    ''' </summary>
    Private Function GetTopParent(ByVal colTreeList As SortedList, ByVal sBlockID As String) As CVotingTree

        Dim oTopParent As CVotingTree = Nothing
        Dim nIndex As Integer
        Dim oTree As CVotingTree

        For Each oTree In colTreeList.Values
            For nIndex = 0 To oTree.maoTree.Length - 1
                If oTree.maoTree(nIndex).moBlock.UniqueID = sBlockID Then
                    oTopParent = oTree
                    Exit For
                End If
            Next
            If oTopParent IsNot Nothing Then Exit For
        Next
        GetTopParent = oTopParent

    End Function

    ''' <summary>
    ''' Removes oTreeToDelete from oParent's child array. If the deleted node has children, its slot
    ''' is taken by its first child only, and its other branches are not carried over. Otherwise the
    ''' slot is closed up. Example: [A,X,B] with X childless becomes [A,B].
    ''' </summary>
    Private Sub CleanUpTopParent(ByRef oTreeToDelete As CVotingTree, ByRef oParent As CVotingTree)

        Dim nIndex As Integer
        Dim nIndex2 As Integer

        'There are more than one child on the top level.
        For nIndex = 0 To oParent.maoTree.Length - 1
            If oParent.maoTree(nIndex).moBlock.UniqueID = oTreeToDelete.moBlock.UniqueID Then
                ' After a replacement the loop keeps scanning, since the slot now holds a
                ' different ID.
                If oParent.maoTree(nIndex).maoTree.Length > 0 Then
                    'set the only child of the deleted block as a child of the parent.
                    oParent.maoTree(nIndex) = oParent.maoTree(nIndex).maoTree(0)
                Else
                    'There are no children anymore.
                    For nIndex2 = nIndex To oParent.maoTree.Length - 2
                        oParent.maoTree(nIndex2) = oParent.maoTree(nIndex2 + 1)
                    Next
                    ' Shrinks by one after shifting left; the last slot is a duplicate at this
                    ' point.
                    ReDim Preserve oParent.maoTree(oParent.maoTree.Length - 2)
                    Exit For
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Depth-first search for sBlockID starting at oTree itself. The root is always checked, even
    ''' when bIgnoreInitial is True. bIgnoreInitial skips only the subtree in the first child slot.
    ''' The function returns False when nothing matches.
    ''' </summary>
    Private Function ExistsInTree(ByVal oTree As CVotingTree, ByVal sBlockID As String, ByVal bIgnoreInitial As Boolean) As Boolean

        Dim nIndex As Integer

        If oTree.moBlock.UniqueID = sBlockID Then
            ExistsInTree = True
            Exit Function
        End If
        For nIndex = 0 To oTree.maoTree.Length - 1
            If bIgnoreInitial = False Then
                ExistsInTree = ExistsInTree(oTree.maoTree(nIndex), sBlockID, False)
            Else
                ' Clearing the flag here means only slot 0 is skipped, and every later slot is
                ' searched normally.
                bIgnoreInitial = False
            End If
            If ExistsInTree = True Then Exit For
        Next

    End Function

    ''' <summary>
    ''' Allocates nElements slots only when the child array is empty. An existing array of any size
    ''' is kept, so callers must not assume it was resized.
    ''' </summary>
    Private Sub InitTreeArray(ByRef oTree As CVotingTree, ByVal nElements As Integer)

        If nElements <= 0 Then
            Exit Sub
        End If

        If oTree.maoTree.Length = 0 Then
            ReDim oTree.maoTree(nElements - 1)
        End If

    End Sub


    ' store profile changes when leaving form
    Sub Terminate()

        Dim oIni As CIni

        ' msProfilePath is set by Initialize, so nothing is saved if the form was never
        ' initialized with a profile.
        If Len(msProfilePath) > 0 Then
            oIni = New CIni(msProfilePath, "Ini")

            If mbEditMode Then
                ' The timeframe grid is written back only in edit mode.
                Call CGrid.SaveGrid(oIni, tdbTimeframes)
            End If

            Call oIni.SaveFormPosition(Me)
            Call oIni.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Copies the call arguments into the form's fields. It keeps a clone of the incoming tree in
    ''' moTreeOriginal, or an empty tree when none is passed. It then prepares drawing and
    ''' timeframes and restores the saved form position.
    ''' </summary>
    Private Sub Initialize(ByVal sStrategyPath As String, ByVal sProfilePath As String, ByVal sResultsPath As String, ByVal oTree As CVotingTree, ByVal sProfileName As String, ByVal sStrategyName As String, ByVal colAllTimeFrames As SortedList, ByVal colEnabledTimeFrames As SortedList, ByVal bAllTimeframes As Boolean, ByVal sTitle As String, ByVal delAddParam As CStrategyBlockBase.DelegateAddStrategyFinderParameter)

        Dim oIni As CIni
        Dim oBounds As Rectangle
        Dim oLocation As Point

        oIni = New CIni(sProfilePath, "Ini")
        mcolStrategies = New SortedList

        mdelAddParam = delAddParam

        msStrategyPath = sStrategyPath
        msProfilePath = sProfilePath
        msResultsPath = sResultsPath
        msProfileName = sProfileName
        msStrategyName = sStrategyName
        mcolAllTimeFrames = colAllTimeFrames
        mcolEnabledTimeFrames = colEnabledTimeFrames
        mbAllTimeFrames = bAllTimeframes
        Me.Text = sTitle

        moTree = oTree
        If oTree IsNot Nothing Then
            moTreeOriginal = oTree.Clone
            mdSettingsDate = oTree.mdSettingsDate
        Else
            moTreeOriginal = New CVotingTree
        End If

        'create a virtual screen to draw on
        Call InitDrawing("")

        ' This must run before oIni is disposed below, because it reads from the same profile.
        Call InitializeTimeframes(oIni)

        'set the location and size of the form from the registry.
        oBounds = System.Windows.Forms.Screen.GetBounds(Me)
        ' The default size is 940x512, narrowed to the screen width less 20 on small screens.
        ' Example: an 800-pixel screen gives 780x512.
        If oBounds.Width > 940 Then
            Call oIni.RestoreFormPosition(Me, Me.Location, New Size(940, 512))
        Else
            Call oIni.RestoreFormPosition(Me, Me.Location, New Size(oBounds.Width - 20, 512))
        End If
        Call oIni.Dispose()

        'copy the menus for the SDK
        Call InitializeSDKMenus()

    End Sub


    ''' <summary>
    ''' Edit mode is the case with no parameter delegate. This sets up the block palette according
    ''' to the user's authorizations, stacks the palette labels, and sizes the flowchart area for
    ''' the mode.
    ''' </summary>
    Public Sub InitEditMode(ByVal sStrategyPath As String, ByVal sProfilePath As String, ByVal sResultsPath As String, ByVal oTree As CVotingTree, ByVal sProfileName As String, ByVal sStrategyName As String, ByVal colAllTimeFrames As SortedList, ByVal colEnabledTimeFrames As SortedList, ByVal bAllTimeFrames As Boolean, ByVal sTitle As String, ByVal delAddParam As CStrategyBlockBase.DelegateAddStrategyFinderParameter)

        mbEditMode = (delAddParam Is Nothing)

        Call Me.Initialize(sStrategyPath, sProfilePath, sResultsPath, oTree, sProfileName, sStrategyName, colAllTimeFrames, colEnabledTimeFrames, bAllTimeFrames, sTitle, delAddParam)

        moDP = Nothing
        moSymbol = Nothing
        moSignals = Nothing
        moResult = Nothing
        ' The data fields are cleared and mnRec is set to -1 before any data is loaded in this
        ' mode.
        mnRec = -1

        Dim colCtl(15) As ctlBlockLabel
        Dim colLabels(15) As Label
        Dim ctlPrev As Label

        Dim authorizedEditFlowchart As Boolean = goSecurity.AuthorizedEditFlowchart()
        SetComponent(ctlBlockSystemTesting, "OTVotingEngine2009.CBlockSystemTesting", authorizedEditFlowchart)
        SetComponent(ctlBlockPerformance, "OTVotingEngine2009.CBlockSystemRanking", authorizedEditFlowchart)
        SetComponent(ctlBlockVoting, "OTVotingEngine2009.CBlockClassicOTVoting", authorizedEditFlowchart)
        SetComponent(ctlBlockOrders, "OTVotingEngine2009.CBlockStops", authorizedEditFlowchart)
        SetComponent(ctlBlockConfirmation, "OTVotingEngine2009.CBlockClassicConfirmation", authorizedEditFlowchart)
        SetComponent(ctlBlockFilters, "OTVotingEngine2009.CBlockFilter", authorizedEditFlowchart)
        SetComponent(ctlBlockTradePlans, "OTVotingEngine2009.CBlockTradePlans", authorizedEditFlowchart)
        SetComponent(ctlBlockFulcrum, "OTVotingEngine2009.CBlockFulcrum", authorizedEditFlowchart)

        ' Optional blocks are made invisible first, and then each is re-registered only under its
        ' authorization. The label stacking below reads Visible, so this order decides the palette
        ' layout.
        ctlBlockARM2R2.Visible = False
        ctlBlockARM2R3.Visible = False

        ctlBlockScoring.Visible = False
        ctlBlockGASignals.Visible = False
        ctlBlockConsensus.Visible = False

        If goSecurity.AuthorizedARM2Stocks() Or goSecurity.AuthorizedARM2Futures() Or goSecurity.AuthorizedARM2Funds() Then
            ' The ARM2 voting blocks also need at least one of these knowledge-base files in the
            ' application folder; the Scoring block does not.
            If System.IO.File.Exists(AppPath() & "\Stocks1.kb") OrElse System.IO.File.Exists(AppPath() & "\Funds1.kb") OrElse System.IO.File.Exists(AppPath() & "\Futures2.kb") Then
                SetComponent(ctlBlockARM2R2, "OTVotingEngine2009.CBlockClassicARM2R2Voting", authorizedEditFlowchart)
                SetComponent(ctlBlockARM2R3, "OTVotingEngine2009.CBlockClassicARM2R3Voting", authorizedEditFlowchart)
            End If

            SetComponent(ctlBlockScoring, "OTVotingEngine2009.CBlockScoring", authorizedEditFlowchart)
        End If

        If goSecurity.AuthorizedARM3Stocks() Or goSecurity.AuthorizedARM3Futures() Or goSecurity.AuthorizedARM3Funds() Then
            SetComponent(ctlBlockGASignals, "OTVotingEngine2009.CBlockGASignals", authorizedEditFlowchart)
        End If

        If goSecurity.AuthorizedARM4Stocks() Or goSecurity.AuthorizedARM4Futures() Or goSecurity.AuthorizedARM4Funds() Then
            SetComponent(ctlBlockConsensus, "OTVotingEngine2009.CBlockConsensus", authorizedEditFlowchart)
        End If

        ctlBlockNSP31.Visible = False
        ctlBlockNSP33.Visible = False
        ctlBlockNSP35.Visible = False

        If goSecurity.AuthorizedNSP31 Then SetComponent(ctlBlockNSP31, "OTVotingEngine2009.CBlockNSP", authorizedEditFlowchart)
        If goSecurity.AuthorizedNSP33 Then SetComponent(ctlBlockNSP33, "OTVotingEngine2009.CBlockNSP33", authorizedEditFlowchart)
        If goSecurity.AuthorizedNSP35 Then SetComponent(ctlBlockNSP35, "OTVotingEngine2009.CBlockNSP35", authorizedEditFlowchart)

        ' Removed irrelevant SP settings from fulcrum block
        ctlBlockFulcrum.Visible = False

        ' Restored OT Fulcrum block
        If goSecurity.AuthorizedFulcrumBlock() Then
            SetComponent(ctlBlockFulcrum, "OTVotingEngine2009.CBlockFulcrum", authorizedEditFlowchart)
        End If


        'Add all controls in the array
        colCtl(0) = ctlBlockSystemTesting
        colCtl(1) = ctlBlockPerformance
        colCtl(2) = ctlBlockVoting
        colCtl(3) = ctlBlockOrders
        colCtl(4) = ctlBlockConfirmation
        colCtl(5) = ctlBlockFilters
        colCtl(6) = ctlBlockTradePlans
        colCtl(7) = ctlBlockFulcrum
        colCtl(8) = ctlBlockARM2R2
        colCtl(9) = ctlBlockARM2R3
        colCtl(10) = ctlBlockScoring
        colCtl(11) = ctlBlockGASignals
        colCtl(12) = ctlBlockConsensus
        colCtl(13) = ctlBlockNSP31
        colCtl(14) = ctlBlockNSP33
        colCtl(15) = ctlBlockNSP35

        colLabels(0) = lblctlBlockSystemTesting
        colLabels(1) = lblctlBlockPerformance
        colLabels(2) = lblctlBlockVoting
        colLabels(3) = lblctlBlockOrders
        colLabels(4) = lblctlBlockConfirmation
        colLabels(5) = lblctlBlockFilters
        colLabels(6) = lblctlBlockTradePlans
        colLabels(7) = lblctlBlockFulcrum
        colLabels(8) = lblctlBlockARM2R2
        colLabels(9) = lblctlBlockARM2R3
        colLabels(10) = lblctlBlockScoring
        colLabels(11) = lblctlBlockGASignals
        colLabels(12) = lblctlBlockConsensus
        colLabels(13) = lblctlBlockNSP31
        colLabels(14) = lblctlBlockNSP33
        colLabels(15) = lblctlBlockNSP35

        ' Label 0 stays fixed, and each visible block's label is placed 28 pixels under the
        ' previous visible one. Hidden blocks' labels are skipped. Example: label 0 at top 20 with
        ' blocks 1, 2 and 4 visible puts their labels at 48, 76 and 104.
        ctlPrev = colLabels(0)
        Dim i As Integer
        For i = 1 To colCtl.Length - 1
            If colCtl(i).Visible Then
                colLabels(i).Top = ctlPrev.Top + 28
                ctlPrev = colLabels(i)
            End If
        Next i

        ' The frame ends 12 pixels below the last visible label, and the timeframe frame is placed
        ' under it.
        fraBlocks.Height = (ctlPrev.Top + ctlPrev.Height + 12)

        Me.MinimumSize = New Size(470, fraBlocks.Bottom + 180)
        fraTimeFrames.Top = (fraBlocks.Bottom + 8)
        fraTimeFrames.Height = (cmdOK.Top - 8) - fraTimeFrames.Top

        ' The gap must be measured before pnlFlowChart is moved below, because the new height adds
        ' it back.
        Dim nDiff As Integer = (pnlFlowChart.Top - (lblAdvisorVoting.Top + lblAdvisorVoting.Height))

        fraBlocks.Visible = True
        fraTimeFrames.Visible = True

        cmdSaveAs.Visible = True
        cmdCancel.Visible = True
        cmdReports.Visible = True

        ' Removed Probe buttons
        cmdProbeNext.Visible = False
        cmdProbeBack.Visible = False

        ' Without a delegate, the flowchart stops at the block palette with matching margins. With
        ' a delegate, it spans almost the full form width.
        If delAddParam Is Nothing Then
            pnlFlowChart.Width = fraBlocks.Left - (pnlFlowChart.Left * 2)
        Else
            pnlFlowChart.Width = (Me.Size.Width - 8 - (pnlFlowChart.Left * 2))
        End If
        pnlFlowChart.Top = ((lblAdvisorVoting.Top - fraBlocks.Top) + 1)
        pnlFlowChart.Height = ((pnlFlowChart.Height + lblAdvisorVoting.Height) + nDiff + (pnlFlowChart.Top \ 3))

        lblAdvisorVoting.Text = ""
        lblAdvisorVoting.Visible = False
        lblAdvisorVoting.Width = pnlFlowChart.Width

        ' Only the delegate mode calls HideControls here.
        If delAddParam IsNot Nothing Then
            HideControls(False)
        End If

    End Sub
End Class
