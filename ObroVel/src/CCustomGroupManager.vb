''' <summary>
''' The manager of the user's custom symbol groups that the data feed holds as goGroupsManager.
''' </summary>
<ComClass(CCustomGroupManagerClassId, CCustomGroupManagerInterfaceId, CCustomGroupManagerEventID)>
Public Class CCustomGroupManager

End Class
