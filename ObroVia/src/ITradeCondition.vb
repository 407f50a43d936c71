' A condition inside a trade plan, extending ITradePlanOrder; it can be an order, a stop, or an
' indicator, system or VBA rule. It is tested against price data, plotted, described, validated
' and serialized. It writes through a BinaryWriter and reads back with a stop list and utility
' object, the same pair Clone needs. The test functions return a Boolean and pass exit record,
' stop levels and active state back through ByRef arguments.
Option Explicit On
Option Strict On

Imports System.IO

<System.Runtime.InteropServices.Guid("ECBC88E6-F72A-409F-AAC3-8E61D4215517")>
Public Interface ITradeCondition
    Inherits ITradePlanOrder

    Sub ToBinary(ByVal oWriter As BinaryWriter)

    ''' <summary>
    ''' Needs the same colStops and oOTUtility as Clone, so a reader must have both available before
    ''' it can rebuild a condition.
    ''' </summary>
    Sub FromBinary(ByVal oReader As BinaryReader, ByVal colStops As SortedList, ByVal oOTUtility As IOTUtility)

    Sub Plot(ByVal oDP As CNSDPBase, ByVal oSignals As CSignalsBase, ByVal oIndicators As CIndicatorLibBase, ByVal oSystemPlot As CSystemPlotBase, ByVal oDisplaySettings As INSDisplaySettings, ByVal anLongScore() As Short, ByVal anShortScore() As Short)

    Function Clone(ByVal colStops As SortedList, ByVal oOTUtility As IOTUtility) As ITradeCondition

    Function CompareTo(ByVal oTradeCondition As ITradeCondition, ByVal bInvertVBAFormulae As Boolean) As Integer

    ''' <summary>
    ''' Bar-based stop test: nExitRec, both stop levels, bActive, fThreshold and nExitCode are
    ''' ByRef, so the call can write back to all of them alongside the Boolean result.
    ''' </summary>
    Function TestStop(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal bLong As Boolean, ByVal nEntryRec As Integer, ByVal anLongAdvisor() As Short, ByVal anShortAdvisor() As Short, ByRef nExitRec As Integer, ByVal dInitialOrderLevel As Double, ByVal dRecentOrderLevel As Double, ByRef dCurrrentStopLevel As Double, ByRef dNextStopLevel As Double, ByRef bActive As Boolean, ByRef fThreshold As Single, ByRef nExitCode As Integer) As Boolean

    ''' <summary>
    ''' Tick variant of TestStop: it adds dCurrentClose and an nActiveBar output, drops nExitCode,
    ''' and puts fThreshold before bActive, so a TestStop call cannot be reused positionally.
    ''' </summary>
    Function TestTickStop(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal bLong As Boolean, ByVal nEntryRec As Integer, ByVal anLongAdvisor() As Short, ByVal anShortAdvisor() As Short, ByRef nExitRec As Integer, ByVal dInitialOrderLevel As Double, ByVal dRecentOrderLevel As Double, ByVal dCurrentClose As Double, ByRef dCurrentStopLevel As Double, ByRef dNextStopLevel As Double, ByRef fThreshold As Single, ByRef bActive As Boolean, ByRef nActiveBar As Integer) As Boolean

    Function TestVBA(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal nMode As enuMode, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal nEntryRec As Integer, ByVal anLongScore() As Short, ByVal anShortScore() As Short, ByRef nExitRec As Integer) As Boolean

    Function TestVBA_Strategy(ByVal sStrategyName As String, ByVal sBlockID As String, ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal nEntryRec As Integer, ByVal anLongScore() As Short, ByVal anShortScore() As Short, ByRef nExitRec As Integer) As Boolean

    Function ConditionDescription() As String

    Function ValidateCondition(ByVal nCurrentStep As Integer, ByVal nCurrentCondition As Integer, ByVal nTotalSteps As Integer, ByRef sError As String) As Boolean

    Function NeedsCurrentData() As Boolean

    ''' <summary>
    ''' Serializable description of a stop, with parameter names and values held as parallel arrays
    ''' counted by nNumParams.
    ''' </summary>
    <Serializable()> Structure TypeStopInfo
        Dim sName As String
        Dim nNumParams As Integer
        Dim asParamNames() As String
        Dim afParamValues() As Single
        Dim nEntryCalcOption As INSStops.enuEntryCalcOptions
        Dim bUseClosePrice As Boolean
        Dim nUnit As enuPriceUnit
    End Structure

#Region "Enumurations"


    ''' <summary>
    ''' Bit flags: enuBoth is enuVirtual Or enuOrder (1 Or 2 = 3), Stop is 4 and Satisfy is 8, so
    ''' values can be combined and tested with And; Virtual is an alias of enuVirtual.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("D1D44B7D-0D15-4238-976C-51EB465A825D")>
    Enum enuConditionType
        enuUndefined = 0
        enuVirtual = &H1
        enuOrder = &H2
        enuBoth = &H3
        Virtual = enuVirtual
        [Stop] = &H4
        Satisfy = &H8
    End Enum


    ''' <summary>
    ''' Plain values rather than flags: enuVBA is 3, equal to enuIndicator Or enuSystem, so compare
    ''' with = rather than And; enuNone is -1, and Stop and VBA are aliases.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("386F35CF-37CC-429F-A658-534068FF6A8E")>
    Enum enuVirtualType
        enuNone = -1
        enuStop = 0
        enuIndicator = &H1
        enuSystem = &H2
        enuVBA = &H3
        [Stop] = enuStop
        VBA = enuVBA
    End Enum

#End Region

#Region "Properties"


    Property ConditionType() As enuConditionType

    Property VirtualType() As enuVirtualType

    Property ConditionMet() As Boolean

    Property UseInitialOrderLevel() As Boolean

    Property Satisfied() As Boolean

    Property DateSatisfied() As Date

    Property DateModified() As Date

    Property PriorDateModified() As Date

    Property CurrentLevel() As Double

    Property NextLevel() As Double

    Property [Stop]() As CStopBase

    Property StopInfo() As TypeStopInfo

    Property NextStep() As Integer

    Property VBARule() As String

    Property StopAlwaysActive() As Boolean

    Property UseOutOfSession() As Boolean

#End Region
End Interface
