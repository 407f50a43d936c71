' Defines the program's shared enumerations, each marked with a fixed Guid so the type keeps the
' same identity when exposed through COM, plus a scroll direction enum and the delegate signature
' for scrollbar events. Many members have no explicit value and take the previous value plus one,
' so inserting a member in the middle shifts every later value. Several enums also declare alias
' members that reuse an existing value under a second name. Two such names compare equal, and a
' stored number cannot tell them apart.
Option Strict On
Option Explicit On
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

#Region "Enumerations"

''' <summary>
''' Single-symbol allocation is 0 and buying power is 1; a zero-initialized field therefore means
''' single-symbol allocation.
''' </summary>
<Guid("8783A599-A02B-40E8-BACF-845D5A73873F")> Public Enum enuAllocationMode
    enuDefineSingleSymbolAllocation = 0
    enuDefineBuyingPower
End Enum

''' <summary>
''' Members run from enuNone = 0 upward with no gaps, so enuExit is 1, enuModeChange is 2, and the
''' last member, enuInitializeRealTime, is 42. Because these numbers can be stored or passed around,
''' moving any member changes the meaning of saved values.
''' </summary>
<Guid("2AEEDE4F-77ED-4914-831F-1C869F90B972")> Public Enum enuCommandId
#Region "Do not add new elements here."
    'Add new ones at the end. Ordering is important!
    enuNone
    enuExit
    enuModeChange
    enuModeChangeProgramatically
    enuCloseProfile
    enuOpenProfile
    enuSelectProfile
    enuCopyProfile
    enuNewProfile
    enuImportProfile
    enuDataPeriods_Update
    enuProfile_EditStrategy
    enuViewTODOList
    enuViewPatternSettings
    enuContinueTODOList
    enuFL_EditSymbols
    enuFL_RemoveSymbols
    enuFL_DeleteData
    enuMDI_ViewDataSettings
    enuMDI_ViewBrokerageSettings
    enuMenuReloadData
    enuReloadAllData
    enuSymbolReloadData
    enuFL_ConfigureFL
    enuUpdatePortfolio
    enuTrainNeuralNetwork
    enuFLResort
    enuRunPortfolioSimulation
    enuCallFreeKeepGetReferences
    enuFL_SetQuickChart
    enuMDI_PrintReports
    enuCalculateGroupStatistics
    enuSaveMapAs
    enuTimeframesToVote
    enuOpenMap
    enuNewMap
    enuImportSymbols
    enuConnectToDatafeed
    enuDisconnectFromDatafeed
    enuOpenHandle
    enuCloseHandle
    enuRequestData
    ''' <summary>
    ''' This is currently the highest command value, 42.
    ''' </summary>
    enuInitializeRealTime
#End Region
    ''' <summary>
    ''' SetMode is an alias with value 2 (enuModeChange). A member declared after it without an
    ''' explicit value would take 3, which is the value of enuModeChangeProgramatically. Any
    ''' appended command therefore needs an explicit number, such as 43, or must be placed before
    ''' this alias.
    ''' </summary>
    SetMode = enuModeChange
End Enum

''' <summary>
''' Value 1 is not used, so APR is 2 rather than following directly after hit rate. Casting the
''' integer 1 to this enum yields an unnamed value.
''' </summary>
<Guid("707E698D-A01C-4D4D-A660-27D09928350E")> Public Enum enuCalculationType
    enuCalculationTypeHitRate = 0
    enuCalculationTypeAPR = 2
    enuCalculationTypeNetProfit = 3
    enuCalculationTypeAvgPerTrade = 4
End Enum

<Guid("C9A018CA-B9F5-4904-8FC8-1E2EF665A4E7")> Public Enum enuDirection
    enuDirectionDown = 0
    enuDirectionUp = 1
End Enum

''' <summary>
''' Numbering starts at 1, so volatility is 1 and equity curve is 9, and a zero-initialized field
''' holds no named type.
''' </summary>
<Guid("1F4EB270-65A6-485D-A921-15E76FCF2D9D")> Public Enum enuDPCalculationType
    enuDPCalculationTypeVolatility = 1
    enuDPCalculationTypeTrendLines
    enuDPCalculationTypePivotPoints
    enuDPCalculationTypeMedian
    enuDPCalculationTypeSimpleMovAvg
    enuDPCalculationTypeCOTNetLongData
    enuDPCalculationTypePointAndFigure
    enuDPCalculationSWLevels
    enuDPCalculationEquityCurve
    ''' <summary>
    ''' The Indi_ names are aliases for the values above, not new values. For example, Indi_ZigZags
    ''' equals the pivot-point value 3.
    ''' </summary>
    Indi_Volatility = enuDPCalculationTypeVolatility
    Indi_TrendLines = enuDPCalculationTypeTrendLines
    Indi_ZigZags = enuDPCalculationTypePivotPoints
    Indi_Median = enuDPCalculationTypeMedian
    Indi_COT = enuDPCalculationTypeCOTNetLongData
    Indi_PointAndFigure = enuDPCalculationTypePointAndFigure
    Indi_SwingLevels = enuDPCalculationSWLevels
    Indi_EquityCurve = enuDPCalculationEquityCurve
    ''' <summary>
    ''' Indi_ADX shares value 5 with the simple moving average type.
    ''' </summary>
    Indi_ADX = enuDPCalculationTypeSimpleMovAvg
    ''' <summary>
    ''' Indi_ATR and Indi_Volatility both equal 1, so code comparing against either name accepts the
    ''' same number.
    ''' </summary>
    Indi_ATR = enuDPCalculationTypeVolatility
End Enum

<Guid("15B94E9F-6FAF-462f-A75C-58D65CFFF65B")> Public Enum enuDeleteData
    enuDeleteNRecords = 0
    enuDeletePastDate
    enuDeleteAll
End Enum

<Guid("63241241-7D35-440B-9A29-B88185276EBB")> Public Enum enuAITrain
    enuAITrainNone = 0
    enuAITrainResumeTraining
    enuAITrainFull
End Enum

''' <summary>
''' Numbering starts at 1, so the nineteen account values run from cash balance (1) to net
''' liquidation (19).
''' </summary>
<Guid("E532DB8B-DBEA-4D37-97F6-4712DF6B5188")> Public Enum enuAccountValues
    enuAccountValuesCashBalance = 1
    enuAccountValuesAccountValue
    enuAccountValuesStockValue
    enuAccountValuesAvailableCash
    enuAccountValuesAvailableCashwoOpenOrders
    enuAccountValuesAvailableCashForWithDrawal
    enuAccountValuesAvailableCashForWithDrawalwoOpenOrders
    enuAccountValuesStockBuyingPower
    enuAccountValuesStockBuyingPowerwoOpenOrders
    enuAccountValuesStockDayTradingBuyingPower
    enuAccountValuesOptionBuyingPower
    enuAccountValuesOptionValue
    enuAccountValuesMarginableEquity
    enuAccountValuesEquityWithLoan
    enuAccountValuesInitMarginReq
    enuAccountValuesUnalteredInitMarginReq
    enuAccountValuesMaintMarginReq
    enuAccountValuesUnalteredMaintMarginReq
    enuAccountValuesNetLiquidation
End Enum

<Guid("990E4DC3-E268-4628-8ACD-2FBB0D6BB915")> Public Enum enuAnalyzedStrategies
    enuNone = 0
    enuAll
    enuSpecified
End Enum

<Guid("8B11FFA2-AE0D-4EAA-A461-46D4774C0461")> Public Enum enuBarPos
    enuBarPosLeft = 0
    enuBarPosMiddle
    enuBarPosRight
End Enum

<Guid("CC8E6E8F-10D8-4A74-A062-B227C85A628E")> Public Enum enuBasketType
    enuBasketTypeEquallyWeighted = 1
    enuBasketTypeIndividual
End Enum

<Guid("83774994-F1B1-4F9A-BBA8-4A9AA180CAE6")> Public Enum enuBoxStyle
    enuBoxStyleNone = 0
    enuBoxStyleSimple
    enuBoxStyleX
    enuBoxStyleBoth
End Enum

<Guid("4C2C286F-9C4D-413A-8F99-01C09ADF42FB")> Public Enum enuBrokerHistory
    enuBrokerHistoryBought = 1
    enuBrokerHistorySold
    enuBrokerHistoryCashDividend
    enuBrokerHistoryCredit
    enuBrokerHistoryMargin
    enuBrokerHistoryOrderFlowRebate
    enuBrokerHistoryOther
End Enum

<Guid("9DBEC323-5875-4A11-A657-5CA9DD672D08")> Public Enum enuBrokerService
    enuBrokerServiceOrder = 0
    enuBrokerServicePrices
    enuBrokerServiceAll
End Enum

<Guid("82024D45-AA43-4506-95A6-C057838F0EF0")> Public Enum enuCalculationMethod
    enuCalculationMethodNet = 0
    enuCalculationMethodPercent
End Enum

''' <summary>
''' Schemes are numbered 1 through 6, from custom to black-and-white.
''' </summary>
<Guid("3A5AD5D9-F219-42FB-9FDF-82ECFEF6BB50")> Public Enum enuChartColorScheme
    enuChartColorSchemeCustom = 1
    enuChartColorSchemeNormal
    enuChartColorSchemeGrey
    enuChartColorSchemeReversed
    enuChartColorSchemeClasssicOT
    enuChartColorSchemeBlackWhite
    ''' <summary>
    ''' enuChartColorLast equals the black-and-white value 6, so a loop from 1 to this member visits
    ''' every scheme once. A new scheme would need this bound raised.
    ''' </summary>
    enuChartColorLast = 6
    ''' <summary>
    ''' Short aliases that share the numbers of the long scheme names.
    ''' </summary>
    Custom = enuChartColorSchemeCustom
    Normal = enuChartColorSchemeNormal
    Grey = enuChartColorSchemeGrey
    Reversed = enuChartColorSchemeReversed
    ClassicOT = enuChartColorSchemeClasssicOT
    BlackWhite = enuChartColorSchemeBlackWhite
End Enum

<Guid("9D179DAD-2110-4508-909C-22ED1E3F596D")> Public Enum enuChartField
    ''' <summary>
    ''' The -1 marks "no field", which lets the real fields start at 0.
    ''' </summary>
    enuChartFieldNone = -1
    enuChartFieldOpen
    enuChartFieldHigh
    enuChartFieldLow
    enuChartFieldLast
    enuChartFieldPrevClose
    enuChartFieldVolume
    enuChartFieldOpenInt
    enuChartFieldNet
    enuChartFieldNetPct
    enuChartField52WeekHigh
    enuChartField52WeekLow
    enuChartFieldTradeTime
    enuChartFieldTradeSize
    enuChartFieldBidIndicator
    enuChartFieldBid
    enuChartFieldAsk
    enuChartFieldBidSize
    enuChartFieldAskSize
    enuChartFieldBidExchange
    enuChartFieldAskExchange
    enuChartFieldBarOpen
    enuChartFieldBarHigh
    enuChartFieldBarLow
    enuChartFieldBarClose
    enuChartFieldBarPrevClose
    enuChartFieldBarVolume
    enuChartFieldBarNet
    enuChartFieldBarNetPct
    enuChartFieldSymbol
    enuChartFieldCountry
    enuChartFieldExchange
    enuChartFieldType
    enuChartFieldClose
    ''' <summary>
    ''' enuChartFieldLastField equals enuChartFieldClose (32), so fields 0 through 32 give 33
    ''' entries for any array or loop sized from this bound.
    ''' </summary>
    enuChartFieldLastField = 32
End Enum

<Guid("6063E9ED-EA08-42F4-AE38-2B5A1513B600")> Public Enum enuChartSpeed
    enuAnalyzeEntireChart = 1
    enuVoteLineOnly
    enuCacheSignals
    enuFocusListSignalOnly
End Enum

<Guid("12FDB3F4-04FC-4C1A-9412-F736A977B536")> Public Enum enuChartType
    enuChartTypeBar = 0
    enuChartTypeCandle
    enuChartTypeLine
    enuChartTypeAuto
End Enum

<Guid("EE927BFE-EAD8-4014-8044-4C4B82C51872")> Public Enum enuDPConfirmation
    enuDPConfirmationTimeFrame = 0
    enuDPConfirmationIndex
    enuDPConfirmationSector
    enuDPConfirmationGroup
    enuDPConfirmationSubGroup
    ''' <summary>
    ''' notNone shares value 0 with the time-frame confirmation; both names test equal.
    ''' </summary>
    notNone = enuDPConfirmationTimeFrame
End Enum

<Guid("DF779C99-0241-4456-B9FD-CBB6F5AFFD35")> Public Enum enuDataChangedType
    enuRTData_SeizeDPUsage = 1
    enuRTData_DPChanged
    enuRTData_ReduceBarsPC
    enuRTData_StatusChanged
    enuRTData_StatusChangedPC
    ''' <summary>
    ''' LATEST_BARS_AVAILABLE is an alias for value 2, the same as enuRTData_DPChanged.
    ''' </summary>
    LATEST_BARS_AVAILABLE = enuRTData_DPChanged
End Enum

<Guid("9A080F0C-6B22-439C-A42F-58D774D6522D")> Public Enum enuDrawCommand
    enuDrawPointer = 0
    enuDrawSupport
    enuDrawRay
    enuDrawLine
    enuDrawSegment
    enuDrawAlert
    enuDrawEights
    enuDrawFibonacciRetracement
    enuDrawRewardRisk
    enuDrawText
    enuDrawLongSignal
    enuDrawShortSignal
    enuDrawReinforcingLongSignal
    enuDrawReinforcingShortSignal
    enuDrawDelete
    enuDrawPriceMagnet
    enuDrawProp
    enuDrawPublish
    enuDrawFulcrum
End Enum

#End Region

''' <summary>
''' Horizontal is 0 and Vertical is 1, by implicit numbering.
''' </summary>
<Guid("5EB356E7-C86B-4D78-B58A-F749E98C110F")> Public Enum ScrollDirection
    Horizontal
    Vertical
End Enum

''' <summary>
''' Follows the usual sender/arguments event signature, so handlers attach with AddHandler or
''' Handles like any other .NET event.
''' </summary>
Public Delegate Sub ScrollbarEventHandler(ByVal sender As Object, ByVal e As ScrollbarEventArgs)
