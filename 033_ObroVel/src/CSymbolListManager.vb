''' <summary>
''' The symbol lists of OmniScans and the screening rules saved with them, held as goSymbolListManager.
''' </summary>
<ComClass(COS_SymbolListMgrClassId, COS_SymbolListMgrInterfaceId, COS_SymbolListMgrEventID)>
Public Class CSymbolListManager

End Class
