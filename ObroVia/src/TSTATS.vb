Option Strict Off
Option Explicit On

''' <summary>
''' Voting statistics of one time frame.
''' </summary>
Public Structure TSTATS
    Public nNumTrades As Integer
End Structure
