' Holds one fixed GUID string as a Friend constant, readable only within this assembly.
Option Strict Off
Option Explicit On

Friend Module modGUIDs
    Friend Const ASSEMBLY_GUID As String = "3EE5B027-8B97-422D-9A14-466949EC5508"
End Module
