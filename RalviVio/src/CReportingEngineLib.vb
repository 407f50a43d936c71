Option Strict Off
Option Explicit On

Imports ObroVia

<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Tests")>

''' <summary>
''' The reporting engine (goReportingEngineLib): the program hands it the profile's symbols and the
''' strategy engine's run, from which the reports take their trades, and opens the report set-up
''' through it.
''' </summary>
Public Class CReportingEngineLib

    ''' <summary>
    ''' A strategy's signals over the symbol's series of a time frame; oDP is set to that series.
    ''' </summary>
    Public Delegate Function DelegateRunStrategy(ByVal sStrategy As String, ByVal sSymbol As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef oDP As CNSDPBase) As CSignalsExBase

    Private masSymbols() As String
    Private mdelRunStrategy As DelegateRunStrategy

    Public Sub Initialize(ByVal asSymbols() As String, ByVal delRunStrategy As DelegateRunStrategy)
        masSymbols = asSymbols
        mdelRunStrategy = delRunStrategy
        goReportingEngineLib = Me
    End Sub

    Friend ReadOnly Property Symbols() As String()
        Get
            Return masSymbols
        End Get
    End Property

    Friend Function RunStrategy(ByVal sStrategy As String, ByVal sSymbol As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef oDP As CNSDPBase) As CSignalsExBase
        Return mdelRunStrategy(sStrategy, sSymbol, nPeriodicity, nCompression, oDP)
    End Function

    ''' <summary>
    ''' The report set-up for the profile's strategies and time frames; its OK opens the report.
    ''' </summary>
    Public Sub ShowReportSetup(ByVal sProfilePath As String, ByVal sProfileName As String, ByVal asStrategyNames() As String, ByVal anPeriodicities() As enuPeriodicity, ByVal anCompressions() As Short, ByVal tSettings As TypeAnalyzeSettings)
        Using frm As New frmReportSetup
            frm.Initialize(sProfilePath, sProfileName, asStrategyNames, anPeriodicities, anCompressions, tSettings)
            frm.ShowDialog()
        End Using
    End Sub

End Class
