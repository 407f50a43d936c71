Option Strict Off
Option Explicit On

Imports System.IO
Imports ObroVia
Imports BradaTia

''' <summary>
''' The strategy manager (the program's goVote): the strategies of the Strategies folder, their
''' blocks' settings, the time frames they run in, and the flowchart editor. A strategy file keeps
''' its time frames in section "Strategy" of its INI table (AllTimeFrames, TimeFrames).
''' </summary>
Public Class CStrategyManager

    Private Const STRATEGY_SECTION As String = "Strategy"

    ''' <summary>
    ''' The signals of each block of the last strategy run, by the block's unique ID (the vote probe's).
    ''' </summary>
    Public VotingSignals As CVotingSignals

    ''' <summary>
    ''' The time frames strategies are analysed in: daily, weekly and monthly bars, and for an open
    ''' profile that isn't end-of-day also 1, 5, 15 and 60 minute bars.
    ''' </summary>
    Private Function TimeFrames() As SortedList
        Dim colTimeFrames As New SortedList
        Dim colPeriods As New List(Of CPeriod)
        If goProfile IsNot Nothing AndAlso Not goProfile.IsEODProfile Then
            For Each nMinutes As Short In New Short() {1, 5, 15, 60}
                colPeriods.Add(New CPeriod(enuPeriodicity.enuPeriodMinutes, nMinutes))
            Next
        End If
        colPeriods.Add(New CPeriod(enuPeriodicity.enuPeriodDaily, 1))
        colPeriods.Add(New CPeriod(enuPeriodicity.enuPeriodWeekly, 1))
        colPeriods.Add(New CPeriod(enuPeriodicity.enuPeriodMonthly, 1))
        For Each oPeriod As CPeriod In colPeriods
            oPeriod.Analyze = True
            colTimeFrames.Add(oPeriod, oPeriod)
        Next
        Return colTimeFrames
    End Function

    Public Shared Function StrategiesPath() As String
        Return AppPath() & "\Strategies\"
    End Function

    ''' <summary>
    ''' The names of the strategy files of the Strategies folder, sorted.
    ''' </summary>
    Public Function GetStrategyNames(ByRef asStrategies() As String) As Integer
        Dim sFolder As String = StrategiesPath().Replace("\"c, Path.DirectorySeparatorChar)
        Dim colNames As New List(Of String)
        If Directory.Exists(sFolder) Then
            For Each sFile As String In Directory.GetFiles(sFolder, "*.ots")
                colNames.Add(Path.GetFileNameWithoutExtension(sFile))
            Next
        End If
        colNames.Sort(StringComparer.OrdinalIgnoreCase)
        asStrategies = colNames.ToArray()
        Return asStrategies.Length
    End Function

    ''' <summary>
    ''' Asks for the name of a new strategy, offering the first free one after sName ("Name 2",
    ''' "Name 3"...). False when the user cancels or gives a name that is taken.
    ''' </summary>
    Public Shared Function GetNewPath(ByVal sName As String, ByVal sGroup As String, ByRef sNewPath As String, ByRef sNewName As String) As Boolean
        Dim nCount As Integer = 2
        Dim sFree As String = sName
        Do While File.Exists((StrategiesPath() & sFree & ".ots").Replace("\"c, Path.DirectorySeparatorChar))
            sFree = sName & " " & nCount
            nCount += 1
        Loop
        If Not gbAutoTesting Then
            sFree = Trim(InputBox(TL("Name of the new strategy:"), TL("Save Strategy As"), sFree))
            If Len(sFree) = 0 Then Return False
            If File.Exists((StrategiesPath() & sFree & ".ots").Replace("\"c, Path.DirectorySeparatorChar)) Then
                MsgBox(TL("The strategy %1 already exists.", sFree), MsgBoxStyle.Exclamation)
                Return False
            End If
        End If
        sNewName = sFree
        sNewPath = StrategiesPath() & sFree & ".ots"
        Return True
    End Function

    ''' <summary>
    ''' The tree of strategy sName; an empty tree when there is no such strategy.
    ''' </summary>
    Public Function GetTree(ByVal sName As String) As CVotingTree
        Return CVotingTree.Load(StrategiesPath() & sName & ".ots", ProfilePath(), "")
    End Function

    ''' <summary>
    ''' Saves oTree as strategy sName.
    ''' </summary>
    Public Sub SaveTree(ByVal sName As String, ByVal oTree As CVotingTree)
        Directory.CreateDirectory(StrategiesPath().Replace("\"c, Path.DirectorySeparatorChar))
        oTree.Save(StrategiesPath() & sName & ".ots")
    End Sub

    ''' <summary>
    ''' Fills colList with every strategy's settings: colList(strategy)(block ID)(setting) = value.
    ''' </summary>
    Public Sub GetParameterList(ByVal colList As SortedList)
        Dim asStrategies() As String
        GetStrategyNames(asStrategies)
        For Each sStrategy As String In asStrategies
            Dim colBlocks As New SortedList(New CaseInsensitiveComparer)
            For Each oBlock As CStrategyBlockBase In GetTree(sStrategy).GetStrategies().Values
                If TypeOf oBlock Is CBlockBase Then colBlocks.Add(oBlock.UniqueID, CType(oBlock, CBlockBase).GetParameters())
            Next
            colList(sStrategy) = colBlocks
        Next
    End Sub

    ''' <summary>
    ''' Sets and saves the settings colList names, in the shape GetParameterList gives.
    ''' </summary>
    Public Sub SetParameters(ByVal colList As SortedList)
        For Each sStrategy As String In colList.Keys
            Dim sPath As String = StrategiesPath() & sStrategy & ".ots"
            Dim colBlocks As SortedList = colList(sStrategy)
            For Each oBlock As CStrategyBlockBase In GetTree(sStrategy).GetStrategies().Values
                If colBlocks.Contains(oBlock.UniqueID) AndAlso TypeOf oBlock Is CBlockBase Then
                    CType(oBlock, CBlockBase).SetParameters(colBlocks(oBlock.UniqueID))
                    oBlock.SaveSettings(sPath, False)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' The time frames, as parallel arrays of periodicity and compression.
    ''' </summary>
    Public Sub PCArrays(ByRef apc() As enuPeriodicity, ByRef aiCompressions() As Short)
        Dim colTimeFrames As SortedList = TimeFrames()
        ReDim apc(colTimeFrames.Count - 1)
        ReDim aiCompressions(colTimeFrames.Count - 1)
        Dim i As Integer
        For Each oPeriod As CPeriod In colTimeFrames.Values
            apc(i) = oPeriod.Periodicity
            aiCompressions(i) = oPeriod.Compression
            i += 1
        Next
    End Sub

    Public Function Period(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As CPeriod
        Return TimeFrames()(New CPeriod(nPeriodicity, nCompression))
    End Function

    ''' <summary>
    ''' Opens the flowchart editor on the strategy file sStrategyPath. With delAddParam set it picks
    ''' settings for the Strategy Finder (each one picked is handed to delAddParam); without, it
    ''' edits the strategy, which is saved (under the name Save As gave) when closed with OK.
    ''' </summary>
    Public Function EditSettingsEx(ByVal sProfileName As String, ByVal sStrategyPath As String, ByVal delAddParam As CStrategyBlockBase.DelegateAddStrategyFinderParameter) As Boolean
        Dim oProfile As New CProfile
        oProfile.Name = sProfileName
        Dim sName As String = Path.GetFileNameWithoutExtension(sStrategyPath.Replace("\"c, Path.DirectorySeparatorChar))
        Dim oTree As CVotingTree = CVotingTree.Load(sStrategyPath, oProfile.ProfileDatabase, "")
        Dim colEnabled As New SortedList
        Dim bAllTimeFrames As Boolean
        Using oIni As New CIni(sStrategyPath, "INI")
            bAllTimeFrames = CBool(oIni.LoadData(STRATEGY_SECTION, "AllTimeFrames", True))
            For Each sTimeFrame As String In CStr(oIni.LoadData(STRATEGY_SECTION, "TimeFrames", "")).Split(";"c)
                For Each oPeriod As CPeriod In TimeFrames().Values
                    If oPeriod.Description = sTimeFrame Then colEnabled.Add(oPeriod, oPeriod)
                Next
            Next
        End Using

        Dim frm As New frmStrategyMain
        frm.InitEditMode(sStrategyPath, oProfile.ProfileDatabase, "", oTree, sProfileName, sName, TimeFrames(), colEnabled, bAllTimeFrames, TL("Strategy: %1", sName), delAddParam)
        AddHandler frm.FormClosed, Sub(sender As Object, e As FormClosedEventArgs)
                                       If frm.DialogResult = DialogResult.OK AndAlso delAddParam Is Nothing Then SaveEdit(frm, colEnabled)
                                   End Sub
        If gbAutoTesting Then
            frm.Show()
            Return True
        End If
        Return frm.ShowDialog() = DialogResult.OK
    End Function

    Private Sub SaveEdit(ByVal frm As frmStrategyMain, ByVal colEnabled As SortedList)
        Dim oTree As CVotingTree = Nothing
        Dim sPath As String = Nothing
        frm.GetValues(oTree, sPath)
        oTree.Save(sPath)
        Using oIni As New CIni(sPath, "INI")
            Dim asTimeFrames As New List(Of String)
            For Each oPeriod As CPeriod In colEnabled.Values
                asTimeFrames.Add(oPeriod.Description)
            Next
            oIni.SaveData(STRATEGY_SECTION, "AllTimeFrames", frm.AllTimeframes)
            oIni.SaveData(STRATEGY_SECTION, "TimeFrames", String.Join(";", asTimeFrames.ToArray()))
        End Using
    End Sub

    ''' <summary>
    ''' Opens the flowchart of strategy sName read-only, each block showing the vote it gave on bar
    ''' nRec of oDP (the vote probe); Back and Next step through the bars.
    ''' </summary>
    Public Function ShowVoteProbe(ByVal sName As String, ByVal oDP As CNSDPBase, ByVal oSignals As CVotingSignalsBase, ByVal oSymbol As INSSymbol, ByVal oResult As CVotingResultBase, ByVal nRec As Integer) As Form
        Dim frm As New frmStrategyMain
        frm.InitVoteProbeMode(StrategiesPath() & sName & ".ots", ProfilePath(), "", GetTree(sName), IIf(goProfile Is Nothing, "", goProfile.Name), sName, _
                              TimeFrames(), New SortedList, True, TL("Vote Probe: %1", sName), oDP, oSignals, oSymbol, oResult, nRec)
        frm.Show()
        Return frm
    End Function

    ''' <summary>
    ''' Applies the trade plan of strategy sName (the template its Trade Plans block keeps in the
    ''' strategy file, its rules compiled) to the entry signals anSig of oDP, both long and short;
    ''' aoOrders gets the orders, anSig their entry and exit codes. Returns the number of orders (0
    ''' when the strategy has no trade plan).
    ''' </summary>
    Public Function ApplyTradePlan(ByVal sName As String, ByVal oDP As CNSDPBase, ByRef anSig() As Integer, ByVal tCommissions As TypeTradeCommissions, ByRef aoOrders() As COrderStrategy) As Integer
        Dim sPath As String = StrategiesPath() & sName & ".ots"
        Dim oUtils As New CTradePlanUtils
        Dim oBlock As CStrategyBlockBase = GetTree(sName).GetStrategies().Values.Cast(Of CStrategyBlockBase)().FirstOrDefault(Function(b) TypeOf b Is CBlockTradePlans)
        Dim abData() As Byte = Nothing
        Dim sError As String = Nothing

        aoOrders = New COrderStrategy() {}
        If oBlock Is Nothing Then Return 0
        Using oConn As New CADOConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sPath)
            oUtils.CreateTradePlanTables(oBlock.UniqueID, oConn)
            oUtils.LoadTradePlanData(oBlock.UniqueID, oConn, Nothing, abData)
        End Using
        If abData Is Nothing Then Return 0

        Dim oTemplate As New CTradePlanTemplate
        oTemplate.FromBinary("", oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType, oDP.Periodicity, oDP.Compression, Nothing, Nothing, New BinaryReader(New MemoryStream(abData)))
        If Not oUtils.CompileTemplate(sName, oBlock.UniqueID, oTemplate, sError) Then Return 0

        Dim oOTDP As COTDPBase = oDP
        Dim nNumSig As Integer = anSig.Count(Function(n) (n And 3) <> 0)
        Return oUtils.ApplyPlan(oDP, oOTDP, oOTDP.ArrTBO, oDP.ArrClose(), oDP.TradePeriod(oDP.Periodicity, oDP.Compression).NumBarsPerYear, tCommissions, Nothing, Nothing, _
                                anSig, Nothing, nNumSig, aoOrders, 0, oDP.NumRec - 1, False, False, oTemplate, oBlock.UniqueID, sName, ITradePlan.enuEntryType.UseBoth)
    End Function

    ''' <summary>
    ''' Runs strategy sStrategy over the series of sSymbol in the time frame given, as the program's
    ''' data manager (ObroVel's goDPMgr) hands it out: each block of its tree, from the systems to
    ''' the last, works on the signals of the blocks that feed it. Returns the last block's entries
    ''' and exits; oDP gets the series. Nothing when the symbol has no series.
    ''' </summary>
    Public Function RunStrategy(ByVal sStrategy As String, ByVal sSymbol As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef oDP As CNSDPBase) As CSignalsExBase
        Dim tSymbol As New tSymbol
        Dim oSignals As New CSignals
        oDP = Nothing
        If ObroVel.modMain.goDPMgr Is Nothing Then Return Nothing
        ' The symbol comes by name alone: the symbol list's entry of that name, whatever its type.
        oDP = ObroVel.modMain.goDPMgr.GetDPEx(sSymbol, "", "", enuSymbolType.stNONE, tSymbol, nPeriodicity, nCompression, False)
        If oDP Is Nothing Then Return Nothing

        oSignals.Reset()
        VotingSignals = New CVotingSignals(sStrategy)
        Dim aanSig As List(Of Integer()) = RunBlocks(sStrategy, GetTree(sStrategy), oDP, VotingSignals)
        For nRec As Integer = 0 To oDP.NumRec - 1
            If aanSig.Count = 0 Then Exit For
            If (aanSig(0)(nRec) And enuSignals.enuSignalsExit) <> 0 Then oSignals.AddSignal(enuSignals.enuSignalsExit, nRec)
            If (aanSig(0)(nRec) And 3) <> 0 Then oSignals.AddSignal(aanSig(0)(nRec) And 3, nRec)
        Next
        Return oSignals
    End Function

    ''' <summary>
    ''' Runs the block of oTree on the signals of the blocks that feed it; oSignals gets the block's
    ''' signals: the Systems block's each as a system's track, another block's first as its vote line.
    ''' </summary>
    Private Function RunBlocks(ByVal sStrategy As String, ByVal oTree As CVotingTree, ByVal oDP As CNSDPBase, ByVal oSignals As CVotingSignals) As List(Of Integer())
        Dim aanInputs As New List(Of Integer())
        Dim oBlockSignals As New CVotingSignals(oTree.moBlock?.UniqueID)
        oSignals.AddChild(oBlockSignals)
        For Each oInput As CVotingTree In oTree.maoTree
            If oInput IsNot Nothing Then aanInputs.AddRange(RunBlocks(sStrategy, oInput, oDP, oBlockSignals))
        Next
        If Not TypeOf oTree.moBlock Is CBlockBase Then Return aanInputs
        Dim aanOutputs As List(Of Integer()) = CType(oTree.moBlock, CBlockBase).Run(sStrategy, oDP, aanInputs)
        For i As Integer = 0 To aanOutputs.Count - 1
            Dim anSig() As Integer = aanOutputs(i)
            Dim anRec() As Integer = Enumerable.Range(0, anSig.Length).Where(Function(n) anSig(n) <> 0).ToArray()
            Dim anCodes() As Integer = anRec.Select(Function(n) anSig(n)).ToArray()
            If TypeOf oTree.moBlock Is CBlockSystemTesting Then
                oBlockSignals.AddSystem(oDP.Periodicity, oDP.Compression, CStr(i + 1), True, False, 0, anRec.Length, anCodes, anRec)
            ElseIf i = 0 Then
                oBlockSignals.SetVoteLine(oDP.Periodicity, oDP.Compression, anRec.Length, anCodes, anRec, New Short(anRec.Length - 1) {}, New Short(anRec.Length - 1) {})
            End If
        Next
        Return aanOutputs
    End Function

    Private Function ProfilePath() As String
        If goProfile Is Nothing Then Return ""
        Return goProfile.ProfileDatabase
    End Function

End Class
