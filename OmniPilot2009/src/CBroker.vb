Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' Hands the program's brokerage to the scripts while the program runs.
''' </summary>
Friend Class CBroker

    Friend Sub SetOTObjects(ByVal oSignalWatch As IOTSignalWatch, ByVal oWalkForward As IOTWalkForward, ByVal oBrokerage As INSBrokerage)
        OTOmniPilotLanguage2009.Broker.Brokerage = oBrokerage
    End Sub

End Class
