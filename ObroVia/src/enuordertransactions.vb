' Order actions 1 to 7; enuBuy, enuSell and enuNoPosition are aliases of 1, 2 and 5, while
' enuNoAction is a separate value, 7.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("DABF04FB-C188-4132-9046-F60B1040E2AF")> _
Public Enum enuOrderTransactions
	enuOrderTransactionsBuy = 1
	enuOrderTransactionsSell = 2
	enuOrderTransactionsSellShort = 3
	enuOrderTransactionsCover = 4
	enuOrderTransactionsNone = 5
	enuOrderTransactionsInLong = 6
	enuBuy = enuOrderTransactionsBuy
	enuSell = enuOrderTransactionsSell
	enuNoPosition = enuOrderTransactionsNone
	enuNoAction = 7
End Enum
