' Real-time connection states where 1 is success and -1 is failure, unlike enuErrorCode, whose
' success is 0; 0 here means not initialized, which is also the default of an unset value.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("119CCFEB-490B-4F03-AADD-50D27FBBE5CA")> _
Public Enum enuRTStatusCode
	enuRTFailure = -1
	enuRTNotInitialized = 0
	enuRTSuccess = 1
	enuRTServerClosed = 2
	enuRTLogoff = 3
	enuRTLogonFailed = 4
	enuRTLogonOK = 5
	enuRTMaxConnectionsReached = 6
	enuRTUserNotFound = 7
	enuRTPasswordNotFound = 8
	enuRTSymbolNotFound = 9
	enuRTTimeout = 10
	enuRTConnectFailed = 11
	enuRTInitializePending = 12
	enuRTDisconnected = 13
	enuRTReconnecting = 14
End Enum
