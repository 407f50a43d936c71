Option Strict Off
Option Explicit On

''' <summary>
''' Base of the vote line (the voted signals of a strategy) handed to indicators as they plot, as
''' in INSVoteLine. No indicator reads it yet.
''' </summary>
Public MustInherit Class CVoteLineBase

End Class
