Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' The program starting (its objects handed to OmniPilot) and closing.
''' </summary>
Friend Class OTEvents

    Friend Event OTStarted(ByVal oSignalWatch As IOTSignalWatch, ByVal oWalkForward As IOTWalkForward, ByVal oBrokerage As INSBrokerage)
    ''' <summary>
    ''' modMain's shutdown timer raises this with all three objects Nothing and bCloseOT False, so
    ''' handlers must accept Nothing.
    ''' </summary>
    Friend Event OTClosing(ByVal oSignalWatch As IOTSignalWatch, ByVal oWalkForward As IOTWalkForward, ByVal oBrokerage As INSBrokerage, ByVal bCloseOT As Boolean)

    ''' <summary>
    ''' RaiseEvent calls the handlers one after another on the caller's thread, and does nothing
    ''' when none are attached.
    ''' </summary>
    Friend Sub RaiseOTStarted(ByVal oSignalWatch As IOTSignalWatch, ByVal oWalkForward As IOTWalkForward, ByVal oBrokerage As INSBrokerage)
        RaiseEvent OTStarted(oSignalWatch, oWalkForward, oBrokerage)
    End Sub

    ''' <summary>
    ''' Returns only after every handler has finished.
    ''' </summary>
    Friend Sub RaiseOTClosing(ByVal oSignalWatch As IOTSignalWatch, ByVal oWalkForward As IOTWalkForward, ByVal oBrokerage As INSBrokerage, ByVal bCloseOT As Boolean)
        RaiseEvent OTClosing(oSignalWatch, oWalkForward, oBrokerage, bCloseOT)
    End Sub

End Class
