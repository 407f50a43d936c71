Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' The profit data a trade is valued with: price factor, leverage, margin, and the exchange rate
''' that takes a currency pair's profit to the account's currency.
''' </summary>
Partial Public Class CProfitData
    Implements IProfitData

    Private mdMargin As Double
    Private mdExchangeRate As Double = 1

    Public Property CurrencyIndicator() As enuGlobalCurrencyIndicator = enuGlobalCurrencyIndicator.enuGlobalCurrencyNotPresent Implements IProfitData.CurrencyIndicator
    Public Property DefaultMargin() As Double Implements IProfitData.DefaultMargin
    Public Property DefaultExchangeRate() As Double = 1 Implements IProfitData.DefaultExchangeRate
    Public Property PriceFactor() As Double = 1 Implements IProfitData.PriceFactor
    Public Property Leverage() As Double = 1 Implements IProfitData.Leverage
    Public Property Pip() As Double Implements IProfitData.Pip
    Public Property Spread() As Double Implements IProfitData.Spread
    Public Property SymbolType() As enuSymbolType Implements IProfitData.SymbolType
    Public ReadOnly Property PriceAdjustment() As Single = 1 Implements IProfitData.PriceAdjustment

    ''' <summary>
    ''' The profit data of oDP's symbol: the series' own, else one for its symbol type.
    ''' </summary>
    Public Shared Function GetProfitData(ByVal oSymbol As INSSymbol, ByVal oDP As CNSDPBase) As CProfitData
        If TypeOf oDP.ProfitData Is CProfitData Then Return oDP.ProfitData
        Return New CProfitData With {.SymbolType = oDP.SymbolType}
    End Function

    Public ReadOnly Property Margin() As Double Implements IProfitData.Margin
        Get
            Return mdMargin
        End Get
    End Property

    Public ReadOnly Property ExchangeRate() As Double Implements IProfitData.ExchangeRate
        Get
            Return mdExchangeRate
        End Get
    End Property

    Public Function IsValid() As Boolean Implements IProfitData.IsValid
        Return PriceFactor > 0 AndAlso Leverage > 0
    End Function

    Public ReadOnly Property IsMarginValid() As Boolean Implements IProfitData.IsMarginValid
        Get
            Return mdMargin > 0
        End Get
    End Property

    Public Sub SetCalculatedFields(ByVal dMargin As Double, ByVal dExchangeRate As Double) Implements IProfitData.SetCalculatedFields
        mdMargin = dMargin
        mdExchangeRate = dExchangeRate
    End Sub

    ''' <summary>
    ''' The margin of a position entered at dMarginPrice (the default margin when one is set, else
    ''' the position's value over the leverage) and the exchange rate at dExchangeRatePrice.
    ''' </summary>
    Public Sub Calculate(ByVal nMarginRecord As Integer, ByVal dMarginPrice As Double, ByVal nExchangeRateRecord As Integer, ByVal dExchangeRatePrice As Double) Implements IProfitData.Calculate
        SetExchangeRate(nExchangeRateRecord, dExchangeRatePrice)
        SetMargin(nMarginRecord, mdExchangeRate)
        If DefaultMargin <= 0 Then mdMargin = dMarginPrice * PriceFactor / Leverage * mdExchangeRate
    End Sub

    Public Function SetMargin(ByVal nRecord As Integer, ByVal dExchangeRate As Double) As Boolean Implements IProfitData.SetMargin
        mdMargin = DefaultMargin * dExchangeRate
        Return DefaultMargin > 0
    End Function

    Public Function SetMargin(ByVal dDate As Date, ByVal dExchangeRate As Double) As Boolean Implements IProfitData.SetMargin
        Return SetMargin(0, dExchangeRate)
    End Function

    ''' <summary>
    ''' A pair whose base currency is the account's is valued in the other currency: the rate is one
    ''' over the price. A pair quoted in the account's currency, or a symbol that isn't a pair, keeps
    ''' its rate (1, or the default rate).
    ''' </summary>
    Public Function SetExchangeRate(ByVal nRecord As Integer, ByVal dPrice As Double) As Boolean Implements IProfitData.SetExchangeRate
        Select Case CurrencyIndicator
            Case enuGlobalCurrencyIndicator.enuGlobalCurrencyBase
                If dPrice <= 0 Then Return False
                mdExchangeRate = 1 / dPrice
            Case enuGlobalCurrencyIndicator.enuGlobalCurrencyCounter
                mdExchangeRate = 1
            Case Else
                mdExchangeRate = DefaultExchangeRate
        End Select
        Return True
    End Function

    Public Function SetExchangeRate(ByVal dDate As Date, ByVal dPrice As Double) As Boolean Implements IProfitData.SetExchangeRate
        Return SetExchangeRate(0, dPrice)
    End Function

    ''' <summary>
    ''' The price adjustment needs the symbol's typical price, which the real-time data (001's
    ''' CRTData) works out through CalculatePriceAdjustment; here it stays 1.
    ''' </summary>
    Public Sub CalculateAdjustments(ByVal fClose As Single) Implements IProfitData.CalculateAdjustments
    End Sub

End Class
