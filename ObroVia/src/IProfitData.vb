' Per-symbol inputs for profit calculation: currency, default margin and exchange rate, price
' factor, leverage, pip, spread and symbol type are settable. Margin, ExchangeRate and
' PriceAdjustment are read-only here, so SetCalculatedFields, Calculate, CalculateAdjustments and
' the SetMargin and SetExchangeRate overloads are the members that take new values for them.
Option Explicit On
Option Strict On

<System.Runtime.InteropServices.Guid("9A1C91C2-7B56-4FF1-8F6F-6C204B6AB383")>
Public Interface IProfitData
#Region "Properties"
    Property CurrencyIndicator() As enuGlobalCurrencyIndicator

    Property DefaultMargin() As Double

    Property DefaultExchangeRate() As Double

    Property PriceFactor() As Double

    ReadOnly Property PriceAdjustment() As Single

    Property Leverage() As Double

    Property Pip() As Double

    Property Spread() As Double

    Property SymbolType() As enuSymbolType

    ReadOnly Property Margin() As Double

    ReadOnly Property ExchangeRate() As Double

#End Region

#Region "Functions/Methods"
    Function IsValid() As Boolean

    ReadOnly Property IsMarginValid() As Boolean

    Sub SetCalculatedFields(ByVal dMargin As Double, ByVal dExchangeRate As Double)

    Sub Calculate(ByVal nMarginRecord As Integer, ByVal dMarginPrice As Double, ByVal nExchangeRateRecord As Integer, ByVal dExchangeRatePrice As Double)

    ''' <summary>
    ''' Both SetMargin and SetExchangeRate are overloaded to locate the value by record number or by
    ''' date.
    ''' </summary>
    Function SetMargin(ByVal nRecord As Integer, ByVal dExchangeRate As Double) As Boolean

    Function SetMargin(ByVal dDate As Date, ByVal dExchangeRate As Double) As Boolean

    Function SetExchangeRate(ByVal nRecord As Integer, ByVal dExchangeRate As Double) As Boolean

    Function SetExchangeRate(ByVal dDate As Date, ByVal dExchangeRate As Double) As Boolean

    Sub CalculateAdjustments(ByVal fClose As Single)

#End Region

End Interface
