''' <summary>
''' Callback contract for a named listener that receives analysis results for one security,
''' periodicity, compression and profile.
''' </summary>
<System.Runtime.InteropServices.Guid("FC12F06A-CC24-4E23-B3FB-0CAAB0D46801")> _
Public Interface INSAnalyzeNotify
    ReadOnly Property Name() As String
    ''' <summary>
    ''' Passes the current and previous signal and adv values for a named strategy, along with the
    ''' current and previous OP signals.
    ''' </summary>
    Sub NotifyVote(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sProfile As String, ByVal sStrategy As String, ByVal nCurrentSignal As Integer, ByVal nCurrentAdv As Short, ByVal nPreviousSignal As Integer, ByVal nPreviousAdv As Short, ByVal nCurrentSignalOP As Integer, ByVal nPreviousSignalOP As Integer)
    ''' <summary>
    ''' tPatternInfo is a ByRef array, so the receiver may modify or reallocate it.
    ''' </summary>
    Sub NotifyPattern(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sProfile As String, ByRef tPatternInfo() As TypePatternInfo)

End Interface
