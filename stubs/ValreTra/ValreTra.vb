Option Strict Off
Option Explicit On

' Stand-in for the broker's ValreTra ActiveX type library (basket and option chain controls),
' which can't be had here. Only the members AxValreTra.cs calls or implements are declared;
' these are plain interfaces, never created through COM here.

Namespace ValreTra

    Public Interface _DMiroliaBasket
        Property Caption As String
        Property Title As String
        Property CaptionBarVisible As Boolean
        Property CaptionFormat As String
        Property Account As Object
        Property AccountSemiDelimited As String
        Sub Rename(newName As String)
        Sub Remove()
    End Interface

    Public Interface _DMiroliaBasketEvents
        Sub OnBasketChanged(newBasket As String)
        Sub OnAccountChanged(pNewAccount As Object)
    End Interface

    Public Interface _DMiroliaOptChain
        Property Caption As String
        Property CaptionBarVisible As Boolean
        Property CaptionFormat As String
        Property Account As Object
        Property AccountSemiDelimited As String
        Property Underlier As String
        Property PutCall As Integer
        Property OETemplate As Integer
        Property EmbeddedOE As Object
    End Interface

    Public Interface _DMiroliaOptChainEvents
        Sub OnAccountChanged(pNewAccount As Object)
        Sub OnPutCallChanged(putCall As Integer)
        Sub OnUnderlierChanged(underlier As String)
        Sub OnOETemplateChanged(newTemplate As Integer)
        Sub OnOptionSelected(symbol As String, dStrike As Double, putCall As Integer, lExpMonth As Integer, lExpYear As Integer, lParam As Integer)
    End Interface

End Namespace
