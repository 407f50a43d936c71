Option Strict Off
Option Explicit On

' Stand-in for the broker's MBTORDERSLib COM type library (order client), which can't be had
' here. MIROLIAOrders.cs only names MiroliaOpenOrder as a delegate parameter type, so the
' interface has no members; it is a plain interface, never created through COM here.

Namespace MBTORDERSLib

    Public Interface MiroliaOpenOrder
    End Interface

End Namespace
