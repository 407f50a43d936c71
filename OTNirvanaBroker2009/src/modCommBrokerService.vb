' Defines the broker protocol's wire codes: a protocol version, plus Byte-sized code sets for
' commands sent to the broker, notifications sent back, and the data fields of login, order,
' position, symbol and account messages. Members without an explicit value take the previous value
' plus one. The code blocks chain together: each block's enuUser equals the first code of another
' block, from &HD up to &H5D.
Option Explicit On
Public Module modCommBrokerService
    ''' <summary>
    ''' Parses to Major 2006 and Minor 4, and Build and Revision stay unset (-1).
    ''' </summary>
    Public BROKER_COMM_PROTOCOL As System.Version = New System.Version("2006.4")
    ''' <summary>
    ''' Only this enum is Integer-backed, while the others are declared As Byte.
    ''' </summary>
    Enum enuBrokerService
        enuAll = 1
        enuOrderServer = 2
        enuPositionServer = 3
        enuAccountServer = 4
        enuQuotesServer = 5
    End Enum
    Enum enuBrokerCommandV2 As Byte
        enuSendOrderNotifications = &H5C
        enuUser = &H5D
    End Enum
    ''' <summary>
    ''' Counting up from enuLogin = 13 gives enuUser = 32 (&amp;H20), which is where
    ''' enuServerCommand starts.
    ''' </summary>
    Enum enuBrokerCommand As Byte
        enuLogin = &HD
        enuLogout
        enuPlaceOrder
        enuGetOpenOrders
        enuGetHistOrders
        enuCancelOpenOrder
        enuCancelAllOpenOrders
        enuCancelAllOpenOrdersByAccount
        enuGetOpenPositions
        enuGetHistPositions
        enuRemoveHistPosition
        enuUpdateHistPosition
        enuGetAccounts
        enuGetGameAccount
        enuAddAccount
        enuResetAccount
        enuDeleteAccount
        enuSetDefaultAccount
        enuQuote
        enuUser
    End Enum
    Enum enuServerCommandV2 As Byte
        enuOrderNotification = &H5D
    End Enum
    Enum enuServerCommand As Byte
        enuOrderAcknowledged = &H20
        enuOrderSubmitted
        enuOrderExecuted
        enuOpenOrderRemoved
        enuHistOrderAdded
        enuHistOrderRemoved
        enuOpenPositionUpdated
        enuOpenPositionAdded
        enuOpenPositionRemoved
        enuHistPositionAdded
        enuHistPositionRemoved
        enuAccountUpdated
        enuUser
    End Enum
    Enum enuLoginData As Byte
        enuStatus = &H2C
        enuErrorMessage
        enuCustNum
        enuCookie
        enuNirvanaID
        enuPassword
        enuGameID
        enuProduct
        enuProductVersion
        enuComputerID
        enuLibVersion
        enuProtocolVersion
        enuOSVersion
        enuUser
    End Enum
    ''' <summary>
    ''' Runs from 66 to enuUser = 80 (&amp;H50), which is where enuPositionData begins.
    ''' </summary>
    Enum enuOrderData As Byte
        enuStatus = &H42
        enuErrorMessage
        enuNumOrders
        enuOrderBinary
        enuOrderType
        enuOrderAction
        enuOrderEvent
        enuOrderTIF
        enuOrderRoute
        enuOrderQuantity
        enuOrderNumber
        enuOrderToken
        enuStopPrice
        enuLimitPrice
        enuUser
    End Enum
    Enum enuPositionData As Byte
        enuStatus = &H50
        enuErrorMessage
        enuNumPositions
        enuPositionBinary
        enuUser
    End Enum
    ''' <summary>
    ''' Runs from 84 to enuUser = 92 (&amp;H5C), the value of enuSendOrderNotifications.
    ''' </summary>
    Enum enuSymbolData As Byte
        enuSymbol = &H54
        enuCountry
        enuExchange
        enuSymbolType
        enuPriceFactor
        enuMargin
        enuPeriodicity
        enuCompression
        enuUser
    End Enum
    Enum enuAccountData As Byte
        enuStatus = &H39
        enuErrorMessage
        enuNumAccounts
        enuAccountBinary
        enuAccountName
        enuCurrentCash
        enuAccountMargin
        enuComissions
        enuDefault
        enuUser
    End Enum
End Module
