' Holds the assembly GUID as a string constant, visible only inside this assembly.
Option Explicit On
Option Strict On

Module modGUIDs

	Friend Const ASSEMBLY_GUID As String = "FBC87283-7252-480c-AC91-D1A5FE0CC3C5"

End Module
