' Declares the COM-visible contract for one order inside a trade plan. It covers the order's
' description, copying, and validation, plus the properties that hold its lifecycle flags, broker
' identifiers, type, route and time in force, quantity, offset settings, and execution history.
' Offsets are split into a numeric amount plus separate direction and unit settings for the stop,
' limit, trail and disc variants.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices

<Guid("4E71BE40-9CAD-4661-8A35-74A918B8F1BA")> _
Public Interface ITradePlanOrder
	''' <summary>
	''' Takes the default route as input, so the description can be built even when the order has no
	''' route of its own.
	''' </summary>
	Function OrderDescription(ByVal sDefaultRoute As String) As String
	''' <summary>
	''' Fills this order's settings from another instance of the same interface.
	''' </summary>
	Sub CopyOrderDetails(ByVal oTradePlanOrder As ITradePlanOrder)
	''' <summary>
	''' Returns True or False, and hands any message back through the ByRef sError. The step and
	''' condition numbers, together with the total step count, place the order within its plan.
	''' </summary>
	Function ValidateOrder(ByVal nCurrentStep As Integer, ByVal nCurrentCondition As Integer, ByVal nTotalSteps As Integer, ByRef sError As String) As Boolean
	Property OrderSubmitted() As Boolean
    Property OrderFilled() As Boolean
    Property OrderError() As Boolean
    Property OrderNumber() As String
	Property OrderToken() As String
	Property OrderEvent() As IOrder.enuOrderEvent
	Property OrderAction() As IOrder.enuOrderAction
	Property OrderType() As IOrder.enuOrderType
	Property OrderRoute() As String
	Property OrderTIF() As IOrder.enuTimeInForce
	Property Quantity() As Single
	Property QuantityPercent() As Single
	Property ShowQuantity() As Integer
	Property StopOffsetDirection() As IOrder.enuOffsetDirection
	Property StopOffsetUnit() As IOrder.enuOffsetUnit
	Property LimitOffsetDirection() As IOrder.enuOffsetDirection
	Property LimitOffsetUnit() As IOrder.enuOffsetUnit
	Property TrailOffsetDirection() As IOrder.enuOffsetDirection
	Property TrailOffsetUnit() As IOrder.enuOffsetUnit
	Property DiscOffsetDirection() As IOrder.enuOffsetDirection
	Property DiscOffsetUnit() As IOrder.enuOffsetUnit
	Property StopOffset() As Double
    Property TrailOffset() As Double
	Property DiscOffset() As Double
	Property LimitOffset() As Double
	Property ATRPeriods() As Integer
	Property DateSubmitted() As Date
    Property DateExecuted() As Date
    Property SubmittedPrice() As Double
    Property SubmittedStopPrice() As Double
	Property ExecutedPrice() As Double
	Property TimeLimit() As Integer
    Property Adjusting() As Boolean
	Property AdjustedOffset() As Double
	Property ReplacePlaced() As Boolean
	Property TriggerAtTime() As Boolean
	Property AllorNone() As Boolean
	Property TriggerTime() As Date
End Interface
