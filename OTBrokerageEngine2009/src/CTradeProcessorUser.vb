''' <summary>
''' Plain data holder for a customer's number, name, account size, allocation percentage, and stock
''' and futures authorization flags.
''' </summary>
Class CTradeProcessorUser

    Public mnCustNum As Integer
    Public msName As String
    Public mdClientAccountSize As Double
    Public mfPercAllocation As Single
    Public mbAuthorizedStocks As Boolean
    Public mbAuthorizedFutures As Boolean

End Class
