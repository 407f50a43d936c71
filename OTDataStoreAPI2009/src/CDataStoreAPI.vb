''' <summary>
''' The data store's programming interface that CDataStoreLib opens at the program's start
''' (Initialize) and releases when it closes (Dispose).
''' </summary>
Public Class CDataStoreAPI
    Implements IDisposable

    Public Sub Initialize()
        ObroVia.modOTError.Log("{0}: data store opened.", PROJECT_NAME)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ObroVia.modOTError.Log("{0}: data store closed.", PROJECT_NAME)
    End Sub

End Class
