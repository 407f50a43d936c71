' Result codes for connection, login, data-server and setup calls: zero is the only success value
' and every failure is a distinct negative number, so a caller can detect failure with a sign test
' (< 0). The type carries a fixed Guid because it is exposed through COM interop.
Option Strict Off
Option Explicit On
''' <summary>
''' The Guid fixes the identity COM sees for this enum; changing it makes COM treat it as a
''' different type.
''' </summary>
<System.Runtime.InteropServices.Guid("68D51B7B-1053-46E8-8A65-9D8961EFAD2A")> _
Public Enum enuErrorCode
	enuSuccess = 0
	enuErrorServerBusy = -1
	enuErrorTooManyConnections = -2
	enuErrorAlreadyConnected = -3
	enuErrorWrongUserName = -4
	enuErrorWrongPassword = -5
	enuErrorWrongUserNamePassword = -6
	enuErrorClosedByAdmin = -7
	enuErrorServerNotAvailable = -8
	enuErrorNotEntitled = -9
	enuErrorAddressChange = -10
	enuErrorNotEndOfDay = -11
	enuErrorNotConnected = -12
	enuErrorMemoryAlloc = -13
	enuErrorNotSupported = -14
	enuErrorNotInitialized = -15
	enuErrorInvalidParam = -16
	enuErrorInvalidHostAddress = -17
	enuErrorConnRefused = -18
	enuErrorWinsock = -19
	enuErrorProxy = -20
	enuErrorServerClosed = -21
	enuErrorTooManySymbols = -22
	enuErrorInvalidSymbol = -23
	enuErrorConnectTimeout = -24
	enuErrorLoginCancelledByUser = -25
	enuErrorInvalidProgID = -26
	enuErrorUnknown = -27
	
	enuErrorAccountViolation = -28
	enuErrorBadResponse = -29
	enuErrorBadData = -30
	enuErrorFatal = -31
	enuErrorComponentNotRegistered = -32
	enuErrorPasswordLockedTooManyLoginFailures = -33
	enuErrorPasswordExpired = -34
	enuErrorAccessDenied = -35
	enuErrorAPINotInstalled = -36
	enuErrorAPIInstallationCorrupted = -37
	enuErrorAPIIncorrectVersion = -38
	enuErrorUserWorkOffline = -39
	enuErrorAPIInstallationEnforced = -40
	enuErrorProgramaticDisconnect = -41
	enuErrorBadProductId = -42
	enuErrorSlaveRetryingConnection = -43
	'these are coming from the data pump
	
	enuErrorDisconnectedFromStreamingServer = -44
	enuErrorDisconnectedFromHistoryServer = -45
	
	''' <summary>
	''' Streaming and history codes come in pairs, with the streaming code one above its history
	''' partner, as with -44/-45 and -46/-47; the pattern holds down to -58/-59.
	''' </summary>
	enuErrorStreamingServerConnection = -46
	enuErrorHistoryServerConnection = -47
	
	enuErrorStreamingServerCRC = -48
	enuErrorHistoryServerCRC = -49
	
	enuErrorStreamingServerDropPacket = -50
	enuErrorHistoryServerDropPacket = -51
	
	enuErrorStreamingServerDataLen = -52
	enuErrorHistoryServerDataLen = -53
	
	enuErrorStreamingServerDropRequestOut = -54
	enuErrorHistoryServerDropRequestOut = -55
	
	enuErrorStreamingServerDropRequestIn = -56
	enuErrorHistoryServerDropRequestIn = -57
	
	enuErrorStreamingServerSlaveRetryConnection = -58
	enuErrorHistoryServerSlaveRetryConnection = -59
	
	enuErrorStreamingServerServerFull = -60
	''' <summary>
	''' History server-full jumps to -70, so -61 through -69 are unused and the later pairs sit at
	''' -71/-72 and -73/-74; past -60 a history code cannot be found by subtracting one from its
	''' streaming code.
	''' </summary>
	enuErrorHistoryServerServerFull = -70
	
	enuErrorStreamingServerStackFull = -71
	enuErrorHistoryServerStackFull = -72
	
	enuErrorStreamingServerUnknown = -73
	enuErrorHistoryServerUnknown = -74
	
	enuErrorSetServerInsterestTimeout = -75
End Enum
