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

End Interface
