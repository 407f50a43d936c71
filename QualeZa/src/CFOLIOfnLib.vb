Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' The library as the program sees it: it opens the FOLIOfn account window, handing it the
''' program's focus list (oBrokerComm), its symbols (oSymbol) and its settings database (sINIPath).
''' </summary>
<ComClass(CFOLIOfnLibClassId, CFOLIOfnLibInterfaceId)> _
Public Class CFOLIOfnLib

  Public Sub ShowFolioManager(ByVal oBrokerComm As INSBrokerComm, ByVal oSymbol As INSSymbol, ByVal sINIPath As String)
    goBrokerComm = oBrokerComm
    goSymbol = oSymbol
    gsINIPath = sINIPath
    If goFolioManager Is Nothing Then goFolioManager = New frmFolioView
    goFolioManager.Show()
    goFolioManager.Activate()
  End Sub

End Class
