Module modGlobals

 'These are  members that need to be Declared in Globals module:8/20/03
    'new vars - defined in GST95
    Public gsProductINI As String
    Public gsWinSysDir As String
    Public gsWinDir As String
    Public gsWinDrive As String
    Public gsTempDir As String
    Public gsProductDir As String
    Public gsAppPath As String   'drive/path containing tips.ot
    Public gsCommonDir As String
    'from Pub.Bas...
    'OLD WAY - MAY USE NEVER if possible
    Public goMouse As New CBusy
    Public goSecurity As New CSecurityEx
    Public goDBEngine As New DAO.DBEngine

End Module
