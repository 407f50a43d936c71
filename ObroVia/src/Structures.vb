' Declares the value structures passed between the program's components, each with a fixed Guid
' for COM exposure. MarshalAs attributes set how fields cross that boundary. BStr marks COM
' strings, Bool marks 4-byte Win32 booleans, and VariantBool marks 2-byte COM booleans where True
' is -1. Because these are structures, assignment copies the fields, but array and interface
' fields are references, so copies share the same array or object.
Imports System.Runtime.InteropServices

''' <summary>
''' Analysis settings for one run. A New structure starts with every date at its minimum, the counts
''' at zero, and nAnalyzedStrategies at enuNone (0).
''' </summary>
<Guid("84AD1408-D8A6-4B17-981E-ECA00DBBD638")> Public Structure TypeAnalyzeSettings
    Public bFixedMarketDate As Boolean
    Public dMarketDate As Date
    Public dStatsDate As Date
    Public bStatsAtLastBar As Boolean
    Public dLastOptimized As Date
    Public dBTEndDate As Date
    Public dBTRunDate As Date
    <MarshalAs(UnmanagedType.Bool)> Public bFloatingBacktest As Boolean
    Public dBTFixedStartDate As Date
    Public dBTFixedEndDate As Date
    Public nLenBT As Integer
    Public nLenFT As Integer
    Public bFloatingForwadTest As Boolean
    Public dFTFixedStartDate As Date
    Public dFTFixedEndDate As Date
    Public dFTStartDate As Date
    Public dFTEndDate As Date
    Public nPass As enuNeuralNetworkPass
    Public tCommissions As TypeTradeCommissions
    <MarshalAs(UnmanagedType.Bool)> Public bOptimized As Boolean
    <MarshalAs(UnmanagedType.Bool)> Public bFullRun As Boolean
    Public dSymBTStartDate As Date
    Public dSymBTEndDate As Date
    <MarshalAs(UnmanagedType.Bool)> Public bOptimizeAsNeeded As Boolean
    Public nAnalyzedStrategies As enuAnalyzedStrategies
    ''' <summary>
    ''' Starts as Nothing, and copies of the structure share one array.
    ''' </summary>
    Public asStrategies() As String
End Structure

''' <summary>
''' Pairs a data object reference with a date; both copies of an assigned structure point at the
''' same data object.
''' </summary>
<Guid("EB06B546-326F-4af0-A223-6CC77C6147D2")> Public Structure TypeCCSymbol
    Public dp As IOTDP
    Public fnDate As Date
End Structure

''' <summary>
''' The strings are marshaled as BStr and the flags as 4-byte booleans, so the layout stays fixed
''' when the structure crosses COM.
''' </summary>
<Guid("0BCC5E75-A2C0-4643-9742-BC22271E2008")> Public Structure TypeGroupTraderSettings
    <MarshalAs(UnmanagedType.BStr)> Public sSortField As String
    <MarshalAs(UnmanagedType.BStr)> Public sCalcField As String
    Public nChartsPlotted As Integer
    Public nTopCharts As Integer
    Public nLoopBack As Integer
    Public nVotingMethod As enuGroupVotingMethod
    Public fPercentage As Single
    <MarshalAs(UnmanagedType.Bool)> Public bAnalyzeAll As Boolean
    <MarshalAs(UnmanagedType.Bool)> Public bPlotGroupChart As Boolean
    <MarshalAs(UnmanagedType.Bool)> Public bFastPlotting As Boolean
    <MarshalAs(UnmanagedType.Bool)> Public bRunStrategiesOnGroupSymbols As Boolean
End Structure

''' <summary>
''' Records entry and exit positions twice over, first for the signal and then for the actual order.
''' Each position is a TBO number paired with a signal index.
''' </summary>
<Guid("AF98DF72-6406-46C5-8B9F-6971D3B55D34")> Public Structure TypeOrderRec
    Public lSigEntryTBO As Integer
    Public lSigEntrySigIndex As Integer
    Public lSigExitTBO As Integer
    Public lSigExitSigIndex As Integer
    Public lEntryTBO As Integer
    Public lEntrySigIndex As Integer
    Public lExitTBO As Integer
    Public lExitSigIndex As Integer
    Public nEntryExecution As Integer
    ''' <summary>
    ''' Marshaled as VARIANT_BOOL, which puts True on the COM side as -1, not 1.
    ''' </summary>
    <MarshalAs(UnmanagedType.VariantBool)> Public bMechanical As Boolean
    <MarshalAs(UnmanagedType.VariantBool)> Public bLong As Boolean
End Structure

<Guid("3662DE76-FB58-49c0-8A6D-021712D21892")> Public Structure TypePatternInfo
    Public sPattern As String
    Public sShortName As String
    Public nDirection As enuPatternDirection
    Public nStrength As enuPatternPower
    Public dDate As Date
End Structure

<Guid("CF886B9F-B506-44AA-BAD4-5998E2077CD8")> Public Structure TypePlotTemplate
    Public nType As enuPlotType
    <MarshalAs(UnmanagedType.BStr)> Public sProgID As String
    Public oPlottable As INSPlottable
    Public nPlotarea As enuPCDChartZone
End Structure

<Guid("A95D2C8A-624F-418E-BBA8-3E012AC848B3")> Public Structure TypePoint
    Public dX As Double
    Public dY As Double
End Structure

''' <summary>
''' nNumValues is kept beside the array, and nothing here ties it to the array's length.
''' </summary>
<Guid("0F7EAD14-7834-4B8A-866D-323427C07044")> Public Structure TypeResult
    Public sItem As String
    Public nNumValues As Integer
    Public afValues() As Single
End Structure

''' <summary>
''' Identifies a symbol by symbol, country, exchange and type. It carries a record number and one
''' data slot each for Single, Integer and String values.
''' </summary>
<Guid("91A44286-C450-45B2-AA5F-97493861B11F")> Public Structure TypeSortRecord
    <MarshalAs(UnmanagedType.BStr)> Public sSymbol As String
    <MarshalAs(UnmanagedType.BStr)> Public sCountry As String
    <MarshalAs(UnmanagedType.BStr)> Public sExchange As String
    Public nSymbolType As enuSymbolType
    Public nRecord As Integer
    Public fDataSingle As Single
    Public nDataInteger As Integer
    <MarshalAs(UnmanagedType.BStr)> Public sDataString As String
End Structure

<Guid("FB7EB000-BF0D-4909-9C79-C9FED964F0F3")> Public Structure TypeStrategyRecord
    <MarshalAs(UnmanagedType.BStr)> Public sName As String
    <MarshalAs(UnmanagedType.VariantBool)> Public bMechanicalExits As Boolean
    <MarshalAs(UnmanagedType.VariantBool)> Public bNonOptimized As Boolean
End Structure

''' <summary>
''' Combines a symbol's classification strings with its date range and its last open, high, low,
''' close, volume and previous close prices.
''' </summary>
<Guid("9226F461-800D-4826-BDA5-362219393226")> Public Structure TypeSymbolInfo
    <MarshalAs(UnmanagedType.BStr)> Public sCountry As String
    <MarshalAs(UnmanagedType.BStr)> Public sExchange As String
    Public nSymbolType As enuSymbolType
    <MarshalAs(UnmanagedType.BStr)> Public sName As String
    <MarshalAs(UnmanagedType.BStr)> Public sIndex As String
    <MarshalAs(UnmanagedType.BStr)> Public sSector As String
    <MarshalAs(UnmanagedType.BStr)> Public sGroup As String
    <MarshalAs(UnmanagedType.BStr)> Public sSubGroup As String
    Public dStartDate As Date
    Public dEndDate As Date
    Public fOpen As Single
    Public fhigh As Single
    Public fLow As Single
    Public fClose As Single
    Public fVOlume As Single
    Public fPrevClose As Single
End Structure

''' <summary>
''' Copying the structure shares the resParm array.
''' </summary>
<Guid("BF53681C-D034-4768-AC67-F41938420C7C")> Public Structure TypeSysStats
    Public resParm() As Single
    Public nl As Short
    Public pl As Short
    Public lpp As Single
    Public ns As Short
    Public ps As Short
    Public spp As Single
    Public fNet As Single
    Public fAPR As Single
    Public nDaysInMarket As Short
    Public fAvgPerTrade As Single
    Public nHitRate As Short
    Public nSigRate As Single
End Structure

''' <summary>
''' A zero-initialized value uses the net calculation method (0) with no slippage or commissions.
''' </summary>
<Guid("E35EE808-4DDA-4AE5-A847-5C699C4990C4")> Public Structure TypeTradeCommissions
    Public nCalculationMethod As enuCalculationMethod
    Public fSlippage As Single
    Public fEntryCommission As Single
    Public fExitCommission As Single
End Structure

''' <summary>
''' Holds two scales with flags for use, log scaling and chart zone.
''' </summary>
<Guid("FC45B2F0-F671-43BB-8358-374E5E76DAA3")> Public Structure TypeUserScale
    Public tDevScale As tScale
    Public tUserScale As tScale
    Public bUsed As Boolean
    Public bLogScale As Boolean
    Public nChartZone As enuPCDChartZone
    Public bUseThisScale As Boolean
End Structure
