' Declares the COM-visible contract for one step of a trade plan. A step holds a list of
' conditions that can be added, removed by object or index, or cleared, and tracks its quantity
' share, direction, and start and completion state with dates. Like the template, it serializes
' through a BinaryWriter and BinaryReader pair and clones with a stops collection and a utility
' object.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices

<Guid("A445CE8F-429D-4A26-B7C3-48435ED1091F")> _
Public Interface ITradeStep
    Sub ToBinary(ByVal oWriter As System.IO.BinaryWriter)
    Sub FromBinary(ByVal oReader As System.IO.BinaryReader, ByVal colStops As System.Collections.SortedList, ByVal oOTUtility As IOTUtility)
    Function Clone(ByVal colStops As System.Collections.SortedList, ByVal oOTUtility As IOTUtility) As ITradeStep
    ''' <summary>
    ''' The extra flag changes how VBA formulae take part in the comparison. The Integer result
    ''' follows CompareTo's usual sign convention.
    ''' </summary>
    Function CompareTo(ByVal oTradeStep As ITradeStep, ByVal bInvertVBAFormulae As Boolean) As Integer
    Sub AddCondition(ByVal oCondition As ITradeCondition)
    Sub RemoveCondition(ByVal oCondition As ITradeCondition)
    Sub RemoveConditionByIndex(ByVal nIndex As Integer)
    Sub RemoveAllConditions()
    Function HasFilledOrder() As Boolean
    Function HasSubmittedOrder() As Boolean
    ''' <summary>
    ''' Receives the step's position, trading-mode flags, and symbol and exchange, and reports
    ''' failure text through the ByRef sError.
    ''' </summary>
    Function Validate(ByVal nCurrentStep As Integer, ByVal nTotalSteps As Integer, ByVal bPaperBased As Boolean, ByVal bOmniPilot As Boolean, ByVal bRequireBrokerStop As Boolean, ByVal sSymbol As String, ByVal sExchange As String, ByRef sError As String) As Boolean
    Function Description() As String
    ReadOnly Property NumConditions() As Integer
    ReadOnly Property Conditions() As ITradeCondition()
    ''' <summary>
    ''' Marked Default, so step(i) returns condition i directly.
    ''' </summary>
    Default ReadOnly Property ConditionByIndex(ByVal nIndex As Integer) As ITradeCondition
    Property QuantityPercent() As Single
    Property IsLong() As Boolean
    Property Started() As Boolean
    Property Completed() As Boolean
    Property StartDate() As Date
    Property CompletedDate() As Date
End Interface
