' Outcome of placing an order, where 0 is the only success; nonzero covers both reason codes (1–7)
' and pending states (8–10), so a nonzero value does not by itself mean the order was refused.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("B7634CEB-6A0C-403D-BAE5-1C589A2D06D7")> _
Public Enum enuPlaceOrderResult
	enuPlaceOrderResultSuccess = 0
	enuPlaceOrderResultUnknownError = 1
	enuPlaceOrderResultUnknownSymbol = 2
	enuPlaceOrderResultNotEnoughMoney = 3
	enuPlaceOrderResultInvalidOrder = 4
	enuPlaceOrderResultCantShort = 5
	enuPlaceOrderResultNotUpTick = 6
	enuPlaceOrderResultRejected = 7
	enuPlaceOrderResultPendingSubmit = 8
	enuPlaceOrderResultPendingCancel = 9
	enuPlaceOrderResultPreSubmitted = 10
End Enum
