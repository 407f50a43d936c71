Option Strict Off
Option Explicit On

''' <summary>
''' One filled order of a trade plan, kept in COrderStrategy.aoOrderTradePlan.
''' </summary>
Public Class COrderTradePlan
    Public fQuantity As Single
    Public fPrice As Single
    Public dDate As Date
    Public nTBO As Integer
    Public sCondition As String
    Public fCommissions As Single
    Public fExchangeRate As Single
End Class
