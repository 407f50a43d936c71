''' <summary>
''' Controls a game session that starts with a date, starting capital, default quantity and
''' automatic trade-plan execution flag, and ends with EndGameSession; deposits, account values and
''' info windows can be used in between. It inherits IDisposable.
''' </summary>
<System.Runtime.InteropServices.Guid("9736A5F8-7801-4A60-9399-E76B3931C897")> _
Public Interface IGameControl
    Inherits IDisposable

    Sub StartGameSession(ByVal dGameDate As Date, ByVal dStartingCapital As Double, ByVal fQuantity As Single, ByVal bAutoTPExecution As Boolean)
    Sub EndGameSession()
    Sub MakeDeposit(ByVal dDeposit As Double)
    ''' <summary>
    ''' All five account figures come back through ByRef parameters, not a return value.
    ''' </summary>
    Sub GetAccountValues(ByRef dCash As Double, ByRef dLongs As Double, ByRef dShorts As Double, ByRef dMargin As Double, ByRef dEquity As Double)
    ReadOnly Property GameModeAccountName() As String
    Sub ShowEndResults(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
    Property AutoTPExecution() As Boolean
    Property DefaultQuantity() As Single
    ReadOnly Property Client() As IBrokerClient

    Sub ShowAccountInfo()
    Sub ShowPositionInfo()
    Sub ShowOrderInfo()
    Sub ShowNotifications()

End Interface
