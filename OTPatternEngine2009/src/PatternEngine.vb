' Exposes the pattern tool window to COM clients through a thin wrapper. LoadPatternManager
' creates the window on first use and initializes it once, then shows it. AnalyzePatternForSymbol
' and PlotPatterns forward to the window and quietly do nothing until LoadPatternManager has
' created it. Dispose shuts the window down and clears the shared goPatternTool reference, so a
' later LoadPatternManager starts over with a new window.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports OTPatternTool2009
Imports ObroVia
Imports ObroVia.modOTError

''' <summary>
''' The two GUIDs fix the COM class and interface identities, so registered clients keep binding to
''' this class across builds.
''' </summary>
<ComClass("69ECC411-19ED-4D95-A2B0-9DEFA66D2BF6", "80D5EE13-EB10-49F8-BA53-5B1E53F66273")> _
Public Class CPatternTool
Private moPatternTool As frmPatternTool
Private moPatternToolLib As CPatternToolLib

''' <summary>
''' Shutdown runs before the reference is dropped so the window can release its resources.
''' goPatternTool is cleared even when no window exists.
''' </summary>
Public Sub Dispose()
    Dim sOTError As String = String.Empty
    Try
        If moPatternTool IsNot Nothing Then
            moPatternTool.Shutdown()
            moPatternTool = Nothing
        End If
        goPatternTool = Nothing

    Catch oExc As Exception When FilterNativeException(Marshal.GetExceptionPointers, sOTError)
        LogError(oExc, Err.Number, Err.Description, oExc.StackTrace & vbCrLf & vbCrLf & _
                 "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOTError, False)
    End Try
End Sub

''' <summary>
''' The window and the library object are created together, so moPatternToolLib is set whenever
''' moPatternTool is.
''' </summary>
Public Sub LoadPatternManager(ByVal oWalkForward As IOTWalkForward, _
                              ByVal oSignalWatch As IOTSignalWatch)
    Dim sOTError As String = String.Empty
    Try
        If moPatternTool Is Nothing Then
            moPatternTool = New frmPatternTool
            moPatternToolLib = New CPatternToolLib
        End If
        ' The Initialized check makes repeated calls only re-show the window. Error logging to
        ' OT.log is set up before Initialize so failures during initialization can be recorded.
        If Not moPatternTool.Initialized Then
            moPatternToolLib.InitError("OT.log")
            moPatternTool.Initialize(oWalkForward, oSignalWatch)
        End If
        moPatternTool.Show()

    Catch oExc As Exception When FilterNativeException(Marshal.GetExceptionPointers, sOTError)
        LogError(oExc, Err.Number, Err.Description, oExc.StackTrace & vbCrLf & vbCrLf & _
                 "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOTError, False)
    End Try
End Sub

Public Sub AnalyzePatternForSymbol(ByVal oSymbol As INSSymbol, _
                                   ByVal oDP As CNSDPBase, _
                                   ByVal oIndicatorLib As CIndicatorLibBase, _
                                   ByVal nPeriodicity As enuPeriodicity, _
                                   ByVal nCompression As Short)
    Dim sOTError As String = String.Empty
    Try
        ' No window means no analysis; the call returns without any error.
        If moPatternTool IsNot Nothing Then _
            moPatternTool.AnalyzePatternForSymbol(oSymbol, oDP, oIndicatorLib, _
                                                             nPeriodicity, nCompression)

    Catch oExc As Exception When FilterNativeException(Marshal.GetExceptionPointers, sOTError)
        LogError(oExc, Err.Number, Err.Description, oExc.StackTrace & vbCrLf & vbCrLf & _
                 "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOTError, False)
    End Try
End Sub

Public Sub PlotPatterns(ByVal oDP As CNSDPBase, ByVal oIndicatorLib As CIndicatorLibBase, ByVal oPlot As CSystemPlotBase)
    Dim sOTError As String = String.Empty
    Try
        If moPatternTool IsNot Nothing Then _
            moPatternTool.PlotPatterns(oDP, oIndicatorLib, oPlot)

    Catch oExc As Exception When FilterNativeException(Marshal.GetExceptionPointers, sOTError)
        LogError(oExc, Err.Number, Err.Description, oExc.StackTrace & vbCrLf & vbCrLf & _
                 "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOTError, False)
    End Try

End Sub

''' <summary>
''' True only after a window exists and reports it finished initialization, not merely after it was
''' created.
''' </summary>
Public ReadOnly Property IsManagerLoaded() As Boolean
    Get
        Dim sOTError As String = String.Empty
        Try
            If moPatternTool IsNot Nothing Then
                Return moPatternTool.Initialized
            Else
                Return False
            End If

        Catch oExc As Exception When FilterNativeException(Marshal.GetExceptionPointers, sOTError)
            LogError(oExc, Err.Number, Err.Description, oExc.StackTrace & vbCrLf & vbCrLf & _
                     "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOTError, False)
        End Try
    End Get
End Property
End Class
