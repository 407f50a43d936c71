' Declares the program-wide enumerations and value structures that other code uses as a shared
' vocabulary for signals, stops, symbols, reports, text layout and script kinds. Each enum and
' structure carries a fixed Guid attribute, so a COM export of the assembly keeps the same type
' identity across builds. Some enums are bit flags, combined with Or and tested with And. Others
' are plain code lists. Many add alias names that reuse an earlier value, so calling ToString on
' such a value may return any of its names.
Option Strict Off
Option Explicit On


''' <summary>
''' ALPHARELEASE through OFFICIALRELEASE run from 0 to 4 in order. A comparison such as &gt;=
''' PRERELEASE therefore takes in both 3 and 4. The last member adds no new value.
''' </summary>
<System.Runtime.InteropServices.Guid("BBE63F24-86F8-4CCF-BCE3-E4ACA14C655F")> Public Enum enuReleaseType
    ALPHARELEASE = 0
    BETARELEASE = 1
    AUTOBUILD = 2
    PRERELEASE = 3
    OFFICIALRELEASE = 4
    RELEASE_TYPE_RELEASE = OFFICIALRELEASE
End Enum

''' <summary>
''' Codes 0 to 20 are consecutive. The three trailing names are aliases: PerformanceDetail is 1,
''' PerformanceSummary is 3 and Equity is 17, so each compares equal to the member it points at.
''' </summary>
<System.Runtime.InteropServices.Guid("A2306169-4BD5-4B17-8A16-FF1FE0906E35")> Public Enum enuReportTypes
    enuStrategyPerformanceDetail = 0
    enuSymbolPerformanceDetail = 1
    enuStrategyPerformanceSummary = 2
    enuSymbolPerformanceSummary = 3
    enuStrategyPortfolioSimulation = 4
    enuSymbolPortfolioSimulation = 5
    enuVoteLineSummary = 6
    enuVoteLineReport = 7
    enuSystemsSummary = 8
    enuSystemsPerformance = 9
    enuGARuleSummary = 10
    enuPortfolioAccountSummary = 11
    enuPortfolioOrdersPending = 12
    enuPortfolioOpenPositions = 13
    enuPortfolioClosedPositions = 14
    enuPortfolioTransactionHistory = 15
    enuPortfolioScheduleD = 16
    enuPortfolioEquity = 17
    enuTradeReport = 18
    enuTradesStatsReport = 19
    enuConsensusReport = 20
    PerformanceDetail = enuSymbolPerformanceDetail
    PerformanceSummary = enuSymbolPerformanceSummary
    Equity = enuPortfolioEquity
End Enum

<System.Runtime.InteropServices.Guid("1B0752EA-EF85-4C5C-B62D-409A691873D2")> Public Enum enuScanList
    enuScanListAll = 0
    enuScanListCurrent = 1
    enuScanListMySymbols = 2
    enuScanListSpecific = 3
    enuScanListFocusList = 4
End Enum

''' <summary>
''' Bit flags: Quotes is 1, Intraday is 2 and Historical is 4. enuServiceAll is &amp;HFFFF, which
''' sets those three bits and thirteen more, so (x And enuServiceIntraday) &lt;&gt; 0 is also true
''' when x is enuServiceAll.
''' </summary>
<System.Runtime.InteropServices.Guid("4E7D9E18-6F03-497A-9B58-E44FF155E519")> Public Enum enuService
    enuServiceQuotes = &H1S
    enuServiceIntraday = &H2S
    enuServiceHistorical = &H4S
    enuServiceAll = &HFFFF
End Enum

''' <summary>
''' Both is 0, so a default value equals Both. SigLong Or SigShort gives 3, not Both, because these
''' are plain codes rather than a mask.
''' </summary>
<System.Runtime.InteropServices.Guid("A7878C17-68B4-4949-86FE-76BD652C0786")> Public Enum enuSignalAlertDirections
    Both = 0
    SigLong = 1
    SigShort = 2
End Enum

''' <summary>
''' Bit flags that combine; for example, enuSignalsLong Or enuSignalsPendingLong = &amp;H1001
''' (4097). The S suffix makes a literal Short, but &amp;H8000S would be -32768, so &amp;H8000 is
''' left unsuffixed to keep bit 15 as +32768. Aliases reuse the same bits, so a stored value cannot
''' tell BuySignal from SecondBuySignal.
''' </summary>
<System.Runtime.InteropServices.Guid("173EC311-9AAB-43C7-B920-7EF5478F24E4")> Public Enum enuSignals
    enuSignalsNone = 0
    enuSignalsLong = &H1S
    enuSignalsShort = &H2S
    enuSignalsExit = &H4S
    enuSignalsReinforcingLong = &H200S
    enuSignalsReinforcingShort = &H400S
    enuSignalsTradingLong = &H4000S
    enuSignalsTradingShort = &H8000
    enuSignalsPendingLong = &H1000S
    enuSignalsPendingShort = &H2000S
    enuSignalsPendingExit = &H800S
    None = enuSignalsNone
    NeutalSignal = enuSignalsNone
    Buy = enuSignalsLong
    BuySignal = enuSignalsLong
    SecondBuySignal = enuSignalsLong
    TPEntryLong = enuSignalsLong
    [Short] = enuSignalsShort
    SellSignal = enuSignalsShort
    SecondSellSignal = enuSignalsShort
    TPEntryShort = enuSignalsShort
    TPOrderBarExit = enuSignalsExit
    ''' <summary>
    ''' &amp;H8 is a bit no other member of this enum uses, so it can be Or-ed with the direction
    ''' flags without clashing.
    ''' </summary>
    LoseMoreFromHere = &H8
End Enum

<System.Runtime.InteropServices.Guid("4FAD13F9-5891-4158-BB63-6FBB0FA78332")> Public Enum enuSimulationPeriod
    enuBackTest = 0
    enuForwardTest = 1
    enuBoth = 2
    enuDateRange = 3
End Enum

<System.Runtime.InteropServices.Guid("342C770D-9A5C-45DC-B29F-3759508B46AE")> Public Enum enuSortType
    enuDataSingle = 0
    enuDataInteger = 1
    enuDataString = 2
End Enum

''' <summary>
''' Stop kinds are multiples of &amp;H10 whose bits overlap (&amp;H30 = &amp;H10 Or &amp;H20), so
''' they work as distinct codes compared for equality rather than flags to combine.
''' </summary>
<System.Runtime.InteropServices.Guid("0DC1D9D2-B2C0-40DA-BB08-F87D71E536BE")> Public Enum enuStops
    enuStopReversing = &H10S
    enuStopSystemDefined = &H20S
    enuStopFixedLoss = &H30S
    enuStopLossPivot = &H40S
    enuStopInactivity = &H50S
    enuStopFixedProfit = &H60S
    enuStopProfitPivot = &H70S
    enuStopProfitTrail = &H80S
    enuStopBreakEven = &H90S
    enuStopTrailPivot = &HD0S
    enuStopNextPivot = &HF0S
    enuStopMovAvgXOver = &H100S
    enuStop2MovAvgXOver = &H110S
    enuStopEights = &H130S
    enuStopUserDefined = &H140S
    enuStopNBar = &H150S
    enuStopTimeBoundary = &H160S
    enuStopEndOfData = &H1F0S
End Enum

<System.Runtime.InteropServices.Guid("632AE236-CAF1-4DEB-AE3D-2BC2A436C53B")> Public Enum enuStrategyExitType
    enuAny = 0
    enuMechanical = 1
    enuNextPivotPoint = 2
End Enum

<System.Runtime.InteropServices.Guid("9A8F29A5-F06B-4F19-BF08-30A6BB8D16C9")> Public Enum enuStrategyOptimizationType
    enuAny = 0
    enuNonOptimized = 1
    enuOptimized = 2
End Enum

''' <summary>
''' enuGroup, enuETF and enuOptionable are single bits that can be combined; for example, enuETF Or
''' enuOptionable = 12.
''' </summary>
<System.Runtime.InteropServices.Guid("5A2C50EE-8D14-41EC-B26B-84722EC7C2D5")> Public Enum enuSymbolClass
    enuInvalid = 0
    enuDefault = 1
    enuGroup = 2
    enuETF = 4
    enuOptionable = 8
End Enum

''' <summary>
''' Each member is a distinct power of two from 1 to 2048, so a request is a sum of options. For
''' example, enuSymbolDownloadDataOnDemand Or enuSymbolAnalyze = 8 + 32 = 40, and (40 And
''' enuSymbolAnalyze) &lt;&gt; 0 tests for one of them.
''' </summary>
<System.Runtime.InteropServices.Guid("482EF028-2F39-40C9-8788-7AD1A64D06C2")> Public Enum enuSymbolCommand
    enuSymbolOnlyProcessIfExistingAsChart = 1
    enuInterpretSymbolAsCommand = 2
    enuSymbolCopyDataFields = 4
    enuSymbolDownloadDataOnDemand = 8
    enuSymbolDownloadDataForced = 16
    enuSymbolAnalyze = 32
    enuSymbolRunStrategies = 64
    enuSymbolRunPatterns = 128
    enuSymbolAnalyzeForceBT = 256
    enuSymbolAnalyzeAsNeeded = 512
    enuSymbolCacheData = 1024
    enuSymbolCalculateIndicatorColumns = 2048
End Enum

<System.Runtime.InteropServices.Guid("FF72EE85-F1CE-40AA-8434-ED8BF03ECC57")> Public Enum enuSymbolSource
    enuPortfolio = 0
    enuSymbolList = 1
    enuSymbol = 2
End Enum

<System.Runtime.InteropServices.Guid("57AA0F2A-5E65-49EF-BFD5-A17F4A44806E")> Public Enum enuSymbolTestPriority
    enuPriorityChart = 0
    enuPriorityManualTest = 1
    enuPriorityTrain = 2
    enuPriorityBulkChartPendingSignal = 3
    enuPriorityBulkChartOpenTrade = 4
    enuPriorityBulkPendingSignal = 5
    enuPriorityBulkOpenTrade = 6
    enuPriorityBulkChartNoPendingSignal = 7
    enuPriorityBulkNewSignal = 8
    enuPriorityBulk = 9
End Enum

''' <summary>
''' No member has the value 0, which is what an unassigned variable of this type holds, so a default
''' value matches neither enuSymbolTypeInvalid (-1) nor any real type. The aliases map other naming
''' schemes onto the existing codes. Custom through WeeklyUnemploymentClaim continue the numbering
''' from 13 to 31.
''' </summary>
<System.Runtime.InteropServices.Guid("86F8756B-2ED8-4979-9246-8640BEA7B9D2")> Public Enum enuSymbolType
    enuSymbolTypeInvalid = -1
    enuSymbolTypeStock = 1
    enuSymbolTypeGroup = 2
    enuSymbolTypeIndex = 3
    enuSymbolTypeStockSpread = 4
    enuSymbolTypeCommodity = 5
    enuSymbolTypeFuture = 6
    enuSymbolTypeFutureSpread = 7
    enuSymbolTypeFund = 8
    enuSymbolTypeComposite = 9
    enuSymbolTypeOption = 10
    enuSymbolTypeForex = 11
    enuSymbolTypeForexBase = 12
    unknown = enuSymbolTypeInvalid
    stNONE = enuSymbolTypeInvalid
    Stocks = enuSymbolTypeStock
    Equity = enuSymbolTypeStock
    eStock = enuSymbolTypeStock
    enuStock = enuSymbolTypeStock
    AT_INDEX = enuSymbolTypeIndex
    Spread = enuSymbolTypeStockSpread
    FuturesContinuous = enuSymbolTypeCommodity
    eCommodityFutures = enuSymbolTypeCommodity
    Contract = enuSymbolTypeFuture
    eIndexFutures = enuSymbolTypeFuture
    eMiniFutures = enuSymbolTypeFuture
    MUTUAL_FUND = enuSymbolTypeFund
    Complex = enuSymbolTypeComposite
    Options = enuSymbolTypeOption
    eOption = enuSymbolTypeOption
    Forex = enuSymbolTypeForex
    eForex = enuSymbolTypeForex
    stForex = enuSymbolTypeForex
    eForwardForex = enuSymbolTypeForex
    Custom = 13
    Coin = 14
    BalanceOfPayments = 15
    BondRating = 16
    ConsumerPriceIndex = 17
    CorpOrMuniBond = 18
    GovernmentBond = 19
    GovernmentNote = 20
    IndustrialProd = 21
    Intrest = 22
    LeadingIndicator = 23
    MoneySupply = 24
    NonFarmPayroll = 25
    QuarterlyGDP = 26
    RateOfChange = 27
    TBill = 28
    TradeWeightedDollar = 29
    USUnemploymentRate = 30
    WeeklyUnemploymentClaim = 31
End Enum

<System.Runtime.InteropServices.Guid("F0271879-FD2E-48C3-8726-B22F8AFFC67F")> Public Enum enuSystemClass
    enuSystemClassOscillator = 0
    enuSystemClassMovingAverage = 1
    enuSystemClassTrend = 2
    enuSystemClassPattern = 3
    enuSystemClassDivergence = 4
End Enum

<System.Runtime.InteropServices.Guid("A6F80CAD-C4CE-4C96-B96C-9547F2D3B84B")> Public Enum enuSystemPalette
    enuSystemPaletteGreen = 0
    enuSystemPaletteBrightPurple = 1
    enuSystemPaletteDarkRed = 2
    enuSystemPaletteDarkGrey = 3
    enuSystemPaletteBrightRed = 4
    enuSystemPaletteWhite = 5
    enuSystemPaletteBlue = 6
End Enum

''' <summary>
''' None is -1, leaving 0 for a full plot. Both (2) is a code of its own: Full Or Annotation gives
''' 1, not 2.
''' </summary>
<System.Runtime.InteropServices.Guid("880701D8-73FC-4C03-A338-2A453124DCB6")> Public Enum enuSystemPlotType
    enuSystemPlotTypeNone = -1
    enuSystemPlotTypeFull = 0
    enuSystemPlotTypeAnnotation = 1
    enuSystemPlotTypeBoth = 2
End Enum

<System.Runtime.InteropServices.Guid("C83C2DF3-25B8-47C9-A5BB-A5CE12D6FD74")> Public Enum enuSystemSignalsMethod
    enuSystemSignalsMethodOFF = 0
    enuSystemSignalsMethodANY = 1
    enuSystemSignalsMethodALL = 2
    enuSystemSignalsMethodPERCENT = 3
End Enum

''' <summary>
''' [Long] is bracketed because Long is a Visual Basic keyword, and it is an alias of enuTermLong
''' (2). With None at -1, a zero default reads as enuTermShort.
''' </summary>
<System.Runtime.InteropServices.Guid("66DB1642-1EDA-4B4D-A2DF-070139A469D9")> Public Enum enuTerm
    enuTermNone = -1
    enuTermShort = 0
    enuTermMedium = 1
    enuTermLong = 2
    [Long] = enuTermLong
End Enum

<System.Runtime.InteropServices.Guid("D4BD151A-ACBF-45A9-99F8-CCFCD91A88F8")> Public Enum enuTestPeriodType
    enuTestPeriodTypeFloating = 0
    enuTestPeriodTypeFixed = 1
End Enum

''' <summary>
''' Left, Top and NoUpdateCP are all 0, so a zero value matches each of them, and none of the three
''' can be detected with And. Center (&amp;H6) contains the Right bit &amp;H2, and BaseLine
''' (&amp;H18) contains the Bottom bit &amp;H8, so (x And enuTextAlignRight) &lt;&gt; 0 is also true
''' when x holds Center.
''' </summary>
<System.Runtime.InteropServices.Guid("CFC5AA31-A194-4DCF-8FB2-D1D66FB4E474")> Public Enum enuTextAlign
    enuTextAlignLeft = &H0S
    enuTextAlignRight = &H2S
    enuTextAlignCenter = &H6S
    enuTextAlignTop = &H0S
    enuTextAlignBottom = &H8S
    enuTextAlignBaseLine = &H18S
    enuTextAlignNoUpdateCP = &H0S
    enuTextAlignUpdateCP = &H1S
End Enum

''' <summary>
''' Positional flags combine by Or: RightBottom &amp;HA = Right &amp;H2 Or Bottom &amp;H8, and
''' Center &amp;H5 = HCenter &amp;H1 Or VCenter &amp;H4. EndEllipsis and WordEllipsis are unsuffixed
''' Integer literals because neither fits a positive Short.
''' </summary>
<System.Runtime.InteropServices.Guid("D2BBA974-D95F-4E1D-A418-3AB11F920758")> Public Enum enuTextFormat
    enuTextFormatLeftTop = &H0S
    enuTextFormatLeftBottom = &H8S
    enuTextFormatLeft = &H0S
    enuTextFormatTop = &H0S
    enuTextFormatRightTop = &H2S
    enuTextFormatRightBottom = &HAS
    enuTextFormatRight = &H2S
    enuTextFormatBottom = &H8S
    enuTextFormatHCenter = &H1S
    enuTextFormatVCenter = &H4S
    enuTextFormatCenter = &H5S
    enuTextFormatWordBreak = &H10S
    enuTextFormatSingleLine = &H20S
    enuTextFormatExpandTabs = &H40S
    enuTextFormatTabStop = &H80S
    enuTextFormatNoClip = &H100S
    enuTextFormatExternalLeading = &H200S
    enuTextFormatCalcRect = &H400S
    enuTextFormatNoPrefix = &H800S
    enuTextFormatPathEllipsis = &H4000S
    enuTextFormatEndEllipsis = &H8000
    enuTextFormatWordEllipsis = &H40000
End Enum

<System.Runtime.InteropServices.Guid("18D9817F-3016-4C92-9E38-F95A011F3F8B")> Public Enum enuTrackType
    enuTrackTypeVote = 0
    enuTrackTypeSystem = 1
    enuTrackTypeFilter = 2
End Enum

''' <summary>
''' enuBoth (3) equals enuShorts Or enuLongs, so either direction can be tested with And;
''' futures_trades is another name for 3.
''' </summary>
<System.Runtime.InteropServices.Guid("D58A05CF-AABB-461B-BC15-F1B47CF31F5B")> Public Enum enuTradeTypes
    enuShorts = &H1S
    enuLongs = &H2S
    enuBoth = &H3S
    futures_trades = enuBoth
End Enum

''' <summary>
''' This is the only enum here backed by Short instead of the default Integer.
''' </summary>
<System.Runtime.InteropServices.Guid("7AC1CD22-7CED-46B2-8AC0-3C25A8398B41")> Public Enum enuTrendlineProp As Short
    enuLinePropStyle = 100
    enuLinePropWidth = 101
    enuLinePropColor = 102
    enuLinePropDate1 = 103
    enuLinePropDate2 = 104
    enuLinePropPrice1 = 105
    enuLinePropPrice2 = 106
    enuLinePropTag = 107
    enuLinePropAlert = 108
    enuLinePropAlertEnabled = 109
End Enum

''' <summary>
''' Values start at 1, so a zero default matches no unit.
''' </summary>
<System.Runtime.InteropServices.Guid("A48E763D-67AF-41E3-B522-E43143839E2D")> Public Enum enuUnitType
    enuUnitPrice = 1
    enuUnitReturn = 2
    eUnit_Percent = enuUnitReturn
End Enum

<System.Runtime.InteropServices.Guid("C39E0E03-3849-47D2-905B-A065FCB5B199")> Public Enum enuVBACompileProject
    enuCompileInvalid = 0
    enuCompileAll = 1
    enuCompileAllUserDefined = 2
    enuCompileAllUserDefinedGlobal = 3
    enuCompileAllLists = 4
    enuCompileAllStrategies = 5
    enuCompileAllColorCharts = 6
    enuCompileAllTradePlans = 7
    enuCompileGlobal = 8
    enuCompileOuterloop = 9
    enuCompileUserDefined = 10
    enuCompileLists = 11
    enuCompileStrategies = 12
    enuCompileColorCharts = 13
    enuCompileTradePlans = 14
    AllProjects = enuCompileAll
    SpecificProject = enuCompileUserDefined
    Strategies = enuCompileStrategies
    enuCPStrategyScript = enuCompileStrategies
    enuOmniPilot = enuCompileOuterloop
    enuCurrentScript = 15
End Enum

<System.Runtime.InteropServices.Guid("9847B6E2-9C6C-447A-8F10-7E8B2A7516CB")> Public Enum enuVotingStrategy
    enuVotingStrategyClassicOT = 0
    enuVotingStrategySystemsOnly = 1
    enuVotingStrategyARM2R2 = 2
    enuVotingStrategyARM2R3 = 3
    enuVotingStrategyARM2R4 = 4
End Enum

<System.Runtime.InteropServices.Guid("C910BCE7-F009-438B-8D3C-933F39FBC1A5")> Public Enum enuZOrder
    enuZOrderBack = 0
    enuZOrderMiddle = 1
    enuZOrderFront = 2
    enuZOrderFrontFront = 3
End Enum

<System.Runtime.InteropServices.Guid("9BB1065A-2B2F-4A34-A606-9F0714FF4938")> Public Enum enumNotifyPriority
    enuLowest = 0
    enuMedium = 1
    enuHighest2 = 2
    enuHighest1 = 3
End Enum

<System.Runtime.InteropServices.Guid("BF098B70-94EF-491A-ACCA-EB1698FF3232")> Public Enum enumRunType
    enuPartialRun = 1
    enuFullRun = 2
End Enum

<System.Runtime.InteropServices.Guid("4FD558EE-D947-42EB-A013-2DB444B79048")> Public Enum enumShutdownMethod
    enuFileExit = 0
    enuExitOT = 1
    enuUnload = 2
    enuEnd = 3
    enuExitProcess = 4
    enuWMCLOSE = 5
    enuShutdownByUser = enuExitOT
End Enum

''' <summary>
''' enuStartEnum and enuEndEnum mark the inclusive range 1 to 12, from enuIndicator to
''' enuMeasurement, so a loop from one to the other visits those twelve kinds. enuInvalid and the
''' values 13 to 18 fall outside that range. [STOP] is bracketed because Stop is a keyword.
''' </summary>
<System.Runtime.InteropServices.Guid("0F8EE861-86DF-4A9F-8DFC-05198552149E")> Public Enum enumVBAScriptType
    enuInvalid = 0
    enuStartEnum = 1
    enuIndicator = 1
    enuSystem = 2
    enuStop = 3
    enuFloatFunc = 4
    enuBoolFunc = 5
    enuTechFormula = 6
    enuColorChartsFunc = 7
    enuNamedFormulas = 8
    enuOmniPilot = 9
    enuFilter = 10
    enuTradePlans = 11
    enuMeasurement = 12
    enuEndEnum = 12
    enuAny = 13
    INDICATOR = enuIndicator
    Indicators = enuIndicator
    enuSecurity = enuIndicator
    SYSTEM = enuSystem
    Systems = enuSystem
    enuTrade = enuSystem
    [STOP] = enuStop
    enuOrder = enuStop
    Functions = enuFloatFunc
    OmniPilot = enuOmniPilot
    TradePlans = enuTradePlans
    MEASUREMENT = enuMeasurement
    enuList = 14
    enuAlert = 15
    enuIditionStrategy = 16
    enuSTStrategy = 17
    enuDynamic = 18
End Enum

''' <summary>
''' In a Structure, Dim declares Public fields. The arrays start as Nothing until assigned, and the
''' structure does not tie nNumFields to their lengths; any such link is kept by the code that fills
''' it.
''' </summary>
<System.Runtime.InteropServices.Guid("DA6857E7-0571-43E1-9762-1B34EE235DE1")> Public Structure t_RTFieldChange
    Dim nNumFields As Short
    Dim anFields() As enuField
    ''' <summary>
    ''' When marshaled to COM, this array becomes a SAFEARRAY of VARIANT, so each element may hold a
    ''' different value type.
    ''' </summary>
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.SafeArray, SafeArraySubType:=System.Runtime.InteropServices.VarEnum.VT_VARIANT)> Dim aoValues() As Object
    ''' <summary>
    ''' Marshaled as a 16-bit VARIANT_BOOL, in which True is -1, instead of the default 4-byte BOOL.
    ''' </summary>
    <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VariantBool)> Dim bCorrection As Boolean


End Structure

''' <summary>
''' bAscending has no MarshalAs attribute, so it uses default Boolean marshaling, unlike bCorrection
''' above.
''' </summary>
<System.Runtime.InteropServices.Guid("DC1D9469-AD13-4CA9-8412-39F20943D6BF")> Public Structure typePortSimCompareField
    Dim nField As enuPortSimCompareField
    Dim bAscending As Boolean
End Structure

''' <summary>
''' All fields are zero in a new instance, so a zero slope or index cannot be told apart from an
''' unset one.
''' </summary>
<System.Runtime.InteropServices.Guid("F8F99C4E-FF3B-423D-8FDA-509A624B8A08")> Public Structure tTrendLine
    Dim fSlope As Single
    Dim fIntercept As Single
    Dim nStart As Integer
    Dim nBroken As Integer
    Dim nStop As Integer
    Dim nStopValid As Integer
    Dim nValid As Integer


End Structure

<System.Runtime.InteropServices.Guid("52FF1C7F-0D1B-41B1-BFD7-1D0551169CA0")> Public Structure tScale
    Dim fOriginX As Single
    Dim fOriginY As Single
    Dim fWidth As Single
    Dim fHeight As Single
End Structure
