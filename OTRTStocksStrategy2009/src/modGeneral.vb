' Exposes the trace text file name as a public constant, usable outside this assembly.
Option Explicit On
Option Strict On

Module modGeneral

	Public Const VBTRACETXTFILE As String = "RtStocksStrategy.txt"

End Module
