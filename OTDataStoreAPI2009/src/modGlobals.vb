''' <summary>
''' Holds one public CDataStoreAPI reference that stays Nothing until assigned.
''' </summary>
Public Module modGlobals

Public goDataStore As CDataStoreAPI
End Module
