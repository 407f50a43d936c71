Option Strict Off
Option Explicit On

Imports System.Collections.Concurrent
Imports System.Threading
Imports ObroVia
Imports OTVBA2009

''' <summary>
''' Runs script calls one after another on a thread of its own: each call runs the method of that
''' name in every OmniPilot script that has it.
''' </summary>
Friend Class CScriptQueue

    Private moCalls As New BlockingCollection(Of KeyValuePair(Of String, Object()))
    Private moThread As Thread

    ''' <summary>
    ''' The program's objects, for the scripts (Nothing when the program closed).
    ''' </summary>
    Friend Sub SetOTObjects(ByVal oSignalWatch As IOTSignalWatch, ByVal oWalkForward As IOTWalkForward)
        OTOmniPilotLanguage2009._modOTInteraction.SignalWatch = oSignalWatch
        OTOmniPilotLanguage2009._modOTInteraction.WalkForward = oWalkForward
    End Sub

    Friend Sub Add(ByVal sMethod As String, ByVal aoArguments() As Object)
        SyncLock moCalls
            If moThread Is Nothing Then
                moThread = New Thread(AddressOf Run) With {.IsBackground = True, .Name = "OmniPilot script queue"}
                moThread.Start()
            End If
        End SyncLock
        moCalls.Add(New KeyValuePair(Of String, Object())(sMethod, aoArguments))
    End Sub

    ''' <summary>
    ''' Drops the calls not yet run.
    ''' </summary>
    Friend Sub Clear()
        Dim oCall As KeyValuePair(Of String, Object()) = Nothing
        Do While moCalls.TryTake(oCall)
        Loop
    End Sub

    Private Sub Run()
        For Each oCall As KeyValuePair(Of String, Object()) In moCalls.GetConsumingEnumerable()
            Execute(oCall.Key, oCall.Value)
        Next
    End Sub

    ''' <summary>
    ''' Runs sMethod in each script that has it; a script's error goes to the log.
    ''' </summary>
    Friend Sub Execute(ByVal sMethod As String, ByVal aoArguments() As Object)
        Dim sModule As String
        If goIDE Is Nothing Then Exit Sub
        For Each sFile As String In CIDE.GetScriptFiles(enumVBAScriptType.OmniPilot)
            sModule = CIDEOuterloop.GetModuleName(sFile)
            Try
                If goIDE.MethodExists(sModule, sMethod, Nothing) Then goIDE.Invoke(sModule, sMethod, aoArguments)
            Catch ex As Exception
                modOTError.LogError(ex, Err.Number, Err.Description, sModule & "." & sMethod & vbCrLf & ex.StackTrace, False)
            End Try
        Next
    End Sub

End Class
