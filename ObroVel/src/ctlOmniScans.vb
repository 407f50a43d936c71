''' <summary>
''' The OmniScans control that the data feed holds as gctlOmniScans.
''' </summary>
<ComClass(ctlOmniScansClassId, ctlOmniScansInterfaceId, ctlOmniScansEventID)>
Public Class ctlOmniScans
    Inherits UserControl

End Class
