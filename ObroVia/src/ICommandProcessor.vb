' Declares the dispatcher for application commands. ProcessGeneralCommand takes a command id with
' untyped data. PerformSymbolCommand runs one combined operation on a symbol in a list and group,
' and its Boolean flags switch each step on or off.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("3635820A-64F5-4B97-A539-0B544020D065")> _
Public Interface ICommandProcessor

#Region "Methods"

    ''' <summary>
    ''' oData is Object, so its expected type depends on nCommand.
    ''' </summary>
    Sub ProcessGeneralCommand(ByVal nCommand As enuCommandId, ByVal oData As Object)

    ''' <summary>
    ''' Every step is requested through a flag: copying fields, on-demand or full data download,
    ''' analysis, strategies, patterns, a forced backtest, group statistics, caching and indicator
    ''' columns. nTrainingPass is passed alongside these flags.
    ''' </summary>
    Sub PerformSymbolCommand(ByVal sList As String, _
                             ByVal sGroup As String, _
                             ByVal sSymbol As String, _
                             ByVal sCountry As String, _
                             ByVal sExchange As String, _
                             ByVal nSymbolType As enuSymbolType, _
                             ByVal nPeriodicity As enuPeriodicity, _
                             ByVal nCompression As Short, _
                             ByVal bCopyFields As Boolean, _
                             ByVal bDataOnDemandOnly As Boolean, _
                             ByVal bDataDownload As Boolean, _
                             ByVal bAnalyze As Boolean, _
                             ByVal bRTAnalyzeAsNeeded As Boolean, _
                             ByVal bRunStrategies As Boolean, _
                             ByVal bRunPatterns As Boolean, _
                             ByVal bForceBT As Boolean, _
                             ByVal bCalcGroupStats As Boolean, _
                             ByVal bCacheData As Boolean, _
                             ByVal bCalcIndicatorColumns As Boolean, _
                             ByVal nTrainingPass As enuNeuralNetworkPass)

#End Region

End Interface
