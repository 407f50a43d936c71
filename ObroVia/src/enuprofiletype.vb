' Market kind of a profile: stocks 0, futures 1, funds 2, invalid -1; the kProfileType names are
' aliases.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("90054F50-C8AE-4351-8394-CB9C7A9E521F")> _
Public Enum enuProfileType
	enuInvalid = -1
	enuStocks = 0
	enuFutures = 1
	enuFunds = 2
	kProfileTypeSTOCKS = enuStocks
	kProfileTypeFUTURES = enuFutures
	kProfileTypeFUNDS = enuFunds
End Enum
