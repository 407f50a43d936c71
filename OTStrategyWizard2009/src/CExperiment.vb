Imports System.IO
Imports ObroVia
Imports BradaTia
Imports OTVotingEngine2009

''' <summary>
''' An optimisation run of the Strategy Finder: the strategy and time frame, the parameters to search,
''' the optimizer that picks each set of values, and the results table (one row per set tried). It is
''' kept in a results file (*.otd) under AppPath\StrategyWizard, beside the form's own settings, and
''' each row is also written to the text file CSVOutputPath (tab-separated, after a line of the
''' column names).
''' </summary>
Public Class CExperiment

    Private Const SECTION As String = "Experiment"

    Public Event Progress(ByVal oStatistics As CStatistics, ByVal nIteration As Long)
    Public Event StatusBarUpdate(ByVal nIteration As Long, ByVal bInitialize As Boolean)

    Public mdtStatistics As DataTable
    Private ReadOnly mcolParams As New List(Of CParam)
    Private msPath As String = AppPath() & "\StrategyWizard\StrategyWizard.otd"
    Private mnIteration As Integer

    Public Property Optimizer() As COptimizerBase
    Public Property Strategy() As String = ""
    Public Property Periodicity() As enuPeriodicity = enuPeriodicity.enuPeriodDaily
    Public Property Compression() As Short = 1
    ''' <summary>
    ''' The portfolio simulation to judge each run by; empty for the performance statistics.
    ''' </summary>
    Public Property SimulationMethod() As String = ""
    Public Property CSVOutputPath() As String = ""
    Public Property AppendToFile() As Boolean
    Public Property Paused() As Boolean
    Public Property Stopped() As Boolean
    Public Property Permutations() As Double

    Public ReadOnly Property Path() As String
        Get
            Return msPath
        End Get
    End Property

    ''' <summary>
    ''' The experiment is kept in sPath from now on; a file that isn't there is refused.
    ''' </summary>
    Public Sub SetPath(ByVal sPath As String)
        If Not File.Exists(sPath.Replace("\"c, System.IO.Path.DirectorySeparatorChar)) Then
            Throw New FileNotFoundException(TL("The file '%1' does not exist.", sPath), sPath)
        End If
        msPath = sPath
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return mcolParams.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal nIndex As Integer) As CParam
        Get
            Return mcolParams(nIndex)
        End Get
    End Property

    Public Sub Add(ByVal oParam As CParam)
        mcolParams.Add(oParam)
    End Sub

    Public Sub Delete(ByVal nIndex As Integer)
        mcolParams.RemoveAt(nIndex)
    End Sub

    ''' <summary>
    ''' The number of value sets an exhaustive search tries: the product of each parameter's values.
    ''' </summary>
    Public Function CalculateStrategyPermutations() As Double
        If mcolParams.Count = 0 Then Return 0
        Return mcolParams.Aggregate(1.0, Function(dbl, oParam) dbl * (oParam.NumSteps() + 1))
    End Function

    ''' <summary>
    ''' An empty results table with a column for each parameter, the back-test (BT) and forward-test
    ''' (FT) figures and their deviations.
    ''' </summary>
    Public Sub InitializeDataTables()
        mdtStatistics = New DataTable("Statistics")
        mdtStatistics.Columns.Add("Iteration", GetType(Long))
        For i As Integer = 0 To mcolParams.Count - 1
            mdtStatistics.Columns.Add("Param " & i, GetType(Single)).Caption = "Param " & i
        Next
        mdtStatistics.Columns.Add("Parameters", GetType(String))
        For Each sTest As String In {"BT ", "FT "}
            For Each sColumn As String In {"ROI", "APR", "ROI / WDD", "NT", "HR", "PPT", "Prof %", "WDD", "Avg Win", "Avg Loss", "Avg Win / Avg Loss", "Gain StdDev"}
                mdtStatistics.Columns.Add(sTest & sColumn, GetType(Double))
            Next
        Next
        For Each sColumn As String In {"ROI/WDD", "ROI", "PPT", "HR", "Avg Win", "Avg Win/Avg Loss"}
            mdtStatistics.Columns.Add("FT/BT Deviation " & sColumn, GetType(Double))
        Next
        mnIteration = 0
    End Sub

    ''' <summary>
    ''' Reads the experiment from its file: settings, parameters, results and the optimizer's state.
    ''' A file not written yet leaves a new experiment.
    ''' </summary>
    Public Sub LoadExperiment()
        Using oIni As New CIni(msPath, "Ini")
            Strategy = oIni.LoadData(SECTION, "Strategy", Strategy)
            Periodicity = oIni.LoadData(SECTION, "Periodicity", Periodicity)
            Compression = oIni.LoadData(SECTION, "Compression", Compression)
            SimulationMethod = oIni.LoadData(SECTION, "SimulationMethod", SimulationMethod)
            Paused = oIni.LoadData(SECTION, "Paused", False)
            mcolParams.Clear()
            For i As Integer = 0 To CInt(oIni.LoadData(SECTION, "Params", 0)) - 1
                Dim oParam As New CParam
                oParam.asParam = CStr(oIni.LoadData(SECTION, "Param " & i, "")).Split("\"c)
                oParam.nType = oIni.LoadData(SECTION, "Param " & i & " Type", oParam.nType)
                oParam.fMin = oIni.LoadData(SECTION, "Param " & i & " Min", 0.0!)
                oParam.fMax = oIni.LoadData(SECTION, "Param " & i & " Max", 0.0!)
                oParam.fIncrement = oIni.LoadData(SECTION, "Param " & i & " Increment", 0.0!)
                oParam.fValue = oIni.LoadData(SECTION, "Param " & i & " Value", oParam.fMin)
                mcolParams.Add(oParam)
            Next
            InitializeDataTables()
            Dim sTable As String = oIni.LoadData(SECTION, "Statistics", "")
            If sTable.Length > 0 Then
                mdtStatistics.Clear()
                mdtStatistics.ReadXml(New StringReader(sTable))
            End If
            mnIteration = oIni.LoadData(SECTION, "Iteration", 0)
            If Optimizer IsNot Nothing Then Optimizer.LoadSettings(oIni, mcolParams.ToArray(), mnIteration)
        End Using
    End Sub

    ''' <summary>
    ''' Writes the experiment to its file, or with sPath to that file as a copy (the experiment stays
    ''' in its own). bAll writes the parameters too; otherwise the run's state and results.
    ''' </summary>
    Public Sub SaveExperiment(ByVal bAll As Boolean, Optional ByVal sPath As String = "")
        Dim oWriter As New StringWriter

        Using oIni As New CIni(If(sPath.Length > 0, sPath, msPath), "Ini")
            If bAll OrElse sPath.Length > 0 Then
                oIni.SaveData(SECTION, "Strategy", Strategy)
                oIni.SaveData(SECTION, "Periodicity", Periodicity)
                oIni.SaveData(SECTION, "Compression", Compression)
                oIni.SaveData(SECTION, "SimulationMethod", SimulationMethod)
                oIni.SaveData(SECTION, "Params", mcolParams.Count)
                For i As Integer = 0 To mcolParams.Count - 1
                    oIni.SaveData(SECTION, "Param " & i, mcolParams(i).FullName)
                    oIni.SaveData(SECTION, "Param " & i & " Type", mcolParams(i).nType)
                    oIni.SaveData(SECTION, "Param " & i & " Min", mcolParams(i).fMin)
                    oIni.SaveData(SECTION, "Param " & i & " Max", mcolParams(i).fMax)
                    oIni.SaveData(SECTION, "Param " & i & " Increment", mcolParams(i).fIncrement)
                Next
            End If
            For i As Integer = 0 To mcolParams.Count - 1
                oIni.SaveData(SECTION, "Param " & i & " Value", mcolParams(i).fValue)
            Next
            oIni.SaveData(SECTION, "Paused", Paused)
            oIni.SaveData(SECTION, "Iteration", mnIteration)
            If mdtStatistics IsNot Nothing Then mdtStatistics.WriteXml(oWriter, XmlWriteMode.IgnoreSchema)
            oIni.SaveData(SECTION, "Statistics", oWriter.ToString())
            If Optimizer IsNot Nothing Then Optimizer.SaveSettings(oIni, mcolParams.ToArray(), mnIteration)
        End Using
    End Sub

    ''' <summary>
    ''' Runs the experiment: the optimizer applies each set of parameter values to the strategy
    ''' manager, the strategy runs over the profile's symbols in the experiment's time frame, and each
    ''' set's statistics are handed on through Progress, until the optimizer has no more sets or the
    ''' run is stopped or paused. A paused experiment goes on from the set after its last.
    ''' </summary>
    Public Sub Execute(ByVal oStrategyMgr As CStrategyManager, ByVal oOTWalkforward As IOTWalkForward, ByVal oOTSignalWatch As IOTSignalWatch, ByVal sProfileName As String, ByVal tSettings As TypeAnalyzeSettings, ByVal nTradeTypes As enuTradeTypes)
        Dim aoParam() As CParam = mcolParams.ToArray()
        Dim bMore As Boolean = True

        If Paused Then
            Paused = False
            bMore = Optimizer.SelectNewParameters(aoParam, oStrategyMgr, mnIteration, Permutations)
        Else
            mnIteration = 0
            Optimizer.Initialize(aoParam, oStrategyMgr)
            If CSVOutputPath.Length > 0 AndAlso (Not AppendToFile OrElse Not File.Exists(CSVOutputPath)) Then
                File.WriteAllText(CSVOutputPath, String.Join(vbTab, mdtStatistics.Columns.Cast(Of DataColumn).Select(Function(o) o.ColumnName)) & vbCrLf)
            End If
        End If
        RaiseEvent StatusBarUpdate(mnIteration, True)

        Do While bMore AndAlso Not Stopped AndAlso Not Paused
            Dim oStatistics As CStatistics = RunStrategy(tSettings, nTradeTypes)
            Optimizer.SetFitness(aoParam, mnIteration, oStatistics)
            RaiseEvent Progress(oStatistics, mnIteration)
            If CSVOutputPath.Length > 0 AndAlso mdtStatistics.Rows.Count > 0 Then
                File.AppendAllText(CSVOutputPath, String.Join(vbTab, mdtStatistics.Rows(mdtStatistics.Rows.Count - 1).ItemArray) & vbCrLf)
            End If
            mnIteration += 1
            RaiseEvent StatusBarUpdate(mnIteration, False)
            ' Lets Pause and Stop be clicked between two runs.
            Application.DoEvents()
            If Not Stopped AndAlso Not Paused Then bMore = Optimizer.SelectNewParameters(aoParam, oStrategyMgr, mnIteration, Permutations)
        Loop
        SaveExperiment(False)
    End Sub

    ''' <summary>
    ''' The statistics of the strategy with the values now applied, over the profile's symbols and the
    ''' strategy run that the program hands its reporting engine (RalviVio's goReportingEngineLib):
    ''' each trade is entered and left at the open of the bar after its signal (the last close when
    ''' there is none), and falls in the forward test when entered in the last nLenFT bars, else in
    ''' the back test over the nLenBT bars before them.
    ''' </summary>
    Private Function RunStrategy(ByVal tSettings As TypeAnalyzeSettings, ByVal nTradeTypes As enuTradeTypes) As CStatistics
        Dim oStatistics As New CStatistics
        Dim acolTrades() As List(Of Single()) = {New List(Of Single()), New List(Of Single())}
        Dim oEngine As RalviVio.CReportingEngineLib = RalviVio.modMain.goReportingEngineLib

        For Each sSymbol As String In If(oEngine Is Nothing, New String() {}, oEngine.Symbols)
            Dim oDP As CNSDPBase = Nothing
            Dim oSignals As CSignalsExBase = oEngine.RunStrategy(Strategy, sSymbol, Periodicity, Compression, oDP)
            If oSignals Is Nothing OrElse oDP Is Nothing Then Continue For
            Dim nEntry As Integer, nExit As Integer, nNext As Integer, nLastExit As Integer
            Dim fEntryValue As Single, bLong As Boolean
            Dim nFTStart As Integer = oDP.NumRec - tSettings.nLenFT
            Do While oSignals.GetNextTrade(nNext, nEntry, nExit, nNext, nLastExit, fEntryValue, bLong)
                If nEntry < nFTStart - tSettings.nLenBT OrElse (nTradeTypes And If(bLong, enuTradeTypes.enuLongs, enuTradeTypes.enuShorts)) = 0 Then Continue Do
                acolTrades(If(nEntry >= nFTStart, 1, 0)).Add(New Single() {oDP.FillPrice(nEntry), oDP.FillPrice(nExit), If(bLong, 1, 0)})
            Loop
        Next

        For Each oTest In {Tuple.Create(oStatistics.moBTEquityStatistics, acolTrades(0)), Tuple.Create(oStatistics.moFTEquityStatistics, acolTrades(1))}
            oTest.Item1.Calculate(oTest.Item2.Select(Function(af) af(0)).ToArray(), oTest.Item2.Select(Function(af) af(1)).ToArray(), oTest.Item2.Select(Function(af) af(2) = 1).ToArray())
        Next
        oStatistics.CalculateDeviations()
        Return oStatistics
    End Function

    ''' <summary>
    ''' Makes a new strategy from a results row: the experiment's strategy with that row's parameter
    ''' values, saved under the first free name after its own ("Name 2"...) or the one the user gives.
    ''' </summary>
    Public Sub CreateStrategy(ByVal oStrategyMgr As CStrategyManager, ByVal drv As DataRowView)
        Dim aoParam() As CParam = mcolParams.ToArray()
        Dim sNewPath As String = "", sNewName As String = ""

        For i As Integer = 0 To aoParam.Length - 1
            aoParam(i).fValue = CSng(drv("Param " & i))
        Next
        COptimizerBase.ApplyParameters(aoParam, oStrategyMgr)
        If CStrategyManager.GetNewPath(Strategy, "", sNewPath, sNewName) Then oStrategyMgr.SaveTree(sNewName, oStrategyMgr.GetTree(Strategy))
    End Sub

End Class
