#Region " Imports "

Option Explicit On

Imports System.Runtime.Serialization.Formatters.Binary
Imports ObroVia
Imports OTDataStoreAPI2009
Imports OTEditor2009
Imports VelleTo
Imports OTGraphs2009
Imports OTIndicators2009
Imports OTLanguage2009
Imports RalviVio
Imports OTSystems2009
Imports BradaTia
Imports OTVBA2009

#End Region

Friend Partial Class frmStrategyMain : Inherits ObroVia.frmBase

#Region " Member declarations "

	''' <summary>
	''' The strategy's block tree. It is Nothing or has no block until the first block is added, and
	''' DragAddBlock then makes that block the root.
	''' </summary>
	Private moTree As OTVotingEngine2009.CVotingTree
	''' <summary>
	''' Strategy blocks by unique ID; BlockDoubleClick finds a ctlBlock's block here by the
	''' control's Name.
	''' </summary>
	Private mcolStrategies As SortedList
	Private mcolAllTimeFrames As SortedList
	Private mcolEnabledTimeFrames As SortedList
	Private mbAllTimeFrames As Boolean
	''' <summary>
	''' Most editing handlers below return at once when this is False or when the user may not edit
	''' the flowchart.
	''' </summary>
	Private mbEditMode As Boolean
	Private moDP As ObroVia.CNSDPBase
	Private moSymbol As ObroVia.INSSymbol
	''' <summary>
	''' The bar the vote probe shows; cmdProbeNext moves it one bar forward.
	''' </summary>
	Private mnRec As Integer
	Private moSignals As ObroVia.CVotingSignalsBase
	Private moResult As ObroVia.CVotingResultBase

	Private moBlockOrigLocation As System.Drawing.Point
	''' <summary>
	''' True while a drag outline is on screen. The move handlers call DrawReversibleRect while it
	''' is set before drawing at the new place, and Paint draws it again after repainting.
	''' </summary>
	Private mbDrawRect As Boolean
	Private mbDragging As Boolean
	''' <summary>
	''' Set when the press on a block came from the right button, so the following BlockMouseUp ends
	''' the move instead of dropping.
	''' </summary>
	Private mbIgnoreMouseUp As Boolean
	''' <summary>
	''' Turned off while the delete confirmation is open, so Paint draws nothing until it closes.
	''' </summary>
	Private mbPaintFlowChart As Boolean
	Private mnCurrentBlockWidth As Integer
	Private mnCurrentBlockHeight As Integer
	''' <summary>
	''' The drag position: at a block press it is the block's centre, and while moving it is the
	''' pointer.
	''' </summary>
	Private mnX As Integer
	Private mnY As Integer
	''' <summary>
	''' The pointer's offset inside the dragged block. From the palette it is half the block size,
	''' which centres the new block on the pointer.
	''' </summary>
	Private mnOffsetX As Integer
	Private mnOffsetY As Integer
	Private mdelAddParam As ObroVia.CStrategyBlockBase.DelegateAddStrategyFinderParameter
    Private msProfileName As String
    Private msStrategyName As String
    Private msStrategyPath As String
    Private msProfilePath As String
    Private msResultsPath As String
	''' <summary>
	''' ProgID of the palette block being dragged, taken from the label's Tag; LabelMouseUp adds a
	''' block only while it is set.
	''' </summary>
	Private msAddProgID As String
	''' <summary>
	''' Unique ID of the selected block; delete, copy and paste act on it.
	''' </summary>
	Private msBlockID As String
	''' <summary>
	''' The current drop target, worked out again on each mouse move: a parent to join onto, and a
	''' child to insert before.
	''' </summary>
	Private msLastParentBlockID As String
	Private msLastChildBlockID As String
	''' <summary>
	''' The dragged block's neighbours when it was pressed, used to reconnect the tree when it is
	''' moved or deleted.
	''' </summary>
	Private msStartParentBlockID As String
	Private msStartChildBlockID As String

#End Region		'	Member declarations

	''' <summary>
	''' Paints nothing while mbPaintFlowChart is False. Otherwise, for each ctlBlock it draws the
	''' drop-target connection when that block is the current child or parent target, then its
	''' connecting line, arrow and signal.
	''' </summary>
	Private Sub pnlFlowChart_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlFlowChart.Paint
        Dim sSource As String = String.Empty
        Dim lLeft As Integer, lTop As Integer, lWidth As Integer
        Dim ctlBlock As ctlBlock
        Dim oGraphic As Graphics

		Dim penBlack As New Pen(Color.Black)
		' '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		'	Draw a line between each control
		' '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

		If mbPaintFlowChart = False Then
			penBlack.Dispose()
			Exit Sub
		End If

        Try
            oGraphic = pnlFlowChart.CreateGraphics
            For i As Integer = 0 To pnlFlowChart.Controls.Count - 1
				If TypeOf pnlFlowChart.Controls.Item(i) Is OTVotingEngine2009.ctlBlock Then
					ctlBlock = pnlFlowChart.Controls.Item(i)
                    With ctlBlock
                        If CStr(.Name) = msLastChildBlockID Then
                            DrawChildBlockConnection(ctlBlock, oGraphic, penBlack)
                        ElseIf CStr(.Name) = msLastParentBlockID Then
                            DrawParentBlockConnection(ctlBlock, oGraphic, penBlack)
                        End If

                        ' The pen is replaced after the target drawing, so each block's own line
                        ' and arrow start from a new black pen.
                        penBlack.Dispose()
                        penBlack = New Pen(Color.Black)

                        Call SetOffsets(ctlBlock, lLeft, lTop, lWidth)

                        Call DrawConnectingLine(ctlBlock, oGraphic, penBlack, lLeft, lTop, lWidth)
                        Call DrawArrow(ctlBlock, oGraphic, penBlack, lLeft, lTop, lWidth)
                        Call DrawSignalForBlock(ctlBlock, oGraphic)

                    End With
				End If
			Next i

			penBlack.Dispose()
			oGraphic.Dispose()

			' Highlight and drag outline come after all the lines, so nothing drawn in the loop
			' covers them.
			If Len(msBlockID) > 0 Then HighlightBlock(msBlockID)
			If mbDrawRect = True Then DrawReversibleRect()

        Catch ex As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sSource)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, True)
        End Try
    End Sub


	''' <summary>
	''' Delete asks for confirmation and then removes the selected block. Ctrl+X deletes only when
	''' the copy succeeded, that is when a block is selected and found in the tree.
	''' </summary>
	Private Sub frmStrategyMain_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim sSource As String = String.Empty
        Try
			If goSecurity.AuthorizedEditFlowchart = False Or mbEditMode = False Then Exit Sub
			If e.KeyData = Keys.Delete Then
				DeleteBlock(msBlockID)
			ElseIf (e.KeyCode = Keys.C And e.Control) Then
				BlockCopy()
			ElseIf (e.KeyCode = Keys.X And e.Control) Then
				If BlockCopy() Then
					DeleteBlock(msBlockID)
				End If
			ElseIf (e.KeyCode = Keys.V And e.Control) Then
				BlockPaste()
			End If
        Catch ex As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sSource)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, True)
        End Try
    End Sub

	''' <summary>
	''' Handles the drop of a palette block. A drop outside the flowchart cancels the drag.
	''' Otherwise a block of msAddProgID is inserted at the target found during the move. Any
	''' settings stored under its new ID are deleted before loading, so the block does not pick up
	''' settings left in the file.
	''' </summary>
	Private Sub LabelMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim sSource As String = String.Empty
        Try
			If goSecurity.AuthorizedEditFlowchart = False Or mbEditMode = False Then Exit Sub
			' A bit test, so a release that includes the left button passes even with other
			' buttons held.
			If (e.Button And MouseButtons.Left) = 0 Then Exit Sub

			If OutsideFlowChart() Then
				ResetMove()
				Exit Sub
			End If

			If Len(msAddProgID) = 0 Then Exit Sub
			Dim oBlock As ObroVia.CStrategyBlockBase
			oBlock = CVotingEngineLib.CreateStrategyBlock(msAddProgID)
            Dim sBlockID As String = DragAddBlock(oBlock, msLastChildBlockID, msLastParentBlockID)
			If Len(sBlockID) > 0 Then
				oBlock.DeleteSettings(msStrategyPath)
				oBlock.LoadSettings(msStrategyPath, msProfilePath, msResultsPath, "")
				UpdateBlockDescription(oBlock.UniqueID, oBlock.Description())
			End If
		Catch ex As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sSource)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, True)
        End Try
    End Sub

	''' <summary>
	''' Selects the given block, then copies it as Ctrl+C would.
	''' </summary>
	Private Sub BlockCopy(ByVal oCopy As ctlBlock)
		msBlockID = oCopy.Name
		BlockCopy()
	End Sub

	''' <summary>
	''' Serializes the selected block and puts the bytes on the clipboard as a byte array, the
	''' format BlockPaste looks for. Returns False, the default, when nothing is selected or the ID
	''' is not in the tree.
	''' </summary>
	Private Function BlockCopy() As Boolean
		Dim oMs As New System.IO.MemoryStream
		Dim oBf As New BinaryFormatter

		If Len(msBlockID) Then
			Dim colTree As SortedList = moTree.GetTreeCollection
			Dim oTree As OTVotingEngine2009.CVotingTree
			Dim oBlock As ObroVia.CStrategyBlockBase

			oTree = colTree.Item(msBlockID)
			If Not oTree Is Nothing Then
				oBlock = oTree.moBlock
				oBf.Serialize(oMs, oBlock)
				' MemoryStream.ToArray still works after Close, so closing first does not lose the
				' bytes.
				oMs.Close()
				Clipboard.SetDataObject(oMs.ToArray())
				Return True
			End If
		End If
	End Function

    Private Sub BlockPaste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sSource As String = String.Empty
        Try
            Call Me.BlockPaste()
        Catch ex As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sSource)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, True)
        End Try
    End Sub


	''' <summary>
	''' Rebuilds a block from clipboard bytes, allowing only the types CBlockBinder permits, and
	''' inserts it at the selection. Its settings are then stored in the strategy file under the new
	''' ID, and the strategy's script is compiled.
	''' </summary>
	Private Sub BlockPaste()
		Dim oBF As New BinaryFormatter
		Dim abyData() As Byte
		Dim oData As IDataObject
		Dim oBlock As ObroVia.CStrategyBlockBase
		Dim oMs As System.IO.MemoryStream
		Dim oTree As CVotingTree
		Dim blockID As String = ""
		Dim sScriptName As String
        Dim aoErrorMsg() As OTVBA2009.CIDE.VBAErrorMsg

		oData = Clipboard.GetDataObject
		' Only byte-array data is taken, the format BlockCopy writes; anything else on the
		' clipboard is ignored.
		If oData.GetDataPresent("System.Byte[]") = False Then
			Exit Sub
		End If


		goMouse.Busy()
		Try
		abyData = oData.GetData("System.Byte[]")
		oMs = New System.IO.MemoryStream(abyData)
		oBF.Binder = New CBlockBinder
		oBlock = CType(oBF.Deserialize(oMs), ObroVia.CStrategyBlockBase)
		goProcess.ProcessMajor = TL("Copying block: %1", oBlock.Name())
		' When the selection's top parent has, as its first input, a block with its own ID, that
		' parent becomes the parent target. Otherwise the paste goes in with no parent target.
		oTree = GetTopParent(moTree.GetTreeCollection(), msBlockID)
		If Not oTree Is Nothing AndAlso CStr(oTree.maoTree(0).moBlock.UniqueID) = CStr(oTree.moBlock.UniqueID) Then
			blockID = oTree.moBlock.UniqueID
		End If
		blockID = DragAddBlock(oBlock, msBlockID, blockID)
		If Len(blockID) > 0 Then
			' Any settings under the new ID are deleted, the copied settings are written, and then
			' they are read back, so the block holds exactly what the file holds.
			oBlock.DeleteSettings(msStrategyPath)
			oBlock.SaveSettings(msStrategyPath, True)
			oBlock.LoadSettings(msStrategyPath, msProfilePath, msResultsPath, "")
			' When Compile returns True, the scripts it reports as failed under sScriptName are
			' deleted for this strategy.
			If (OTVBA2009.CIDE.GetInstance().Compile(ObroVia.enuVBACompileProject.enuCPStrategyScript, IO.Path.GetFileNameWithoutExtension(msStrategyPath), False, False, True, True, oBlock.SettingsDate, sScriptName)) Then
                aoErrorMsg = OTVBA2009.CIDE.GetFailedFileVBAErrorMsg(sScriptName)
                OTVBA2009.CIDE.DeleteFailedScripts(aoErrorMsg, ObroVia.enumVBAScriptType.enuSTStrategy, IO.Path.GetFileNameWithoutExtension(msStrategyPath))
			End If
			UpdateBlockDescription(oBlock.UniqueID, oBlock.Description())
		End If
		Finally
		goMouse.Done()
		goProcess.ProcessMajor = ""
		End Try
	End Sub

	''' <summary>
	''' Lets a paste make only what a copied block holds: a block and the sorted list of its
	''' settings. Bytes that another program put on the clipboard are refused before any object is
	''' made from them.
	''' </summary>
	Private Class CBlockBinder
		Inherits System.Runtime.Serialization.SerializationBinder

		''' <summary>
		''' Allows only subclasses of CStrategyBlockBase from CBlockBase's assembly, plus
		''' SortedList, its nested types, CaseInsensitiveComparer and CompareInfo from SortedList's
		''' assembly. Any other type throws, which stops Deserialize before that type is created.
		''' </summary>
		Public Overrides Function BindToType(ByVal sAssemblyName As String, ByVal sTypeName As String) As Type
			Dim oType As Type
			' The full assembly name must match exactly, version and culture included.
			If sAssemblyName = GetType(CBlockBase).Assembly.FullName Then
				oType = GetType(CBlockBase).Assembly.GetType(sTypeName)
				If oType IsNot Nothing AndAlso oType.IsSubclassOf(GetType(ObroVia.CStrategyBlockBase)) Then Return oType
			ElseIf sAssemblyName = GetType(SortedList).Assembly.FullName Then
				oType = GetType(SortedList).Assembly.GetType(sTypeName)
				If oType IsNot Nothing AndAlso (oType Is GetType(SortedList) OrElse oType.DeclaringType Is GetType(SortedList) OrElse _
					oType Is GetType(CaseInsensitiveComparer) OrElse oType Is GetType(Globalization.CompareInfo)) Then Return oType
			End If
			Throw New System.Runtime.Serialization.SerializationException(sTypeName)
		End Function
	End Class

	''' <summary>
	''' Inserts oBlock between the given child and parent targets and returns its new ID. Returns ""
	''' when the user declines an ARM2 block. With no tree, or a tree without a block, oBlock
	''' becomes the root with no inputs and both targets are ignored.
	''' </summary>
	Private Function DragAddBlock(ByVal oBlock As ObroVia.CStrategyBlockBase, ByVal sLastChildBlockID As String, ByVal sLastParentBlockID As String) As String
		Dim sBlockID As String
		Dim oLastChildTree As CVotingTree
		Dim oLastParentTree As CVotingTree
		Dim colTree As SortedList
		Dim oResult As MsgBoxResult

		' Only Yes adds the block; No and Cancel both end the drag with nothing added.
		If TypeOf oBlock Is OTVotingEngine2009.CBlockClassicARM2R2Voting Or TypeOf oBlock Is OTVotingEngine2009.CBlockClassicARM2R3Voting Then
            oResult = MsgBox(TL("This ARM2 block was specifically designed to work within the framework of an ARM2 Strategy.\n" & _
                "To experiment with ARM2, Nirvana suggests starting with a copy one of the default ARM2 strategies, \n" & _
                "and modifying the copy as required.") & vbNewLine & vbNewLine & _
                TL("Are you sure you want to add the ARM2 block to this strategy?"), _
                MsgBoxStyle.YesNoCancel + MsgBoxStyle.Exclamation, TL("Adding ARM2 Block"))
			If oResult <> MsgBoxResult.Yes Then
				Call Me.ResetMove()
				Return ""
			End If
		End If

		' The new ID is built from the block's name, and ReInitialize later receives it to rebuild
		' the flowchart.
		sBlockID = NewUniqueID(oBlock.Name())

		If moTree Is Nothing Then
			moTree = New OTVotingEngine2009.CVotingTree(oBlock, sBlockID, 0)
		ElseIf moTree.moBlock Is Nothing Then
			moTree = New OTVotingEngine2009.CVotingTree(oBlock, sBlockID, 0)
		Else
			colTree = moTree.GetTreeCollection()
			' SortedList's indexer returns Nothing for a missing key, so an empty or unknown
			' target ID reaches InsertNewTree as Nothing.
			oLastChildTree = colTree.Item(sLastChildBlockID)
			oLastParentTree = colTree.Item(sLastParentBlockID)
			Call InsertNewTree(colTree, oBlock, sBlockID, oLastChildTree, oLastParentTree)
		End If

		Call Me.ResetMove()
		Call ReInitialize(sBlockID)

		Return sBlockID

	End Function

    ''' <summary>
    ''' Starts a drag from the palette. It clears the selection, centres the future block on the
    ''' pointer, and turns the pointer into coordinates of fraBlocks' container.
    ''' </summary>
    Private Sub LabelMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim sSource As String = String.Empty
        Try
            ' Integer division: for example, a width of 121 gives 60.
            Dim nHalfWidth As Integer = mnCurrentBlockWidth \ 2
            Dim nHalfHeight As Integer = mnCurrentBlockHeight \ 2

            Dim ctlLabel As Control = CType(sender, Control)
            If goSecurity.AuthorizedEditFlowchart = False Or mbEditMode = False Then Exit Sub
            If e.Button <> MouseButtons.Left Then Exit Sub
            msBlockID = ""
            pnlFlowChart.Invalidate()

            mnOffsetX = nHalfWidth
            mnOffsetY = nHalfHeight

            Me.mnX = fraBlocks.Location.X + ctlLabel.Location.X + e.X
            Me.mnY = fraBlocks.Location.Y + ctlLabel.Location.Y + e.Y

            mbDragging = True

        Catch ex As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sSource)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, True)
        End Try
    End Sub

	''' <summary>
	''' On each move during a palette drag, records the dragged ProgID, finds the drop target and
	''' redraws. The whole panel is invalidated when the target changed; otherwise only the outline
	''' is redrawn.
	''' </summary>
	Private Sub LabelMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim sSource As String = String.Empty
        Try
			Dim ctlLabel As Control = CType(sender, Control)
			Dim sLastChildID As String = ""
			Dim sLastParentID As String = ""

			If goSecurity.AuthorizedEditFlowchart = False Or mbEditMode = False Then Exit Sub
			If mbDragging = False Then Exit Sub

			If e.Button <> MouseButtons.Left Then Exit Sub
			If Len(CStr(ctlLabel.Tag)) = 0 Then Exit Sub
			msAddProgID = CStr(ctlLabel.Tag)
			goMouse.Dragging = True
			If mbDrawRect Then DrawReversibleRect()

			sLastChildID = msLastChildBlockID
			sLastParentID = msLastParentBlockID

			Me.mnX = fraBlocks.Location.X + ctlLabel.Location.X + e.X
			Me.mnY = fraBlocks.Location.Y + ctlLabel.Location.Y + e.Y
			mbDrawRect = True

			DetermineCurrentChildParentBlocks(msLastChildBlockID, msLastParentBlockID)

			If Len(msLastChildBlockID) = 0 And Len(msLastParentBlockID) = 0 Then

				'first check if we're allowed to add horizontally(combine)...
				msLastParentBlockID = DetermineFirstHorizontalParent()

				If Len(msLastParentBlockID) = 0 Then
					'nope, lets check if we should be adding vertically next(new branch)
					'assign the parent, then check for the final in the series
					'to add the block before the final.
					msLastParentBlockID = DetermineVerticalParent()
					' When a final block of the series is found, inserting before it wins and the
					' vertical parent is dropped, so at most one of the two targets is set here.
					msLastChildBlockID = DetermineFinalHorizontalParent()
					If Len(msLastChildBlockID) > 0 Then
						msLastParentBlockID = ""
					End If
				End If

			End If

			' The comparison ignores case, so a target that differs only in case counts as
			' unchanged and only the outline is redrawn.
			If StrComp(sLastChildID, msLastChildBlockID, CompareMethod.Text) <> 0 Or StrComp(sLastParentID, msLastParentBlockID, CompareMethod.Text) <> 0 Then
				pnlFlowChart.Invalidate()
			Else
				Call DrawReversibleRect()
			End If
		Catch ex As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sSource)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, True)
        End Try
	End Sub

	''' <summary>
	''' In edit or Strategy Finder mode, opens the block's settings and refreshes its description.
	''' Otherwise it runs the block's vote probe on bar mnRec, using that block's own signals and
	''' the result for the current symbol.
	''' </summary>
	Private Sub BlockDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sSource As String = String.Empty
        Try
			Dim oBlock As ctlBlock = CType(sender, ctlBlock)
			Dim oStrategyBlock As ObroVia.CStrategyBlockBase = mcolStrategies(oBlock.Name)

            If mbEditMode = True Or Not mdelAddParam Is Nothing Then
                ' The double-click ends any drag its first press began, so no outline or drop
                ' follows the dialog.
                If mbDragging Then
                    goMouse.Dragging = False
                    Me.mbDrawRect = False
                    Me.mbDragging = False
                End If
                oStrategyBlock.EditSettingsEx("", msStrategyPath, mdelAddParam)
                oBlock.lblDescription.Text = oStrategyBlock.Description()
            Else
                Dim oSignals As ObroVia.CVotingSignalsBase
                Dim oResult As ObroVia.CVotingResultBase
                oSignals = moSignals.GetSignals(oStrategyBlock.UniqueID)
                oResult = moResult.GetResult(oStrategyBlock.UniqueID, _
                   moDP.Symbol, _
                   moDP.Country, _
                   moDP.Exchange, _
                   moDP.SymbolType)
                oStrategyBlock.ClickVote(1, _
                   1, "", _
                   oStrategyBlock.UniqueID, _
                   moDP, _
                   oResult, _
                   oSignals, _
                   moSymbol, _
                   moDP.Periodicity, _
                   moDP.Compression, _
                   mnRec, _
                   msStrategyPath)
            End If
            If Len(msBlockID) > 0 Then HighlightBlock(msBlockID)
        Catch ex As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sSource)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, True)
        End Try
	End Sub

	''' <summary>
	''' Handles the drop of a moved block. A drop with no target asks first whether to delete the
	''' block; Yes, or any drop on a target, calls MoveTree. The flowchart is then rebuilt with no
	''' selection.
	''' </summary>
	Private Sub BlockMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim sSource As String = String.Empty
        Try
            Dim oBlock As ctlBlock = CType(sender, ctlBlock)
			Dim eResult As MsgBoxResult = MsgBoxResult.Yes

			If goSecurity.AuthorizedEditFlowchart = False Or mbEditMode = False Then Exit Sub
			If e.Button <> MouseButtons.Left Then Exit Sub

			If Me.FalseDrag() Or mbIgnoreMouseUp Then
				Call ResetMove()
				Exit Sub
			End If

			If Len(msBlockID) > 0 Then

				If Len(msLastChildBlockID) = 0 And Len(msLastParentBlockID) = 0 Then
					mbPaintFlowChart = False
					eResult = MsgBox("Are you sure you want to delete this block?", MsgBoxStyle.YesNoCancel, "Delete block")
					mbPaintFlowChart = True
				End If

				If eResult = MsgBoxResult.Yes Then
					Dim colTree As SortedList = moTree.GetTreeCollection()
					MoveTree(colTree)
				End If

				ResetMove()
				ReInitialize("")

				Me.FormBorderStyle = Me.FormBorderStyle


			End If
		Catch ex As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sSource)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, True)
        End Try
	End Sub

	''' <summary>
	''' Selects the block on a press of any button. Only a left press with no right-button record
	''' starts a drag, storing the block's centre, the grab offset, the original location and its
	''' current neighbours.
	''' </summary>
	Private Sub BlockMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim sSource As String = String.Empty
        Try
			Dim nHalfWidth As Integer = mnCurrentBlockWidth \ 2
			Dim nHalfHeight As Integer = mnCurrentBlockHeight \ 2

			Dim oBlock As ctlBlock = CType(sender, ctlBlock)

			If goSecurity.AuthorizedEditFlowchart = False Or mbEditMode = False Then Exit Sub
			msBlockID = ""

			pnlFlowChart.Invalidate()
			msBlockID = oBlock.Name
			HighlightBlock(msBlockID)

			If e.Button <> MouseButtons.Left Then Exit Sub

			If oBlock.LastMouseButton = MouseButtons.Right Then
				mbIgnoreMouseUp = True
				Exit Sub
			Else
				mbIgnoreMouseUp = False
			End If

			msStartChildBlockID = ""
			msStartParentBlockID = ""

			mnOffsetX = e.X
			mnOffsetY = e.Y

			Me.mnX = oBlock.Location.X + nHalfWidth
			Me.mnY = oBlock.Location.Y + nHalfHeight
			moBlockOrigLocation = oBlock.Location

			DetermineInitialChildParentBlocks(msStartChildBlockID, msStartParentBlockID)

			' When no neighbour is found, the block's first child becomes the one to reconnect to.
			If Len(msStartChildBlockID) = 0 And Len(msStartParentBlockID) = 0 Then
				msStartChildBlockID = DetermineFirstChild(msBlockID)
			End If

			mbDragging = True

		Catch ex As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sSource)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, True)
        End Try
	End Sub

	''' <summary>
	''' Runs the same target search as LabelMouseMove, with the pointer measured from the block's
	''' location instead of the palette's.
	''' </summary>
	Private Sub BlockMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim sSource As String = String.Empty
        Try
            Dim oBlock As ctlBlock = CType(sender, ctlBlock)
			Dim sLastChildID As String = ""
			Dim sLastParentID As String = ""

			If goSecurity.AuthorizedEditFlowchart = False Or mbEditMode = False Then Exit Sub
			If mbDragging = False Then Exit Sub

			If e.Button <> MouseButtons.Left Then Exit Sub

			If oBlock.LastMouseButton = MouseButtons.Right Then Exit Sub

			If mbDragging Then

				If mbDrawRect Then DrawReversibleRect() 'hide old position
				mbDrawRect = True

				goMouse.Dragging = True

				mnX = oBlock.Location.X + e.X
				mnY = oBlock.Location.Y + e.Y

				sLastChildID = msLastChildBlockID
				sLastParentID = msLastParentBlockID

				DetermineCurrentChildParentBlocks(msLastChildBlockID, msLastParentBlockID)

				If Len(msLastChildBlockID) = 0 And Len(msLastParentBlockID) = 0 Then

					'first check if we're allowed to add horizontally(combine)...
					msLastParentBlockID = DetermineFirstHorizontalParent()

					If Len(msLastParentBlockID) = 0 Then
						'nope, lets check if we should be adding vertically next(new branch)
						'assign the parent, then check for the final in the series
						'to add the block before the final.
						msLastParentBlockID = DetermineVerticalParent()
						msLastChildBlockID = DetermineFinalHorizontalParent()
						If Len(msLastChildBlockID) > 0 Then
							msLastParentBlockID = ""
						End If
					End If

				End If

				If StrComp(sLastChildID, msLastChildBlockID, CompareMethod.Text) <> 0 Or StrComp(sLastParentID, msLastParentBlockID, CompareMethod.Text) <> 0 Then
					pnlFlowChart.Invalidate()
				Else
					Call DrawReversibleRect()
				End If
			End If
		Catch ex As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sSource)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, True)
        End Try
	End Sub

	''' <summary>
	''' Finds the control whose Name is the ID; an empty ID, or no matching control, does nothing.
	''' </summary>
	Private Sub DeleteBlock(ByVal sBlockID As String)
		If Len(sBlockID) = 0 Then Exit Sub
		For Each oControl As Control In pnlFlowChart.Controls
			If oControl.Name = sBlockID Then
				Dim oBlock As ctlBlock = CType(oControl, ctlBlock)
				DeleteBlock(oBlock)
				Exit Sub
			End If
		Next
	End Sub


	Private Sub DeleteBlock(ByVal oBlock As ctlBlock)
        Dim sSource As String = String.Empty
        Try
			DeleteBlock(oBlock, False)
		Catch ex As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sSource)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, False)
        End Try
	End Sub

	''' <summary>
	''' When bSilent is True the block is deleted without asking. mnX and mnY are set to the block's
	''' centre, as BlockMouseDown does, before the same neighbour search runs.
	''' </summary>
	Private Sub DeleteBlock(ByVal oBlock As ctlBlock, ByVal bSilent As Boolean)
		Dim nHalfWidth As Integer = mnCurrentBlockWidth \ 2
		Dim nHalfHeight As Integer = mnCurrentBlockHeight \ 2
		Dim result As MsgBoxResult = MsgBoxResult.Yes

		If goSecurity.AuthorizedEditFlowchart = False Or mbEditMode = False Then Exit Sub
		If bSilent Then
			result = MsgBoxResult.Yes
		Else
			result = MsgBox("Are you sure you want to delete this block?", MsgBoxStyle.YesNoCancel, "Delete block")
		End If

		Me.mnX = oBlock.Location.X + nHalfWidth
		Me.mnY = oBlock.Location.Y + nHalfHeight

		If result = MsgBoxResult.Yes Then
			Dim oBlockTree As CVotingTree
			Dim oChildTree As CVotingTree
			Dim oParentTree As CVotingTree
			Dim colTree As SortedList

			DetermineInitialChildParentBlocks(msStartChildBlockID, msStartParentBlockID)
			' The block being deleted cannot be its own reconnect child.
			If msStartChildBlockID = oBlock.Name Then
				msStartChildBlockID = ""
			End If
			colTree = moTree.GetTreeCollection
			oBlockTree = colTree.Item(oBlock.Name)
			oChildTree = colTree.Item(msStartChildBlockID)
			oParentTree = colTree.Item(msStartParentBlockID)
			' A parent with no inputs is not used as the parent to reconnect.
			If Not oParentTree Is Nothing AndAlso oParentTree.maoTree.Length = 0 Then
				oParentTree = Nothing
				msStartParentBlockID = ""
			End If
			DeleteTree(colTree, oBlockTree, oChildTree, oParentTree)

			Call ResetMove()
			Call ReInitialize("")
		End If
	End Sub

	''' <summary>
	''' Outside edit mode it returns Yes and saves nothing. In edit mode, an invalid strategy
	''' prompts first, and No or Cancel is returned before the time frames are saved.
	''' </summary>
	Private Function SaveChanges() As MsgBoxResult
		Dim oResult As MsgBoxResult = MsgBoxResult.Yes
		Dim sValidated As String

		' Don't allow changes to be saved unless in edit mode
		If mbEditMode Then
			sValidated = ValidateStrategy()

			If Len(sValidated) > 0 Then
				oResult = MsgBox(sValidated & vbNewLine & vbNewLine & TL("Would you like to save anyway?"), _
				   MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, _
				   TL("Invalid Strategy"))

				If oResult <> MsgBoxResult.Yes Then
					Return oResult
				End If
			End If


			Me.SaveTimeframes()
		End If
		Return oResult
	End Function

    Private Sub cmdProbeNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdProbeNext.Click
        Dim sSource As String = String.Empty
        Try
			' Steps only when a next bar exists. For example, with 500 records mnRec 498 moves to
			' 499, while mnRec 499 stays. The probe restarts on that bar with the same tree, data
			' and results.
			If mnRec + 1 < moDP.NumRec Then
				Me.Terminate()
				InitVoteProbeMode(msStrategyPath, msProfilePath, msResultsPath, moTree, msProfileName, msStrategyName, mcolAllTimeFrames, mcolEnabledTimeFrames, mbAllTimeFrames, Me.Text, moDP, moSignals, moSymbol, moResult, mnRec + 1)
			End If
		Catch ex As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sSource)
            Call LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sSource, True)
        End Try
    End Sub

End Class
