Partial Public Class frmIDE
    Inherits ObroVia.frmBase

    ''' <summary>
    ''' WithEvents lets Handles clauses attach; reassigning this field moves those handlers.
    ''' </summary>
    Friend WithEvents mnuPopupNewMeasurement As MenuItem
End Class
