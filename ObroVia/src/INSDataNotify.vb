''' <summary>
''' Callback contract for a named listener that is notified of bars for a security at a given
''' periodicity and compression.
''' </summary>
<System.Runtime.InteropServices.Guid("18BF5C48-A7DE-4313-99D7-318999E6EB92")> _
Public Interface INSDataNotify

    ReadOnly Property Name() As String
    Sub NotifyBars(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)

End Interface
