''' <summary>
''' Lets broker code plot a security and set or reset the position it keeps per symbol in FL.
''' </summary>
<System.Runtime.InteropServices.Guid("A3438974-18DE-4C0A-84DC-B03B229F2D8E")> _
Public Interface INSBrokerComm

    Sub PlotSecurity(ByVal oSymbol As INSSymbol)
    Sub SetPositionInFL(ByVal sSymbol As String, ByVal nPosition As enuOrderTransactions)
    Sub ResetAllPositionsInFL()

End Interface
