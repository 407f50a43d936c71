Option Strict Off
Option Explicit On

Imports ObroVia
Imports OTGraphs2009
Imports BradaTia
Imports OTEditor2009
Imports OTIndi2009
Imports OTStops2009
Imports OTVBA2009

''' <summary>
''' Keeps no instance fields, so all run state lives in the ITradePlan objects and in the ByRef
''' arguments threaded between the methods.
''' </summary>
Public Class CTradePlanUtils

  ''' <summary>
  ''' A position at or below this magnitude counts as flat; fractional exits in Single arithmetic
  ''' can leave a tiny residue instead of exactly 0, which would otherwise keep a closed position
  ''' open.
  ''' </summary>
  Const MIN_QUANTITY As Single = 0.000001
  ''' <summary>
  ''' Upper bound for the first ReDim of aoOrderTradePlan, giving 11 slots; AppendOrder resizes the
  ''' array as orders are added.
  ''' </summary>
  Const INITIAL_TPORDER_SIZE As Integer = 10

  ''' <summary>
  ''' States of the entry scan in the array form of ApplyPlan; the scan moves from None to
  ''' PendingLong or PendingShort on an accepted entry and back to None after that side's plan is
  ''' applied.
  ''' </summary>
  Private Enum enuSignalState
    None = 0
    InLong = 1
    PendingLong = 2
    PendingExitLong = 3
    ReEntryLong = 4
    InShort = 5
    PendingShort = 6
    PendingExitShort = 7
    ReEntryShort = 8
  End Enum

  ''' <summary>
  ''' Friend, so instances can be created only from within this assembly; the class needs no setup.
  ''' </summary>
  Friend Sub New()
  End Sub

  '---------------------------------------------------------
  ' Trade Plan Strategy Evaluation
  '---------------------------------------------------------
  'Apply a Trade Plan strategy starting at the first signal
  'in the specified range
  Friend Function ApplyPlan(ByVal oDP As CNSDPBase, _
                            ByVal oOTDP As COTDPBase, _
                            ByVal anTBO() As Integer, _
                            ByVal afClose() As Single, _
                            ByVal nNumBarsPerYear As Integer, _
                            ByVal tCommissions As TypeTradeCommissions, _
                            ByVal anLongScore() As Short, _
                            ByVal anShortScore() As Short, _
                            ByRef anSig() As Integer, _
                            ByVal anExitSig() As Integer, _
                            ByVal nNumSig As Integer, _
                            ByRef aoOrders() As COrderStrategy, _
                            ByVal nBeg As Integer, _
                            ByVal nEnd As Integer, _
                            ByVal bMechanicalExits As Boolean, _
                            ByVal bOneOrderOnly As Boolean, _
                            ByVal oTemplate As ITradePlanTemplate, _
                            ByVal sUniqueID As String, _
                            ByVal sStrategyName As String, _
                            ByVal nEntryType As ITradePlan.enuEntryType) As Integer
    ' Starts at None, its default 0; because the loop revisits a bar after changing state, one bar
    ' can pass through two branches of the Select.
    Dim nSigState As enuSignalState
    Dim nNumOrders As Integer
    Dim nSig As Integer
    Dim afAPRNet() As Single
    Dim afAPRGross() As Single

    nNumOrders = 0

    ' All three arrays get one slot per signal; the ReDim Preserve after the loop cuts them to the
    ' orders actually applied, and with nNumSig 0 they start out empty.
    ReDim aoOrders(nNumSig - 1)
    ReDim afAPRNet(nNumSig - 1)
    ReDim afAPRGross(nNumSig - 1)

    ' nSig is changed inside the body; VB steps from the current value of the counter, so
    ' decrementing it makes the same bar come round again on the next pass.
    For nSig = nBeg To nEnd

      Select Case nSigState

        Case enuSignalState.None
          'Look for Entry
          If (anSig(nSig) And 1) Then
            If IsValidEntry(True, anSig(nSig), nEntryType) Then
              nSigState = enuSignalState.PendingLong
              ' Steps back one bar so that Next returns to this same bar in the pending state:
              ' nSig 40 becomes 39, Next makes it 40, and PendingLong then runs the plan starting
              ' at bar 40.
              nSig = nSig - 1
              ' Creates the slot that the per-side ApplyPlan fills through its ByRef oOrder; if
              ' that call returns False the slot is not counted and the next accepted entry
              ' overwrites it.
              aoOrders(nNumOrders) = New COrderStrategy
            Else
              ' Clears the refused long bit in the caller's array, which is passed ByRef, so later
              ' users of the signals no longer see this entry.
              anSig(nSig) = anSig(nSig) And Not 1
            End If

          ElseIf (anSig(nSig) And 2) Then
            If IsValidEntry(False, anSig(nSig), nEntryType) Then
              nSigState = enuSignalState.PendingShort
              nSig = nSig - 1
              aoOrders(nNumOrders) = New COrderStrategy
            Else
              ' Same as the long case: a short entry refused by IsValidEntry has bit 2 removed.
              anSig(nSig) = anSig(nSig) And Not 2
            End If
          End If

        Case enuSignalState.PendingLong
          ' Runs the long plan from this bar, passed as both start and signal record, with nEnd as
          ' the last bar; anSig is the same array instance, so codes written and bars zeroed
          ' inside are seen by this scan. The argument list selects the overload with the leading
          ' Boolean.
          If ApplyPlan(True, oDP, oOTDP, anTBO, anLongScore,
                       anShortScore, anSig, nSig, nEnd, nSig,
                       sStrategyName, tCommissions, aoOrders(nNumOrders), nNumBarsPerYear,
                       bMechanicalExits, oTemplate, sUniqueID,
                       afAPRNet(nNumOrders), afAPRGross(nNumOrders)) Then
            ' Only applied plans are counted; since the inner call zeroes the signals after the
            ' signal bar up to the plan's exit or cancel bar, the scan finds no further entries
            ' inside that trade.
            nNumOrders = nNumOrders + 1
            ' With bOneOrderOnly the scan stops after the first applied plan and later signals are
            ' left as they are.
            If bOneOrderOnly Then
              Exit For
            End If
          End If

          ' Back to None whether or not the plan applied, so the scan continues with the following
          ' bar.
          nSigState = enuSignalState.None

        Case enuSignalState.PendingShort
          ' Short counterpart of the PendingLong call; results land in the same order slot and the
          ' APR slots indexed by nNumOrders.
          If ApplyPlan(False, oDP, oOTDP, anTBO, anLongScore,
                       anShortScore, anSig, nSig, nEnd, nSig,
                       sStrategyName, tCommissions, aoOrders(nNumOrders), nNumBarsPerYear,
                       bMechanicalExits, oTemplate, sUniqueID,
                       afAPRNet(nNumOrders), afAPRGross(nNumOrders)) Then
            nNumOrders = nNumOrders + 1
            If bOneOrderOnly Then
              Exit For
            End If
          End If

          nSigState = enuSignalState.None

      End Select

    Next nSig

    ' Shrinks the arrays to the orders produced; with none, ReDim Preserve to -1 leaves them empty
    ' and the calculation below is skipped.
    If nNumOrders <> nNumSig Then
      ReDim Preserve aoOrders(nNumOrders - 1)
      ReDim Preserve afAPRNet(nNumOrders - 1)
      ReDim Preserve afAPRGross(nNumOrders - 1)
    End If

    If nNumOrders > 0 Then
      ' Fills margin, percentage profit and APR for each order, using the APR values gathered by
      ' the per-side ApplyPlan calls.
      CalculateTradePlanOrders(anTBO, nNumBarsPerYear, oDP.ProfitData, tCommissions, _
                               aoOrders, afAPRNet, afAPRGross, nNumOrders)
    End If

    ' The count matches the length of aoOrders, which the caller receives through the ByRef array.
    Return nNumOrders

  End Function

  ''' <summary>
  ''' Runs one side's plan from the signal bar as a virtual strategy, fills oOrder and writes
  ''' codes back into anSig. It returns False only when nStartRec is 0 or less or the template has
  ''' no plan for that side, because bApplied is never set; oOrder is then untouched.
  ''' </summary>
  Friend Function ApplyPlan(ByVal bLong As Boolean, _
                            ByVal oDP As CNSDPBase, _
                            ByVal oOTDP As IOTDP, _
                            ByVal anTBO() As Integer, _
                            ByVal anLongScore() As Short, _
                            ByVal anShortScore() As Short, _
                            ByVal anSig() As Integer, _
                            ByVal nStartRec As Integer, _
                            ByVal nEndRec As Integer, _
                            ByVal nSigRec As Integer, _
                            ByVal sStrategyName As String, _
                            ByVal tCommissions As TypeTradeCommissions, _
                            ByRef oOrder As COrderStrategy, _
                            ByVal nNumBarsPerYear As Integer, _
                            ByVal bMechanicalExits As Boolean, _
                            ByVal oTemplate As ITradePlanTemplate, _
                            ByVal sUniqueID As String, _
                            ByRef fAPRNet As Single, _
                            ByRef fAPRGross As Single) As Boolean
    'Apply a Trade Plan strategy starting at the given signal
    Dim bApplied As Boolean
    ' Becomes True only when the virtual strategy filled an entry order, which ProcessEntry
    ' signals by setting oStrategyOrder.sSource.
    Dim bPartialOrders As Boolean
    Dim nEntryCode As Integer
    Dim nExitCode As Integer
    Dim fNetReturnSum As Single
    Dim fGrossReturnSum As Single
    Dim fTimeWidthSum As Single
    Dim afReturnNet() As Single
    Dim afReturnGross() As Single
    Dim afTimeWidth() As Single
    Dim afAmountInvested() As Single
    ' nNumTPOrders counts rows appended to the plan order array, nNumTPExits counts round-trip
    ' return entries; they differ because an opening fill adds a row but no return.
    Dim nNumTPOrders As Integer
    Dim nNumTPExits As Integer
    Dim oStrategyOrder As COrderStrategy
    Dim bPlanMechExits As Boolean
    Dim bNoPlanEntry As Boolean
    Dim nFinalExitCode As Integer
    Dim nFinalExitRec As Integer
    Dim nLastOrderRec As Integer
    Dim nRec As Integer
    Dim fLastOrderPrice As Single
    Dim fCloseableQuantity As Single
    Dim fTradePlanBaseAmount As Single
    Dim oTradePlan As ITradePlan

    ' Created before the guards; ProcessPlan fills it as the plan's own virtual strategy, and only
    ' selected fields are copied to oOrder afterwards.
    oStrategyOrder = New COrderStrategy

    ' A plan cannot start on bar 0 or earlier; bApplied is still False here, so the caller does
    ' not count the order.
    If nStartRec <= 0 Then
      Return bApplied
    End If

    If bLong Then
      oTradePlan = oTemplate.LongPlan
    Else
      oTradePlan = oTemplate.ShortPlan
    End If

    ' A template may hold a plan for one side only; without a plan for this side the call returns
    ' False and oOrder is untouched.
    If oTradePlan Is Nothing Then
      Return bApplied
    End If

    ' A unit initial quantity makes every condition's quantity a plain fraction, 40 percent giving
    ' 0.4, which keeps LargestExposure and the normalisation below on the same scale.
    oTradePlan.InitialQuantity = 1

    'Determine which order exposures will be used to calculate
    'the trade plan's actual order sizes and, optionally, to 
    'determine the total strategy's gain or loss
    fTradePlanBaseAmount = LargestExposure(oTradePlan)

    'Process the trade plan as a virtual strategy, which will
    'produce it's own entry, exit and order information as
    'contained in the returned oStrategyOrder structure
    ReDim oStrategyOrder.aoOrderTradePlan(INITIAL_TPORDER_SIZE)

    ' Runs the plan with plotting off; signal and start bar are the same, and every result comes
    ' back through ByRef arguments, including bNoPlanEntry when the entry was cancelled before any
    ' fill.
    Call ProcessPlan(oTradePlan, _
                     oDP, oOTDP, _
                     anTBO, _
                     nSigRec, _
                     nStartRec, nEndRec, _
                     anLongScore, anShortScore, _
                     tCommissions, _
                     nNumBarsPerYear, _
                     sUniqueID, _
                     sStrategyName, _
                     oStrategyOrder, _
                     fCloseableQuantity, _
                     fLastOrderPrice, _
                     nLastOrderRec, _
                     afReturnNet, _
                     afReturnGross, _
                     afTimeWidth, _
                     afAmountInvested, _
                     nNumTPOrders, _
                     nNumTPExits, _
                     nFinalExitRec, _
                     nFinalExitCode, _
                     bNoPlanEntry, _
                     False, Nothing, Nothing)

    ' Trims the plan order array to the rows actually appended; with no rows it becomes Nothing,
    ' which the normalisation loop below checks for.
    If nNumTPOrders > 0 Then
      ReDim Preserve oStrategyOrder.aoOrderTradePlan(nNumTPOrders - 1)
    Else
      oStrategyOrder.aoOrderTradePlan = Nothing
    End If

    'Insert final order into strategy order list
    oOrder.bLong = bLong
    ' The outgoing order carries the strategy's unique ID, whereas oStrategyOrder.sSource holds
    ' the entry order number and serves as the filled-entry flag.
    oOrder.sSource = sUniqueID
    oOrder.nSigEntryRec = nSigRec

    ' With a cancelled entry, oOrder keeps the nEntryRec it already had.
    If Not bNoPlanEntry Then
      oOrder.nEntryRec = oStrategyOrder.nEntryRec
    End If

    oOrder.aoOrderTradePlan = oStrategyOrder.aoOrderTradePlan

    'Insert order information into signal array
    If Not bNoPlanEntry Then

      bPartialOrders = (Not oStrategyOrder.sSource Is Nothing)

      If bPartialOrders Then
        'Calculate APR
        Dim nOrderNum As Integer
        Dim fWeight As Single

        ' One pass per round trip recorded by CalculateTradeStats, each with an annualised return,
        ' its duration in years and the position size held over it.
        For nOrderNum = 0 To nNumTPExits - 1

          'Calculate APR by weighting the percentage of the position that was exited
          'against the initial exposure amount. For an 100% exit, the weight = 1. Partial exits
          'are computed against this amount.
          fWeight = afAmountInvested(nOrderNum) / fTradePlanBaseAmount
          fNetReturnSum = fNetReturnSum + (fWeight * afTimeWidth(nOrderNum) * afReturnNet(nOrderNum))
          fGrossReturnSum = fGrossReturnSum + (fWeight * afTimeWidth(nOrderNum) * afReturnGross(nOrderNum))
          fTimeWidthSum = fTimeWidthSum + (fWeight * afTimeWidth(nOrderNum))

        Next nOrderNum

        ' With no recorded round trips the time sum stays 0 and both APR values keep whatever the
        ' caller passed in.
        If fTimeWidthSum <> 0 Then
          ' Example with base 1 and two half exits lasting 0.1 and 0.2 years with net returns 0.3
          ' and 0.6: the sums are 0.5*0.1*0.3 + 0.5*0.2*0.6 = 0.075 and 0.05 + 0.1 = 0.15, so
          ' fAPRNet = 0.075 / 0.15 * 100 = 50.
          fAPRNet = fNetReturnSum / fTimeWidthSum * 100
          fAPRGross = fGrossReturnSum / fTimeWidthSum * 100
        End If

        If Not oOrder.aoOrderTradePlan Is Nothing Then

          For nOrderNum = 0 To oOrder.aoOrderTradePlan.Length - 1
            With oOrder.aoOrderTradePlan(nOrderNum)
              ' Rescales quantities so the largest single condition amount becomes 1; with a base
              ' of 0.5 a recorded quantity of -0.25 becomes -0.5.
              .fQuantity = .fQuantity / fTradePlanBaseAmount
            End With
          Next
        End If

      End If

      If Not bPartialOrders Then
        ' The entry code differs for a plan that never filled (&HF000000 plus the side bit &H1000
        ' or &H2000) and one that did (&H7000000).
        nEntryCode = &HF000000
        If bLong Then
          nEntryCode = nEntryCode Or &H1000
        Else
          nEntryCode = nEntryCode Or &H2000
        End If
      Else
        nEntryCode = &H7000000
      End If

      ' The plan counts as still open at the range end when its exit bar reached nEndRec, it did
      ' not complete, and an entry was filled.
      bPlanMechExits = (oStrategyOrder.nExitRec >= nEndRec) And Not (oTradePlan.Completed) And bPartialOrders

      If bPlanMechExits And (oStrategyOrder.nEntryRec <= nEndRec) Then

        'Remanent Quantity After Trade Plan Pricing
        If Math.Abs(fCloseableQuantity) > MIN_QUANTITY Then
          If nFinalExitCode = 0 Then
            nExitCode = &H1F0
          Else
            nExitCode = nFinalExitCode
          End If
        End If

        ' The open position keeps the stop names, levels and active flags that TestVirtuals
        ' stored, so the still-running plan can be shown with its stops.
        oOrder.asStops = oStrategyOrder.asStops
        oOrder.afStopLevels = oStrategyOrder.afStopLevels
        oOrder.abStopActive = oStrategyOrder.abStopActive

      ElseIf oTradePlan.Completed Then

        ' A completed plan uses &H7000000 as its exit code, and &H170 goes at the strategy exit
        ' bar when no specific final exit code was recorded.
        nExitCode = &H7000000

        If nFinalExitCode = 0 Then
          nFinalExitCode = &H170
          nFinalExitRec = oStrategyOrder.nExitRec
        End If

      Else
        ' Neither open at the range end nor completed: the generic &H1F0 code, which is later
        ' written without the &H40000 or &H80000 side flag.
        nExitCode = &H1F0
      End If

      ' Zeroes every signal strictly between the signal bar and the plan's exit bar, so the outer
      ' scan starts no new plan inside this one.
      For nRec = nSigRec + 1 To oStrategyOrder.nExitRec - 1
        anSig(nRec) = 0
      Next

      ' A bare entry code (exactly 1 or 2) on the exit bar is cleared when the plan entered before
      ' it exited, or entered on the last bar but not the signal bar, and either the plan is still
      ' open mechanically or it never filled.
      If ((anSig(oStrategyOrder.nExitRec) = 1) Or _
          (anSig(oStrategyOrder.nExitRec) = 2)) And _
          ((oStrategyOrder.nEntryRec < oStrategyOrder.nExitRec) Or _
           ((oStrategyOrder.nEntryRec = nEndRec) And (oStrategyOrder.nEntryRec <> nSigRec))) And _
           (bPlanMechExits Or Not bPartialOrders) Then
        anSig(oStrategyOrder.nExitRec) = 0
      End If

      If bLong Then
        ' Codes are ORed in, so bits already on the entry bar are kept; &H10000 marks a long plan
        ' entry.
        anSig(oStrategyOrder.nEntryRec) = anSig(oStrategyOrder.nEntryRec) Or &H10000 Or nEntryCode
        ' The &H40000 long-exit flag accompanies only specific exit codes; &H1F0 and 0 are written
        ' without it, and ORing 0 changes nothing.
        If Not (nExitCode = &H1F0) And Not (nExitCode = 0) Then
          anSig(oStrategyOrder.nExitRec) = anSig(oStrategyOrder.nExitRec) Or &H40000 Or nExitCode
        Else
          anSig(oStrategyOrder.nExitRec) = anSig(oStrategyOrder.nExitRec) Or nExitCode
        End If
      Else
        ' &H20000 marks a short plan entry; together with &H10000 these are the bits IsValidEntry
        ' tests with its &H30000 mask.
        anSig(oStrategyOrder.nEntryRec) = anSig(oStrategyOrder.nEntryRec) Or &H20000 Or nEntryCode

        ' Short exits use &H80000 as the flag under the same rule as the long side.
        If Not (nExitCode = &H1F0) And Not (nExitCode = 0) Then
          anSig(oStrategyOrder.nExitRec) = anSig(oStrategyOrder.nExitRec) Or &H80000 Or nExitCode
        Else
          anSig(oStrategyOrder.nExitRec) = anSig(oStrategyOrder.nExitRec) Or nExitCode
        End If
      End If

      ' The final exit code goes on its own bar, which may differ from the strategy exit bar, for
      ' example a stop that fired before a timed-out exit; with both values 0 this ORs 0 into bar
      ' 0.
      anSig(nFinalExitRec) = anSig(nFinalExitRec) Or nFinalExitCode

      If bLong Then
        If anLongScore IsNot Nothing Then
          ' nADV takes the side's score at the signal bar, when scores were supplied.
          oOrder.nADV = anLongScore(oOrder.nSigEntryRec)
        End If
      Else
        If anShortScore IsNot Nothing Then
          oOrder.nADV = anShortScore(oOrder.nSigEntryRec)
        End If
      End If

      If bPartialOrders Then
        ' nSigExitRec uses the final exit bar only when it lies within the entry-to-exit span,
        ' otherwise the strategy exit bar.
        If (nFinalExitRec >= oStrategyOrder.nEntryRec) And (nFinalExitRec <= oStrategyOrder.nExitRec) Then
          oOrder.nSigExitRec = nFinalExitRec
        Else
          oOrder.nSigExitRec = oStrategyOrder.nExitRec
        End If
      End If

      oOrder.fEntryValue = oStrategyOrder.fEntryValue
      oOrder.fEntryExchangeRate = oStrategyOrder.fEntryExchangeRate
      oOrder.nEntryExecution = nEntryCode
      oOrder.nExitRec = oStrategyOrder.nExitRec
      oOrder.fExitValue = oStrategyOrder.fExitValue
      oOrder.fExitExchangeRate = oStrategyOrder.fExitExchangeRate

      ' nExitExecution is only set for filled plans; CalculateTradePlanOrders skips orders whose
      ' nExitExecution is 0, so unfilled plans get no profit or APR figures.
      If bPartialOrders Then
        oOrder.nExitExecution = nExitCode
      End If

      oOrder.fMargin = oStrategyOrder.fMargin

    Else

      ' Entry cancelled before any fill: the order records &H7000000 as its entry execution and
      ' the signals up to the cancel bar are cleared.
      oOrder.nEntryExecution = &H7000000

      'Nullify consolidated order sig entry array placement
      For nRec = nSigRec + 1 To oStrategyOrder.nEntryRec - 1
        anSig(nRec) = 0
      Next

      'Place plan entry signal at the Entry Record
      If bLong Then
        ' The cancel bar gets the plan-entry flag and side bit; IsValidEntry would refuse that bar
        ' later were it not for the &H100000 mark added below.
        anSig(oStrategyOrder.nEntryRec) = anSig(oStrategyOrder.nEntryRec) Or &H10000 Or &H1000
      Else
        anSig(oStrategyOrder.nEntryRec) = anSig(oStrategyOrder.nEntryRec) Or &H20000 Or &H2000
      End If
    End If

    'Plan has no order history, so, it was skipped over
    If Not bPartialOrders Or bNoPlanEntry Then
      ' &H100000 marks a bar where the plan was skipped or never filled; IsValidEntry accepts a
      ' bar carrying it even when &H10000 or &H20000 is present.
      anSig(oStrategyOrder.nEntryRec) = anSig(oStrategyOrder.nEntryRec) Or &H100000
    End If

    ' bMechanical simply repeats the caller's flag.
    oOrder.bMechanical = bMechanicalExits

    'Reset order tickets in trade plan manager
    Call ResetPlan(oTradePlan)

    ' Every path past the two early returns reports the plan as applied, even a cancelled entry;
    ' ResetPlan has run just above, so the shared plan object is back at step 0 for the next
    ' entry.
    Return True

  End Function

  Public Sub ResetPlan(ByVal oTradePlan As ITradePlan)

    'Description:
    '  This is called when the Trade Plan finishes processing in order to
    '  reset any order ticket information.  Appropriate values are reset
    '  so that the trade plan can process signals for the next trade.

    Dim sNativeInfo As String = String.Empty
    Dim oStep As ITradeStep
    Dim oCondition As ITradeCondition

    ' Only exceptions accepted by the FilterNativeException filter are caught and logged; any
    ' other exception propagates to the caller.
    Try

      ' Clearing Completed lets ProcessPlan's completion check pass again on the next run.
      oTradePlan.Started = False
      oTradePlan.Completed = False

      'In case the strategy exits before the first order is executed
      oTradePlan.InitialOrderLevel = 0

      ' Back to step 0, which ProcessPlan reads as the first step and ProcessOrder uses to decide
      ' when to capture InitialOrderLevel.
      oTradePlan.CurrentStep = 0
      oTradePlan.PreviousStep = 0

      For Each oStep In oTradePlan.Steps
        oStep.Completed = False
        oStep.Started = False
        ' New DateTime is DateTime.MinValue, the empty value used for every date reset here.
        oStep.StartDate = New DateTime

        oStep.CompletedDate = New DateTime

        For Each oCondition In oStep.Conditions
          ' Fill and submission state from the last run is wiped so the next run starts with no
          ' submitted or filled orders.
          oCondition.ConditionMet = False
          oCondition.Satisfied = False
          oCondition.OrderSubmitted = False
          oCondition.OrderFilled = False
          oCondition.SubmittedPrice = 0
          oCondition.ExecutedPrice = 0
          oCondition.OrderEvent = 0
          oCondition.Quantity = 0
          oCondition.OrderNumber = ""
          oCondition.OrderToken = ""
          oCondition.DateSatisfied = New DateTime

          oCondition.DateSubmitted = New DateTime

          oCondition.DateModified = New DateTime

          oCondition.DateExecuted = New DateTime

          ' Offsets of PercentAwayStop and virtual-dependent conditions are cleared because
          ' ProcessConditions and TestVirtuals overwrite StopOffset and LimitOffset with levels
          ' found during a run; other conditions keep their configured offsets.
          If oCondition.OrderType = IOrder.enuOrderType.PercentAwayStop OrElse COrderUtils.IsVirtualDependent(oCondition) Then
            oCondition.StopOffset = 0
            oCondition.LimitOffset = 0
          End If
        Next oCondition
      Next oStep

    Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)

      ' Logs with the native exception info gathered by the filter; nothing is rethrown, so a plan
      ' interrupted mid-reset is left as it is.
      modOTError.LogError(ex, Err.Number, Err.Description, _
                          ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

    End Try

  End Sub

  Friend Sub ProcessPlan(ByVal oTradePlan As ITradePlan, _
                         ByVal oDP As CNSDPBase, _
                         ByVal oOTDP As IOTDP, _
                         ByVal anTBO() As Integer, _
                         ByVal nSigRec As Integer, _
                         ByVal nStartRec As Integer, _
                         ByVal nEndRec As Integer, _
                         ByVal anLongScore() As Short, _
                         ByVal anShortScore() As Short, _
                         ByVal tCommissions As TypeTradeCommissions, _
                         ByVal nNumBarsPerYear As Integer, _
                         ByVal sUniqueID As String, _
                         ByVal sStrategyName As String, _
                         ByRef oOrder As COrderStrategy, _
                         ByRef fCloseableQuantity As Single, _
                         ByRef fLastOrderPrice As Single, _
                         ByRef nLastOrderRec As Integer, _
                         ByRef afReturnNet() As Single, _
                         ByRef afReturnGross() As Single, _
                         ByRef afTimeWidth() As Single, _
                         ByRef afAmountInvested() As Single, _
                         ByRef nNumPlanOrders As Integer, _
                         ByRef nNumPlanExits As Integer, _
                         ByRef nFinalExitRec As Integer, _
                         ByRef nFinalExitCode As Integer, _
                         ByRef bCancelledEntry As Boolean, _
                         ByVal bPlot As Boolean, _
                         ByVal oSystemPlot As CSystemPlotBase, _
                         ByVal oDisplaySettings As INSDisplaySettings)

    'Description:
    '  Handles all the progression of a trade plan's trade steps.

    'Arguments:
    '  anTBO() -> The array of Trade By Order positions for each bar.
    '  nLastOrderRec -> The record of the last order executed for the trade plan.
    '  nEndRec -> The final record to use for calculations in this trade plan.
    '  bCancelledEntry -> A flag to let the calling routines know that
    '                     all the orders in the trade plan have been cancelled
    '                     due to the entry being cancelled.

    Dim bSigsNet As Boolean
    ' Holds the plan's most recent order level at the step's start bar, passed on as the recent
    ' order level that offsets are measured from.
    Dim dEntry As Double
    Dim fEntryQuantity As Single
    Dim nCondRec As Integer
    Dim nExitRec As Integer
    Dim nNextStep As Integer
    Dim nStartExitRec As Integer
    Dim oCurrentStep As ITradeStep

    ' A plan without steps leaves every ByRef result at its incoming value.
    If oTradePlan.NumSteps = 0 Then
      Exit Sub
    End If

    ' Also ends the recursion below once a satisfied condition has set Completed.
    If oTradePlan.Completed Then
      Exit Sub
    End If

    'Get the current Trade Plan step in question
    oCurrentStep = oTradePlan.Steps(oTradePlan.CurrentStep)

    ' StartDate is stamped only the first time a step is entered; a step evaluated again from a
    ' later bar keeps its first start date.
    If Not oCurrentStep.Started Then
      oCurrentStep.StartDate = oDP.Date(nStartRec)
      oCurrentStep.Started = True
    End If

    fEntryQuantity = fCloseableQuantity

    dEntry = oTradePlan.GetRecentOrderLevel(oDP, nStartRec)

    'cycle thru the conditions and determine if any are satisfied
    bSigsNet = ProcessConditions(nSigRec, nStartRec, nEndRec, _
                                 anLongScore, anShortScore, _
                                 oTradePlan, _
                                 oCurrentStep, _
                                 oDP, oOTDP, anTBO, _
                                 oTradePlan.InitialOrderLevel, dEntry, _
                                 tCommissions, _
                                 nNumBarsPerYear, _
                                 sUniqueID, _
                                 sStrategyName, _
                                 nExitRec, _
                                 nStartExitRec, nNextStep, oOrder, fCloseableQuantity, _
                                 fLastOrderPrice, nLastOrderRec, _
                                 afReturnNet, afReturnGross, afTimeWidth, afAmountInvested, _
                                 nNumPlanOrders, nNumPlanExits, _
                                 nFinalExitRec, nFinalExitCode, bCancelledEntry)

    ' True only when a condition was satisfied; note that ProcessConditions' nExecutedRec comes
    ' back here as nExitRec and its nExitRec as nStartExitRec, so the names are swapped across the
    ' call.
    If bSigsNet Then

      ' Remembers the step index before it advances, to choose the plot range below.
      nCondRec = oTradePlan.CurrentStep

      oCurrentStep.Completed = True
      oCurrentStep.CompletedDate = oDP.Date(nExitRec)

      ' A satisfied condition whose NextStep is 0 ends the plan.
      oTradePlan.Completed = nNextStep = 0

      ' Only forward moves change CurrentStep; a NextStep equal to or below the current index
      ' leaves the same step to be evaluated again from the new start bar.
      If Not oTradePlan.Completed And nNextStep > oTradePlan.CurrentStep Then
        oTradePlan.PreviousStep = oTradePlan.CurrentStep
        oTradePlan.CurrentStep = nNextStep
      End If

      If bPlot Then
        ' The first step is plotted from its start to the executed bar; later steps use the bar
        ' where their exit condition started as the end of their span.
        If nCondRec = 0 Then
          Call PlotTradeStep(oCurrentStep, oTradePlan.InitialOrderLevel, dEntry, _
                             nStartRec, nExitRec, nExitRec, nSigRec, _
                             False, oDP, oSystemPlot, oDisplaySettings, _
                             anLongScore, anShortScore)
        Else
          Call PlotTradeStep(oCurrentStep, oTradePlan.InitialOrderLevel, dEntry, _
                             nStartRec, nStartExitRec, nExitRec, nSigRec, _
                             False, oDP, oSystemPlot, oDisplaySettings, _
                             anLongScore, anShortScore)
        End If
      End If

      ' The next step begins on the bar where this one executed.
      nStartRec = nExitRec

    End If

    ' Reached when no condition was satisfied, or when the start bar moved past nEndRec.
    If Not bSigsNet Or nStartRec > nEndRec Then

      'Plot last Trade Step
      If bPlot Then
        Call PlotTradeStep(oCurrentStep, oTradePlan.InitialOrderLevel, dEntry, _
                           nStartRec, nEndRec, nStartRec, nSigRec, _
                           True, oDP, oSystemPlot, oDisplaySettings, _
                           anLongScore, anShortScore)
      End If

      'If the sSource contains a value, then we have already entered a trade
      If Not oOrder.sSource Is Nothing Then
        'SIGTES-482
        If (oOrder.nExitRec <= 0) Or (oOrder.fExitValue <= 0) Then

          ' In a position but never exited: the position is closed at the last bar's close, with
          ' code &H1F0 unless an exit code was already recorded.
          If nFinalExitCode = 0 Then
            nFinalExitCode = &H1F0
            nFinalExitRec = nEndRec
          End If

          oOrder.nExitRec = nEndRec
          oOrder.fExitValue = oDP.Close(nEndRec)
          Dim sCondition As String
          ' A recorded specific exit code is labelled as pending, because the close at nEndRec is
          ' not that condition's own fill.
          If nFinalExitCode <> &H1F0 Then
            sCondition = SigExitName(nFinalExitCode) & TL(" - Order Pending")
          Else
            sCondition = SigExitName(nFinalExitCode)
          End If
          ' The closing row uses the negated open quantity, so a long remainder of 0.5 is sold
          ' with -0.5 and the position ends flat.
          Call AppendOrder(oOrder, _
                           -fCloseableQuantity, oOrder.fExitValue, oOrder.nExitRec, _
                           oDP.Date(oOrder.nExitRec), anTBO(oOrder.nExitRec), _
                           sCondition, _
                           tCommissions, oDP.ProfitData, False, _
                           nNumPlanOrders)
        End If
        'SIGTES-482
        Call CalculateTradeStats(nStartRec, oOrder.nExitRec, fLastOrderPrice, oOrder.fExitValue, _
                                 anTBO, oDP.ProfitData, tCommissions, nNumBarsPerYear, _
                                 fCloseableQuantity, afReturnNet, afReturnGross, afTimeWidth, afAmountInvested, nNumPlanExits)
        ' The round trip from the last fill to the exit has been recorded just above; returning
        ' here keeps the no-entry defaults below from overwriting the filled order.
        Exit Sub
      End If


      ' No entry filled and none cancelled: the plan ran out of bars, so entry, exit and final
      ' exit all point at nEndRec.
      If Not bCancelledEntry Then
        nFinalExitRec = nEndRec
        oOrder.nEntryRec = nEndRec
        oOrder.nExitRec = nEndRec
      End If

    ElseIf Not oTradePlan.Completed Then
      ' One recursive call per satisfied step that does not end the plan; recursion stops through
      ' the Completed check at the top or the no-progress branch above.
      ProcessPlan(oTradePlan, _
                  oDP, oOTDP, anTBO, nSigRec, nStartRec, nEndRec, _
                  anLongScore, anShortScore, _
                  tCommissions, nNumBarsPerYear, sUniqueID, sStrategyName, oOrder, fCloseableQuantity, _
                  fLastOrderPrice, nLastOrderRec, _
                  afReturnNet, afReturnGross, afTimeWidth, afAmountInvested, _
                  nNumPlanOrders, nNumPlanExits, _
                  nFinalExitRec, nFinalExitCode, bCancelledEntry, bPlot, oSystemPlot, oDisplaySettings)
    End If


  End Sub

  Private Function ProcessConditions(ByVal nSigRec As Integer, _
                                     ByVal nStartRec As Integer, _
                                     ByVal nEndRec As Integer, _
                                     ByVal anLongScore() As Short, _
                                     ByVal anShortScore() As Short, _
                                     ByVal oTradePlan As ITradePlan, _
                                     ByVal oCurrentStep As ITradeStep, _
                                     ByVal oDP As CNSDPBase, _
                                     ByVal oOTDP As IOTDP, _
                                     ByVal anTBO() As Integer, _
                                     ByVal dInitialOrderLevel As Double, _
                                     ByVal dRecentOrderLevel As Double, _
                                     ByVal tCommissions As TypeTradeCommissions, _
                                     ByVal nNumBarsPerYear As Integer, _
                                     ByVal sUniqueID As String, _
                                     ByVal sStrategyName As String, _
                                     ByRef nExecutedRec As Integer, _
                                     ByRef nExitRec As Integer, _
                                     ByRef nNextStep As Integer, _
                                     ByRef oStrategyOrder As COrderStrategy, _
                                     ByRef fCloseableQuantity As Single, _
                                     ByRef fLastOrderPrice As Single, _
                                     ByRef nLastOrderRec As Integer, _
                                    ByRef afReturnNet() As Single, _
                                    ByRef afReturnGross() As Single, _
                                    ByRef afTimeWidth() As Single, _
                                    ByRef afAmountInvested() As Single, _
                                     ByRef nNumTPOrders As Integer, _
                                     ByRef nNumPlanExits As Integer, _
                                     ByRef nFinalExitRec As Integer, _
                                     ByRef nFinalExitCode As Integer, _
                                     ByRef bCancelledEntry As Boolean) As Boolean


    Dim bOrderTimedOut As Boolean
    Dim dOrderLevel As Double
    Dim dCurrentVirtualLevel As Double
    Dim dVirtualDistance As Double
    Dim dOpen As Double
    Dim dClose As Double
    Dim nCondRec As Integer
    Dim nOrderExecutedRec As Integer
    Dim nRec As Integer
    Dim nOrderTimedOutRec As Integer
    Dim nStartExitRec As Integer
    Dim nOrderCode As Integer
    Dim oBreakCondition As ITradeCondition
    Dim oVirtualOrder As ITradeCondition = Nothing
    oBreakCondition = Nothing
    Dim sExecutedOrderDesc As String = ""

    ' Final exit bar and code are reset for every step; only TestVirtuals or the time-out branch
    ' below set them again.
    nFinalExitRec = 0
    nFinalExitCode = 0

    'Cycle through all conditions in order to find
    'first exit to be satsfied
    nStartExitRec = nStartRec

    'Test all virtual exits, filling followers with their stop levels
    oVirtualOrder = TestVirtuals(oTradePlan.CurrentStep, oCurrentStep, _
                                 oDP, oOTDP, oCurrentStep.IsLong, _
                                 anLongScore, anShortScore, _
                                 dInitialOrderLevel, dRecentOrderLevel, _
                                 nStartRec, nEndRec, nSigRec, _
                                 fCloseableQuantity, _
                                 sUniqueID, _
                                 sStrategyName, _
                                 dCurrentVirtualLevel, _
                                 nStartExitRec, nOrderCode, _
                                 oStrategyOrder, bOrderTimedOut, _
                                 nOrderTimedOutRec)

    ' TestVirtuals has already moved nStartExitRec to the earliest virtual trigger and set
    ' nOrderCode; TestOrders now finds the earliest Satisfy order fill from nStartRec, its price
    ' and any time-out.
    oBreakCondition = TestOrders(oCurrentStep, _
                                 oDP, oOTDP, _
                                 nSigRec, _
                                 nStartRec, _
                                 nEndRec, _
                                 dInitialOrderLevel, _
                                 dRecentOrderLevel, _
                                 fCloseableQuantity, _
                                 nOrderExecutedRec, _
                                 dOrderLevel, bOrderTimedOut, _
                                 nOrderTimedOutRec)

    ' When both a virtual exit and an order qualify, the earlier bar wins; on the same bar with
    ' both levels known, the level nearer the bar's open counts as hit first. Example: open 100,
    ' virtual stop 98, limit 103 gives distances 2 and 3, so the virtual exit is kept.
    If (Not oVirtualOrder Is Nothing) And (Not oBreakCondition Is Nothing) Then
      If (nStartExitRec = nOrderExecutedRec) And (dCurrentVirtualLevel > 0) And (dOrderLevel > 0) Then
        dOpen = oDP.Open(nStartExitRec)
        dVirtualDistance = Math.Abs(dCurrentVirtualLevel - dOpen)
        If dVirtualDistance < Math.Abs(dOrderLevel - dOpen) Then
          oBreakCondition = Nothing
        Else
          oVirtualOrder = Nothing
        End If
      ElseIf nStartExitRec < nOrderExecutedRec Then
        oBreakCondition = Nothing
      Else
        oVirtualOrder = Nothing
      End If
    End If

    ' The virtual exit becomes the condition to process, its level goes into dClose for the offset
    ' updates below, and order processing starts at its trigger bar.
    If Not oVirtualOrder Is Nothing Then
      oBreakCondition = oVirtualOrder
      dClose = dCurrentVirtualLevel
      nFinalExitRec = nStartExitRec
      nFinalExitCode = nOrderCode
      nCondRec = nStartExitRec
    ElseIf Not oBreakCondition Is Nothing Then
      ' An order fill is processed from the step's start bar, with the exit bar set to the fill
      ' bar.
      nCondRec = nStartRec
      nStartExitRec = nOrderExecutedRec
    Else
      ' No candidate: the exit bar becomes nEndRec and nothing is executed below.
      nStartExitRec = nEndRec
    End If

    'If an exit was found, then cycle through all orders
    'and execute all those needed up to the exit condition
    nExitRec = nStartExitRec

    If Not oBreakCondition Is Nothing Then

      If oBreakCondition.ConditionType = ITradeCondition.enuConditionType.Virtual Then
        If oBreakCondition.VirtualType = ITradeCondition.enuVirtualType.Stop Then
          ' A stop that fires before any plan order exists carries no final exit code.
          If oStrategyOrder.aoOrderTradePlan Is Nothing OrElse oStrategyOrder.aoOrderTradePlan.Length <= 0 Then
            nFinalExitCode = 0
          End If
        End If

        ' The triggered level is stored as StopOffset; IsOrderReady then treats the order as ready
        ' at once and GetOrderFillPrice uses the level as the stop price.
        If oBreakCondition.OrderType = IOrder.enuOrderType.PercentAwayStop Then
          oBreakCondition.StopOffset = dClose
        End If

        ' Chasing limit or stop offsets are replaced by the triggered level; ResetPlan clears them
        ' again for virtual-dependent conditions.
        If COrderUtils.IsAdjustable(oBreakCondition.OrderType) Then
          If COrderUtils.IsLimitOrder(oBreakCondition.OrderType) Then
            If oBreakCondition.LimitOffsetUnit = IOrder.enuOffsetUnit.Chasing Then
              oBreakCondition.LimitOffset = dClose
            End If
          End If
          If COrderUtils.IsStopOrder(oBreakCondition.OrderType) Then
            If oBreakCondition.StopOffsetUnit = IOrder.enuOffsetUnit.Chasing Then
              oBreakCondition.StopOffset = dClose
            End If
          End If
        End If
      ElseIf oBreakCondition.ConditionType = ITradeCondition.enuConditionType.Satisfy Then
        ' A Satisfy PercentAwayStop has no triggered level, so an offset left by an earlier step
        ' is cleared and IsOrderReady makes it wait a bar.
        If oBreakCondition.OrderType = IOrder.enuOrderType.PercentAwayStop Then
          oBreakCondition.StopOffset = 0
        End If
      End If

      ' The description labels the order row: the stop's short name, VBA, or the order type name
      ' followed by Order.
      If oBreakCondition.ConditionType = ITradeCondition.enuConditionType.Virtual OrElse _
         oBreakCondition.ConditionType = ITradeCondition.enuConditionType.Stop Then
        If oBreakCondition.VirtualType = ITradeCondition.enuVirtualType.Stop Then
          sExecutedOrderDesc = oBreakCondition.Stop.ShortName
        ElseIf oBreakCondition.VirtualType = ITradeCondition.enuVirtualType.VBA Then
          sExecutedOrderDesc = "VBA"
        End If
      Else
        sExecutedOrderDesc = COrderUtils.OrderTypeToString(oBreakCondition.OrderType) & TL(" Order")

      End If

      ' Process all orders up to the exit order
      For nRec = nCondRec To nEndRec
        ' ProcessOrder is retried for each bar from nCondRec, always with nCondRec as its start
        ' bar; it returns True both after a fill and while the order is not yet ready, and the
        ' loop ends only when the condition reports Satisfied.
        If ProcessOrder(oTradePlan, _
                        oBreakCondition, _
                        oDP, dInitialOrderLevel, dRecentOrderLevel, _
                        anTBO, _
                        nSigRec, _
                        nCondRec, _
                        nRec, _
                        oTradePlan.InitialQuantity, _
                        tCommissions, nNumBarsPerYear, _
                        sExecutedOrderDesc, _
                        nExecutedRec, _
                        oStrategyOrder, _
                        fCloseableQuantity, _
                        fLastOrderPrice, nLastOrderRec, _
                        afReturnNet, afReturnGross, afTimeWidth, afAmountInvested, nNumTPOrders, nNumPlanExits) Then

          If oBreakCondition.Satisfied Then
            ' NextStep 0 ends the plan; any other value names the step to move to.
            nNextStep = oBreakCondition.NextStep

            ' A plan ending before its entry ever filled counts as a cancelled entry placed at the
            ' exit bar.
            If (nNextStep = 0) And (oStrategyOrder.sSource Is Nothing) Then
              oStrategyOrder.nEntryRec = nExitRec
              bCancelledEntry = True
            Else
              If oBreakCondition.ConditionType = ITradeCondition.enuConditionType.Stop Then
                ' A Stop-type condition counts as executed on its trigger bar, and when it ends
                ' the plan the strategy exit is set there too.
                nExecutedRec = nStartExitRec
                If nNextStep = 0 Then
                  oStrategyOrder.nExitRec = nExitRec
                End If
              End If
            End If

            If oBreakCondition.ConditionType = ITradeCondition.enuConditionType.Virtual OrElse _
               oBreakCondition.ConditionType = ITradeCondition.enuConditionType.Satisfy Then
              ' A SimpleStop reached through a Virtual or Satisfy condition moves the executed bar
              ' one bar later, capped at nEndRec, so the next step starts after the stop bar.
              If oBreakCondition.OrderType = IOrder.enuOrderType.SimpleStop Then
                ' SIGTES-493
                If (nExecutedRec + 1) <= nEndRec Then
                  nExecutedRec = nExecutedRec + 1
                End If
              End If
            End If

            ' True tells ProcessPlan to close this step and advance.
            ProcessConditions = True
            Exit Function

          End If

        End If

      Next

    ElseIf bOrderTimedOut Then
      ' nNextStep is still 0 here when called from ProcessPlan, whose local starts at 0 on each
      ' call, so the branch turns on whether an entry has filled.
      If nNextStep = 0 And oStrategyOrder.sSource Is Nothing Then
        oStrategyOrder.nEntryRec = nOrderTimedOutRec
        bCancelledEntry = True
      Else
        ' With a position open, the time-out closes it at nEndRec's close with code &H1F0, the row
        ' being labelled with the &H170 exit name.
        nFinalExitRec = nEndRec
        nFinalExitCode = &H1F0
        oStrategyOrder.nExitRec = nEndRec
        oStrategyOrder.fExitValue = oDP.Close(nEndRec)

        Call AppendOrder(oStrategyOrder, _
                         -fCloseableQuantity, _
                         oStrategyOrder.fExitValue, _
                         oStrategyOrder.nExitRec, _
                         oDP.Date(oStrategyOrder.nExitRec), _
                         anTBO(oStrategyOrder.nExitRec), _
                         SigExitName(&H170), _
                         tCommissions, _
                         oDP.ProfitData, False, _
                         nNumTPOrders)
        nNextStep = 0
      End If
    End If

    ' False covers both the no-candidate and the time-out paths, so ProcessPlan goes to its
    ' end-of-plan branch.
    Return False

  End Function

  Private Function TestVirtuals(ByVal nCurrentStep As Integer, _
                                ByVal oCurrentStep As ITradeStep, _
                                ByVal oDP As CNSDPBase, _
                                ByVal oOTDP As IOTDP, _
                                ByVal bLong As Boolean, _
                                ByRef anLongScore() As Short, _
                                ByRef anShortScore() As Short, _
                                ByVal dInitialOrderLevel As Double, _
                                ByVal dRecentOrderLevel As Double, _
                                ByVal nStartRec As Integer, _
                                ByVal nEndRec As Integer, _
                                ByVal nSigRec As Integer, _
                                ByVal fCloseableQuantity As Single, _
                                ByVal sUniqueID As String, _
                                ByVal sStrategyName As String, _
                                ByRef dCurrentVirtualLevel As Double, _
                                ByRef nFinalExitRec As Integer, _
                                ByRef nFinalExitCode As Integer, _
                                ByRef oStrategyOrder As COrderStrategy, _
                                ByRef bOrderTimedOut As Boolean, _
                                ByRef nTimedOutRec As Integer) As ITradeCondition


    'Description:
    '  Tests the current step for virtual exits. (VBA, Stops, Etc)
    '  The Virtual exit that has the earliest level to be satisfied and executed
    '  is the one that will be returned.

    'Arguments:
    '  nCurrentStep -> The current step number to be processed
    '  nStartRec -> The starting point for testing orders for fills
    '  nEndRec -> The ending point for testing orders for fills

    'Returns:
    '  Information needed to determine that an exit has taken place

    Dim nCondNum As Integer
    Dim oCondition As ITradeCondition
    Dim oExitOrder As ITradeCondition
    Dim bSatisfied As Boolean
    Dim nOrderRec As Integer
    Dim bBreak As Boolean
    Dim dDistance As Double
    Dim dOpen As Double
    Dim dOrderLevel As Double
    Dim dOrderOffset As Double
    Dim dEntryLevel As Double
    Dim fClose As Single
    Dim nExitRec As Integer
    Dim nCodeFill As Integer

    'Used for ATR limit trigger rec 
    If nSigRec = nStartRec Then
      nStartRec = nStartRec + 1
    End If


    ' nExitRec holds the earliest trigger found so far; it starts at nEndRec, and a later
    ' candidate must be at or before it.
    nExitRec = nEndRec
    ' One slot per condition plus a spare; i counts the Stop-type entries actually written, and
    ' the arrays are trimmed to it at the end.
    ReDim oStrategyOrder.asStops(oCurrentStep.NumConditions)
    ReDim oStrategyOrder.afStopLevels(oCurrentStep.NumConditions)
    ReDim oStrategyOrder.abStopActive(oCurrentStep.NumConditions)

    Dim i As Integer
    For nCondNum = 0 To oCurrentStep.NumConditions - 1
      oCondition = oCurrentStep.Conditions(nCondNum)

      ' TestStop receives the current earliest bar and may replace it with the bar where it fired,
      ' along with offset, level, satisfied flag, close and fill code.
      nOrderRec = nExitRec
      bSatisfied = False
      dOrderOffset = 0
      dOrderLevel = 0

      'If Stop or VBA, check for exit
      If (oCondition.ConditionType = ITradeCondition.enuConditionType.Stop) Or _
         (oCondition.ConditionType = ITradeCondition.enuConditionType.Virtual) Then

        If oCondition.VirtualType = ITradeCondition.enuVirtualType.Stop Then

          If oCondition.TestStop(oDP, goIndiLib, bLong, nStartRec, anLongScore, anShortScore, nOrderRec, _
                                 dInitialOrderLevel, dRecentOrderLevel, _
                                 dOrderOffset, dOrderLevel, bSatisfied, _
                                 fClose, nCodeFill) Then

            If nOrderRec <= nExitRec Then

              If dOrderOffset > 0 Then 'dOrderOffset will be 0 if the stop is not active

                ' Two triggers on the same bar: the new one wins if its level is closer to the
                ' open. Example: open 50, held level 48, new level 49 gives distances 1 against 2,
                ' so the new stop replaces the held one.
                If nOrderRec = nExitRec And dCurrentVirtualLevel > 0 Then
                  dOpen = oDP.Open(nOrderRec)
                  dDistance = Math.Abs(dOrderOffset - dOpen)
                  bBreak = dDistance < Math.Abs(dCurrentVirtualLevel - dOpen)
                Else
                  bBreak = True
                End If
              Else
                ' An inactive stop breaks only when no level is held yet or it fired strictly
                ' earlier, and then the held level is cleared.
                bBreak = dCurrentVirtualLevel = 0 Or nOrderRec < nExitRec
                If bBreak Then
                  dCurrentVirtualLevel = 0
                End If
              End If

              If bBreak Then
                'SIGTES-323 -- reset timeout upon exit trigger. Prevents premature flat close.
                bOrderTimedOut = False
                ' -1 means no time-out bar.
                nTimedOutRec = -1

                If COrderUtils.IsAdjustable(oCondition.OrderType) Then

                  'Determine if the stop order condition has a chasing offset
                  If oCondition.ConditionType = ITradeCondition.enuConditionType.Virtual Then

                    If COrderUtils.IsStopOrder(oCondition.OrderType) Then
                      If oCondition.StopOffsetUnit = IOrder.enuOffsetUnit.Chasing Then
                        'Unless the Last Exec level is reached, don't call it a break, so ...
                        oCondition.StopOffset = dOrderOffset
                        bBreak = False
                      End If
                    End If

                    If COrderUtils.IsLimitOrder(oCondition.OrderType) Then
                      If oCondition.LimitOffsetUnit = IOrder.enuOffsetUnit.Chasing Then
                        'Unless the Last Exec level is reached, don't call it a break, so ...
                        oCondition.LimitOffset = dOrderOffset
                        bBreak = False
                      End If
                    End If

                  End If

                  ' A chasing order is a break only if its time limit has not run out and
                  ' IsOrderReady sees it fill with the new offset.
                  If Not bBreak Then

                    ' Counted in TBO units including the start: TimeLimit 3 with TBO 100 at the
                    ' start and 103 at the trigger gives 4 > 3, so the order timed out.
                    bOrderTimedOut = (oCondition.TimeLimit > 0) AndAlso _
                                     ((oOTDP.TBO(nOrderRec) - oOTDP.TBO(nStartRec) + 1) > oCondition.TimeLimit)

                    If bOrderTimedOut Then
                      ' The time-out bar is counted in records, nStartRec + TimeLimit + 1, not
                      ' from the TBO values used in the test.
                      nTimedOutRec = nStartRec + oCondition.TimeLimit + 1
                    End If

                    If Not bOrderTimedOut Then

                      'SIGTES-620
                      If oCondition.UseInitialOrderLevel Then
                        ' The condition chooses whether the recalculated offset is measured from
                        ' the plan's initial order level or the latest one.
                        dEntryLevel = dInitialOrderLevel
                      Else
                        dEntryLevel = dRecentOrderLevel
                      End If

                      ' check if order is ready with new stop distances
                      bBreak = IsOrderReady(oCondition, oDP, nSigRec, nStartRec, nOrderRec, _
                                            fCloseableQuantity, dEntryLevel)

                    End If

                  End If

                End If

                If bBreak Then
                  'Save the condition as the first order
                  oExitOrder = oCondition
                  dCurrentVirtualLevel = dOrderOffset
                  nExitRec = nOrderRec
                  'This record is used to detect these conditions:
                  'Stop tested before timed-out exit, but stop was triggered
                  'later. See SGTES-411, Also, stop was triggered before
                  'ATR regular exit, both at same bar.
                  nFinalExitRec = nExitRec
                  nFinalExitCode = nCodeFill
                End If

              End If
            End If
          End If

          ' Every Stop-type virtual condition adds its name, level and satisfied flag, whether or
          ' not it fired.
          oStrategyOrder.asStops(i) = oCondition.StopInfo.sName
          oStrategyOrder.afStopLevels(i) = dOrderLevel
          oStrategyOrder.abStopActive(i) = bSatisfied
          i += 1

        ElseIf oCondition.VirtualType = ITradeCondition.enuVirtualType.VBA Then

          Dim sVBAKey As String

          'Set VBA Trade Plan VBA Key if condition is a VBA type
          sVBAKey = sUniqueID

          ' The suffix matches the block IDs CompileTemplate builds with _LongPlan and _ShortPlan.
          If bLong Then
            sVBAKey = sVBAKey & "_LongPlan"
          Else
            sVBAKey = sVBAKey & "_ShortPlan"
          End If

          ' A VBA condition that returns True becomes the exit at the bar it reports, with no
          ' price level and final code &H140; its step and condition indices match those
          ' GetFunctionName used when the script was saved.
          If oCondition.TestVBA_Strategy(sStrategyName, sVBAKey, _
                                         oDP, goIndiLib, _
                                         nCurrentStep, nCondNum, _
                                         nStartRec, anLongScore, anShortScore, _
                                         nOrderRec) Then
            oExitOrder = oCondition
            dCurrentVirtualLevel = 0
            nExitRec = nOrderRec
            nFinalExitRec = nExitRec
            nFinalExitCode = &H140
          End If

        End If

      End If

    Next nCondNum

    ' Stop details are kept only when no virtual exit fired and at least one stop was recorded;
    ' otherwise all three arrays are made empty, so an exited step shows no stops.
    If oExitOrder Is Nothing And i > 0 Then
      ReDim Preserve oStrategyOrder.asStops(i - 1)
      ReDim Preserve oStrategyOrder.abStopActive(i - 1)
      ReDim Preserve oStrategyOrder.afStopLevels(i - 1)
    Else
      ReDim oStrategyOrder.asStops(-1)
      ReDim oStrategyOrder.abStopActive(-1)
      ReDim oStrategyOrder.afStopLevels(-1)
    End If

    ' Nothing when no virtual condition broke.
    Return oExitOrder

  End Function

  Private Function TestOrders(ByVal oCurrentStep As ITradeStep, _
                              ByVal oDP As CNSDPBase, _
                              ByVal oOTDP As IOTDP, _
                              ByVal nSigRec As Integer, _
                              ByVal nStartRec As Integer, _
                              ByVal nEndRec As Integer, _
                              ByVal dInitialOrderLevel As Double, _
                              ByVal dRecentOrderLevel As Double, _
                              ByVal fCloseableQuantity As Single, _
                              ByRef nOrderExecutedRec As Integer, _
                              ByRef dOrderLevel As Double, _
                              ByRef bOrderTimedOut As Boolean, _
                              ByRef nTimedOutRec As Integer) As ITradeCondition


    'Description:
    '  Tests the current step for orders.

    'Arguments:
    '  nStartRec -> The starting point for testing orders for fills
    '  nEndRec -> The ending point for testing orders for fills

    'Returns:
    '  Information needed to determine that an exit has taken place

    Dim dEntryLevel As Double
    Dim oCondition As ITradeCondition
    Dim oExitOrder As ITradeCondition
    Dim nOrderTimeLimit As Integer
    Dim nRec As Integer

    ' Each condition searches only up to the earliest fill found so far, so a later condition
    ' replaces it only with a fill on the same or an earlier bar.
    nOrderExecutedRec = nEndRec

    'Cycle through conditions and find earliest order's fill record
    For Each oCondition In oCurrentStep.Conditions

      ' Only Satisfy conditions are tested as orders here; Stop and Virtual ones are handled by
      ' TestVirtuals.
      If oCondition.ConditionType = ITradeCondition.enuConditionType.Satisfy Then

        If oCondition.UseInitialOrderLevel Then
          dEntryLevel = dInitialOrderLevel
        Else
          dEntryLevel = dRecentOrderLevel
        End If

        nOrderTimeLimit = oCondition.TimeLimit

        For nRec = nStartRec To nOrderExecutedRec
          'SIGTES-466
          If (nOrderTimeLimit > 0) AndAlso _
             ((oOTDP.TBO(nRec) - oOTDP.TBO(nStartRec) + 1) > nOrderTimeLimit) Then
            ' Same TBO count as in TestVirtuals: TimeLimit 2 with TBO 10 at the start and 12 at
            ' this bar gives 3 > 2.
            bOrderTimedOut = True
          Else
            bOrderTimedOut = False
          End If

          ' A time-out ends the whole search: Nothing is returned with nTimedOutRec set, and
          ' ProcessConditions takes its time-out branch.
          If bOrderTimedOut Then
            nTimedOutRec = nRec
            Return Nothing
          End If

          'Check for fills between the trigger record and the order's fill record
          '  (returns true when order fill record is hit).
          If IsOrderReady(oCondition, oDP, nSigRec, nStartRec, nRec, _
                          fCloseableQuantity, dEntryLevel) Then

            oExitOrder = oCondition
            nOrderExecutedRec = nRec
            ' The price this fill would get, which ProcessConditions compares with the virtual
            ' level when both fall on the same bar.
            dOrderLevel = GetOrderFillPrice(oExitOrder, oDP, nStartRec, nRec, _
                                            dEntryLevel, fCloseableQuantity)
            Exit For
          End If
        Next nRec
      End If
    Next

    ' Nothing when no Satisfy order could fill by nEndRec.
    Return oExitOrder

  End Function

  Private Function IsValidEntry(ByVal bLong As Boolean, _
                                 ByVal nCurrentSig As Integer, _
                                 ByVal nEntryType As ITradePlan.enuEntryType) As Boolean

    Dim fValidEntry As Boolean
    Dim nIsActiveEntry As Integer
    Dim nIsActiveEntryShort As Integer

    'SIGTES-416
    nIsActiveEntry = If(bLong AndAlso (nEntryType = ITradePlan.enuEntryType.UseBoth Or nEntryType = ITradePlan.enuEntryType.UseLongPlan), 1, 0)
    nIsActiveEntryShort = If(Not bLong AndAlso (nEntryType = ITradePlan.enuEntryType.UseBoth Or nEntryType = ITradePlan.enuEntryType.UseShortPlan), 1, 0)

    ' With Option Strict Off the Integer converts to Boolean, nonzero being True.
    fValidEntry = (nIsActiveEntry Or nIsActiveEntryShort)

    ' A bar already holding a plan entry flag (&H10000 or &H20000) is refused unless it also
    ' carries the &H100000 mark that ApplyPlan sets for skipped plans.
    fValidEntry = fValidEntry And _
      ((nCurrentSig And &H30000) = 0 Or (nCurrentSig And &H100000) = &H100000)

    Return fValidEntry

  End Function
  ''' <summary>
  ''' Returns the largest single quantity any Virtual or Satisfy condition would order,
  ''' InitialQuantity times its percent; with quantity 1 and percents 50, 100 and 30 it returns 1.
  ''' Stop conditions are not counted, and a plan without such conditions gives 0.
  ''' </summary>
  Private Function LargestExposure(ByVal oPlan As ITradePlan) As Single
    Dim nAmount As Single
    Dim nLargest As Single
    Dim oCond As ITradeCondition
    Dim oStep As ITradeStep

    For Each oStep In oPlan.Steps
      For Each oCond In oStep.Conditions
        If oCond.ConditionType = ITradeCondition.enuConditionType.Virtual Or oCond.ConditionType = ITradeCondition.enuConditionType.Satisfy Then
          nAmount = oPlan.InitialQuantity * (oCond.QuantityPercent / 100)
          If nAmount > nLargest Then
            nLargest = nAmount
          End If
        End If
      Next
    Next

    Return nLargest

  End Function

  Private Sub AppendOrder(ByRef oOrder As COrderStrategy, _
                          ByVal fQuantity As Single, _
                          ByVal fFillPrice As Single, _
                          ByVal nRecord As Integer, _
                          ByVal dDate As Date, _
                          ByVal nTBO As Integer, _
                          ByVal sCondition As String, _
                          ByVal tCommissions As TypeTradeCommissions, _
                          ByVal oProfitData As IProfitData, _
                          ByVal bEntry As Boolean, _
                          ByRef nNumPlanOrders As Integer)

    'Description:
    '  This is called to append an order to the strategy order structure.

    'Arguments:
    '  oOrder -> COrderStrategy class containing the order
    '  fQuantity -> The quantity of the asset to be bought or sold
    '  fFillPrice -> Price at which the asset was bought or sold
    '  nRecord -> The bar record number of the order
    '  dDate -> The order's date
    '  sCondition -> Condition description

    Dim oPlanOrder As COrderTradePlan

    'Redimension the TPOrder array to double the current order count
    If oOrder.aoOrderTradePlan.Length >= nNumPlanOrders Then
      ' The test holds whenever the array has at least nNumPlanOrders slots, so each call resizes
      ' it to 2 * n + 1 slots, for example n 3 gives indices 0 to 6, and index n is always in
      ' range. The array must already exist, as ApplyPlan and PlotOrders ensure.
      ReDim Preserve oOrder.aoOrderTradePlan(nNumPlanOrders * 2)
    End If

    ' Each row is a new object, so rows never share state.
    oOrder.aoOrderTradePlan(nNumPlanOrders) = New COrderTradePlan

    oPlanOrder = oOrder.aoOrderTradePlan(nNumPlanOrders)

    With oPlanOrder

      .fQuantity = fQuantity
      .dDate = dDate
      .nTBO = nTBO
      .fPrice = fFillPrice
      .sCondition = sCondition
      ' The bar's exchange rate is set before commissions are computed and before ExchangeRate is
      ' read, so both reflect this fill.
      oProfitData.SetExchangeRate(nRecord, fFillPrice)
      .fCommissions = CalcTradePlanCommissions(tCommissions, _
                                               oProfitData, _
                                               fFillPrice, _
                                               fQuantity, _
                                               bEntry)
      .fExchangeRate = oProfitData.ExchangeRate

    End With

    ' The count is ByRef and is what callers later trim the array to.
    nNumPlanOrders = nNumPlanOrders + 1

  End Sub


  ''' <summary>
  ''' Returns the first order whose entry bar is nEntryRec; Nothing when the array is Nothing or no
  ''' order matches, since the function value is then never assigned.
  ''' </summary>
  Private Function FindOrder(ByVal aoOrders() As COrderStrategy, _
                             ByVal nEntryRec As Integer) As COrderStrategy
    Dim oOrder As COrderStrategy

    If aoOrders Is Nothing Then Return Nothing

    For Each oOrder In aoOrders
      If oOrder.nEntryRec = nEntryRec Then
        FindOrder = oOrder
        Exit Function
      End If
    Next oOrder

  End Function


  Friend Sub PrepareVBAStops(ByVal oTradePlan As ITradePlan)

    If oTradePlan Is Nothing Then Exit Sub

    Dim nParamNum As Integer
    Dim oCondition As ITradeCondition
    Dim oStep As ITradeStep

    For Each oStep In oTradePlan.Steps

      For Each oCondition In oStep.Conditions

        'We must recreate Stops and VBAs specified within the Trade Plan
        If (oCondition.ConditionType = ITradeCondition.enuConditionType.Virtual Or _
            oCondition.ConditionType = ITradeCondition.enuConditionType.Stop) AndAlso _
           Not oCondition.Stop Is Nothing AndAlso _
           TypeOf oCondition.Stop Is CVBAStop AndAlso _
           oCondition.Stop.Compiled Then

          'We must review the parameters and check if any have been
          'overridden in the Trade Plan
          If oCondition.Stop.NumParameters = oCondition.StopInfo.nNumParams Then
            'Retrieve stop info that was copied
            For nParamNum = 0 To oCondition.StopInfo.nNumParams - 1
              ' Parameter values are copied index by index only where the saved and compiled names
              ' match ignoring case; a renamed parameter keeps the compiled stop's own value.
              If StrComp(oCondition.StopInfo.asParamNames(nParamNum), _
                         oCondition.Stop.ParameterName(nParamNum), vbTextCompare) = 0 Then
                oCondition.Stop.ParameterValue(nParamNum) = _
                    oCondition.StopInfo.afParamValues(nParamNum)
              End If
            Next nParamNum
          End If

          ' Entry calculation option, close-price flag and unit are copied for every qualifying
          ' stop, even when the parameter counts differ.
          oCondition.Stop.EntryCalcOption = oCondition.StopInfo.nEntryCalcOption

          oCondition.Stop.UseClosePrice = oCondition.StopInfo.bUseClosePrice

          'Keep the Stop's Quantity Unit equal to the Trade Plan order
          oCondition.Stop.Unit = oCondition.StopInfo.nUnit

        End If

      Next oCondition

    Next oStep


  End Sub

  Private Function ProcessOrder(ByVal oTradePlan As ITradePlan, _
                                ByVal oOrder As ITradeCondition, _
                                ByVal oDP As CNSDPBase, _
                                ByVal dInitialOrderLevel As Double, _
                                ByVal dRecentOrderLevel As Double, _
                                ByVal anTBO() As Integer, _
                                ByVal nSigRec As Integer, _
                                ByVal nStartRec As Integer, _
                                ByVal nRec As Integer, _
                                ByVal fInitialQuantity As Single, _
                                ByVal tCommissions As TypeTradeCommissions, _
                                ByVal nNumBarsPerYear As Integer, _
                                ByVal sCondition As String, _
                                ByRef nExecutedRec As Integer, _
                                ByRef oStrategyOrder As COrderStrategy, _
                                ByRef fCloseableQuantity As Single, _
                                ByRef fLastOrderPrice As Single, _
                                ByRef nLastOrderRec As Integer, _
                               ByRef afReturnNet() As Single, _
                               ByRef afReturnGross() As Single, _
                               ByRef afTimeWidth() As Single, _
                               ByRef afAmountInvested() As Single, _
                               ByRef nNumTPOrders As Integer, _
                               ByRef nNumPlanExits As Integer) As Boolean

    'Description:
    '  Checks for a fill and executes the trade if so.

    'Arguments:
    '  oOrder -> The order to be executed
    '  nStartRec -> First record where the order should be checked for fill
    '  nRec -> Last record to check the order for possible fill
    '  fInitialQuantity -> Quantity of the order
    '  sCondition -> Description of the executing condition

    'Returns:
    '  True -> Order was executed on or before nRec, or is not yet ready
    '  False -> Order could not be executed

    Dim dOrderLevel As Double

    ' The level that price offsets are measured from: the plan's initial order level or the latest
    ' one.
    If oOrder.UseInitialOrderLevel Then
      dOrderLevel = dInitialOrderLevel
    Else
      dOrderLevel = dRecentOrderLevel
    End If

    ' Original_Sys_Exit orders are not simulated: they count as satisfied on the start bar.
    If oOrder.OrderType = IOrder.enuOrderType.Original_Sys_Exit Then
      nExecutedRec = nStartRec
      oOrder.Satisfied = True
      Return True
    End If

    ' Quantity is recomputed on every call; InitialQuantity 1 and 40 percent give 0.4.
    oOrder.Quantity = fInitialQuantity * (oOrder.QuantityPercent / 100)

    oOrder.OrderEvent = IOrder.enuOrderEvent.OrderSubmitted

    ' Submission is stamped with the start bar's date each time the bar loop in ProcessConditions
    ' calls in.
    oOrder.DateSubmitted = oDP.Date(nStartRec)

    oOrder.OrderSubmitted = True

    If oOrder.OrderEvent = IOrder.enuOrderEvent.OrderSubmitted Then

      'Process the order beginning with nStartRec
      'and ending with nRec to see if it was filled
      If IsOrderReady(oOrder, oDP, nSigRec, nStartRec, nRec, _
                      fCloseableQuantity, dOrderLevel) Then

        'The order met the condition, so execute it
        If ExecuteOrder(oOrder, oDP, anTBO, nStartRec, nRec, _
                        tCommissions, nNumBarsPerYear, _
                        sCondition, dOrderLevel, _
                        oStrategyOrder, fCloseableQuantity, _
                        fLastOrderPrice, nLastOrderRec, _
                        afReturnNet, afReturnGross, afTimeWidth, afAmountInvested, nNumTPOrders, nNumPlanExits) Then

          ' The first step's fill price becomes InitialOrderLevel, which later conditions use when
          ' UseInitialOrderLevel is set.
          If oTradePlan.CurrentStep = 0 Then
            oTradePlan.InitialOrderLevel = oOrder.ExecutedPrice
          End If

          nExecutedRec = nRec
          Return True
        Else

          oOrder.OrderEvent = IOrder.enuOrderEvent.OrderError

          Return False
        End If

      Else
        ' Not ready yet still returns True, so ProcessConditions keeps scanning later bars.
        Return True
      End If

    End If

  End Function

  Private Function ExecuteOrder(ByVal oOrder As ITradeCondition, _
                                ByVal oDP As CNSDPBase, _
                                ByVal anTBO() As Integer, _
                                ByVal nStartRec As Integer, _
                                ByVal nCurrentRec As Integer, _
                                ByVal tCommissions As TypeTradeCommissions, _
                                ByVal nNumBarsPerYear As Integer, _
                                ByVal sCondition As String, _
                                ByVal dEntry As Double, _
                                ByRef oStrategyOrder As COrderStrategy, _
                                ByRef fCloseableQuantity As Single, _
                                ByRef fLastOrderPrice As Single, _
                                ByRef nLastOrderRec As Integer, _
                                ByRef afReturnNet() As Single, _
                                ByRef afReturnGross() As Single, _
                                ByRef afTimeWidth() As Single, _
                                ByRef afAmountInvested() As Single, _
                                ByRef nNumPlanOrders As Integer, _
                                ByRef nNumPlanExits As Integer) As Boolean
    Dim bExecuted As Boolean
    Dim dEntryDate As DateTime
    Dim dFillPrice As Double

    ' The fill price is worked out first because the order number embeds it.
    dFillPrice = GetOrderFillPrice(oOrder, oDP, _
                                   nStartRec, _
                                   nCurrentRec, dEntry, fCloseableQuantity)

    ' Combines symbol, bar and price; ProcessEntry stores this string as sSource, which marks that
    ' an entry has filled.
    oOrder.OrderNumber = oDP.Symbol & "-" & nCurrentRec & "-" & dFillPrice
    dEntryDate = oDP.Date(nCurrentRec)

    ' Buy and Sell_Short open or add, and any order while flat is also an entry, so a Sell with no
    ' position opens a short of its quantity.
    If oOrder.OrderAction = IOrder.enuOrderAction.Buy Or _
       oOrder.OrderAction = IOrder.enuOrderAction.Sell_Short OrElse _
       fCloseableQuantity = 0 Then

      bExecuted = ProcessEntry(oOrder, anTBO, nCurrentRec, _
                               dEntryDate, dFillPrice, oDP.ProfitData, _
                               tCommissions, nNumBarsPerYear, _
                               sCondition, oStrategyOrder, fCloseableQuantity, _
                               fLastOrderPrice, nLastOrderRec, _
                               afReturnNet, afReturnGross, afTimeWidth, afAmountInvested, _
                               nNumPlanOrders, nNumPlanExits)

    Else
      ' Other actions with a position open are exits; the start bar's date is passed along as the
      ' entry date.
      bExecuted = ProcessExit(oOrder, anTBO, nCurrentRec, oDP.Date(nStartRec), _
                              dEntryDate, dFillPrice, oDP.ProfitData, _
                              tCommissions, nNumBarsPerYear, _
                              sCondition, oStrategyOrder, fCloseableQuantity, _
                              fLastOrderPrice, nLastOrderRec, _
                              afReturnNet, afReturnGross, afTimeWidth, afAmountInvested, _
                              nNumPlanOrders, nNumPlanExits)

    End If

    If bExecuted Then
      ' A successful fill records event, price and date on the condition; ResetPlan clears them
      ' again.
      oOrder.OrderEvent = IOrder.enuOrderEvent.OrderFilled
      oOrder.ExecutedPrice = dFillPrice
      oOrder.DateExecuted = dEntryDate
    Else
      oOrder.OrderEvent = IOrder.enuOrderEvent.OrderError
    End If

    oOrder.OrderFilled = bExecuted
    ' Mirrors the event, so it is True exactly when the fill failed.
    oOrder.OrderError = (oOrder.OrderEvent = IOrder.enuOrderEvent.OrderError)

    Return bExecuted

  End Function

  Private Function GetOrderFillPrice(ByVal oOrder As ITradeCondition, _
                                     ByVal oDP As CNSDPBase, _
                                     ByVal nStartRec As Integer, _
                                     ByVal nCurrentRec As Integer, _
                                     ByVal dEntry As Double, _
                                     ByVal fCloseableQuantity As Single) As Double
    Dim bOrderRelStop As Boolean
    Dim dFillPrice As Double
    Dim dLimit As Double
    Dim dStop As Double
    Dim fClose As Single
    Dim fClosePrev As Single
    Dim fHigh As Single
    Dim fLow As Single
    Dim fOpen As Single

    ' The close of the start bar, not of the bar before nCurrentRec.
    fClosePrev = oDP.Close(nStartRec)
    fOpen = oDP.Open(nCurrentRec)
    fClose = oDP.Close(nCurrentRec)
    fLow = oDP.Low(nCurrentRec)
    fHigh = oDP.High(nCurrentRec)

    Select Case oOrder.OrderType

      Case IOrder.enuOrderType.PercentAwayStop
        If oOrder.StopOffset > 0 Then
          ' A PercentAwayStop uses the level stored in StopOffset as its stop price; with a stop
          ' attached, bOrderRelStop is the negation of its StopLossType.
          dStop = CSng(oOrder.StopOffset)

          If Not oOrder.Stop Is Nothing Then
            bOrderRelStop = Not oOrder.Stop.StopLossType
          End If
        End If

      Case IOrder.enuOrderType.Complex_ATR
        ' ATR stops are priced from dEntry with the offset evaluated at the start bar.
        dStop = COrderUtils.GetPriceFromOffset(oDP, nStartRec, _
                                               oOrder.ATRPeriods, _
                                               oOrder.StopOffset, oOrder.StopOffsetDirection, _
                                               oOrder.StopOffsetUnit, dEntry, False)

      Case IOrder.enuOrderType.Limit
        dLimit = COrderUtils.GetPriceFromOffset(oDP, nStartRec, _
                                                oOrder.ATRPeriods, _
                                                oOrder.LimitOffset, oOrder.LimitOffsetDirection, _
                                                oOrder.LimitOffsetUnit, dEntry, False)
      Case Else
        ' Other order types pass no stop or limit price.
        dStop = 0
        dLimit = 0
        bOrderRelStop = False
    End Select

    dFillPrice = COrderUtils.GetFillPrice(oOrder.OrderType, _
                                          oOrder.OrderAction, _
                                          bOrderRelStop, dStop, dLimit, _
                                          fCloseableQuantity, _
                                          fOpen, fHigh, fLow, _
                                          fClosePrev, True)


    ' A price outside the bar's low-high range, within a tolerance of 0.00001, is replaced by the
    ' open: with low 10, high 12 and a computed 9.5 the order fills at the open. SimpleStop prices
    ' are kept as computed.
    If oOrder.OrderType <> IOrder.enuOrderType.SimpleStop AndAlso _
       Not (CompareDoubleToSingle(dFillPrice, fLow, 0.00001) >= 0 And _
            CompareDoubleToSingle(dFillPrice, fHigh, 0.00001) <= 0) Then
      dFillPrice = fOpen
    End If

    GetOrderFillPrice = dFillPrice

  End Function

  Private Function ProcessEntry(ByVal oOrder As ITradeCondition, _
                                ByVal anTBO() As Integer, _
                                ByVal nCurrentRec As Integer, _
                                ByVal dDate As DateTime, _
                                ByVal fFillPrice As Single, _
                                ByVal oProfitData As IProfitData, _
                                ByVal tCommissions As TypeTradeCommissions, _
                                ByVal nNumBarsPerYear As Integer, _
                                ByVal sCondition As String, _
                                ByRef oStrategyOrder As COrderStrategy, _
                                ByRef fCloseableQuantity As Single, _
                                ByRef fLastOrderPrice As Single, _
                                ByRef nLastOrderRec As Integer, _
                               ByRef afReturnNet() As Single, _
                               ByRef afReturnGross() As Single, _
                               ByRef afTimeWidth() As Single, _
                               ByRef afAmountInvested() As Single, _
                                ByRef nNumTPOrders As Integer, _
                                ByRef nNumPlanExits As Integer) As Boolean

    Dim fQuantityExchng As Single

    ' Buy and Buy_To_Cover add positive quantity, every other action negative.
    If oOrder.OrderAction = IOrder.enuOrderAction.Buy Or _
       oOrder.OrderAction = IOrder.enuOrderAction.Buy_To_Cover Then
      fQuantityExchng = oOrder.Quantity
    Else
      fQuantityExchng = -oOrder.Quantity
    End If

    ' Flat before this fill, so it is the entry: its order number and bar are recorded and mark
    ' the strategy as entered.
    If fCloseableQuantity = 0 Then
      oStrategyOrder.sSource = oOrder.OrderNumber
      oStrategyOrder.nEntryRec = nCurrentRec
    End If

    ' Adding to an open position closes the return interval since the last fill, priced from the
    ' last fill to this one with the size held so far.
    If fCloseableQuantity <> 0 Then
      'Calculate trip stats
      Call CalculateTradeStats(nLastOrderRec, nCurrentRec, fLastOrderPrice, _
                               fFillPrice, anTBO, _
                               oProfitData, tCommissions, _
                               nNumBarsPerYear, _
                               fCloseableQuantity, _
                               afReturnNet, afReturnGross, afTimeWidth, afAmountInvested, nNumPlanExits)


    Else
      'oOrder is the entry order, set the entry fill price.
      oStrategyOrder.fEntryValue = fFillPrice
    End If

    'Specify the last order fill price and rec
    fLastOrderPrice = fFillPrice
    ' Last fill price and bar start the next return interval.
    nLastOrderRec = nCurrentRec

    'Increment the closeable position with the new quantity
    fCloseableQuantity = fCloseableQuantity + fQuantityExchng

    'SIGTES-267 & SIGTES-268
    ' CTS - 1- 843 Round-off error - change 0 to min quantity value
    If Math.Abs(fCloseableQuantity) <= MIN_QUANTITY Then
      ' A fill that leaves the position within MIN_QUANTITY of zero ends the strategy at this bar
      ' and price.
      oStrategyOrder.nExitRec = nCurrentRec
      oStrategyOrder.fExitValue = fFillPrice
    End If

    'Add a new order record to the array
    Call AppendOrder(oStrategyOrder, _
                     fQuantityExchng, fFillPrice, nCurrentRec, dDate, _
                     anTBO(nCurrentRec), sCondition, _
                     tCommissions, oProfitData, True, nNumTPOrders)

    ' Always True.
    ProcessEntry = True

  End Function

  ''' <summary>
  ''' Like ProcessEntry but always records a return interval first, and ends the strategy only when
  ''' the position is flat and the condition's NextStep is 0, so a flat position in a middle step
  ''' stays open for later steps.
  ''' </summary>
  Private Function ProcessExit(ByVal oOrder As ITradeCondition, _
                               ByVal anTBO() As Integer, _
                               ByVal nCurrentRec As Integer, _
                               ByVal dEntryDate As Date, _
                               ByVal dDate As DateTime, _
                               ByVal fFillPrice As Single, _
                               ByVal oProfitData As IProfitData, _
                               ByVal tCommissions As TypeTradeCommissions, _
                               ByVal nNumBarsPerYear As Integer, _
                               ByVal sCondition As String, _
                               ByRef oStrategyOrder As COrderStrategy, _
                               ByRef fCloseableQuantity As Single, _
                               ByRef fLastOrderPrice As Single, _
                               ByRef nLastOrderRec As Integer, _
                               ByRef afReturnNet() As Single, _
                               ByRef afReturnGross() As Single, _
                               ByRef afTimeWidth() As Single, _
                               ByRef afAmountInvested() As Single, _
                               ByRef nNumPlanOrders As Integer, _
                               ByRef nNumPlanExits As Integer) As Boolean

    Dim fQuantityExchng As Single

    If oOrder.OrderAction = IOrder.enuOrderAction.Buy_To_Cover _
      Or oOrder.OrderAction = IOrder.enuOrderAction.Buy Then

      ' A Sell of 0.5 against a 1.0 long subtracts 0.5 and leaves 0.5 open.
      fQuantityExchng = oOrder.Quantity
    Else
      fQuantityExchng = -oOrder.Quantity
    End If
    'Calculate trip stats
    Call CalculateTradeStats(nLastOrderRec, nCurrentRec, fLastOrderPrice, _
                             fFillPrice, anTBO, _
                             oProfitData, tCommissions, _
                             nNumBarsPerYear, _
                             fCloseableQuantity, _
                             afReturnNet, afReturnGross, afTimeWidth, afAmountInvested, nNumPlanExits)

    'Specify the last order fill price and rec
    fLastOrderPrice = fFillPrice
    nLastOrderRec = nCurrentRec

    'Increment the closeable position with the new quantity
    fCloseableQuantity = fCloseableQuantity + fQuantityExchng

    ' CTS-1-843 round-off errors
    If (Math.Abs(fCloseableQuantity) <= MIN_QUANTITY) And (oOrder.NextStep = 0) Then
      oStrategyOrder.nExitRec = nCurrentRec
      oStrategyOrder.fExitValue = fFillPrice
    End If

    'Add a new order record to the collection
    Call AppendOrder(oStrategyOrder, _
                     fQuantityExchng, fFillPrice, nCurrentRec, dDate, _
                     anTBO(nCurrentRec), sCondition, _
                     tCommissions, oProfitData, False, nNumPlanOrders)

    ProcessExit = True

  End Function

  Private Function IsOrderReady(ByVal oOrder As ITradeCondition, _
                                ByVal oDP As CNSDPBase, _
                                ByVal nSigRec As Integer, _
                                ByVal nStartRec As Integer, _
                                ByVal nCurrentRec As Integer, _
                                ByVal fCloseableQuantity As Single, _
                                ByVal dEntry As Double) As Boolean

    Dim fClose As Single
    Dim fHigh As Single
    Dim fLow As Single
    Dim bOrderReady As Boolean
    Dim dStopPrice As Double
    Dim dLimitPrice As Double

    ' Price tests below use only the current bar's high and low.
    fHigh = oDP.High(nCurrentRec)
    fLow = oDP.Low(nCurrentRec)
    fClose = oDP.Close(nCurrentRec)

    'Handle the checking of the current order by its order type.
    Select Case True

      ' A stored level makes the order ready at once; without one it waits for the bar after the
      ' start.
      Case oOrder.OrderType = IOrder.enuOrderType.PercentAwayStop
        If oOrder.StopOffset > 0 Then
          bOrderReady = True
        Else
          If nCurrentRec >= (nStartRec + 1) Then
            bOrderReady = True
          End If
        End If

      Case oOrder.OrderType = IOrder.enuOrderType.SimpleStop
        ' With a position open a SimpleStop is ready on any bar; while flat it waits a bar.
        If Math.Abs(fCloseableQuantity) > 0 Then
          bOrderReady = True
        Else
          If nCurrentRec >= (nStartRec + 1) Then
            bOrderReady = True
          End If
        End If

      ' Market-on-close types never fill on the start bar.
      Case oOrder.OrderType = IOrder.enuOrderType.MarketOnClose
        If nCurrentRec >= (nStartRec + 1) Then
          bOrderReady = True
        End If

      Case oOrder.OrderType = IOrder.enuOrderType.MOC
        If nCurrentRec >= (nStartRec + 1) Then
          bOrderReady = True
        End If

      Case oOrder.OrderType = IOrder.enuOrderType.Limit

        'The sig record check ensures that will be at least
        'one bar (profile sig rec + 1) before we test the percent away
        'condition.  This means that the first additional safety price
        'condition "can" be on the same day or the next.
        If oOrder.LimitOffsetUnit = IOrder.enuOffsetUnit.Chasing Then
          ' Chasing limits pass the timing test from the bar after the signal bar, other limits
          ' from the bar after the start bar; with a position open the timing test always passes
          ' and the price test below decides.
          bOrderReady = (nCurrentRec >= (nSigRec + 1)) Or (Math.Abs(fCloseableQuantity) > 0)
        Else
          bOrderReady = (nCurrentRec >= (nStartRec + 1) Or _
                        (Math.Abs(fCloseableQuantity) > 0))
        End If


        If bOrderReady Then
          dLimitPrice = COrderUtils.GetPriceFromOffset(oDP, nStartRec, _
                                                       oOrder.ATRPeriods, _
                                                       oOrder.LimitOffset, oOrder.LimitOffsetDirection, _
                                                       oOrder.LimitOffsetUnit, dEntry, False)
          ' Buy limits fill when the limit is at or above the low, sell limits when it is at or
          ' below the high; a buy limit of 99.5 on a bar with low 99 is ready.
          If (oOrder.OrderAction = IOrder.enuOrderAction.Buy) Or _
             (oOrder.OrderAction = IOrder.enuOrderAction.Buy_To_Cover) Then
            bOrderReady = (CompareDoubleToSingle(dLimitPrice, fLow, 0.00001) >= 0)
          Else
            bOrderReady = (CompareDoubleToSingle(dLimitPrice, fHigh, 0.00001) <= 0)
          End If

        End If

      Case (oOrder.OrderType = IOrder.enuOrderType.Complex_ATR) Or (oOrder.OrderType = IOrder.enuOrderType.Complex_ATR_Stop)
        'The sig record check ensures that will be at least
        'one bar (profile sig rec + 1) before we test the percent away
        'condition.  This means that the first additional safety price
        'condition "can" be on the same day or the next.
        '
        'SIGTES-440 -- Re-calculate stop price for chasing orders
        If oOrder.StopOffsetUnit = IOrder.enuOffsetUnit.Chasing Then
          ' Same timing rule as for limits, with chasing stops counted from the signal bar.
          bOrderReady = (nCurrentRec >= (nSigRec + 1)) Or (Math.Abs(fCloseableQuantity) > 0)
        Else
          bOrderReady = (nCurrentRec >= (nStartRec + 1) Or _
                        (Math.Abs(fCloseableQuantity) > 0))
        End If


        If bOrderReady Then
          dStopPrice = COrderUtils.GetPriceFromOffset(oDP, nStartRec, _
                                                      oOrder.ATRPeriods, _
                                                      oOrder.StopOffset, oOrder.StopOffsetDirection, _
                                                      oOrder.StopOffsetUnit, dEntry, False)

          ' Sell stops fill when the stop is at or above the low, buy stops when it is at or below
          ' the high.
          If (oOrder.OrderAction = IOrder.enuOrderAction.Sell) Or _
             (oOrder.OrderAction = IOrder.enuOrderAction.Sell_Short) Then
            bOrderReady = (CompareDoubleToSingle(dStopPrice, fLow, 0.00001) >= 0)
          Else
            bOrderReady = (CompareDoubleToSingle(dStopPrice, fHigh, 0.00001) <= 0)
          End If
        End If

    End Select

    ' A triggered Complex_ATR_Stop turns into a Limit on the condition object itself and is
    ' retested as a limit on the same bar, so both prices must be hit.
    If oOrder.OrderType = IOrder.enuOrderType.Complex_ATR_Stop And bOrderReady Then
      oOrder.OrderType = IOrder.enuOrderType.Limit
      Return IsOrderReady(oOrder, oDP, nSigRec, nStartRec, nCurrentRec, _
                          fCloseableQuantity, dEntry)
    End If

    ' Order types not listed in the Select are never ready.
    Return bOrderReady

  End Function

  Private Function IsOrderSupported(ByVal oOrder As ITradeCondition) As Boolean

    'Description:
    '  Checks to see if the broker supports the order type and action.

    'Arguments:
    '  oOrder -> The order object containing the order to be examined

    'Returns:
    '  True -> System bases support order type and action

    Dim bTIF As Boolean
    Dim bOrderAction As Boolean
    Dim bOrderType As Boolean
    Dim oSupport As IOrderSupport

    ' All three checks run against the base order support object, and all must pass.
    oSupport = COrderUtils.GetBaseOrderSupport(True)

    bOrderType = oSupport.IsOrderTypeSupported(oOrder.OrderType)
    bOrderAction = oSupport.IsOrderActionSupported(oOrder.OrderType, oOrder.OrderAction)
    bTIF = oSupport.IsOrderTIFSupported(oOrder.OrderType, oOrder.OrderTIF)

    Return (bOrderType And bOrderAction And bTIF)

  End Function

  Private Function IsOrderValid(ByVal oOrder As ITradeCondition, _
                                ByVal oDP As CNSDPBase, _
                                ByVal nStartRec As Integer, _
                                ByVal dEntry As Double) As Boolean

    'Description:
    '  Checks to see if the order object contains a valid stop or
    '  limit order.

    'Arguments:
    '  oOrder -> The order object containing the order to be examined

    'Returns:
    '  True -> Order is valid

    If oOrder.Quantity <= 0 Then
      Return False
    End If

    ' An order type that counts as both limit and stop has both prices checked; any price at or
    ' below zero rejects it.
    If COrderUtils.IsLimitOrder(oOrder.OrderType) Then
      Dim dLimit As Double = COrderUtils.GetPriceFromOffset(oDP, nStartRec, _
                                                            oOrder.ATRPeriods, _
                                                            oOrder.LimitOffset, oOrder.LimitOffsetDirection, _
                                                            oOrder.LimitOffsetUnit, dEntry, False)

      If dLimit <= 0 Then
        Return False
      End If
    End If

    If COrderUtils.IsStopOrder(oOrder.OrderType) Then
      Dim dStop As Double = COrderUtils.GetPriceFromOffset(oDP, nStartRec, _
                                                           oOrder.ATRPeriods, _
                                                           oOrder.StopOffset, oOrder.StopOffsetDirection, _
                                                           oOrder.StopOffsetUnit, dEntry, False)
      If dStop <= 0 Then
        Return False
      End If
    End If

    Return True

  End Function

  Private Sub CalculateTradeStats(ByVal nEntryRec As Integer, _
                                  ByVal nExitRec As Integer, _
                                  ByVal fEntryValue As Single, _
                                  ByVal fExitValue As Single, _
                                  ByVal anTBO() As Integer, _
                                  ByVal oProfitData As IProfitData, _
                                  ByVal tCommissions As TypeTradeCommissions, _
                                  ByVal nNumBarsPerYear As Integer, _
                                  ByVal fCloseableQuantity As Single, _
                                  ByRef afReturnNet() As Single, _
                                  ByRef afReturnGross() As Single, _
                                  ByRef afTimeWidth() As Single, _
                                  ByRef afAmountInvested() As Single, _
                                ByRef nNumPlanExits As Integer)

    Dim fCommissions As Single
    Dim fProfit As Single
    Dim nNumBars As Integer
    Dim dBase As Double

    ' Duration in TBO units; a zero span counts as one so the per-bar division stays defined.
    nNumBars = anTBO(nExitRec) - anTBO(nEntryRec)
    If nNumBars = 0 Then
      nNumBars = 1
    End If


    ' Calculate runs first so Margin and ExchangeRate match this round trip before profit and
    ' commissions are read.
    oProfitData.Calculate(nEntryRec, fEntryValue, _
                          nExitRec, fExitValue)

    ' The side comes from the sign of the position held over the interval: positive means long.
    fProfit = CalculateProfit(fExitValue, fEntryValue, oProfitData, fCloseableQuantity > 0)
    fCommissions = CalculateCommissions(tCommissions, _
                                        oProfitData, _
                                        fEntryValue, fExitValue)

    ' The arrays grow to upper bound nNumPlanExits on each call, so the new entry has a slot.
    ReDim Preserve afReturnNet(nNumPlanExits), afReturnGross(nNumPlanExits), _
                   afTimeWidth(nNumPlanExits), afAmountInvested(nNumPlanExits)

    ' Returns are measured against the entry price when PriceFactor is 1 and against margin
    ' otherwise.
    If (oProfitData.PriceFactor = 1) Then
      dBase = fEntryValue
    Else
      dBase = oProfitData.Margin
    End If

    ' Annualised fraction: profit 2, commissions 0.2, base 100, 10 bars and 250 bars a year give
    ' (1.8 / 100 / 10) * 250 = 0.45; gross is 0.5 and the time width 10 / 250 = 0.04 years.
    afReturnNet(nNumPlanExits) = ((fProfit - fCommissions) / CSng(dBase) / nNumBars) * nNumBarsPerYear
    afReturnGross(nNumPlanExits) = (fProfit / CSng(dBase) / nNumBars) * nNumBarsPerYear
    afTimeWidth(nNumPlanExits) = nNumBars / nNumBarsPerYear
    ' The size held over the interval; ApplyPlan divides it by the largest exposure to weight this
    ' return.
    afAmountInvested(nNumPlanExits) = Math.Abs(fCloseableQuantity)

    nNumPlanExits = nNumPlanExits + 1

  End Sub

  Private Function CalculateProfit(ByVal fClose As Single, _
                                   ByVal fEntryPrice As Single, _
                                   ByVal oProfitData As IProfitData, _
                                   ByVal bLong As Boolean) As Single

    'Description:
    '  Calculates the profit or loss for the trade just taken.

    'Arguments:
    '  fClose -> Trade's exit price
    '  fEntryPrice -> Trade's entry price
    '  oProfitData -> Price factor and exchange rate data for the symbol
    '  bLong -> True for a long position

    'Returns:
    '  The profit or loss for the trade just taken.

    Dim fDirection As Single
    Dim fProfit As Single

    If bLong Then
      fDirection = 1
    Else
      fDirection = -1
    End If
    ' A multiplier above 1 scales the price move and forex results are divided by the exchange
    ' rate; long from 1.10 to 1.12 with factor 100000 gives about 2000 before conversion.
    If oProfitData.PriceFactor > 1 Then
      If fDirection > 0 Then
        fProfit = (fClose - fEntryPrice) * oProfitData.PriceFactor * fDirection
      Else
        fProfit = (fEntryPrice - fClose) * oProfitData.PriceFactor * System.Math.Abs(fDirection)
      End If
      If oProfitData.SymbolType = enuSymbolType.stForex Then
        fProfit /= CSng(oProfitData.ExchangeRate)
      End If
    Else
      ' Otherwise a plain price difference, the factor not being applied: short from 50 to 45
      ' gives 5.
      If fDirection > 0 Then
        fProfit = (fDirection * fClose) - (fDirection * fEntryPrice)
      Else
        fProfit = (Math.Abs(fDirection) * fEntryPrice) - (Math.Abs(fDirection) * fClose)
      End If
    End If

    Return fProfit

  End Function

  Private Sub CalculateTradePlanOrders(ByVal alTBO() As Integer, _
                                       ByVal nNumBarsPerYear As Integer, _
                                       ByVal oProfitData As IProfitData, _
                                       ByVal tCommissions As TypeTradeCommissions, _
                                       ByVal aoOrders() As COrderStrategy, _
                                       ByVal afAPRNet() As Single, _
                                       ByVal afAPRGross() As Single, _
                                       ByVal nNumOrders As Integer)
    Dim dBase As Double
    Dim n As Integer
    Dim nCurrentPos As enuSigSign
    Dim nNumBars As Integer

    For n = 0 To nNumOrders - 1

      ' Only orders with an exit bar, both execution codes and both prices nonzero get figures;
      ' the others keep their defaults.
      If (aoOrders(n).nExitRec <> 0) AndAlso _
         ((aoOrders(n).nEntryExecution <> 0) And (aoOrders(n).nExitExecution <> 0) And _
          (aoOrders(n).fEntryValue <> 0) And (aoOrders(n).fExitValue <> 0)) Then

        'Calculate order profit
        oProfitData.Calculate(aoOrders(n).nEntryRec, aoOrders(n).fEntryValue, _
                              aoOrders(n).nExitRec, aoOrders(n).fExitValue)
        ' Margin from the profit calculation is stored on the order and serves as the base when
        ' PriceFactor is not 1.
        aoOrders(n).fMargin = oProfitData.Margin

        ' Duration in TBO units, with a zero span counted as one bar.
        nNumBars = alTBO(aoOrders(n).nExitRec) - alTBO(aoOrders(n).nEntryRec)
        If nNumBars = 0 Then
          nNumBars = 1
        End If

        nCurrentPos = IIf(Not aoOrders(n).bLong, enuSigSign.SigShort, enuSigSign.SigLong)

        If oProfitData.PriceFactor = 1 Then
          dBase = aoOrders(n).fEntryValue
        Else
          dBase = aoOrders(n).fMargin
        End If

        If dBase = 0 Or nCurrentPos = 0 Then
          aoOrders(n).fAPR = 0
          aoOrders(n).fProfitPctGross = 0
          aoOrders(n).fProfitPctNet = 0
        Else
          ' Percentages scale the APR by the holding time in years: APR 50 over 125 bars at 250
          ' bars a year gives 25.
          aoOrders(n).fProfitPctGross = afAPRGross(n) * (nNumBars / nNumBarsPerYear)
          aoOrders(n).fProfitPctNet = afAPRNet(n) * (nNumBars / nNumBarsPerYear)
          ' fAPR is the net APR from the weighted round trips computed in ApplyPlan.
          aoOrders(n).fAPR = afAPRNet(n)
        End If
      End If

    Next

  End Sub

  Private Sub PlotTradeStep(ByVal oTradeStep As ITradeStep, _
                            ByVal dInitialOrderLevel As Double, _
                            ByVal dRecentOrderLevel As Double, _
                            ByVal nEntryRec As Integer, _
                            ByVal nExitRec As Integer, _
                            ByVal nOrderRec As Integer, _
                            ByVal nSigRec As Integer, _
                            ByVal bFinalStep As Boolean, _
                            ByVal oDP As CNSDPBase, _
                            ByVal oSystemPlot As CSystemPlotBase, _
                            ByVal oDisplaySettings As INSDisplaySettings, _
                            ByVal anLongScore() As Short, _
                            ByVal anShortScore() As Short)

    Dim nColor As Integer
    Dim oCondition As ITradeCondition
    Dim oSignals As CSignals
    Dim nSignal As enuSignals

    oSignals = New CSignals

    ' Nothing is drawn when there is no data provider or it holds no records.
    If Not oDP Is Nothing Then

      If oDP.NumRec <= 0 Then
        Exit Sub
      End If

      ' Marker colour comes from the chart settings, white by default.
      nColor = oDisplaySettings.LineColor("ChartOptions", "ColorTPMarkersStrategies", Color.White.ToArgb)

      ' Steps that never started are not drawn.
      If oTradeStep.Started Then

        If oTradeStep.IsLong Then
          nSignal = enuSignals.TPEntryLong
        Else
          nSignal = enuSignals.TPEntryShort
        End If

        'Mark the beginning of the step
        oSystemPlot.PlotPriceVerticalMarker(nOrderRec, _
                                            oDP.High(nOrderRec), _
                                            oDP.Low(nOrderRec), _
                                            ColorTranslator.ToOle(System.Drawing.Color.FromArgb(nColor)), _
                                            enuLineStyle.enSolid, 1)

        'Mark the end of the step if it was a partial exit in the middle of the profile
        If (Not bFinalStep) And (nEntryRec <> nExitRec) Then


          oSystemPlot.PlotPriceVerticalMarker(nExitRec, _
                                            oDP.High(nExitRec), _
                                            oDP.Low(nExitRec), _
                                            ColorTranslator.ToOle(System.Drawing.Color.FromArgb(nColor)), _
                                            enuLineStyle.enSolid, 1)

        End If


        'Get rid of data at sigrec
        If nSigRec = nEntryRec Then
          ' Plotting starts one bar after the signal bar, as TestVirtuals starts its testing
          ' there.
          nEntryRec = nEntryRec + 1
        End If

        For Each oCondition In oTradeStep.Conditions
          If oCondition.ConditionType = ITradeCondition.enuConditionType.Stop Or _
             oCondition.ConditionType = ITradeCondition.enuConditionType.Virtual Then

            ' Only spans with a non-negative start and an end at or after it are drawn.
            If (nEntryRec >= 0) And (nExitRec >= nEntryRec) Then


              ' The level uses the initial order level only when one has been set above 0.
              If oCondition.UseInitialOrderLevel And dInitialOrderLevel > 0 Then
                oSignals.AddSignal(nSignal, dInitialOrderLevel, nEntryRec)
              Else
                oSignals.AddSignal(nSignal, dRecentOrderLevel, nEntryRec)
              End If

              oSignals.AddSignal(enuSignals.TPOrderBarExit, nExitRec)

              ' Each Stop or Virtual condition draws itself from an entry signal at nEntryRec and
              ' an exit marker at nExitRec.
              oCondition.Plot(oDP, oSignals, goIndiLib, oSystemPlot, _
                              oDisplaySettings, anLongScore, anShortScore)
              ' Signals are cleared so the next condition starts from an empty list.
              oSignals.Reset()

            End If
          End If

        Next

      End If
    End If

  End Sub

  Friend Sub PlotOrders(ByVal sUniqueID As String, _
                        ByVal sName As String, _
                        ByVal sStrategyName As String, _
                        ByVal oTemplate As ITradePlanTemplate, _
                        ByVal oDP As CNSDPBase, _
                        ByVal nPeriodicity As enuPeriodicity, _
                        ByVal nCompression As Short, _
                        ByVal nStartRec As Integer, _
                        ByVal nNumRec As Integer, _
                        ByVal oSymbol As INSSymbol, _
                        ByVal oResult As CVotingResultBase, _
                        ByVal oSignals As CVotingSignalsBase, _
                        ByVal oPlot As CSystemPlotExBase, _
                        ByVal oDisplaySettings As INSDisplaySettings, _
                        ByVal bFulcrum As Boolean, _
                        ByVal oFulcrum As IFulcrum, _
                        ByVal oFulcrumMgr As IFulcrumManager, _
                        ByVal nEntryType As ITradePlan.enuEntryType)

    Dim afReturnNet() As Single
    Dim afReturnGross() As Single
    Dim afTimeWidth() As Single
    Dim afAmountInvested() As Single
    Dim anLongScore() As Short
    Dim anSigTBO() As Integer
    Dim anShortScore() As Short
    Dim anTradePlanSig() As Integer
    Dim oOrderStrategys() As COrderStrategy
    Dim fCloseableQuantity As Single
    Dim fLastOrderPrice As Single
    Dim nStartPlot As Long
    Dim n As Integer
    Dim nFinalExitCode As Integer
    Dim nFinalExitRec As Integer
    Dim nLastOrderRec As Integer
    Dim nNumPlanExits As Integer
    Dim nNumOrders As Integer
    Dim oSigs As CVotingSignalsBase
    Dim oOrderStrategy As COrderStrategy
    Dim oOTDP As COTDPBase
    Dim oEntryOrder As COrderStrategy
    Dim oTradePlan As ITradePlan
    Dim oProfitData As CProfitData
    Dim sNotification As String
    Dim tCommissions As TypeTradeCommissions

    ' Start time in ticks for the timing trace at the end.
    nStartPlot = Now.Ticks

    If (oTemplate Is Nothing) Then
      Exit Sub
    End If

    ' Only plots of the TradePlans type are handled.
    If oPlot.PlotType <> enuPlotType.TradePlans Then
      Exit Sub
    End If

    ' With several child signal sets, the set whose UniqueID equals the strategy name supplies the
    ' signals, the last match winning.
    If oSignals.NumChildSignals > 1 Then

      For n = 0 To oSignals.NumChildSignals - 1
        If oSignals.ChildSignals(n).UniqueID = sStrategyName Then
          oSigs = oSignals.ChildSignals(n).GetSignals(sUniqueID)
        End If
      Next
    Else
      oSigs = oSignals.GetSignals(sUniqueID)
    End If

    If oSigs Is Nothing Then
      Exit Sub
    End If

    ' Fills the signal, TBO and score arrays for this periodicity and compression; the scores feed
    ' the replay below.
    nNumOrders = oSigs.VotedSignals(nPeriodicity, nCompression, anTradePlanSig, anSigTBO, anLongScore, anShortScore)

    oSigs.GetOrders(nPeriodicity, nCompression, oOrderStrategys)

    ' No recorded orders means nothing to draw.
    If oOrderStrategys Is Nothing Then
      Exit Sub
    End If

    ' Option Strict Off lets this assignment convert implicitly; it throws at run time if oDP is
    ' not a COTDPBase.
    oOTDP = oDP

    oProfitData = CProfitData.GetProfitData(oSymbol, oOTDP)

    ' Fulcrum lines are drawn before the plan replays, from the same order list.
    Call PlotFulcrums(sUniqueID, sStrategyName, oDP, _
                      nStartRec, nNumRec, oPlot, _
                      bFulcrum, oFulcrum, oFulcrumMgr, nEntryType, oOrderStrategys, _
                      oDisplaySettings)

    'Process the order strategy signals and determine the status of 
    'all trade plan signals
    For Each oOrderStrategy In oOrderStrategys

      'Had some order entry and exit
      If ((oOrderStrategy.nExitRec >= nStartRec) And _
          (oOrderStrategy.nExitRec <= nStartRec + (nNumRec - 1))) AndAlso _
         (oOrderStrategy.nEntryExecution <> 0) And _
         (oOrderStrategy.nExitExecution <> 0) Then

        ' Only orders exiting inside the visible window with both executions recorded are
        ' replayed.
        oEntryOrder = New COrderStrategy

        If oOrderStrategy.bLong Then
          oTradePlan = oTemplate.LongPlan
        Else
          oTradePlan = oTemplate.ShortPlan
        End If

        ' Replays with the same unit quantity and flat start as ApplyPlan, so plotted steps follow
        ' the computed orders.
        oTradePlan.InitialQuantity = 1

        fCloseableQuantity = 0

        ' A fresh plan order array of 11 slots for AppendOrder.
        ReDim oEntryOrder.aoOrderTradePlan(10)

        ' Replays from the order's signal bar to its exit bar with plotting on; the literals 0 and
        ' False given to ByRef parameters become temporaries, so the order count and the cancel
        ' flag are discarded each time.
        ProcessPlan(oTradePlan, _
                    oDP, _
                    oOTDP, _
                    oOTDP.ArrTBO, _
                    oOrderStrategy.nSigEntryRec, _
                    oOrderStrategy.nSigEntryRec, _
                    oOrderStrategy.nExitRec, _
                    anLongScore, _
                    anShortScore, _
                    tCommissions, _
                    oOTDP.TradePeriodPC.NumBarsPerYear, _
                    sUniqueID, _
                    sStrategyName, _
                    oEntryOrder, _
                    fCloseableQuantity, _
                    fLastOrderPrice, _
                    nLastOrderRec, _
                    afReturnNet, _
                    afReturnGross, _
                    afTimeWidth, _
                    afAmountInvested, _
                    0, _
                    nNumPlanExits, _
                    nFinalExitRec, _
                    nFinalExitCode, _
                    False, _
                    True, _
                    oPlot, _
                    oDisplaySettings)

        'Kill order
        oEntryOrder = Nothing

        ' Reset so the next order replays the plan from step 0.
        ResetPlan(oTradePlan)

      End If

    Next

    sNotification = TL("Plotting " & CStr(IIf(bFulcrum, "Fulcrum: ", "TradePlans: ")))
    ' Traces the time elapsed since nStartPlot under the plotting label.
    Call TraceTiming(nStartPlot, sNotification)

  End Sub

  Private Sub AddFulcrumDiplayLine(ByVal nNumLines As Integer, _
                                  ByVal atFulcrumInfo As CPlottableBase.TypeFulcrumPlotInfo, _
                                  ByRef anLineColor() As Integer, _
                                  ByRef anLineWidth() As Short, _
                                  ByRef anLineStyle() As enuLineStyle)


    Dim nArraySize As Integer
    Const ARRAY_GROW As Integer = 16

    ' nNumLines counts lines including the new one, which is styled at index nNumLines - 1; 0
    ' means there is nothing to style.
    If nNumLines = 0 Then
      Exit Sub
    End If

    If Not anLineColor Is Nothing Then
      nArraySize = anLineColor.Length
    End If

    ' Grows all three arrays by 16 when full: with 16 slots, a 17th line makes them 32 long.
    If nNumLines + 1 > nArraySize Then
      nArraySize = nArraySize + ARRAY_GROW

      ReDim Preserve anLineColor(nArraySize - 1), _
                     anLineWidth(nArraySize - 1), _
                     anLineStyle(nArraySize - 1)
    End If

    anLineColor(nNumLines - 1) = atFulcrumInfo.nColor
    anLineWidth(nNumLines - 1) = atFulcrumInfo.nWidth
    anLineStyle(nNumLines - 1) = atFulcrumInfo.nStyle

  End Sub

  Private Sub PlotFulcrums(ByVal sUniqueID As String, _
                           ByVal sStrategyName As String, _
                           ByVal oDP As CNSDPBase, _
                           ByVal nStartRec As Integer, _
                           ByVal nNumRec As Integer, _
                           ByVal oPlot As CSystemPlotExBase, _
                           ByVal bFulcrum As Boolean, _
                           ByVal oFulcrum As IFulcrum, _
                           ByVal oFulcrumMgr As IFulcrumManager, _
                           ByVal nEntryType As ITradePlan.enuEntryType, _
                           ByVal aoOrders() As COrderStrategy, _
                           ByVal oDisplaySettings As INSDisplaySettings)

    Dim dCurrentFulcrumHigh As Single
    Dim dCurrentFulcrumLow As Single
    Dim nNumLines As Integer
    Dim n As Integer
    Dim afPositionLongFulc() As Single
    Dim afPositionShortFulc() As Single
    Dim aafLineX()() As Single
    Dim aafLineY()() As Single
    Dim anLineColor() As Integer
    Dim anLineStyle() As enuLineStyle
    Dim anLineWidth() As Short
    Dim anSigRec() As Integer
    Dim anSigDir() As Short
    Dim atFulcrumInfo() As CPlottableBase.TypeFulcrumPlotInfo
    Dim nStyle As enuLineStyle = enuLineStyle.enSolid

    Dim oOrderStrategy As COrderStrategy
    Dim bExitLong As Boolean
    Dim bExitShort As Boolean

    If bFulcrum Then
      ' Fulcrum positions come from two VBA float functions; if neither returns data nothing is
      ' drawn.
      bFulcrum = CalculateFulcrumPosition(sStrategyName, sUniqueID, oDP, afPositionLongFulc, afPositionShortFulc, bExitLong, bExitShort)
    End If

    If Not bFulcrum Then Exit Sub

    ' Four display styles read from settings under Fulcrum_ followed by the name.
    ReDim atFulcrumInfo(3)
    atFulcrumInfo(0).sName = "Long Position"
    atFulcrumInfo(1).sName = "Short Position"
    atFulcrumInfo(2).sName = "Trade Cushion"
    atFulcrumInfo(3).sName = "Fulcrum Zone"

    For n = 0 To atFulcrumInfo.Length - 1
      atFulcrumInfo(n).nColor = oDisplaySettings.LineColor("Fulcrum_" & atFulcrumInfo(n).sName, _
                                                        "Color", ColorTranslator.ToWin32(Color.Black))

      atFulcrumInfo(n).nWidth = oDisplaySettings.LineWidth("Fulcrum_" & atFulcrumInfo(n).sName, _
                                                        "Width", 1S)

      ' nStyle stays dotted from index 2 on, so the two positions default to solid and the cushion
      ' and zone to dotted.
      If n > 1 Then
        nStyle = enuLineStyle.enDot
      End If

      atFulcrumInfo(n).nStyle = oDisplaySettings.LineStyle("Fulcrum_" & atFulcrumInfo(n).sName, _
                                                         "Style", nStyle)
    Next

    For Each oOrderStrategy In aoOrders

      If (oOrderStrategy.nExitRec >= nStartRec) And _
         (oOrderStrategy.nExitRec <= nStartRec + (nNumRec - 1)) Then

        ' The order's fulcrum bar indexes the position arrays and starts each line; 0 or less
        ' skips the order.
        n = oOrderStrategy.nFulcrumRec

        If bFulcrum = True And n > 0 Then


          If bExitLong Then
            dCurrentFulcrumHigh = afPositionLongFulc(n)
          End If

          If bExitShort Then
            dCurrentFulcrumLow = afPositionShortFulc(n)
          End If

          ' The manager receives the bar, both levels and the fulcrum object before the cushion
          ' levels and flags are read from that object below.
          Call oFulcrumMgr.EstablishFulcrumLevels(oDP, n, dCurrentFulcrumHigh, dCurrentFulcrumLow, oFulcrum)

          Dim bTradingCushion As Boolean

          Dim bFulcrumCushion As Boolean

          ' Upper lines are drawn when the long series exists, the entry type is not short-only,
          ' and, if the fulcrum respects signal direction, only for long orders.
          bTradingCushion = bExitLong AndAlso nEntryType <> ITradePlan.enuEntryType.UseShortPlan AndAlso _
                                      IIf(oFulcrum.RespectSignalDirection, oOrderStrategy.bLong, True)

          ' Lower lines mirror this for the short series and short orders.
          bFulcrumCushion = bExitShort AndAlso nEntryType <> ITradePlan.enuEntryType.UseLongPlan AndAlso _
                                       IIf(oFulcrum.RespectSignalDirection, Not oOrderStrategy.bLong, True)

          If bTradingCushion Then
            ' Each line runs flat from the fulcrum bar to the order's fulcrum end bar;
            ' AddFulcrumDiplayLine then styles the line just added.
            Call PlotLine(n, dCurrentFulcrumHigh, oOrderStrategy.nFulcrumEndRec, _
                          dCurrentFulcrumHigh, nNumLines, aafLineX, aafLineY, anSigRec, anSigDir, _
                          nNumLines)
            AddFulcrumDiplayLine(nNumLines, atFulcrumInfo(0), anLineColor, anLineWidth, anLineStyle)
          End If

          If bFulcrumCushion Then
            Call PlotLine(n, dCurrentFulcrumLow, oOrderStrategy.nFulcrumEndRec, _
                          dCurrentFulcrumLow, nNumLines, aafLineX, aafLineY, anSigRec, anSigDir, _
                          nNumLines)
            AddFulcrumDiplayLine(nNumLines, atFulcrumInfo(1), anLineColor, anLineWidth, anLineStyle)
          End If

          ' Cushion lines are drawn only for the sides chosen above.
          If oFulcrum.TradingCushionActive Then
            ' CTS-717
            If bTradingCushion Then
              Call PlotLine(n, oFulcrum.TradingUpperCushionLevel, oOrderStrategy.nFulcrumEndRec, _
                            oFulcrum.TradingUpperCushionLevel, nNumLines, aafLineX, aafLineY, anSigRec, anSigDir, _
                            nNumLines)
              AddFulcrumDiplayLine(nNumLines, atFulcrumInfo(2), anLineColor, anLineWidth, anLineStyle)
            End If
            If bFulcrumCushion Then
              Call PlotLine(n, oFulcrum.TradingLowerCushionLevel, oOrderStrategy.nFulcrumEndRec, _
                            oFulcrum.TradingLowerCushionLevel, nNumLines, aafLineX, aafLineY, anSigRec, anSigDir, _
                            nNumLines)
              AddFulcrumDiplayLine(nNumLines, atFulcrumInfo(2), anLineColor, anLineWidth, anLineStyle)
            End If
          End If

          If oFulcrum.FulcrumCushionActive Then
            If bTradingCushion Then
              Call PlotLine(n, oFulcrum.FulcrumUpperCushionLevel, oOrderStrategy.nFulcrumEndRec, _
                            oFulcrum.FulcrumUpperCushionLevel, nNumLines, aafLineX, aafLineY, anSigRec, anSigDir, _
                            nNumLines)
              AddFulcrumDiplayLine(nNumLines, atFulcrumInfo(3), anLineColor, anLineWidth, anLineStyle)
            End If
            If bFulcrumCushion Then
              Call PlotLine(n, oFulcrum.FulcrumLowerCushionLevel, oOrderStrategy.nFulcrumEndRec, _
                            oFulcrum.FulcrumLowerCushionLevel, nNumLines, aafLineX, aafLineY, anSigRec, anSigDir, _
                            nNumLines)
              AddFulcrumDiplayLine(nNumLines, atFulcrumInfo(3), anLineColor, anLineWidth, anLineStyle)
            End If
          End If
        End If

      End If

    Next

    ' All collected lines are drawn in one call across the whole data range.
    Call PlotPriceMultiLine(oPlot, 0, oDP.NumRec - 1, _
                            aafLineX, aafLineY, anSigRec, anSigDir, nNumLines, anLineColor, anLineStyle, anLineWidth)

  End Sub

  Friend Function CompileTemplate(ByVal sStrategyName As String, _
                                  ByVal sBlockID As String, _
                                  ByVal oTemplate As ITradePlanTemplate, _
                                  ByRef sErrorMsg As String) As Boolean

    ' The short plan compiles only if the long plan did, so the result is the short plan's and
    ' False when the long plan fails; the _LongPlan and _ShortPlan suffixes match the VBA key
    ' TestVirtuals builds.
    If CompilePlan(sStrategyName, sBlockID & "_LongPlan", oTemplate.LongPlan, sErrorMsg) Then
      CompileTemplate = CompilePlan(sStrategyName, sBlockID & "_ShortPlan", oTemplate.ShortPlan, sErrorMsg)

    End If

  End Function

  Private Function CompilePlan(ByVal sStrategyName As String, _
                               ByVal sBlockID As String, _
                               ByVal oTradePlan As ITradePlan, _
                               ByRef sErrorMsg As String) As Boolean

    Dim nCond As Integer
    Dim nStep As Integer
    Dim oCond As ITradeCondition
    Dim oStep As ITradeStep
    Dim bToCompile As Boolean
    Dim sVBAKey As String
    Dim sFunctionName As String
    Dim sCompileMsg As String
    Dim anFailedFiles() As CIDE.VBAErrorMsg

    ' Existing script files for this key are deleted first, so scripts of removed conditions are
    ' not compiled.
    Call DeleteAllVBAFiles(sStrategyName, sBlockID)

    ' The key is an underscore, the strategy name, another underscore and the block ID.
    sVBAKey = VBAKey(sStrategyName, sBlockID)

    ' A missing plan or one without steps saves nothing and returns True.
    If Not (oTradePlan Is Nothing) Then
      If oTradePlan.NumSteps > 0 Then
        For nStep = 0 To oTradePlan.NumSteps - 1
          oStep = oTradePlan.StepByIndex(nStep)

          For nCond = 0 To oStep.NumConditions - 1
            oCond = oStep.ConditionByIndex(nCond)

            'Save the condition script, if this is a VBA condition
            If (oCond.ConditionType = ITradeCondition.enuConditionType.Virtual Or _
                oCond.ConditionType = ITradeCondition.enuConditionType.Stop) AndAlso _
               oCond.VirtualType = ITradeCondition.enuVirtualType.VBA Then
              ' One function per VBA condition, named by key, step index and condition index.
              sFunctionName = GetFunctionName(sVBAKey, nStep, nCond)
              Call SaveScript(sVBAKey, sFunctionName, oCond.VBARule)
              bToCompile = True
            End If
          Next nCond
        Next nStep
      End If
    End If

    If bToCompile = True Then
      ' Compiles only when at least one script was saved.
      CIDE.GetInstance().Compile(enuVBACompileProject.Strategies, sVBAKey, False, False, False, False, Date.MinValue, sCompileMsg)

      If sCompileMsg IsNot Nothing Then
        ' Any non-blank compiler message counts as failure: failed scripts are deleted, the errors
        ' go to sErrorMsg and False is returned.
        If sCompileMsg.Trim.Length > 0 Then
          anFailedFiles = CIDE.GetFailedFileVBAErrorMsg(sCompileMsg)
          CIDE.DeleteFailedScripts(anFailedFiles, enumVBAScriptType.TradePlans, sVBAKey)
          sErrorMsg = CIDE.ConvertErrorMsgIntoString(anFailedFiles, False, True, "Trade Plans")
          Return False
        End If
      End If
    End If

    ' Source files are removed after a successful compile as well.
    Call DeleteAllVBAFiles(sStrategyName, sBlockID)

    Return True

  End Function

#Region " VBA Script Handling "

  Private Sub CleanVBADirectory()

    'Description:
    '  Deletes the TradePlan directories.  When a user clones and deletes
    '  strategies, we need to clean the temp directories where
    '  we are storing the trade plans.

    Dim sPath As String
    Dim oDirInfo As System.IO.DirectoryInfo

    ' The path is the application folder, then VBA, then the TradePlans script directory for an
    ' empty key, which covers every plan.
    sPath = AppPath & "\VBA" & _
        CIDE.GetScriptDirectory(enumVBAScriptType.TradePlans, "")

    oDirInfo = New System.IO.DirectoryInfo(sPath)

    If oDirInfo.Exists Then
      oDirInfo.Delete(True) 'Recursive deleting includes subfolders
    End If

  End Sub

  Private Sub DeleteAllVBAFiles(ByVal sStrategyName As String, ByVal sBlockID As String)

    'Description:
    '  Deletes the trade plan's VBA files from the VBA directory.

    Dim sKey As String
    Dim sPath As String
    Dim oDirInfo As System.IO.DirectoryInfo

    sKey = VBAKey(sStrategyName, sBlockID)
    ' Same layout as CleanVBADirectory, limited to this strategy's key.
    sPath = AppPath & "\VBA" & _
        CIDE.GetScriptDirectory(enumVBAScriptType.TradePlans, sKey)

    oDirInfo = New System.IO.DirectoryInfo(sPath)

    If oDirInfo.Exists Then
      CIDE.DeleteAllVBAFiles(sPath, True)
    End If

  End Sub

  Private Function GetFunctionName(ByVal sVBAKey As String, _
                                    ByVal nStep As Integer, _
                                    ByVal nCondition As Integer) As String

    ' Key _S_B_LongPlan, step 1 and condition 2 give _S_B_LongPlan_1_2 before ScriptNameFix and
    ' trimming.
    Return (CIDE.ScriptNameFix(sVBAKey & "_" & nStep & "_" & nCondition)).Trim
  End Function

  Private Sub SaveScript(ByVal sVBAKey As String, _
                         ByVal sFunction As String, _
                         ByVal sScript As String)

    'Save the script to the file
    sScript = sScript.Replace(vbCrLf, " ").Trim

    ' A script not already beginning with Return, in any case, gets it prepended, so Close > Open
    ' becomes Return Close > Open; line breaks were turned into spaces just above, so the rule is
    ' saved as one expression.
    If InStr(sScript, "Return", CompareMethod.Text) <> 1 Then
      sScript = "Return " & sScript
    End If
    CIDE.SaveScript(enumVBAScriptType.TradePlans, sVBAKey, sFunction, sScript, True)

  End Sub

  Private Function VBAKey(ByVal sStrategyName As String, _
                          ByVal sBlockID As String) As String
    ' Strategy S and block B give _S_B.
    Return "_" & sStrategyName & "_" & sBlockID
  End Function


#End Region

#Region " Serialization Functions "

  Friend Function CalculateFulcrumPosition(ByVal sStrategyName As String, _
                                          ByVal sUniqueID As String, _
                                          ByVal oDP As CNSDPBase, _
                                          ByRef afPositionLong() As Single, _
                                          ByRef afPositionShort() As Single, _
                                          ByRef bLongPosition As Boolean, _
                                          ByRef bShortPosition As Boolean) As Boolean

    Dim oIndiLib As CIndicatorLib
    Dim oVBA As CVBAFuncFloat
    Dim sVBAFuncName As String

    oIndiLib = New CIndicatorLib
    ' Function names are the strategy name, unique ID and _PositionLong or _PositionShort, passed
    ' through ScriptNameFix.
    sVBAFuncName = CIDE.ScriptNameFix(sStrategyName & "_" & sUniqueID & "_PositionLong")
    oVBA = New CVBAFuncFloat(sVBAFuncName)
    ' Each function object is disposed right after its data is read.
    bLongPosition = oVBA.GetFloatData(oDP, oIndiLib, afPositionLong)
    oVBA.Dispose()


    sVBAFuncName = CIDE.ScriptNameFix(sStrategyName & "_" & sUniqueID & "_PositionShort")
    oVBA = New CVBAFuncFloat(sVBAFuncName)
    bShortPosition = oVBA.GetFloatData(oDP, oIndiLib, afPositionShort)
    oVBA.Dispose()

    ' True when either series produced data; the two ByRef flags tell callers which.
    Return bLongPosition Or bShortPosition

  End Function


#End Region

  Friend Function TemplateFromBinary(ByVal sUniqueID As String, _
                                     ByVal oTradePlanMgr As ITradePlanManager, _
                                     ByVal sStrategyDisplayName As String, _
                                     ByVal anTradePlanData() As Byte) As ITradePlanTemplate

    'Description:
    '  Loads the template and recompiles its VBA scripts

    Dim oTradePlanMemStrm As IO.MemoryStream
    Dim oTradePlanBinary As IO.BinaryReader
    Dim oTradePlanTemplate As ITradePlanTemplate = Nothing
    Dim sErrorMsg As String

    ' Nothing or empty data returns Nothing without compiling.
    If Not (anTradePlanData Is Nothing OrElse anTradePlanData.Length <= 0) Then

      oTradePlanMemStrm = New IO.MemoryStream(anTradePlanData)
      oTradePlanBinary = New IO.BinaryReader(oTradePlanMemStrm)
      oTradePlanTemplate = oTradePlanMgr.TemplateFromBinary(oTradePlanBinary)

      ' Closing the reader also closes the memory stream under it.
      oTradePlanBinary.Close()

      ' A compile failure is reported in a message box, but the template is still returned.
      If Not CompileTemplate(sStrategyDisplayName, sUniqueID, _
                             oTradePlanTemplate, sErrorMsg) Then
        ' We have a compiler error at load. This can happen when the system was created
        ' or changed in another database, but the incompatible compiler was used.
        MsgBox(TL("A compiler error was encountered with your VBA Script: '%1'", sErrorMsg), _
               MsgBoxStyle.Information, TL("VBA Compiler Error"))
      End If

    End If

    Return oTradePlanTemplate

  End Function

  Friend Sub TemplateToBinary(ByVal oTemplate As ITradePlanTemplate, _
                              ByRef anTradePlanData() As Byte)

    Dim oTradePlanMemStrm As IO.MemoryStream
    Dim oTradePlanBinary As IO.BinaryWriter

    If oTemplate Is Nothing Then
      ' No template gives no bytes, which SaveTemplateData treats as nothing to save.
      anTradePlanData = Nothing
    Else
      oTradePlanMemStrm = New IO.MemoryStream()
      oTradePlanBinary = New IO.BinaryWriter(oTradePlanMemStrm)
      Call oTemplate.ToBinary(oTradePlanBinary)

      ' Upper bound Length gives Length + 1 bytes while only Length are copied, so a 100-byte
      ' stream yields 101 bytes ending in a zero byte; GetBuffer can be longer than Length, hence
      ' the explicit count.
      ReDim anTradePlanData(oTradePlanMemStrm.Length) 'length is one less
      Array.Copy(oTradePlanMemStrm.GetBuffer, anTradePlanData, oTradePlanMemStrm.Length)
      oTradePlanBinary.Close()
    End If

  End Sub

  Friend Function CreateTradePlanTables(ByVal sUniqueID As String, ByVal oConn As CADOConnection) As Boolean
    ' True only when the table was missing and has just been created; an existing table returns
    ' False.
    If Not oConn.TableExists(sUniqueID & "_Data") Then

      Call CreateTradePlansTable(sUniqueID, oConn)

      'Has to be after the CreateTradePlanTables call
      CreateTradePlanTables = True
    End If

  End Function

  Friend Sub LoadTradePlanData(ByVal sUniqueID As String, ByVal oConn As CADOConnection, _
                  ByRef sTemplateBase As String, ByRef anTradePlanData() As Byte)
    Dim anData() As Byte
    Dim nBufferOffset As Integer
    Dim oDataReader As Common.DbDataReader
    Dim sSQL As String
    Dim nNumBytesRead As Integer
    Dim nOffset As Integer

    ' Erase leaves the output Nothing, which is what callers get when there is no row or the data
    ' is null.
    Erase anTradePlanData

    ' Column 0 of the reader is TradePlanData, which the GetBytes calls read; only the first row
    ' is used.
    sSQL = "Select [TradePlanData], [TemplateBase] From " & DataTableName(sUniqueID)
    oDataReader = oConn.GetDataReaderEx(sSQL)
    If oDataReader.HasRows Then
      oDataReader.Read()
      If Not Convert.IsDBNull(oDataReader("TradePlanData")) Then
        ReDim anData(1024)
        ' Reads in 1024-byte chunks into a 1025-byte buffer.
        nNumBytesRead = oDataReader.GetBytes(0, nOffset, anData, nBufferOffset, 1024)
        nOffset = nOffset + nNumBytesRead
        Do While nNumBytesRead > 0
          ' The output grows to upper bound nOffset on each chunk: for 1500 stored bytes, reads of
          ' 1024 and 476 give arrays of 1025 and then 1501 bytes, the last byte staying zero.
          ReDim Preserve anTradePlanData(nOffset)
          Array.Copy(anData, 0, anTradePlanData, nOffset - nNumBytesRead, nNumBytesRead)
          ReDim anData(1024)
          nNumBytesRead = oDataReader.GetBytes(0, nOffset, anData, 0, 1024)
          nOffset = nOffset + nNumBytesRead
        Loop
        ' TemplateBase is read only when data exists; LoadTemplateData passes Nothing for it, so
        ' the name is dropped there.
        sTemplateBase = oDataReader("TemplateBase")
      End If
    End If
    oDataReader.Close()

  End Sub


  Friend Sub SaveTemplateData(ByVal oConn As CADOConnection, _
                              ByVal oTemplate As ITradePlanTemplate, _
                              ByVal sUniqueID As String)

    'Clear past data then save new data
    Call ClearPlans(oConn, sUniqueID)
    Dim oCommand As Common.DbCommand
    Dim sSQL As String
    Dim anData() As Byte

    'Save to the DB
    Call TemplateToBinary(oTemplate, anData)

    ' Nothing is inserted without bytes or a template name, which leaves the table empty after the
    ' clear above.
    If Not (anData Is Nothing) Then
      If Not oTemplate.TemplateName Is Nothing Then
        sSQL = "Insert Into " & DataTableName(sUniqueID) & " " & _
               "([TemplateBase], [TradePlanData]) " & _
               "Values(@TemplateBase, @TradePlanData)"

        oCommand = oConn.Connection.CreateCommand() : oCommand.CommandText = sSQL

        ' TemplateBase is limited to 255 characters, matching the TEXT(255) primary key column.
        AddParameter(oCommand, "@TemplateBase", DbType.String, 255, "TemplateBase")
        AddParameter(oCommand, "@TradePlanData", DbType.Binary, anData.Length, "TradePlanData")

        oCommand.Parameters("@TemplateBase").Value = oTemplate.TemplateName
        oCommand.Parameters("@TradePlanData").Value = anData

        ' The insert runs in its own transaction, committed right after it.
        oCommand.Transaction = oConn.Connection.BeginTransaction()
        oCommand.ExecuteNonQuery()

        oCommand.Transaction.Commit()
        oCommand.Dispose()
      End If
    End If

  End Sub

  Friend Sub ClearPlans(ByVal oConn As CADOConnection, ByVal sUniqueID As String)
    Dim sSQL As String

    ' Removes every row; SaveTemplateData calls this so the table holds only the row it inserts
    ' next.
    sSQL = "Delete FROM " & DataTableName(sUniqueID)
    oConn.ExecuteNonQuery(sSQL)

  End Sub

  ''' <summary>
  ''' Example: ID abc gives [abc_Data].
  ''' </summary>
  Private Function DataTableName(ByVal sUniqueID As String) As String
    'Bracketed trade plan data table name; closing brackets cannot be part of it
    Return "[" & Replace(sUniqueID & "_Data", "]", "") & "]"
  End Function

  Function LoadTemplateData(ByVal oTradePlanMgr As ITradePlanManager, ByVal sStrategyDisplayName As String, ByVal sUniqueID As String, ByVal oConn As CADOConnection) As ITradePlanTemplate
    Dim sNativeInfo As String = String.Empty
    Dim anData() As Byte
    Dim bUseBinary As Boolean
    Dim oTemplate As ITradePlanTemplate
    Dim sErrorMsg As String

    Try

      ' Creates the table if missing, then checks its schema, loads the stored bytes and
      ' deserialises them.
      bUseBinary = CreateTradePlanTables(sUniqueID, oConn)
      ValidateTradePlanTables(sUniqueID, oConn)

      Call LoadTradePlanData(sUniqueID, oConn, Nothing, anData)
      oTemplate = TemplateFromBinary(sUniqueID, oTradePlanMgr, sStrategyDisplayName, anData)

      'Provide a default template in case none were defined
      If oTemplate Is Nothing Then
        ' Without stored data the manager's default template is used and compiled under the same
        ' IDs; it is not saved here.
        oTemplate = oTradePlanMgr.TradePlanTemplate(oTradePlanMgr.DefaultTemplate)

        If Not CompileTemplate(sStrategyDisplayName, sUniqueID, oTemplate, sErrorMsg) Then
          ' We have a compiler error at load. This can happen when the system was created
          ' or changed in another database, but the incompatible compiler was used.
          MsgBox(TL("A compiler error was encountered with your VBA Script: '%1'", sErrorMsg), _
                 MsgBoxStyle.Information, TL("VBA Compiler Error"))
        End If
      End If

      LoadTemplateData = oTemplate

    Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)

      ' Logged and not rethrown; the function value is then never assigned and the caller gets
      ' Nothing.
      modOTError.LogError(ex, Err.Number, Err.Description, _
                          ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

    End Try

  End Function

  Sub ValidateTradePlanTables(ByVal sUniqueID As String, ByVal oConn As CADOConnection)

    'DESCRIPTION:
    '  This function is called from LoadTemplateData().
    '  It checks the trade plan data table for the correct field
    '  structure and field types.  If the schema is invalid, then
    '  an error is raised.

    Dim sNativeInfo As String = String.Empty

    Try

      Dim bOK As Boolean

      ' TemplateBase must be a WChar column of size 255 and TradePlanData a Binary column.
      bOK = oConn.FieldTypeCheck(sUniqueID & "_Data", _
                                 "TemplateBase", OleDb.OleDbType.WChar, 255, _
                                 True, False, Nothing)

      ' And evaluates every check even after one has failed.
      bOK = bOK And oConn.FieldTypeCheck(sUniqueID & "_Data", _
                                         "TradePlanData", OleDb.OleDbType.Binary, 0, _
                                         False, False, Nothing)

      bOK = bOK And oConn.PrimaryKeyCheck(sUniqueID & "_Data", "TemplateBase")

      'Test number of fields in the table.
      bOK = bOK And oConn.NumFieldCheck(sUniqueID & "_Data", 2)

      If Not bOK Then
        ' The raised error reaches the Catch below only if the filter accepts it; otherwise it
        ' propagates to the caller.
        Err.Raise(-1, "CBlockFulcrum.ValidateTables", "The strategy database has an incorrect schema, and cannot be loaded!")
      End If

    Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)

      modOTError.LogError(ex, Err.Number, Err.Description, _
                          ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

    End Try

  End Sub

  Sub CreateTradePlansTable(ByVal sUniqueID As String, ByVal oConn As CADOConnection)

    Dim sNativeInfo As String = String.Empty

    Try

      Dim sSQL As String

      ' An existing table is dropped with its data before being recreated; CreateTradePlanTables
      ' calls this only when the table is missing.
      If oConn.TableExists(sUniqueID & "_Data") Then
        sSQL = "Drop Table " & DataTableName(sUniqueID)
        oConn.ExecuteNonQuery(sSQL)

      End If

      ' Two columns: TemplateBase as a 255-character primary key and TradePlanData as IMAGE for
      ' the serialised template.
      sSQL = "CREATE TABLE " & DataTableName(sUniqueID) & " (" & _
             "[TemplateBase]  TEXT(255) NOT NULL, " & _
             " [TradePlanData] IMAGE, " & _
             "Primary Key ([TemplateBase]))"

      oConn.ExecuteNonQuery(sSQL)

    Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)

      modOTError.LogError(ex, Err.Number, Err.Description, _
                          ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)

    End Try

  End Sub


End Class
