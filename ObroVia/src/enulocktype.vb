' The level at which a symbol lock applies, 0 to 5, with zero (the current symbol) as the default.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("EFE73571-F3CA-4D16-9471-8B5E239101CC")> _
Public Enum enuLockType
	enuLockSymbolCurrent = 0
	enuLockSymbolSector = 1
	enuLockSymbolGroup = 2
	enuLockSymbolSubGroup = 3
	enuLockSymbolIndex = 4
	enuLockSymbolSymbol = 5
End Enum
