Option Strict Off
Option Explicit On

''' <summary>
''' Base of the program's own price series (OTVotingEngine2009.CDP): bars by record with their
''' dates and trading sessions (the members of CNSDPBase).
''' </summary>
Public MustInherit Class COTDPBase
    Inherits CNSDPBase

End Class
