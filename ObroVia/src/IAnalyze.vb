' Declares read access to analysis results for one symbol. Callers query signal, pattern and
' current-signal data for a given periodicity and compression. BacktestOutOfDate is a flag beside
' the symbol identity.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("97815726-108A-40EC-935C-CCBC30D3A2C9")> _
Public Interface IAnalyze

#Region "Properties"

    ReadOnly Property Symbol As String
    ReadOnly Property Country As String
    ReadOnly Property Exchange As String
    ReadOnly Property SymbolType As enuSymbolType
    ReadOnly Property BacktestOutOfDate As Boolean

#End Region

#Region "Methods"

    ''' <summary>
    ''' All results come back ByRef. Each signal has a value and an advance number for the current
    ''' and previous bar, then unmasked signals for both bars, then the strategy name.
    ''' </summary>
    Sub GetSignalInfo(ByVal nPeriodicity As enuPeriodicity, _
                      ByVal nCompression As Short, _
                      ByRef lSignalCurrent As Integer, _
                      ByRef nCurrentAdv As Short, _
                      ByRef lSignalPreviousBar As Integer, _
                      ByRef nPreviousAdv As Short, _
                      ByRef nSignalCurrentUnMasked As Integer, _
                      ByRef nSignalPreviousUnMasked As Integer, _
                      ByRef sStrategy As String)

    ''' <summary>
    ''' The pattern array is ByRef, so the implementation can allocate or resize it for the caller.
    ''' </summary>
    Sub GetPatternInfo(ByVal nPeriodicity As enuPeriodicity, _
                       ByVal nCompression As Short, _
                       ByRef oPatternInfo() As TypePatternInfo)

    Function CurrentSignal(ByVal nPeriodicity As enuPeriodicity, _
                           ByVal nCompression As Short) As Integer

#End Region

End Interface
