' Runs a genetic search over strategy parameters: a population of parameter sets is filled from
' random grid values, each iteration copies one member's values into aoParam and applies them, and
' the score later reported for that iteration is stored on the same member. SelectNewParameters
' and SetFitness must receive the same iteration number, because both map it to the slot
' nIteration Mod (population size + survivors). When that slot wraps to 0, Evolve keeps the best
' members and rebuilds the rest by crossover, mutation and duplicate removal; every mnReinitialize
' iterations the whole population is re-randomized. LoadSettings and SaveSettings persist the
' settings and every candidate's genes and fitness, so a saved search can be restored.
#Region " Imports "

Imports ObroVia
Imports OTVotingEngine2009

#End Region

Public Class COptimizerFastSearch
    Inherits COptimizerBase

#Region " Variables and Objects "

    ''' <summary>
    ''' Holds mnPopulationSize + mnSurvivors chromosomes; after Evolve the first mnSurvivors slots
    ''' hold the best of the previous generation and the remaining slots hold offspring.
    ''' </summary>
    Private matPopulation() As TypeChromosome   ' Population of chromosomes

#Region " Parameters "

    Private mnPopulationSize As Integer = 25
    ''' <summary>
    ''' Percentage of the population replaced each generation; the rest, at least one, survives, so
    ''' 80 with 25 candidates leaves 5 survivors.
    ''' </summary>
    Private mnRandomization As Integer = 80
    ''' <summary>
    ''' Period in iterations after which DoNewParameters rebuilds the whole population from random
    ''' values.
    ''' </summary>
    Private mnReinitialize As Integer = 5000
    ''' <summary>
    ''' Percent chance that each offspring gets one gene re-randomized in Evolve.
    ''' </summary>
    Private mnMutationRate As Integer = 10
    ''' <summary>
    ''' Derived from mnRandomization and mnPopulationSize and never persisted; LoadSettings and
    ''' InitializePopulation recompute it.
    ''' </summary>
    Private mnSurvivors As Integer
    ''' <summary>
    ''' When set, DoNewParameters uses dblPermutations instead of mnMaxIterations as the period for
    ''' its return value.
    ''' </summary>
    Private mbManualStop As Boolean
    Private mnMaxIterations As Integer = 10000

    ''' <summary>
    ''' Thresholds checked in SetFitness; a candidate breaking any of them gets FLT_FLOOR as its
    ''' fitness.
    ''' </summary>
    Private mnMinNumTrades As Integer = 10
    Private mfMaxDrawDown As Single = 50.0
    Private mfMaxDeviation As Single = 100.0
    Private mnFitnessType As enuFitnessType = enuFitnessType.enuPPT
    Private mnDeviationType As enuFitnessType = enuFitnessType.enuPPT

#End Region

#End Region

#Region " Enums "

    ''' <summary>
    ''' Selects the statistic used for fitness or deviation; enuEnd and any value without a case in
    ''' SetFitness yield FLT_FLOOR.
    ''' </summary>
    Public Enum enuFitnessType
        enuPPT = 0
        enuHR = 1
        enuROI = 2
        enuROIWDD = 3
        enuAvgWin = 4
        enuAvgWinAvgLoss = 5
        enuEnd
    End Enum

#End Region

#Region " Structs "

    Friend Structure TypeChromosome
        Public aoGenes() As CParam  ' Each element of the array is a parameter
        Public fFitness As Single   ' Fitness of chromosome

        ''' <summary>
        ''' Returns True when every gene value of tChromosome equals this chromosome's, using exact
        ''' Single comparison over tChromosome's gene count; Evolve treats True as a duplicate.
        ''' </summary>
        Public Function CompareTo(ByVal tChromosome As TypeChromosome) As Boolean
            Dim nGene As Integer

            ' Consider all elements of chromosome
            For nGene = 0 To tChromosome.aoGenes.Length - 1
                ' A missing gene counts as a match, so Evolve re-randomizes that individual.
                If tChromosome.aoGenes(nGene) Is Nothing Then
                    Return True
                End If

                ' If any element is different then return false
                If aoGenes(nGene).fValue <> tChromosome.aoGenes(nGene).fValue Then
                    Return False
                End If
            Next nGene

            Return True
        End Function
    End Structure

#End Region

#Region " Fitness Function "

    ''' <summary>
    ''' Lowest Single value, so floored candidates sort last in Evolve's best-first ordering.
    ''' </summary>
    Private Const FLT_FLOOR As Single = Single.MinValue

#End Region

#Region " Interface Functions "

    Public Overrides Sub Initialize(ByVal aoParam() As CParam, ByVal oStrategyMgr As CStrategyManager)

        Const S_FUNC As String = "Initialize"
        Dim sStackTrace As String = String.Empty

        Try
            ' Iteration 0 both rebuilds and evolves the population and applies slot 0; a
            ' dblPermutations of 0 disables the duplicate-check cap in Evolve.
            DoNewParameters(aoParam, oStrategyMgr, 0, 0)

        Catch oEx As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)
            LogError(oEx, Err.Number, Err.Description, oEx.StackTrace + vbCrLf + vbCrLf + _
                "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sStackTrace, False)
        End Try

    End Sub

    ''' <summary>
    ''' Returns DoNewParameters' continue flag, or False when an exception is caught and logged.
    ''' </summary>
    Public Overrides Function SelectNewParameters(ByVal aoParam() As CParam, ByVal oStrategyMgr As CStrategyManager, ByVal nIteration As Integer, ByVal dblPermutations As Double) As Boolean

        Const S_FUNC As String = "SelectNewParameters"
        Dim sStackTrace As String = String.Empty

        Try
            Return DoNewParameters(aoParam, oStrategyMgr, nIteration, dblPermutations)

        Catch oEx As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)
            LogError(oEx, Err.Number, Err.Description, oEx.StackTrace + vbCrLf + vbCrLf + _
                "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sStackTrace, False)
        End Try

    End Function

    ''' <summary>
    ''' Scores the statistics for the candidate chosen at nIteration and stores the score on both
    ''' oStatistics and that population slot.
    ''' </summary>
    Public Overrides Sub SetFitness(ByVal aoParam() As CParam, ByVal nIteration As Integer, ByVal oStatistics As CStatistics)

        Const S_FUNC As String = "SetFitness"
        Dim sStackTrace As String = String.Empty

        Try
            Dim nIndex As Integer

            With oStatistics
                Select Case mnFitnessType
                    Case enuFitnessType.enuROIWDD
                        oStatistics.mfFitness = .moBTEquityStatistics.fReturnDrawDownRatio
                    Case enuFitnessType.enuROI
                        oStatistics.mfFitness = .moBTEquityStatistics.fROI
                    Case enuFitnessType.enuPPT
                        oStatistics.mfFitness = .moBTEquityStatistics.fAvgGainPercent
                    Case enuFitnessType.enuHR
                        oStatistics.mfFitness = CSng(.moBTEquityStatistics.dblHR)
                    Case enuFitnessType.enuAvgWin
                        oStatistics.mfFitness = CSng(.moBTEquityStatistics.dblAvgWinDollar)
                    Case enuFitnessType.enuAvgWinAvgLoss
                        ' IIf evaluates both branches, but a zero average loss yields 0 rather
                        ' than the division result.
                        oStatistics.mfFitness = CSng(IIf((.moBTEquityStatistics.dblAveLossDollar <> 0), .moBTEquityStatistics.dblAvgWinDollar / .moBTEquityStatistics.dblAveLossDollar, 0))
                    Case Else
                        oStatistics.mfFitness = FLT_FLOOR
                End Select

                Select Case mnDeviationType
                    Case enuFitnessType.enuROIWDD
                        oStatistics.mfDeviation = oStatistics.mfDeviationROIWDD
                    Case enuFitnessType.enuROI
                        oStatistics.mfDeviation = oStatistics.mfDeviationROI
                    Case enuFitnessType.enuPPT
                        oStatistics.mfDeviation = oStatistics.mfDeviationPPT
                    Case enuFitnessType.enuHR
                        oStatistics.mfDeviation = oStatistics.mfDeviationHR
                    Case enuFitnessType.enuAvgWin
                        oStatistics.mfDeviation = oStatistics.mfDeviationAvgWin
                    Case enuFitnessType.enuAvgWinAvgLoss
                        oStatistics.mfDeviation = oStatistics.mfDeviationAvgWinAvgLoss
                    Case Else
                        ' Floored deviation negates to Single.MaxValue, so an unknown deviation
                        ' type always fails the deviation test below.
                        oStatistics.mfDeviation = FLT_FLOOR
                End Select
                ' Example: 8 trades with a minimum of 10, or a deviation of -120 against a limit
                ' of 100, floors the fitness.
                If .moBTEquityStatistics.nNumberOfTrades < mnMinNumTrades OrElse _
                        .moBTEquityStatistics.fMaxDrawDownPercent > mfMaxDrawDown OrElse _
                        -1 * oStatistics.mfDeviation > mfMaxDeviation Then
                    oStatistics.mfFitness = FLT_FLOOR
                End If
            End With

            ' With 25 candidates and 5 survivors the slot count is 30, so iteration 37 writes slot
            ' 7.
            nIndex = nIteration Mod (mnPopulationSize + mnSurvivors)
            matPopulation(nIndex).fFitness = oStatistics.mfFitness

        Catch oEx As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)
            LogError(oEx, Err.Number, Err.Description, oEx.StackTrace + vbCrLf + vbCrLf + _
                "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sStackTrace, False)
        End Try

    End Sub

    ''' <summary>
    ''' Restores the settings and the whole population, then puts the candidate for nIteration into
    ''' aoParam so the run resumes where it was saved.
    ''' </summary>
    Public Overrides Sub LoadSettings(ByVal oIni As BradaTia.CIni, ByVal aoParam() As CParam, ByVal nIteration As Integer)

        Const S_FUNC As String = "LoadSettings"
        Dim sStackTrace As String = String.Empty

        Try
            Dim nIndex As Integer
            Dim nIndividual As Integer
            Dim nParam As Integer
            Dim nCurrentCandidate As Integer

            ' Key names do not match field names: "Candidates" is the population size,
            ' "SearchRandomization" is mnRandomization and "Randomization" is the mutation rate;
            ' SaveSettings uses the same keys.
            mnPopulationSize = oIni.LoadData("StrategyWizard", "Candidates", mnPopulationSize)
            mnRandomization = oIni.LoadData("StrategyWizard", "SearchRandomization", mnRandomization)
            mnMutationRate = oIni.LoadData("StrategyWizard", "Randomization", mnMutationRate)
            mbManualStop = oIni.LoadData("StrategyWizard", "ManualStop", mbManualStop)
            mnMaxIterations = oIni.LoadData("StrategyWizard", "MaxIterations", mnMaxIterations)
            mnMinNumTrades = oIni.LoadData("StrategyWizard", "MinTrades", mnMinNumTrades)
            mfMaxDrawDown = oIni.LoadData("StrategyWizard", "MaxDrawDown", mfMaxDrawDown)
            mfMaxDeviation = oIni.LoadData("StrategyWizard", "MaxDeviation", mfMaxDeviation)
            mnReinitialize = oIni.LoadData("StrategyWizard", "Reinitialize", mnReinitialize)
            mnFitnessType = oIni.LoadData("StrategyWizard", "Function", CInt(mnFitnessType))
            mnDeviationType = oIni.LoadData("StrategyWizard", "DeviationFunction", CInt(mnDeviationType))

            ' CInt rounds half to even: 90 with 25 candidates gives 2.5, which becomes 2
            ' survivors.
            mnSurvivors = CInt(Math.Max(1, (100 - mnRandomization) / 100 * mnPopulationSize))

            ReDim matPopulation(mnPopulationSize + mnSurvivors - 1)

            For nIndividual = 0 To mnPopulationSize + mnSurvivors - 1
                matPopulation(nIndividual) = New TypeChromosome

                With matPopulation(nIndividual)
                    ReDim .aoGenes(aoParam.Length - 1)

                    For nParam = 0 To aoParam.Length - 1
                        .aoGenes(nParam) = New CParam
                        ' Each parameter's current value is passed as the default for a candidate
                        ' gene with no saved value.
                        .aoGenes(nParam).fValue = oIni.LoadData("StrategyWizard", "Candidate " & nIndividual & " Param " & nParam, aoParam(nParam).fValue)
                        .aoGenes(nParam).asParam = aoParam(nParam).asParam
                        .aoGenes(nParam).nType = aoParam(nParam).nType
                    Next nParam

                    ' Candidates without a saved score default to FLT_FLOOR, so they sort last at
                    ' the next Evolve.
                    .fFitness = oIni.LoadData("StrategyWizard", "Candidate " & nIndividual & " Function", FLT_FLOOR)
                End With
            Next nIndividual

            ' Uses the same slot mapping as DoNewParameters and SetFitness.
            nCurrentCandidate = nIteration Mod (mnPopulationSize + mnSurvivors)

            For nIndex = 0 To aoParam.Length - 1
                aoParam(nIndex).fValue = matPopulation(nCurrentCandidate).aoGenes(nIndex).fValue
            Next nIndex

        Catch oEx As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)
            LogError(oEx, Err.Number, Err.Description, oEx.StackTrace + vbCrLf + vbCrLf + _
                "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sStackTrace, False)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the settings and, when a population exists, each candidate's gene values and fitness
    ''' under keys that LoadSettings reads back.
    ''' </summary>
    Public Overrides Sub SaveSettings(ByVal oIni As BradaTia.CIni, ByVal aoParam() As CParam, ByVal nIteration As Integer)

        Const S_FUNC As String = "SaveSettings"
        Dim sStackTrace As String = String.Empty

        Try
            Dim nCandidate As Integer
            Dim nParam As Integer

            oIni.SaveData("StrategyWizard", "Candidates", mnPopulationSize)
            oIni.SaveData("StrategyWizard", "SearchRandomization", mnRandomization)
            oIni.SaveData("StrategyWizard", "Randomization", mnMutationRate)
            oIni.SaveData("StrategyWizard", "ManualStop", mbManualStop)
            oIni.SaveData("StrategyWizard", "MaxIterations", mnMaxIterations)
            oIni.SaveData("StrategyWizard", "MinTrades", mnMinNumTrades)
            oIni.SaveData("StrategyWizard", "MaxDrawDown", mfMaxDrawDown)
            oIni.SaveData("StrategyWizard", "MaxDeviation", mfMaxDeviation)
            oIni.SaveData("StrategyWizard", "Reinitialize", mnReinitialize)
            oIni.SaveData("StrategyWizard", "Function", CInt(mnFitnessType))
            oIni.SaveData("StrategyWizard", "DeviationFunction", CInt(mnDeviationType))

            ' Without a population only the settings are written.
            If matPopulation Is Nothing Then Return
            For nCandidate = 0 To matPopulation.Length - 1
                For nParam = 0 To matPopulation(nCandidate).aoGenes.Length - 1
                    oIni.SaveData("StrategyWizard", "Candidate " & nCandidate & " Param " & nParam, matPopulation(nCandidate).aoGenes(nParam).fValue)
                Next nParam
                oIni.SaveData("StrategyWizard", "Candidate " & nCandidate & " Function", matPopulation(nCandidate).fFitness)
            Next nCandidate

        Catch oEx As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)
            LogError(oEx, Err.Number, Err.Description, oEx.StackTrace + vbCrLf + vbCrLf + _
                "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sStackTrace, False)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when the dialog is confirmed; cancelling or a caught exception leaves the
    ''' fields unchanged and returns False.
    ''' </summary>
    Public Overrides Function EditSettings() As Boolean

        Const S_FUNC As String = "EditSettings"
        Dim sStackTrace As String = String.Empty

        Try
            Dim oFrm As New frmFastSearchSettings

            oFrm.Initialize(mnPopulationSize, mnRandomization, mnMutationRate, mbManualStop, mnMaxIterations, mnFitnessType, mnMinNumTrades, mfMaxDrawDown, mnDeviationType, mfMaxDeviation, mnReinitialize)
            ' New values change the population layout only when InitializePopulation or
            ' LoadSettings next rebuilds it, since mnSurvivors and matPopulation are not
            ' recomputed here.
            If oFrm.ShowDialog() = DialogResult.OK Then
                oFrm.GetValues(mnPopulationSize, mnRandomization, mnMutationRate, mbManualStop, mnMaxIterations, mnFitnessType, mnMinNumTrades, mfMaxDrawDown, mnDeviationType, mfMaxDeviation, mnReinitialize)
                Return True
            End If

        Catch oEx As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sStackTrace)
            LogError(oEx, Err.Number, Err.Description, oEx.StackTrace + vbCrLf + vbCrLf + _
                "NATIVE EXCEPTION INFO/STACK:" + vbCrLf + sStackTrace, False)
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds or evolves the population when due, then copies the gene values of slot nIteration
    ''' Mod (population size + survivors) into aoParam and applies them.
    ''' </summary>
    Private Function DoNewParameters(ByVal aoParam() As CParam, ByVal oStrategyMgr As CStrategyManager, _
        ByVal nIteration As Integer, ByVal dblPermutations As Double) As Boolean

        Dim nIndex As Integer
        Dim nParam As Integer

        ' IEEERemainder is 0 when nIteration is a multiple of mnReinitialize, including iteration
        ' 0; a period of 0 yields NaN, so the test is then never true.
        If System.Math.IEEERemainder(nIteration, mnReinitialize) = 0 Then
            InitializePopulation(aoParam)
        End If

        ' A new generation starts each time the slot index wraps to 0, after every slot has been
        ' evaluated once.
        If nIteration Mod (mnPopulationSize + mnSurvivors) = 0 Then
            Evolve(aoParam, dblPermutations)
        End If

        nIndex = nIteration Mod (mnPopulationSize + mnSurvivors)

        For nParam = 0 To aoParam.Length - 1
            aoParam(nParam).fValue = matPopulation(nIndex).aoGenes(nParam).fValue
        Next nParam
        ApplyParameters(aoParam, oStrategyMgr)

        ' Returns False at iteration 0 and at each multiple of the chosen period; with
        ' mnMaxIterations 10000 it returns False at 0, 10000 and 20000 and True otherwise.
        Return CBool(IIf(mbManualStop, (nIteration > 0) AndAlso (nIteration Mod dblPermutations <> 0), (nIteration > 0) AndAlso (nIteration Mod mnMaxIterations <> 0)))
    End Function

#End Region

#Region " Core Functions "

    ''' <summary>
    ''' Creates a fresh population whose genes are independent random grid values; fitness stays at
    ''' the structure default of 0 until SetFitness runs.
    ''' </summary>
    Private Sub InitializePopulation(ByVal aoParam() As CParam)

        Dim nIndividual As Integer
        Dim nParam As Integer

        mnSurvivors = CInt(Math.Max(1, (100 - mnRandomization) / 100 * mnPopulationSize))
        ReDim matPopulation(mnPopulationSize + mnSurvivors - 1)

        ' Seeds Rnd from the system timer, so each rebuild draws a different sequence.
        Randomize()
        For nIndividual = 0 To mnPopulationSize + mnSurvivors - 1
            matPopulation(nIndividual) = New TypeChromosome

            With matPopulation(nIndividual)
                ReDim .aoGenes(aoParam.Length - 1)

                For nParam = 0 To aoParam.Length - 1
                    .aoGenes(nParam) = New CParam
                    .aoGenes(nParam).fValue = RandomizeParameter(aoParam(nParam))
                    .aoGenes(nParam).asParam = aoParam(nParam).asParam
                    .aoGenes(nParam).nType = aoParam(nParam).nType
                Next nParam

            End With
        Next nIndividual

    End Sub

    ''' <summary>
    ''' Picks a uniform step index from 0 to NumSteps; for example, fMin 10, increment 5 and
    ''' NumSteps 4 give one of 10, 15, 20, 25 or 30, while a parameter without steps keeps its
    ''' current value.
    ''' </summary>
    Private Function RandomizeParameter(ByVal oParameter As CParam) As Single
        If oParameter.NumSteps > 0 Then
            Dim fRand As Single
            ' Rnd()*(NumSteps+1) - 0.5 lies in [-0.5, NumSteps+0.5), and CLng rounds it to an
            ' index from 0 to NumSteps.
            fRand = oParameter.fMin + (CLng((Rnd() * (oParameter.NumSteps + 1)) - 0.5) * oParameter.fIncrement)
            Return fRand
        Else
            Return oParameter.fValue
        End If
    End Function

    ''' <summary>
    ''' Replaces the gene with a new CParam object, so the individual no longer shares that gene
    ''' with any other chromosome.
    ''' </summary>
    Private Sub ResetIndividual(ByVal nIndividual As Integer, ByVal nGene As Integer, ByVal oParam As CParam)
        matPopulation(nIndividual).aoGenes(nGene) = New CParam
        matPopulation(nIndividual).aoGenes(nGene).fValue = RandomizeParameter(oParam)
        matPopulation(nIndividual).aoGenes(nGene).asParam = oParam.asParam
        matPopulation(nIndividual).aoGenes(nGene).nType = oParam.nType
    End Sub

    ''' <summary>
    ''' Sorts by fitness, pairs the best mnPopulationSize members for single-point crossover, writes
    ''' the offspring after the survivors, mutates them, re-randomizes duplicates and fills any gene
    ''' still missing.
    ''' </summary>
    Private Sub Evolve(ByVal aoParam() As CParam, ByVal dblPermutations As Double)

        Dim nIndividual1 As Integer
        Dim nIndividual2 As Integer
        Dim nGene As Integer
        Dim nCrossoverPoint As Short

        Dim matNewPopulation() As TypeChromosome
        Dim bDifferentFound As Boolean
        Dim nAttempts As Integer
        Dim tSwap As TypeChromosome

        ' Sort population - best first
        For nIndividual1 = 0 To mnPopulationSize + mnSurvivors - 2
            For nIndividual2 = nIndividual1 + 1 To mnPopulationSize + mnSurvivors - 1
                ' Exchange sort into descending fitness; FLT_FLOOR entries end up last.
                If matPopulation(nIndividual1).fFitness < matPopulation(nIndividual2).fFitness Then
                    tSwap = matPopulation(nIndividual2)
                    matPopulation(nIndividual2) = matPopulation(nIndividual1)
                    matPopulation(nIndividual1) = tSwap
                End If
            Next nIndividual2
        Next nIndividual1

        ' Allocate temporary buffer
        ReDim matNewPopulation(mnPopulationSize - 1)
        ' Offspring gene arrays start empty; with an odd population size the last offspring
        ' receives no crossover genes and is filled by the final loop.
        For nIndividual1 = 0 To mnPopulationSize - 1
            matNewPopulation(nIndividual1) = New TypeChromosome
            ReDim matNewPopulation(nIndividual1).aoGenes(aoParam.Length - 1)
        Next nIndividual1

        ' Crossover
        For nIndividual1 = 0 To CInt(Math.Floor(mnPopulationSize / 2 - 1))
            ' The point lies between 0 and the gene count minus 1; for 4 genes and a point of 2,
            ' each child keeps its own first two genes and takes the other parent's last two.
            nCrossoverPoint = CShort(Rnd() * (aoParam.Length - 1) + 0.5)

            For nGene = 0 To aoParam.Length - 1
                If nGene < nCrossoverPoint Then
                    ' Offspring take the parents' CParam objects by reference rather than copies.
                    matNewPopulation(2 * nIndividual1).aoGenes(nGene) = matPopulation(2 * nIndividual1).aoGenes(nGene)
                    matNewPopulation(2 * nIndividual1 + 1).aoGenes(nGene) = matPopulation(2 * nIndividual1 + 1).aoGenes(nGene)
                Else
                    matNewPopulation(2 * nIndividual1).aoGenes(nGene) = matPopulation(2 * nIndividual1 + 1).aoGenes(nGene)
                    matNewPopulation(2 * nIndividual1 + 1).aoGenes(nGene) = matPopulation(2 * nIndividual1).aoGenes(nGene)
                End If
            Next nGene
        Next nIndividual1

        ' Replace Chromosomes with New Population:
        For nIndividual1 = 0 To mnPopulationSize - 1
            ' Slots 0 to mnSurvivors-1 keep the best sorted members unchanged; with 5 survivors,
            ' offspring 0 goes to slot 5.
            matPopulation(nIndividual1 + mnSurvivors) = matNewPopulation(nIndividual1)
        Next nIndividual1

        ' Mutation
        For nIndividual1 = mnSurvivors To mnPopulationSize + mnSurvivors - 1
            ' Fires with probability mnMutationRate percent, so 10 mutates about one offspring in
            ' ten.
            If (mnMutationRate > Rnd() * 100) Then
                ' Rnd()*Length - 0.5 rounds to a gene index from 0 to Length-1.
                nGene = CShort(Rnd() * aoParam.Length - 0.5)
                If matPopulation(nIndividual1).aoGenes(nGene) Is Nothing Then
                    ResetIndividual(nIndividual1, nGene, aoParam(nGene))
                End If

                ' A gene of its own: crossover shares gene objects with the parents, the survivors.
                ResetIndividual(nIndividual1, nGene, aoParam(nGene))
                ' A mutated offspring ranks last until SetFitness scores it.
                matPopulation(nIndividual1).fFitness = FLT_FLOOR
            End If
        Next nIndividual1

        For nIndividual1 = 0 To mnPopulationSize + mnSurvivors - 1
            ' With a positive dblPermutations, slots at or beyond that count are not checked, so 6
            ' permutations make only the first 6 slots distinct.
            If nIndividual1 >= dblPermutations AndAlso dblPermutations > 0 Then
                Exit For
            End If
            For nIndividual2 = nIndividual1 + 1 To mnPopulationSize + mnSurvivors - 1
                If nIndividual2 >= dblPermutations AndAlso dblPermutations > 0 Then
                    Exit For
                End If
                ' Gives up after 1001 redraws, leaving the individual as it is.
                For nAttempts = 0 To 1000
                    bDifferentFound = False

                    For nGene = 0 To nIndividual2 - 1
                        ' nGene indexes individuals here; the flag becomes True when nIndividual2
                        ' matches at least one earlier individual or has a missing gene.
                        bDifferentFound = bDifferentFound Or matPopulation(nGene).CompareTo(matPopulation(nIndividual2))
                    Next nGene

                    If Not bDifferentFound Then
                        Exit For
                    End If

                    ' A duplicate gets all of its genes redrawn and its fitness floored, then is
                    ' checked again.
                    For nGene = 0 To aoParam.Length - 1
                        ResetIndividual(nIndividual2, nGene, aoParam(nGene))
                    Next nGene
                    matPopulation(nIndividual2).fFitness = FLT_FLOOR
                Next nAttempts
            Next nIndividual2
        Next nIndividual1

        ' Fills genes left empty by an odd population size when the duplicate checks did not reach
        ' that slot.
        For nIndividual2 = 0 To mnPopulationSize + mnSurvivors - 1
            For nGene = 0 To aoParam.Length - 1
                If matPopulation(nIndividual2).aoGenes(nGene) Is Nothing Then
                    ResetIndividual(nIndividual2, nGene, aoParam(nGene))
                End If
            Next nGene
        Next nIndividual2

    End Sub

#End Region

End Class
