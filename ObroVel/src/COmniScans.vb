''' <summary>
''' The OmniScans component that the program holds as goOmniScans (001 modMain).
''' </summary>
<ComClass(COmniScansClassId, COmniScansInterfaceId, COmniScansEventID)>
Public Class COmniScans

End Class
