Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization.Formatters.Binary
Imports ObroVia
Imports OTVBA2009

''' <summary>
''' One condition of a trade plan's step: an order to place (Satisfy), or a virtual trigger (a stop
''' or a script rule) with the order it places when it breaks; NextStep is the step that follows
''' (0 ends the plan).
''' </summary>
<Serializable()> _
Public Class CTradeCondition
    Implements ITradeCondition

    Public Property OrderSubmitted() As Boolean Implements ITradePlanOrder.OrderSubmitted
    Public Property OrderFilled() As Boolean Implements ITradePlanOrder.OrderFilled
    Public Property OrderError() As Boolean Implements ITradePlanOrder.OrderError
    ''' <summary>
    ''' OrderRoute starts as an empty string, like the other string properties here;
    ''' OrderDescription treats an empty route as "use the caller's default route".
    ''' </summary>
    Public Property OrderNumber() As String = "" Implements ITradePlanOrder.OrderNumber
    Public Property OrderToken() As String = "" Implements ITradePlanOrder.OrderToken
    Public Property OrderEvent() As IOrder.enuOrderEvent Implements ITradePlanOrder.OrderEvent
    Public Property OrderAction() As IOrder.enuOrderAction Implements ITradePlanOrder.OrderAction
    Public Property OrderType() As IOrder.enuOrderType Implements ITradePlanOrder.OrderType
    Public Property OrderRoute() As String = "" Implements ITradePlanOrder.OrderRoute
    Public Property OrderTIF() As IOrder.enuTimeInForce Implements ITradePlanOrder.OrderTIF
    ''' <summary>
    ''' Only QuantityPercent is read in this class: OrderDescription shows it, and ValidateOrder
    ''' requires it to be above 0 and at most 100. Quantity itself is never checked here.
    ''' </summary>
    Public Property Quantity() As Single Implements ITradePlanOrder.Quantity
    Public Property QuantityPercent() As Single Implements ITradePlanOrder.QuantityPercent
    Public Property ShowQuantity() As Integer Implements ITradePlanOrder.ShowQuantity
    Public Property StopOffsetDirection() As IOrder.enuOffsetDirection Implements ITradePlanOrder.StopOffsetDirection
    Public Property StopOffsetUnit() As IOrder.enuOffsetUnit Implements ITradePlanOrder.StopOffsetUnit
    Public Property LimitOffsetDirection() As IOrder.enuOffsetDirection Implements ITradePlanOrder.LimitOffsetDirection
    Public Property LimitOffsetUnit() As IOrder.enuOffsetUnit Implements ITradePlanOrder.LimitOffsetUnit
    Public Property TrailOffsetDirection() As IOrder.enuOffsetDirection Implements ITradePlanOrder.TrailOffsetDirection
    Public Property TrailOffsetUnit() As IOrder.enuOffsetUnit Implements ITradePlanOrder.TrailOffsetUnit
    Public Property DiscOffsetDirection() As IOrder.enuOffsetDirection Implements ITradePlanOrder.DiscOffsetDirection
    Public Property DiscOffsetUnit() As IOrder.enuOffsetUnit Implements ITradePlanOrder.DiscOffsetUnit
    ''' <summary>
    ''' Each offset pairs with its own direction and unit. CopyLongPlan in CTradePlanTemplate
    ''' mirrors the stop and limit directions.
    ''' </summary>
    Public Property StopOffset() As Double Implements ITradePlanOrder.StopOffset
    Public Property TrailOffset() As Double Implements ITradePlanOrder.TrailOffset
    Public Property DiscOffset() As Double Implements ITradePlanOrder.DiscOffset
    Public Property LimitOffset() As Double Implements ITradePlanOrder.LimitOffset
    Public Property ATRPeriods() As Integer Implements ITradePlanOrder.ATRPeriods
    ''' <summary>
    ''' GetRecentOrderLevel in CTradePlan reads DateExecuted and ExecutedPrice of filled conditions
    ''' to find the plan's latest fill price.
    ''' </summary>
    Public Property DateSubmitted() As Date Implements ITradePlanOrder.DateSubmitted
    Public Property DateExecuted() As Date Implements ITradePlanOrder.DateExecuted
    Public Property SubmittedPrice() As Double Implements ITradePlanOrder.SubmittedPrice
    Public Property SubmittedStopPrice() As Double Implements ITradePlanOrder.SubmittedStopPrice
    Public Property ExecutedPrice() As Double Implements ITradePlanOrder.ExecutedPrice
    Public Property TimeLimit() As Integer Implements ITradePlanOrder.TimeLimit
    Public Property Adjusting() As Boolean Implements ITradePlanOrder.Adjusting
    Public Property AdjustedOffset() As Double Implements ITradePlanOrder.AdjustedOffset
    Public Property ReplacePlaced() As Boolean Implements ITradePlanOrder.ReplacePlaced
    Public Property TriggerAtTime() As Boolean Implements ITradePlanOrder.TriggerAtTime
    Public Property AllorNone() As Boolean Implements ITradePlanOrder.AllorNone
    Public Property TriggerTime() As Date Implements ITradePlanOrder.TriggerTime
    ''' <summary>
    ''' Satisfy marks a plain order. Any other value makes the condition a trigger, and VirtualType
    ''' tells which kind: VBA means a script rule, otherwise ConditionDescription names [Stop].
    ''' NeedsCurrentData and ConditionDescription both branch on this value.
    ''' </summary>
    Public Property ConditionType() As ITradeCondition.enuConditionType Implements ITradeCondition.ConditionType
    Public Property VirtualType() As ITradeCondition.enuVirtualType Implements ITradeCondition.VirtualType
    Public Property ConditionMet() As Boolean Implements ITradeCondition.ConditionMet
    Public Property UseInitialOrderLevel() As Boolean Implements ITradeCondition.UseInitialOrderLevel
    Public Property DateSatisfied() As Date Implements ITradeCondition.DateSatisfied
    Public Property DateModified() As Date Implements ITradeCondition.DateModified
    Public Property PriorDateModified() As Date Implements ITradeCondition.PriorDateModified
    ''' <summary>
    ''' Plot draws CurrentLevel only when it is above zero.
    ''' </summary>
    Public Property CurrentLevel() As Double Implements ITradeCondition.CurrentLevel
    Public Property NextLevel() As Double Implements ITradeCondition.NextLevel
    Public Property [Stop]() As CStopBase Implements ITradeCondition.Stop
    Public Property StopInfo() As ITradeCondition.TypeStopInfo Implements ITradeCondition.StopInfo
    ''' <summary>
    ''' NextStep is a zero-based index into the plan's steps. ValidateCondition accepts 0 through
    ''' nTotalSteps - 1, and 0 ends the plan.
    ''' </summary>
    Public Property NextStep() As Integer Implements ITradeCondition.NextStep
    ''' <summary>
    ''' VBARule is only text here: CompareTo compares it and ConditionDescription shows it.
    ''' TestVBA_Strategy runs a compiled function found by strategy, block, step and condition, not
    ''' by this text.
    ''' </summary>
    Public Property VBARule() As String = "" Implements ITradeCondition.VBARule
    Public Property StopAlwaysActive() As Boolean Implements ITradeCondition.StopAlwaysActive
    Public Property UseOutOfSession() As Boolean Implements ITradeCondition.UseOutOfSession

    ''' <summary>
    ''' This backing field holds only the explicitly set part of Satisfied. The getter also turns
    ''' true once OrderFilled is set, so setting Satisfied to False does not clear it for a filled
    ''' order.
    ''' </summary>
    Private mbSatisfied As Boolean

    ''' <summary>
    ''' A condition is satisfied when set so, or once its order has filled.
    ''' </summary>
    Public Property Satisfied() As Boolean Implements ITradeCondition.Satisfied
        Get
            Return mbSatisfied OrElse OrderFilled
        End Get
        Set(ByVal Value As Boolean)
            mbSatisfied = Value
        End Set
    End Property

    Public Function OrderDescription(ByVal sDefaultRoute As String) As String Implements ITradePlanOrder.OrderDescription
        ' With sDefaultRoute "" (as ConditionDescription passes) and no route of its own, the
        ' route part is empty. Trim then drops the trailing space it leaves.
        Dim sRoute As String = IIf(Len(OrderRoute) > 0, OrderRoute, sDefaultRoute)
        ' The parts are joined with single spaces, the percent carrying a % sign. For example,
        ' QuantityPercent 50 puts "50%" between the action text and the type text.
        Return Trim(COrderUtils.OrderActionToString(OrderAction) & " " & QuantityPercent & "% " & COrderUtils.OrderTypeToString(OrderType) & " " & sRoute)
    End Function

    ''' <summary>
    ''' Takes over what oTradePlanOrder orders: action, type, route, time in force, quantity, the
    ''' offsets and the time limits.
    ''' </summary>
    Public Sub CopyOrderDetails(ByVal oTradePlanOrder As ITradePlanOrder) Implements ITradePlanOrder.CopyOrderDetails
        ' Only order settings are taken over. Run state (submitted, filled, numbers, dates,
        ' prices) and condition settings (type, rule, stop, next step) keep their current values.
        With oTradePlanOrder
            OrderAction = .OrderAction : OrderType = .OrderType : OrderRoute = .OrderRoute : OrderTIF = .OrderTIF
            Quantity = .Quantity : QuantityPercent = .QuantityPercent : ShowQuantity = .ShowQuantity
            StopOffsetDirection = .StopOffsetDirection : StopOffsetUnit = .StopOffsetUnit : StopOffset = .StopOffset
            LimitOffsetDirection = .LimitOffsetDirection : LimitOffsetUnit = .LimitOffsetUnit : LimitOffset = .LimitOffset
            TrailOffsetDirection = .TrailOffsetDirection : TrailOffsetUnit = .TrailOffsetUnit : TrailOffset = .TrailOffset
            DiscOffsetDirection = .DiscOffsetDirection : DiscOffsetUnit = .DiscOffsetUnit : DiscOffset = .DiscOffset
            ATRPeriods = .ATRPeriods : TimeLimit = .TimeLimit : TriggerAtTime = .TriggerAtTime : TriggerTime = .TriggerTime : AllorNone = .AllorNone
        End With
    End Sub

    Public Function ValidateOrder(ByVal nCurrentStep As Integer, ByVal nCurrentCondition As Integer, ByVal nTotalSteps As Integer, ByRef sError As String) As Boolean Implements ITradePlanOrder.ValidateOrder
        ' Step and condition indexes are zero-based, hence the +1 in the message. For example, 0
        ' and -5 fail, 100 passes, and 100.5 fails.
        If QuantityPercent <= 0 OrElse QuantityPercent > 100 Then
            sError = TL("Step %1, condition %2: the quantity must be above 0 and at most 100 percent.", nCurrentStep + 1, nCurrentCondition + 1)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' The whole condition, [Stop] included, is written as one length-prefixed serialized block by
    ''' CTradePlanTemplate.WriteObject. FromBinary reads that same form back.
    ''' </summary>
    Public Sub ToBinary(ByVal oWriter As BinaryWriter) Implements ITradeCondition.ToBinary
        CTradePlanTemplate.WriteObject(oWriter, Me)
    End Sub

    Public Sub FromBinary(ByVal oReader As BinaryReader, ByVal colStops As SortedList, ByVal oOTUtility As IOTUtility) Implements ITradeCondition.FromBinary
        ' The fields are copied onto this instance rather than replacing it, so references to this
        ' object stay valid. CopyFields reads this type's fields from the block, so the block must
        ' hold an object of this class.
        CTradePlanTemplate.CopyFields(CTradePlanTemplate.ReadObject(oReader), Me)
    End Sub

    Public Function Clone(ByVal colStops As SortedList, ByVal oOTUtility As IOTUtility) As ITradeCondition Implements ITradeCondition.Clone
        ' The copy goes through serialization, so the clone shares no objects with this condition,
        ' [Stop] included.
        Return CTradePlanTemplate.Copy(Me)
    End Function

    ''' <summary>
    ''' 0 when both conditions read the same; bInvertVBAFormulae compares script rules without regard to case.
    ''' </summary>
    Public Function CompareTo(ByVal oTradeCondition As ITradeCondition, ByVal bInvertVBAFormulae As Boolean) As Integer Implements ITradeCondition.CompareTo
        ' The descriptions are compared first, so action, percent, type, route and trigger name
        ' decide before the rule text and NextStep do. String.Compare uses the current culture
        ' here.
        Dim nCompare As Integer = String.Compare(ConditionDescription(), oTradeCondition.ConditionDescription())
        If nCompare = 0 Then nCompare = String.Compare(VBARule, oTradeCondition.VBARule, bInvertVBAFormulae)
        If nCompare = 0 Then nCompare = NextStep.CompareTo(oTradeCondition.NextStep)
        Return nCompare
    End Function

    ''' <summary>
    ''' Draws the condition's current level from the bar it was last modified on to the last bar.
    ''' </summary>
    Public Sub Plot(ByVal oDP As CNSDPBase, ByVal oSignals As CSignalsBase, ByVal oIndicators As CIndicatorLibBase, ByVal oSystemPlot As CSystemPlotBase, ByVal oDisplaySettings As INSDisplaySettings, ByVal anLongScore() As Short, ByVal anShortScore() As Short) Implements ITradeCondition.Plot
        ' Nothing is drawn without a positive level or without any bars.
        If CurrentLevel <= 0 OrElse oDP.NumRec = 0 Then Exit Sub
        Dim afValues(oDP.NumRec - 1) As Single
        ' A negative record number from FindRecordByDate is raised to 0, so the line then starts
        ' at the first bar.
        Dim nFrom As Integer = Math.Max(oDP.FindRecordByDate(DateModified), 0)
        For nRec As Integer = 0 To oDP.NumRec - 1
            ' Bars before nFrom get NaN. For example, with 10 bars and nFrom 6, bars 0–5 are NaN
            ' and bars 6–9 hold the level.
            afValues(nRec) = IIf(nRec >= nFrom, CSng(CurrentLevel), Single.NaN)
        Next
        oSystemPlot.PlotPriceIndicator(0, oDP.NumRec - 1, afValues, ColorTranslator.ToWin32(Color.Black), enuLineStyle.enDot, 1)
    End Sub

    ''' <summary>
    ''' A stop condition is tested by its stop; the stops are the charting library's, which this
    ''' condition doesn't hold, so it never breaks by itself.
    ''' </summary>
    Public Function TestStop(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal bLong As Boolean, ByVal nEntryRec As Integer, ByVal anLongAdvisor() As Short, ByVal anShortAdvisor() As Short, ByRef nExitRec As Integer, ByVal dInitialOrderLevel As Double, ByVal dRecentOrderLevel As Double, ByRef dCurrrentStopLevel As Double, ByRef dNextStopLevel As Double, ByRef bActive As Boolean, ByRef fThreshold As Single, ByRef nExitCode As Integer) As Boolean Implements ITradeCondition.TestStop
        ' nExitRec and the other ByRef outputs are left unchanged.
        Return False
    End Function

    ''' <summary>
    ''' The tick version behaves like TestStop: it returns False and leaves every ByRef argument as
    ''' it came.
    ''' </summary>
    Public Function TestTickStop(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal bLong As Boolean, ByVal nEntryRec As Integer, ByVal anLongAdvisor() As Short, ByVal anShortAdvisor() As Short, ByRef nExitRec As Integer, ByVal dInitialOrderLevel As Double, ByVal dRecentOrderLevel As Double, ByVal dCurrentClose As Double, ByRef dCurrentStopLevel As Double, ByRef dNextStopLevel As Double, ByRef fThreshold As Single, ByRef bActive As Boolean, ByRef nActiveBar As Integer) As Boolean Implements ITradeCondition.TestTickStop
        Return False
    End Function

    ''' <summary>
    ''' Outside a strategy a rule has no compiled project to run in.
    ''' </summary>
    Public Function TestVBA(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal nMode As enuMode, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal nEntryRec As Integer, ByVal anLongScore() As Short, ByVal anShortScore() As Short, ByRef nExitRec As Integer) As Boolean Implements ITradeCondition.TestVBA
        Return False
    End Function

    ''' <summary>
    ''' Runs the condition's compiled rule (CTradePlanUtils.CompileTemplate names it by strategy,
    ''' block, step and condition): the first bar from nEntryRec on where it holds is nExitRec.
    ''' </summary>
    Public Function TestVBA_Strategy(ByVal sStrategyName As String, ByVal sBlockID As String, ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal nEntryRec As Integer, ByVal anLongScore() As Short, ByVal anShortScore() As Short, ByRef nExitRec As Integer) As Boolean Implements ITradeCondition.TestVBA_Strategy
        ' The compiler is looked up by strategy and block. For example, strategy "S" and block "B"
        ' give the key "_S_B", and step 1, condition 0 then name the function after
        ' ScriptNameFix("_S_B_1_0").
        Dim sKey As String = "_" & sStrategyName & "_" & sBlockID
        Dim oCompiler As CVBCompiler = CIDE.GetInstance().GetCompiler(sKey)
        ' The function is looked up in a module whose name is "_mod" followed by this function
        ' name (see the invoke below).
        Dim sFunction As String = CIDE.ScriptNameFix(sKey & "_" & nStep & "_" & nCondition).Trim
        Dim oResult As Object = Nothing
        ' Without a compiled project there is no exit, and nExitRec keeps its incoming value.
        If oCompiler Is Nothing OrElse Not oCompiler.Compiled Then Return False
        ' The function is called with no arguments, and its return value arrives in oResult. A
        ' failed call counts as no exit.
        If Not oCompiler.InvokeIntoAssembly("_mod" & sFunction, sFunction, True, New Object() {}, oResult) Then Return False
        ' The scan is bounded by the bar count of oDP.
        Return FirstTrue(oResult, nEntryRec, oDP.NumRec, nExitRec)
    End Function

    ''' <summary>
    ''' A rule gives one value a bar, or one value for the whole series.
    ''' </summary>
    Private Shared Function FirstTrue(ByVal oResult As Object, ByVal nEntryRec As Integer, ByVal nNumRec As Integer, ByRef nExitRec As Integer) As Boolean
        ' An array result is read as one value per bar, its index being the bar number.
        If TypeOf oResult Is Array Then
            Dim aoValues As Array = CType(oResult, Array)
            ' The bound is the smaller of the bar count and the array length. For example, NumRec
            ' 100, length 80 and nEntryRec 10 scan bars 10–79; if nEntryRec is at or past the
            ' bound, nothing is scanned and the result is False.
            For nRec As Integer = nEntryRec To Math.Min(nNumRec, aoValues.Length) - 1
                ' CBool treats nonzero numbers as True and throws InvalidCastException for values
                ' it cannot convert.
                If CBool(aoValues.GetValue(nRec)) Then
                    nExitRec = nRec
                    Return True
                End If
            Next
            Return False
        End If
        ' For a single value, Nothing or False means no exit, and True means the rule holds on the
        ' entry bar itself.
        If oResult Is Nothing OrElse Not CBool(oResult) Then Return False
        nExitRec = nEntryRec
        Return True
    End Function

    Public Function ConditionDescription() As String Implements ITradeCondition.ConditionDescription
        ' An empty default route is passed, so the description shows a route only when the
        ' condition has its own.
        Dim sOrder As String = OrderDescription("")
        If ConditionType = ITradeCondition.enuConditionType.Satisfy Then Return sOrder
        If VirtualType = ITradeCondition.enuVirtualType.VBA Then Return TL("When %1: %2", VBARule, sOrder)
        ' A trigger that is not a script rule shows its stop's short name. If it has no stop, only
        ' the order text remains.
        If [Stop] IsNot Nothing Then Return TL("When %1: %2", [Stop].ShortName, sOrder)
        Return sOrder
    End Function

    Public Function ValidateCondition(ByVal nCurrentStep As Integer, ByVal nCurrentCondition As Integer, ByVal nTotalSteps As Integer, ByRef sError As String) As Boolean Implements ITradeCondition.ValidateCondition
        ' For 3 steps, NextStep 0–2 passes, while 3 fails with "there is no step 4".
        If NextStep < 0 OrElse NextStep >= nTotalSteps Then
            sError = TL("Step %1, condition %2: there is no step %3 to go to.", nCurrentStep + 1, nCurrentCondition + 1, NextStep + 1)
            Return False
        End If
        ' Only script-rule triggers need a rule, and whitespace counts as empty. A Satisfy
        ' condition passes even when VirtualType is VBA.
        If VirtualType = ITradeCondition.enuVirtualType.VBA AndAlso ConditionType <> ITradeCondition.enuConditionType.Satisfy AndAlso Len(Trim(VBARule)) = 0 Then
            sError = TL("Step %1, condition %2: the rule is empty.", nCurrentStep + 1, nCurrentCondition + 1)
            Return False
        End If
        ' The order check comes last, so sError holds only the first failure found.
        Return ValidateOrder(nCurrentStep, nCurrentCondition, nTotalSteps, sError)
    End Function

    ''' <summary>
    ''' Triggers (stops, rules) are tested on the latest data; plain orders are not.
    ''' </summary>
    Public Function NeedsCurrentData() As Boolean Implements ITradeCondition.NeedsCurrentData
        Return ConditionType <> ITradeCondition.enuConditionType.Satisfy
    End Function

End Class
