Option Strict Off
Option Explicit On

Imports OTOmniPilotLanguage2009

''' <summary>
''' OmniPilot's action log: what it did, with how much it matters.
''' </summary>
Friend Class CUtil

    Friend Shared Sub LogActionOP(ByVal sAction As String, ByVal nImportance As _CMisc.enuLogImportance)
        ObroVia.modOTError.Log("OmniPilot [{0}]: {1}", nImportance, sAction)
    End Sub

End Class
