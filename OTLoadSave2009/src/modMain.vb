' Holds the product database file name, with a leading backslash so it can follow a directory, and
' a key path.
Option Strict On
Option Explicit On

Friend Module modMain

	'--------------------------------------------------------------------------------
	'   Constant Declarations

    Friend Const PRODUCTMDB As String = "\OT.otd"

    Friend Const PROJECT_ASSEMBLY_KEY As String = "W:\VB60\Dlls\LoadSave.snk"

End Module
