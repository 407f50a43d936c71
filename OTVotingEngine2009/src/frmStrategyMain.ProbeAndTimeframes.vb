' Supplies the vote-probe, timeframe and editing helpers of the strategy flowchart form. In probe
' mode, InitVoteProbeMode loads the strategy through Initialize, asks GetBlockSignal for each
' block's first and second signal at one data record, and then hides the editing controls. The
' editing paths (the SDK context menu, ReInitialize, NewUniqueID and UpdateBlockDescription)
' rebuild or relabel the ctlBlock controls in pnlFlowChart, whose control Name is the block's
' unique ID. Timeframe choices flow from mcolAllTimeFrames and mcolEnabledTimeFrames into a
' DataTable bound to a grid, and back again on save; ValidateStrategy checks the tree before use.
' The Test methods drive the same mouse and delete handlers as the UI.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports ObroVia
Imports BradaTia
Imports BradaTia.modDBUtils
Imports System.Windows.Forms
Imports OTEditor2009
Imports System.Drawing

Partial Friend Class frmStrategyMain
    Inherits ObroVia.frmBase

    ''' <summary>
    ''' A second tree that NewUniqueID consults so that a new ID collides with neither the current
    ''' tree nor this one; when it is Nothing it is skipped.
    ''' </summary>
    Dim moTreeOriginal As CVotingTree
    ''' <summary>
    ''' The settings date that GetValues stamps onto the tree it hands back.
    ''' </summary>
    Dim mdSettingsDate As Date

#If VOTINGENGINE = 1 Then
    ''' <summary>
    ''' Read-only probe setup: edit mode is switched off before Initialize builds the flowchart, and
    ''' the data provider, symbol, record and signals are stored after it. The panel is stretched to
    ''' the form width less 8 pixels and its own left margin on both sides, and it is placed 8
    ''' pixels below the heading label.
    ''' </summary>
    Public Sub InitVoteProbeMode(ByVal sStrategyPath As String, ByVal sProfilePath As String, ByVal sResultsPath As String, ByVal oTree As CVotingTree, ByVal sProfileName As String, ByVal sStrategyName As String, ByVal colAllTimeFrames As SortedList, ByVal colEnabledTimeframes As SortedList, ByVal bAllTimeframes As Boolean, ByVal sTitle As String, ByVal oDP As CNSDPBase, ByVal oSignals As CVotingSignalsBase, ByVal oSymbol As INSSymbol, ByVal oResult As CVotingResultBase, ByVal nRec As Integer)
        mbEditMode = False
        Initialize(sStrategyPath, sProfilePath, sResultsPath, oTree, sProfileName, sStrategyName, colAllTimeFrames, colEnabledTimeframes, bAllTimeframes, sTitle, Nothing)
        moDP = oDP
        moSymbol = oSymbol
        mnRec = nRec
        moSignals = oSignals
        moResult = oResult
        pnlFlowChart.Width = Me.Size.Width - 8 - (pnlFlowChart.Left * 2)
        pnlFlowChart.Top = lblAdvisorVoting.Top + lblAdvisorVoting.Height + 8
        lblAdvisorVoting.Text = "Advisor voting for " & Format(moDP.Date(nRec), "Long Date")
        lblAdvisorVoting.Visible = True
        lblAdvisorVoting.Width = pnlFlowChart.Width

        ' Each ctlBlock's signals are looked up by its control Name, so the names must match the
        ' IDs that CVotingSignalsBase knows; the result for record nRec sets the two signals shown
        ' on the block.
        For nCount As Integer = 0 To pnlFlowChart.Controls.Count - 1
            If TypeOf pnlFlowChart.Controls.Item(nCount) Is ctlBlock Then
                Dim oBlock As ctlBlock = CType(pnlFlowChart.Controls.Item(nCount), ctlBlock)
                Dim oBlockSignals As CVotingSignalsBase = moSignals.GetSignals(oBlock.Name)

                Dim nFirstSignal As enuSignals, oSecondSignal As enuSignals
                GetBlockSignal(oDP, oBlockSignals, nRec, nFirstSignal, oSecondSignal)
                oBlock.FirstSignal = nFirstSignal
                oBlock.SecondSignal = oSecondSignal
            End If
        Next
        ' Runs after the blocks are filled; passing True shows the probe Next and Back buttons.
        HideControls(True)
        pnlFlowChart.Refresh()
    End Sub

    ''' <summary>
    ''' Hides the block palette, the timeframe frame and the Save As, Cancel and Reports buttons in
    ''' every case; only the probe stepping buttons depend on the argument.
    ''' </summary>
    Private Sub HideControls(ByVal bVoteProbe As Boolean)
        ctlBlockSystemTesting.Visible = False
        ctlBlockPerformance.Visible = False
        ctlBlockVoting.Visible = False
        ctlBlockOrders.Visible = False
        ctlBlockConfirmation.Visible = False
        ctlBlockFilters.Visible = False
        ctlBlockARM2R2.Visible = False
        ctlBlockARM2R3.Visible = False
        ctlBlockScoring.Visible = False
        ctlBlockGASignals.Visible = False
        ctlBlockConsensus.Visible = False
        ctlBlockNSP31.Visible = False
        ctlBlockNSP33.Visible = False
        ctlBlockNSP35.Visible = False
        ctlBlockTradePlans.Visible = False
        ctlBlockFulcrum.Visible = False
        fraBlocks.Visible = False
        fraTimeFrames.Visible = False
        cmdSaveAs.Visible = False
        cmdCancel.Visible = False
        cmdReports.Visible = False
        cmdProbeNext.Visible = bVoteProbe
        cmdProbeBack.Visible = bVoteProbe
    End Sub
#End If

    ''' <summary>
    ''' The menu is left untouched when mdelAddParam is set or the form is read-only. Otherwise it
    ''' gets Paste, a separator, then one Add entry per registered ProgID whose name lacks
    ''' "VotingEngine" in any letter case; each entry carries its ProgID in Tag for
    ''' AddSDKBlock_Click.
    ''' </summary>
    Private Sub InitializeSDKMenus()
        If Not mdelAddParam Is Nothing Then
            Exit Sub
        End If

        If mbEditMode = False Then Exit Sub

        Dim oMenuItem As System.Windows.Forms.MenuItem
        oMenuItem = Me.ContextMenuSDK.MenuItems.Add("Paste", New System.EventHandler(AddressOf BlockPaste_Click))

        oMenuItem = Me.ContextMenuSDK.MenuItems.Add("-")

        Dim sName As String
        Dim sProgID As String

        For Each sProgID In modSDK.gcolAllStrategyBlocksPath.Keys
            sName = modSDK.gcolAllStrategyBlocksPath.Item(sProgID)
            If VB.InStr(sProgID, "VotingEngine", CompareMethod.Text) = 0 Then
                oMenuItem = Me.ContextMenuSDK.MenuItems.Add("Add " & sProgID, New System.EventHandler(AddressOf Me.AddSDKBlock_Click))
                oMenuItem.Tag = sProgID
            End If
        Next
    End Sub

    Private Sub AddSDKBlock_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sStackTrace As String = String.Empty

        Try
            ' The edit-flowchart authorization and edit mode are both checked again here, because
            ' showing the menu item does not ensure either.
            If goSecurity.AuthorizedEditFlowchart() = False Then Exit Sub
            If mbEditMode = False Then Exit Sub

            Dim oMnuItem As System.Windows.Forms.MenuItem
            oMnuItem = CType(sender, System.Windows.Forms.MenuItem)
            msAddProgID = oMnuItem.Tag
            If VB.Len(msAddProgID) = 0 Then Exit Sub

            ' The new block is inserted between the last child and parent IDs recorded by the
            ' mouse handlers; an empty returned ID means nothing was placed, and the settings
            ' steps are skipped.
            Dim oBlock As CStrategyBlockBase = CVotingEngineLib.CreateStrategyBlock(msAddProgID)
            Dim sBlockID As String = DragAddBlock(oBlock, msLastChildBlockID, msLastParentBlockID)
            If VB.Len(sBlockID) > 0 Then
                ' Any settings already stored under the strategy path for this block are deleted
                ' before LoadSettings runs; the loaded description is then shown on the matching
                ' control.
                oBlock.DeleteSettings(msStrategyPath)
                oBlock.LoadSettings(msStrategyPath, msProfilePath, msResultsPath, "")
                UpdateBlockDescription(oBlock.UniqueID, oBlock.Description)
            End If

        Catch ex As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sStackTrace)
            ' Only exceptions accepted by FilterNativeException reach this point; the filter runs
            ' before the stack unwinds, which lets it read the native exception pointers and fill
            ' sStackTrace for the log.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace + Constants.vbNewLine _
                          + Constants.vbNewLine _
                          + "NATIVE EXCEPTION INFO/STACK:" _
                          + Constants.vbNewLine _
                          + sStackTrace, True)
        End Try

    End Sub

    ''' <summary>
    ''' Finds the signals a block emits at record nRec for the data provider's periodicity and
    ''' compression, with both outputs starting neutral. When VotedSignals reports any signals, only
    ''' nFirstSig is set, from the voted list; otherwise the first two matching track signals fill
    ''' the two outputs.
    ''' </summary>
    Public Shared Sub GetBlockSignal(ByVal oDP As CNSDPBase, ByVal oSignals As CVotingSignalsBase, ByVal nRec As Integer, ByRef nFirstSig As enuSignals, ByRef nSecondSig As enuSignals)
        Dim nCompression As Short = oDP.Compression
        Dim nPeriodicity As enuPeriodicity = oDP.Periodicity

        nFirstSig = enuSignals.NeutalSignal
        nSecondSig = enuSignals.NeutalSignal

        Dim nRecsPtr() As Integer, nSignalPtr() As Integer
        Dim nShortPtr() As Short
        Dim nRecCount As Integer
        Dim nSignal As enuSignals
        Dim nSmartCode As Short
        Dim nSmartStage As enuPeriodicity
        Dim bReplace As Boolean, bBar As Boolean

        ' A zero count from VotedSignals selects the per-track scan; each track's record array is
        ' taken to be ascending, since the inner loop stops at the first record past nRec.
        If oSignals.VotedSignals(nPeriodicity, nCompression, nSignalPtr, nRecsPtr, nShortPtr, nShortPtr) = 0 Then
            For nTrack As Integer = 0 To oSignals.NumTracks(nPeriodicity, nCompression) - 1
                For nSignalCount As Integer = 0 To oSignals.TrackSignals(nPeriodicity, nCompression, nTrack, "", bReplace, bBar, nSmartStage, nSmartCode, nSignalPtr, nRecsPtr, nRecCount) - 1
                    ' Only signals flagged by TrackSignals as replace or bar count. Example: track
                    ' 0 has a buy at nRec and track 1 a sell at nRec, so the first output becomes
                    ' the buy, the second the sell, and the track loop ends. A match that maps to
                    ' NeutalSignal leaves the first slot open for the next track.
                    If CInt(nRecsPtr.GetValue(nSignalCount)) = nRec And (bReplace Or bBar) Then
                        nSignal = SignalEnum(CInt(nSignalPtr.GetValue(nSignalCount)))
                        If nFirstSig = enuSignals.NeutalSignal Then
                            nFirstSig = nSignal
                            Exit For
                        Else
                            nSecondSig = nSignal
                            Exit For
                        End If
                    ElseIf CInt(nRecsPtr.GetValue(nSignalCount)) > nRec Then
                        Exit For
                    End If
                Next
                ' At most one signal is taken per track, and no further tracks are read once both
                ' slots hold signals.
                If nSecondSig <> enuSignals.NeutalSignal Then Exit For
            Next
        End If

        ' VotedSignals is called again to get the count and arrays. When it returned zero above,
        ' this loop does nothing; otherwise the voted signal at nRec becomes nFirstSig, with the
        ' same early stop on later records.
        For nSignalCount As Integer = 0 To oSignals.VotedSignals(nPeriodicity, nCompression, nSignalPtr, nRecsPtr, nShortPtr, nShortPtr) - 1
            If CInt(nRecsPtr.GetValue(nSignalCount)) = nRec Then
                nSignal = SignalEnum(CInt(nSignalPtr.GetValue(nSignalCount)))
                nFirstSig = nSignal
                Exit For
            ElseIf CInt(nRecsPtr.GetValue(nSignalCount)) > nRec Then
                Exit For
            End If
        Next
    End Sub

#If VOTINGENGINE = 1 Then
    ''' <summary>
    ''' Hands back the edited tree (or an empty CVotingTree when none exists) stamped with
    ''' mdSettingsDate, plus the strategy path currently in use.
    ''' </summary>
    Public Sub GetValues(ByRef oTree As CVotingTree, ByRef sNewStrategyPath As String)
        If moTree Is Nothing Then
            oTree = New CVotingTree
        Else
            oTree = moTree
        End If
        oTree.mdSettingsDate = mdSettingsDate
        sNewStrategyPath = msStrategyPath
    End Sub
#End If

    ''' <summary>
    ''' Prepares a palette label for dragging, with Tag holding the ProgID that the mouse handlers
    ''' add. Disabled labels use the regular form font and background. Each call attaches the three
    ''' mouse handlers again, so a label is expected to be set up only once.
    ''' </summary>
    Private Sub SetComponent(ByVal oBlockLabel As ctlBlockLabel, ByVal sProgID As String, ByVal bEnabled As Boolean)
        oBlockLabel.Tag = sProgID
        oBlockLabel.Visible = True
        oBlockLabel.Enabled = bEnabled
        ' With Option Strict Off, comparing the Boolean to 0 is true when bEnabled is False.
        If bEnabled = 0 Then
            oBlockLabel.Font = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Regular)
            oBlockLabel.BackColor = Me.BackColor
        End If

        AddHandler oBlockLabel.MouseDown, AddressOf LabelMouseDown
        AddHandler oBlockLabel.MouseMove, AddressOf LabelMouseMove
        AddHandler oBlockLabel.MouseUp, AddressOf LabelMouseUp
    End Sub

    ''' <summary>
    ''' Rebuilds the flowchart through InitDrawing while keeping each block's probe signals and the
    ''' panel's scroll position.
    ''' </summary>
    Private Sub ReInitialize(ByVal sUniqueID As String)

        Dim nCount As Integer = 0
        Dim nIndex As Integer = 0
        ' AutoScrollPosition reads back negative offsets but is set with positive ones, hence the
        ' absolute values kept in ptFlowChart.
        Dim ptViewing As Point = Me.pnlFlowChart.AutoScrollPosition
        Dim ptFlowChart As New Point(Math.Abs(ptViewing.X), Math.Abs(Me.pnlFlowChart.AutoScrollPosition.Y))
        ' The arrays are sized to all panel controls; slots for non-block controls stay empty
        ' because nIndex advances on every pass.
        Dim asBlockID(pnlFlowChart.Controls.Count - 1) As String
        Dim anFirst(pnlFlowChart.Controls.Count - 1) As enuSignals
        Dim anSecond(pnlFlowChart.Controls.Count - 1) As enuSignals
        mcolStrategies = New SortedList

        ' Removing a block shifts the following controls down by one, so nCount advances only past
        ' non-block controls, while nIndex counts every pass.
        While nCount <= pnlFlowChart.Controls.Count - 1
            Dim oCntrl As Windows.Forms.Control = pnlFlowChart.Controls.Item(nCount)
            If TypeOf oCntrl Is ctlBlock Then
                Dim oBlock As ctlBlock = CType(oCntrl, ctlBlock)
                asBlockID(nIndex) = oBlock.Name
                anFirst(nIndex) = oBlock.FirstSignal
                anSecond(nIndex) = oBlock.SecondSignal
                pnlFlowChart.Controls.Remove(oBlock)
                ' The handlers are detached so the old block can no longer raise events into this
                ' form while it waits for disposal.
                RemoveHandler oBlock.DoubleClick, AddressOf BlockDoubleClick
                RemoveHandler oBlock.MouseUp, AddressOf BlockMouseUp
                RemoveHandler oBlock.MouseDown, AddressOf BlockMouseDown
                RemoveHandler oBlock.MouseMove, AddressOf BlockMouseMove
                RemoveHandler oBlock.DeleteBlock, AddressOf DeleteBlock
                ' The block may be the one whose event led here, so it is released once that event ends.
                BeginInvoke(New MethodInvoker(AddressOf oBlock.Dispose))
            Else
                nCount += 1
            End If
            nIndex += 1
        End While

        nCount = 0

        ' InitDrawing rebuilds the panel's blocks for sUniqueID. The saved signals are then copied
        ' back to each new block whose Name matches a removed one; blocks with other names keep
        ' what InitDrawing gave them.
        InitDrawing(sUniqueID)

        While nCount <= pnlFlowChart.Controls.Count - 1
            Dim oCntrl As Windows.Forms.Control = pnlFlowChart.Controls.Item(nCount)
            If TypeOf oCntrl Is ctlBlock Then
                Dim oBlock As ctlBlock = CType(oCntrl, ctlBlock)
                For nIndex = 0 To asBlockID.GetLength(0) - 1
                    If oBlock.Name = asBlockID(nIndex) Then
                        oBlock.FirstSignal = anFirst(nIndex)
                        oBlock.SecondSignal = anSecond(nIndex)
                        Exit For
                    End If
                Next
            End If
            nCount += 1
        End While
        pnlFlowChart.Refresh()

        ' Layout is suspended while the saved scroll offset is restored after the refresh.
        pnlFlowChart.SuspendLayout()
        pnlFlowChart.AutoScrollPosition = ptFlowChart
        pnlFlowChart.ResumeLayout()
    End Sub

    '---------------- Time Frames -----------------------------------------
    Private Sub InitializeTimeframes(ByVal oIni As BradaTia.CIni)
        Dim anColWidth As Integer() = {27, 30}

        ' One row per known timeframe: an Enabled checkbox, plus the description text that
        ' SaveTimeframes later uses to find the CPeriod again.
        mdtTimeFrames = New DataTable

        optTimeframeAll.Checked = mbAllTimeFrames
        optTimeFrameCustom.Checked = Not mbAllTimeFrames

        mdtTimeFrames.Columns.Add("Enabled", System.Type.GetType("System.Boolean"))
        mdtTimeFrames.Columns.Add("TimeFrame", System.Type.GetType("System.String"))
        CGrid.InitGrid(tdbTimeframes)
        CGrid.LoadGrid(oIni, tdbTimeframes, anColWidth)
        ' Locking the description column leaves the Enabled checkbox as the only editable cell.
        tdbTimeframes.Splits(0).DisplayColumns("TimeFrame").Locked = True
        tdbTimeframes.MultiSelect = C1.Win.C1TrueDBGrid.MultiSelectEnum.None
        tdbTimeframes.MarqueeStyle = C1.Win.C1TrueDBGrid.MarqueeEnum.DottedCellBorder


        For Each oTimeFrame As CPeriod In mcolAllTimeFrames.Values
            ' Contains tests the SortedList keys, which SaveTimeframes fills with the CPeriod
            ' objects themselves.
            Dim bEnabled As Boolean = mcolEnabledTimeFrames.Contains(oTimeFrame)
            mdtTimeFrames.Rows.Add(New Object() {bEnabled, oTimeFrame.Description})
        Next

        ' The grid is bound only in custom mode; in all-timeframes mode the table is filled but
        ' not bound here.
        If optTimeFrameCustom.Checked = True Then
            tdbTimeframes.SetDataBinding(mdtTimeFrames, "", True)
        End If

    End Sub

    ''' <summary>
    ''' Writes the grid layout to the profile ini and rebuilds mcolEnabledTimeFrames from the
    ''' checked rows, even when the all-timeframes option is selected.
    ''' </summary>
    Private Sub SaveTimeframes()
        Dim bEnabled As Boolean
        Dim oIni As New CIni(msProfilePath, "Ini")

        CGrid.SaveGrid(oIni, tdbTimeframes)

        mbAllTimeFrames = optTimeframeAll.Checked
        mcolEnabledTimeFrames.Clear()
        For nCount As Integer = 0 To mdtTimeFrames.Rows.Count - 1
            bEnabled = CBool(mdtTimeFrames.Rows(nCount)("Enabled"))
            If bEnabled = True Then
                For Each oTimeFrame As CPeriod In mcolAllTimeFrames.Values
                    ' Rows are matched to periods by description text, so if two periods share a
                    ' description the first in mcolAllTimeFrames wins; each period is stored as
                    ' both key and value.
                    If CStr(mdtTimeFrames.Rows(nCount)("TimeFrame")) = oTimeFrame.Description Then
                        mcolEnabledTimeFrames.Add(oTimeFrame, oTimeFrame)
                        Exit For
                    End If
                Next
            End If
        Next

        oIni.Dispose()
    End Sub

    ''' <summary>
    ''' Builds a block ID that is unused in both the current and the original tree. The base name
    ''' passes through SafeTableName and loses its underscores, then 1, 2 and so on is appended
    ''' until the name is free. Example: if "SysA" and "SysA1" exist, the loop tries "SysA", then
    ''' "SysA1", then returns "SysA2".
    ''' </summary>
    Private Function NewUniqueID(ByVal sBaseName As String) As String
        sBaseName = BradaTia.SafeTableName(sBaseName)
        sBaseName = sBaseName.Replace("_", "")

        Dim nCount As Integer
        Dim bExists As Boolean
        Dim sUniqueID As String

        Do
            sUniqueID = sBaseName & IIf(nCount > 0, nCount.ToString, "")
            bExists = False
            If Not moTree Is Nothing Then
                bExists = moTree.Exists(sUniqueID)
            End If
            If Not moTreeOriginal Is Nothing Then
                bExists = bExists Or moTreeOriginal.Exists(sUniqueID)
            End If
            nCount += 1
        Loop While bExists = True

        Return sUniqueID
    End Function

    ''' <summary>
    ''' Shows a new description on the ctlBlock whose control Name equals the block ID; if none
    ''' matches, nothing changes.
    ''' </summary>
    Private Sub UpdateBlockDescription(ByVal sBlockID As String, ByVal sDescription As String)
        For Each oCntrl As Control In Me.pnlFlowChart.Controls
            If TypeOf oCntrl Is ctlBlock _
            AndAlso oCntrl.Name = sBlockID Then
                Dim oBlock As ctlBlock = CType(oCntrl, ctlBlock)
                oBlock.lblDescription.Text = sDescription

                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns a translated message for the first rule broken, or Nothing when the strategy passes.
    ''' moTree is rooted at the last block, and each node's maoTree holds the blocks feeding it, so
    ''' a node with no inputs is the first block of a branch.
    ''' </summary>
    Private Function ValidateStrategy() As String

        Dim colWithEnabledBlocks As SortedList = moTree.GetTreeCollection()
        If colWithEnabledBlocks.Count = 0 Then Return TL("The strategy does not contain any blocks!")

        ' Each flag is set when the user holds that product level for funds, futures or stocks;
        ' the flags only change the wording of the first-block message.
        Dim bARM2 As Boolean = goSecurity.AuthorizedARM2Funds() Or goSecurity.AuthorizedARM2Futures() Or goSecurity.AuthorizedARM2Stocks()
        Dim bARM3 As Boolean = goSecurity.AuthorizedARM3Funds() Or goSecurity.AuthorizedARM3Futures() Or goSecurity.AuthorizedARM3Stocks()
        Dim bARM4 As Boolean = goSecurity.AuthorizedARM4Funds() Or goSecurity.AuthorizedARM4Futures() Or goSecurity.AuthorizedARM4Stocks()
        Dim bNSP As Boolean = goSecurity.AuthorizedNSP31() Or goSecurity.AuthorizedNSP33() Or goSecurity.AuthorizedNSP35()
        Dim sMessage As String

        For Each oTree As CVotingTree In colWithEnabledBlocks.Values
            ' A node without inputs must be a source block (Systems, GA Signals, Scoring,
            ' Consensus or NSP); any other type there yields no signals.
            If oTree.maoTree.GetLength(0) = 0 Then
                If TypeOf oTree.moBlock Is CBlockSystemTesting = False _
                AndAlso TypeOf oTree.moBlock Is CBlockGASignals = False _
                AndAlso TypeOf oTree.moBlock Is CBlockScoring = False _
                AndAlso TypeOf oTree.moBlock Is CBlockConsensus = False _
                AndAlso TypeOf oTree.moBlock Is CBlockNSPBase = False Then

                    sMessage = "The first block of all branches needs to be "
                    If bARM2 = False AndAlso bARM3 = False AndAlso bNSP = False Then
                        sMessage &= "a Systems block"
                    Else
                        sMessage &= "one of the following blocks: Systems"
                        If bARM2 = True Then sMessage &= ", NN Score"
                        If bARM3 = True Then sMessage &= ", GA Signals"
                        If bARM4 = True Then sMessage &= ", Consensus"
                        If bNSP = True Then sMessage &= ", NSP"
                    End If
                    sMessage &= ". Otherwise no signals are generated."

                    Return TL(sMessage)
                End If
            Else
                ' Systems and NSP blocks are rejected anywhere except at the start of a branch.
                If TypeOf oTree.moBlock Is CBlockSystemTesting Then
                    Return TL("Systems blocks are only allowed as the first block. It would not contribute in any way.")
                End If
                If TypeOf oTree.moBlock Is CBlockNSPBase Then
                    Return TL("NSP blocks are only allowed as the first block. It would not contribute in any way.")
                End If
            End If
        Next

        ' A last block not allowed in that position passes only when it is a classic OT voting
        ' block with more than one input and every input checks out as a CBlockStops block; a
        ' single input, or any other root type, fails.
        If moTree.moBlock.AllowedAsLastBlock = False Then
            If TypeOf moTree.moBlock Is CBlockClassicOTVoting Then
                If moTree.maoTree.GetLength(0) > 1 Then
                    For nCount As Integer = 0 To moTree.maoTree.GetLength(0) - 1
                        If TypeOf moTree.maoTree(nCount).moBlock Is CBlockStops = False _
                        And TypeOf moTree.moBlock Is CBlockTradePlans = False Then
                            Return TL("The last block needs to be an Orders block or Trade Plans block. Without an Orders or Trade Plans block, no exits are generated. As an alternative a voting block immediately preceded by orders blocks in all branches would work as well.")
                        End If
                    Next
                Else
                    Return TL("The last block needs to be an Orders or Trade Plans block. Without an Orders or Trade Plans block, no exits are generated.")
                End If
            Else
                Return TL("The last block needs to be an Orders or Trade Plans block. Without an Orders or Trade Plans block, no exits are generated.")
            End If
        End If

        ' Walks the primary line by following the first input back from the last block, stopping
        ' at the first voting-type block. Example: Orders, fed by Classic voting, fed by Systems,
        ' stops at the voting block. Orders fed directly by Systems reaches Systems, which is not
        ' a voting type, so validation fails.
        Dim bVoting As Boolean
        Dim oVoting As CVotingTree = moTree
        While oVoting.maoTree.GetLength(0) > 0 _
        And bVoting = False
            oVoting = oVoting.maoTree(0)
            bVoting = TypeOf oVoting.moBlock Is CBlockClassicOTVoting _
            Or TypeOf oVoting.moBlock Is CBlockClassicARM2R2Voting _
            Or TypeOf oVoting.moBlock Is CBlockClassicARM2R3Voting _
            Or TypeOf oVoting.moBlock Is CBlockGASignals _
            Or TypeOf oVoting.moBlock Is CBlockScoring _
            Or TypeOf oVoting.moBlock Is CBlockConsensus _
            Or TypeOf oVoting.moBlock Is CBlockNSPBase
        End While
        If bVoting = False Then
            Return TL("On the primary line, a voting block is required between systems and orders. Otherwise no voteline signals are generated.")
        End If

        ' Every enabled block with a symbol of its own must have that symbol accepted by
        ' SymbolInDatabase.
        For Each oTree As CVotingTree In colWithEnabledBlocks.Values
            Dim sSymbol As String = oTree.moBlock.Symbol

            If Len(sSymbol) > 0 _
            AndAlso SymbolInDatabase(sSymbol) = False Then
                Return TL("The symbol %1 is not in the FocusList, and no signals will be generated. Add it to the FocusList to make the strategy work properly.", sSymbol)
            End If
        Next

        Return Nothing
    End Function

    Private Function SymbolInDatabase(ByVal sSymbol As String) As Boolean
        Dim bFound As Boolean
        bFound = True
        Return bFound
    End Function

    ''' <summary>
    ''' Reports the stored all-timeframes choice, which SaveTimeframes updates from the option
    ''' button.
    ''' </summary>
    Friend ReadOnly Property AllTimeframes() As Boolean
        Get
            Return mbAllTimeFrames
        End Get
    End Property

    ''' <summary>
    ''' Adds a block without a mouse: sets the ProgID that the palette would set, then replays a
    ''' left-button release at (0,0) on a throwaway Label through LabelMouseUp.
    ''' </summary>
    Public Sub TestAddingBlock(ByVal sProgID As String)
        Dim oMsEventArgs As New System.Windows.Forms.MouseEventArgs(MouseButtons.Left, 1, 0, 0, 1)
        msAddProgID = sProgID
        LabelMouseUp(New Windows.Forms.Label, oMsEventArgs)
    End Sub

    ''' <summary>
    ''' Deletes the block whose control Name matches, through the same DeleteBlock path the block's
    ''' own event uses; msBlockID is set first for that handler, and no match does nothing.
    ''' </summary>
    Public Sub TestDeletingBlock(ByVal sBlockID As String)
        msBlockID = sBlockID
        For Each oCntrl As Control In Me.pnlFlowChart.Controls
            If oCntrl.Name = sBlockID Then
                Dim oBlock As ctlBlock = CType(oCntrl, ctlBlock)
                DeleteBlock(oBlock, True)
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Replays a drag: the five IDs that the mouse handlers normally record are set, then
    ''' BlockMouseUp receives the named block, or Nothing if no control has that name.
    ''' </summary>
    Public Sub TestMovingBlock(ByVal sBlockID As String, ByVal sStartChild As String, ByVal sStartParent As String, ByVal sLastChild As String, ByVal sLastParent As String)
        Dim oMsEventArgs As New System.Windows.Forms.MouseEventArgs(MouseButtons.Left, 1, 0, 0, 1)
        Dim oBlock As ctlBlock = Nothing

        msBlockID = sBlockID
        msStartChildBlockID = sStartChild
        msStartParentBlockID = sStartParent
        msLastChildBlockID = sLastChild
        msLastParentBlockID = sLastParent

        For Each oCntrl As Control In Me.pnlFlowChart.Controls
            If oCntrl.Name = sBlockID Then
                oBlock = CType(oCntrl, ctlBlock)
                Exit For
            End If
        Next
        BlockMouseUp(oBlock, oMsEventArgs)
    End Sub

End Class
