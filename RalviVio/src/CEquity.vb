Option Strict Off
Option Explicit On

''' <summary>
''' The portfolio equity report that frmSymbolReport can be given (enuReportTypes.Equity); it shows
''' no symbol report of its own.
''' </summary>
Public Class CEquity
End Class
