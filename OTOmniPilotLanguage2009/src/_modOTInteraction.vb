Option Strict Off
Option Explicit On

''' <summary>
''' What OmniPilot scripts reach of the running program: its signal watch and walk-forward
''' objects, set by OmniPilot's script queues while the program runs.
''' </summary>
Public Module _modOTInteraction

    Public SignalWatch As ObroVia.IOTSignalWatch
    Public WalkForward As ObroVia.IOTWalkForward

    ''' <summary>
    ''' Forgets the program's objects when the program closes.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Sub _TerminateRemoting()
        SignalWatch = Nothing
        WalkForward = Nothing
    End Sub

    ''' <summary>
    ''' Drops what scripts subscribed to: the program's objects and the brokerage.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Sub _UnsubscribeNotifications()
        _TerminateRemoting()
        Broker._TerminateBrokerage()
    End Sub

    ''' <summary>
    ''' Releases all the language holds, as OmniPilot ends.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Sub _TerminateOmniPilotLanguage()
        _UnsubscribeNotifications()
        OmniPilot._TerminateOTSubscribe()
        _CMisc._TerminateNSData()
    End Sub

End Module

''' <summary>
''' The program's brokerage, for scripts that trade.
''' </summary>
Public Module Broker

    Public Brokerage As ObroVia.INSBrokerage

    <CLSCompliant(False)> _
    Public Sub _TerminateBrokerage()
        Brokerage = Nothing
    End Sub

End Module

''' <summary>
''' The symbols scripts asked the program to watch.
''' </summary>
Public Module OmniPilot

    Public ReadOnly Subscriptions As New List(Of String)

    <CLSCompliant(False)> _
    Public Sub _TerminateOTSubscribe()
        SyncLock Subscriptions
            Subscriptions.Clear()
        End SyncLock
    End Sub

End Module

''' <summary>
''' Helpers every OmniPilot script sees unqualified.
''' </summary>
Public Module _CMisc

    ''' <summary>
    ''' How much an entry of the action log matters.
    ''' </summary>
    Public Enum enuLogImportance
        Low = 0
        Medium = 1
        High = 2
    End Enum

    ''' <summary>
    ''' Values scripts keep between calls, by name.
    ''' </summary>
    Public ReadOnly NSData As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    <CLSCompliant(False)> _
    Public Sub _TerminateNSData()
        SyncLock NSData
            NSData.Clear()
        End SyncLock
    End Sub

    <CLSCompliant(False)> _
    Public Sub _CollectGarbage()
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

End Module
