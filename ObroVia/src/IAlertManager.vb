' Declares the manager that creates, edits and removes alerts and shows them in a view. Regular
' alerts take an INSSymbol and a price. Trendline alerts take two (date, price) points. Every
' creation path hands the alert id back ByRef or as the return value, and EditAlert,
' EditTrendlineAlert, UpdateAlert and RemoveAlert address alerts by that id. The IDisposable base
' means an owner should call Dispose when finished.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("E652775E-CD30-4785-AF35-729BB7DFAC74")> _
Public Interface IAlertManager
    Inherits IDisposable

#Region "Enums"

    ''' <summary>
    ''' Negative values name signal and pattern events, with one "any symbol" variant each. Positive
    ''' values name quote fields.
    ''' </summary>
    <Guid("4C47D8FA-D5BC-42FC-AF65-9B67054089C3")> _
    Enum enuAlertType
        ALERT_NewSignal = -1
        ALERT_NewSignalAnySymbol = -2
        ALERT_NewPattern = -3
        ALERT_NewPatternAnySymbol = -4
        ALERT_rtOpen = 1
        ALERT_rtHigh = 2
        ALERT_rtLow = 3
        ALERT_rtLast = 4
        ALERT_rtPrevClose = 5
        ''' <summary>
        ''' Declaration order does not follow numeric order: Ask is 7 but listed before Bid at 6,
        ''' and 13 to 15 are unused. Code must store and compare the numeric value, not the position
        ''' in the list.
        ''' </summary>
        ALERT_rtAsk = 7
        ALERT_rtAskSize = 12
        ALERT_rtBid = 6
        ALERT_rtBidSize = 11
        ALERT_rtVolume = 8
        ALERT_rtTradeSize = 10
        ALERT_rtOpenInt = 9
        ALERT_rt52WeekHigh = 16
        ALERT_rt52WeekLow = 17
        ALERT_rtNet = 18
        ALERT_rtNetPct = 19
    End Enum

    <Guid("D8CE6059-58DD-4349-8865-2E5F9EE8BA6C")> _
    Enum enuAlertStatus
        ''' <summary>
        ''' Zero is Alert_Active, so a default-initialized status counts as active.
        ''' </summary>
        Alert_Active = 0
        Alert_Triggered = 1
        Alert_Expired = 2
    End Enum

#End Region

#Region "Methods"

    ''' <summary>
    ''' Returns a Boolean and writes the alert id to the ByRef nAlertID.
    ''' </summary>
    Function AddRegularAlert(ByVal oSymbol As INSSymbol, _
                        ByVal fPrice As Single, _
                        ByRef nAlertID As Integer) As Boolean

    ''' <summary>
    ''' The trendline is given as the points (dX1, fY1) and (dX2, fY2). Both the alert id and the
    ''' chosen field come back through the ByRef parameters.
    ''' </summary>
    Sub AddTrendlineAlert(ByVal oSymbol As INSSymbol, _
                          ByVal nPeriodicity As enuPeriodicity, _
                          ByVal nCompression As Short, _
                          ByVal dCreateDate As Date, _
                          ByVal dX1 As Date, _
                          ByVal fY1 As Single, _
                          ByVal dX2 As Date, _
                          ByVal fY2 As Single, _
                          ByRef nAlertID As Integer, _
                          ByRef nRTField As enuAlertType)

    ''' <summary>
    ''' Takes the symbol as four separate parts instead of an INSSymbol, and adds nNumBands. It
    ''' writes nAlertBand and bPriceAbove back ByRef and also returns an Integer.
    ''' </summary>
    Function AddTrendlineAlertEx(ByVal sSymbol As String, _
                                 ByVal sCountry As String, _
                                 ByVal sExchange As String, _
                                 ByVal nSymbolType As enuSymbolType, _
                                 ByVal nPeriodicity As enuPeriodicity, _
                                 ByVal nCompression As Short, _
                                 ByVal dCreationDate As Date, _
                                 ByVal dX1 As Date, _
                                 ByVal fY1 As Single, _
                                 ByVal dX2 As Date, _
                                 ByVal fY2 As Single, _
                                 ByVal nNumBands As Short, _
                                 ByRef nAlertBand As Short, _
                                 ByRef bPriceAbove As Boolean) As Integer

    ''' <summary>
    ''' nRTField is ByRef, so the implementation can replace the caller's field value.
    ''' </summary>
    Sub EditAlert(ByVal nAlertID As Integer, _
                  ByRef nRTField As enuAlertType, _
                  ByVal oSymbol As INSSymbol)


    ''' <summary>
    ''' Mirrors AddTrendlineAlertEx for an existing id, with the bAutoPriceCalc flag added. The band
    ''' and the above/below flag come back ByRef.
    ''' </summary>
    Sub EditTrendlineAlert(ByVal nAlertID As Integer, _
                           ByVal dX1 As Date, _
                           ByVal fY1 As Single, _
                           ByVal dX2 As Date, _
                           ByVal fY2 As Single, _
                           ByVal nNumBands As Short, _
                           ByRef nAlertBand As Short, _
                           ByVal bAutoPriceCalc As Boolean, _
                           ByRef bPriceAbove As Boolean)

    ''' <summary>
    ''' Takes the same two points as EditTrendlineAlert but without band or direction outputs.
    ''' </summary>
    Sub UpdateAlert(ByVal nAlertID As Integer, _
                    ByVal dX1 As Date, _
                    ByVal fY1 As Single, _
                    ByVal dX2 As Date, _
                    ByVal fY2 As Single)

    ''' <summary>
    ''' bRemoveChart lets the caller choose whether removal also reaches the chart.
    ''' </summary>
    Sub RemoveAlert(ByVal nAlertID As Integer, _
                    ByVal bRemoveChart As Boolean)

    Sub ViewAlerts()

    ''' <summary>
    ''' Takes two database paths: a portfolio source and a second database path.
    ''' </summary>
    Sub ImportAlerts(ByVal sPortfolioDBPath As String, _
                     ByVal sOTDBPath As String)

#End Region

End Interface
