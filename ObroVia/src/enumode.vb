' Application modes 0 to 15, where many names are aliases sharing one value; for example eSim,
' SimTrade and enuModeTestProfile all equal 10.
Option Strict Off
Option Explicit On
<System.Runtime.InteropServices.Guid("41FE21DA-26D3-4F20-8FB9-9EBB899B1E12")> _
Public Enum enuMode
	STARTUP_MODE = 0
	REAL_MODE = 1
	LAB_MODE = 2
	GAME_MODE = 3
	AUTO_MODE = 4
	WELCOME_MODE = 5
	MARKET_MODE = 6
	SIGNALS_MODE = 7
	TRADES_MODE = 8
	REMOTE_MODE = 9
	SIMULATION_MODE = 10
	HOT_STRATEGY_FINDER_MODE = 11
	''' <summary>
	''' Enum.ToString on a value shared by several names can return any of those names, so compare
	''' these values numerically, not as text.
	''' </summary>
	eAuto = AUTO_MODE
	eSim = SIMULATION_MODE
	SimTrade = SIMULATION_MODE
	enuModeTestProfile = SIMULATION_MODE
	SimLog = LAB_MODE
	enuModeGameSim = GAME_MODE
	CodeGee = 12
	DATA = 13
	SimNews = 14
	enuModeProfilerManager = 15
End Enum
