' Holds GUID strings, as Friend constants, for the assembly and for a security class, its
' interface and its event.
Option Strict Off
Option Explicit On

Module modGUIDs

    'GUIDs
    Friend Const ASSEMBLY_GUID As String = "4E18CE30-92B7-416A-8AF2-5979618CB503"
    Friend Const CSecurityClassID As String = "26577A36-8100-4e05-A0F8-9896227F86BE"
    Friend Const CSecurityInterfaceId As String = "CDB8B483-C904-45da-900F-4E46692C516A"
    Friend Const CSecurityEventID As String = "488AD37D-04DF-482a-9BE5-D60C52219204"

End Module
