' Declares project name, short name, namespace and log file name as constants visible only inside
' this assembly.
Option Strict On
Option Explicit On

Module modMain

	Friend Const PROJECT_NAME As String = "RT Stocks Strategy Library"
	Friend Const PROJECT_NAME_SHORT As String = "RTStocksStrategy"

	Friend Const PROJECT_NAMESPACE As String = "OTRTStocksStrategy2009"
	Friend Const LOGFILE As String = "OT.log"

End Module
