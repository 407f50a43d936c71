Option Strict Off
Option Explicit On

''' <summary>
''' A trade plan: the rules that turn entry signals into orders.
''' </summary>
Public Interface ITradePlan

    Enum enuEntryType
        UseLongPlan = 0
        UseShortPlan = 1
        UseBoth = 2
    End Enum

    Enum enuEntry
        [Long] = 0
        [Short] = 1
    End Enum

    Enum enuValidationError
        None = 0
    End Enum

    Enum TradePlanState
        Inactive = 0
        Active = 1
    End Enum

    Structure TypeTradePlanState
        Public nState As TradePlanState
    End Structure

    Property Started() As Boolean

    Property Completed() As Boolean

    ReadOnly Property StartDate() As Date

    ''' <summary>
    ''' Index of the step now being worked, into Steps.
    ''' </summary>
    Property CurrentStep() As Integer

    Property PreviousStep() As Integer

    ''' <summary>
    ''' The price of the plan's first filled order; 0 before any fill.
    ''' </summary>
    Property InitialOrderLevel() As Double

    Property InitialQuantity() As Single

    ReadOnly Property NumSteps() As Integer

    ReadOnly Property Steps() As ITradeStep()

    Default ReadOnly Property StepByIndex(ByVal nIndex As Integer) As ITradeStep

    Function GetRecentOrderLevel(ByVal oDP As CNSDPBase, ByVal nRec As Integer) As Double

End Interface
