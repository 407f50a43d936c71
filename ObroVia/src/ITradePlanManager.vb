' Central manager for trade plans. It reports which plans are active per symbol or account,
' creates plans manually, automatically or from a fulcrum, and edits and closes them. It moves
' orders and stops within a plan by step and condition index, handles templates and their binary
' form, validates plans against an IOrderSupport, and draws plans on charts identified by string
' IDs. Most operations key a plan by symbol, country, exchange and symbol type, sometimes with an
' account first. Many report failure as a False result with text in a ByRef sError. It inherits
' IDisposable.
Option Explicit On
Option Strict On

Imports System.IO

<System.Runtime.InteropServices.Guid("F463C9EB-5D83-4247-AA11-81A46CBC1F39")>
Public Interface ITradePlanManager

    Inherits IDisposable
#Region "TradePlan Access Functions"
    Function HasActiveTradePlan(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean

    Function NumActiveTradeplans(ByVal sAccountName As String) As Integer

    ''' <summary>
    ''' Fills four ByRef arrays that together give each symbol key, in the same shape as
    ''' IPositionCollection.GetSymbols.
    ''' </summary>
    Function ActiveTradeplanSymbols(ByVal sAccountName As String, ByRef asSymbols() As String, ByRef asCountries() As String, ByRef asExchanges() As String, ByRef anSymbolTypes() As enuSymbolType) As Integer

    Function ActiveTradePlan(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As ITradePlan

    Function ActiveTradePlanClone(ByVal sAccountName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As ITradePlan

    Function TradePlan(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As ITradePlan

    ''' <summary>
    ''' Works from a data provider and a Single adjuster rather than from a symbol key.
    ''' </summary>
    Function TradePlanState(ByVal oDP As CNSDPBase, ByVal fAdjuster As Single) As ITradePlan.TypeTradePlanState
#End Region

#Region "TradePlan Manipulation Functions"


    ''' <summary>
    ''' The creation functions differ in their inputs: this one works from a chart data provider,
    ''' entry record and price. CreateTradePlanAuto adds template, account, quantity and whether to
    ''' apply to the position. CreateTradePlanAutoEx takes symbol and country but no data provider
    ''' or exchange.
    ''' </summary>
    Function CreateTradePlan(ByVal oDP As CNSDPBase, ByVal nEntryRec As Integer, ByVal dEntryPrice As Double, ByVal nOrderAction As IOrder.enuOrderAction, ByVal bEdit As Boolean, ByVal sProfile As String, ByVal bDragging As Boolean, ByRef sError As String) As Boolean

    Function CreateTradePlanAuto(ByVal oDP As CNSDPBase, ByVal nEntryRec As Integer, ByVal dEntryPrice As Double, ByVal sProfile As String, ByVal sTemplate As String, ByVal sAccountName As String, ByVal nOrderAction As IOrder.enuOrderAction, ByVal fQuantity As Single, ByVal bApplyToPosition As Boolean, ByRef sError As String) As Boolean

    Function CreateTradePlanFromFulcrum(ByVal oDP As CNSDPBase, ByVal nEntryRec As Integer, ByVal dEntryPrice As Double, ByVal sProfile As String, ByVal sTemplate As String, ByVal sAccountName As String, ByVal nOrderAction As IOrder.enuOrderAction, ByVal fQuantity As Single, ByVal bEdit As Boolean, ByRef sError As String) As Boolean

    Function CreateTradePlanAutoEx(ByVal sProfile As String, ByVal sTemplate As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sAccountName As String, ByVal nOrderAction As IOrder.enuOrderAction, ByVal fQuantity As Single, ByRef sError As String) As Boolean

    Function EditTradePlan(ByVal oDP As CNSDPBase, ByVal dCurrentPrice As Double, ByVal bEdit As Boolean, ByRef sError As String) As Boolean

    Sub ClearCompletedPlan(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)

    Sub CloseEditSession(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)

    Sub CloseAnyEditSession()

    Function CompletedPlans(ByVal sAccountName As String, ByRef aoTradePlans() As ITradePlan) As Integer

    Function UnapplyTradePlan(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByRef sError As String) As Boolean

    Function CloseAllTradePlans(ByRef sError As String) As Boolean

    Function CloseAllTradePlansInAccount(ByVal sAccount As String, ByRef sError As String) As Boolean

    Function CloseTradePlan(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByRef sError As String) As Boolean


    ''' <summary>
    ''' Step and condition indexes locate the target within the plan; AdjustOrder and AdjustStop
    ''' return nothing, while ReplaceOrder and ReplaceStop take the same arguments plus sError and
    ''' return a Boolean.
    ''' </summary>
    Sub AdjustOrder(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal dLevel As Double, ByVal bStopPrice As Boolean)

    Function ReplaceOrder(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal dLevel As Double, ByVal bStopPrice As Boolean, ByRef sError As String) As Boolean

    ''' <summary>
    ''' fThreshold and fStopLevel are ByRef, so the call can write values back to the caller.
    ''' </summary>
    Sub AdjustStop(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal bThreshold As Boolean, ByRef fThreshold As Single, ByRef fStopLevel As Single)

    Function ReplaceStop(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal bThreshold As Boolean, ByRef fThreshold As Single, ByRef fStopLevel As Single, ByRef sError As String) As Boolean

    Sub ShowStopDetails(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nStopIndex As Integer)

    Function ConvertStopToOrder(ByVal oDP As CNSDPBase, ByVal nStep As Integer, ByVal nCondition As Integer, ByRef sError As String) As Boolean
#End Region

#Region "Plan Template Functions"

    Function TradePlanTemplate(ByVal sTemplateName As String) As ITradePlanTemplate

    ''' <summary>
    ''' Template and plan readers each consume from a BinaryReader; TradePlanFromPriorBinary also
    ''' takes a version string describing where the data came from.
    ''' </summary>
    Function TemplateFromBinary(ByVal oBin As BinaryReader) As ITradePlanTemplate

    Function TradePlanFromBinary(ByVal oBin As BinaryReader) As ITradePlan

    Function TradePlanFromPriorBinary(ByVal oBin As BinaryReader, ByVal sVersionFrom As String) As ITradePlan

    Function CloneTradePlan(ByVal oTradePlan As ITradePlan) As ITradePlan

    Function CloneTemplate(ByVal oTemplate As ITradePlanTemplate) As ITradePlanTemplate

    Function EmptyTemplate() As ITradePlanTemplate

    Function CreateTemplate(ByRef sError As String) As Boolean

    ''' <summary>
    ''' Three overloads: by template name with an error string, by a ByRef template object, or by
    ''' template plus entry type, strategy name and a delegate for adding strategy-finder
    ''' parameters; the object overloads can replace the caller's template through ByRef.
    ''' </summary>
    Function EditTemplate(ByVal sTemplate As String, ByVal bFulcrum As Boolean, ByRef sError As String) As Boolean

    Function EditTemplate(ByRef oTemplate As ITradePlanTemplate, ByVal bFulcrum As Boolean) As Boolean

    Function EditTemplate(ByRef oTemplate As ITradePlanTemplate, ByRef nEntryType As ITradePlan.enuEntryType, ByVal sStrategyName As String, ByVal bFulcrum As Boolean, ByVal delAddParam As CStrategyBlockBase.DelegateAddStrategyFinderParameter) As Boolean

    Function SaveTemplate(ByVal oTemplate As ITradePlanTemplate, ByRef sError As String) As Boolean

    ''' <summary>
    ''' Fills a ByRef StringCollection with the template names.
    ''' </summary>
    Sub TemplateNames(ByRef colTemplates As Specialized.StringCollection)
#End Region

#Region "Object Notifications"
    Sub RemovePlansByAccount(ByVal sAccountName As String)
#End Region

#Region "Dialogs and Associated Functions"
    Function ManageTemplates(ByVal bModal As Boolean, ByRef sError As String) As Boolean

#End Region

#Region "SDK Methods"
    'Set the SDK collections
    Sub UpdateSDKCollections()
#End Region


#Region "Chart Drawing and Support Functions"

    ''' <summary>
    ''' Default read-only indexer keyed by chart ID; DrawIntoBuffers, DrawBuffers and DestroyPlot
    ''' take the same ID, so all drawing calls for one chart share that key.
    ''' </summary>
    Default ReadOnly Property [GraphObject](ByVal sChartID As String) As CGraphBase

    Sub DrawIntoBuffers(ByVal oDP As CNSDPBase, ByVal oPlot As CSystemPlotBase, ByVal sChartID As String)

    Sub DrawBuffers(ByVal sChartID As String)

    Sub DestroyPlot(ByVal sChartID As String)

    Sub ProcessTradePlans(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)

    Sub SynchTradePlans()

#End Region

    'Support function to make sure no VBA files exist from prior strategies
    Sub ClearVBAFolder()

    ''' <summary>
    ''' Checks a plan against an IOrderSupport; failure details come back twice, as an
    ''' ITradePlan.enuValidationError in nError and as text in sError.
    ''' </summary>
    Function ValidateTradePlan(ByVal oTradePlan As ITradePlan, ByVal oOrderSupport As IOrderSupport, ByVal bRequireBrokerStop As Boolean, ByVal bValidateQuantity As Boolean, ByRef nError As ITradePlan.enuValidationError, ByRef sError As String) As Boolean
    ''' <summary>
    ''' The plan is passed ByRef, so the caller's reference may be replaced, not just changed.
    ''' </summary>
    Sub TranslatePlan(ByRef oTradePlan As ITradePlan)

    'ChevronAreaWidth - procedure that is called to check to see if the chevron area is wider than NS chart
    Function ChevronAreaWidth(ByVal sChartID As String, ByVal oPicture As IOTPicture, ByVal oDP As CNSDPBase) As Integer

    ''' <summary>
    ''' Write-only and typed as Object, so callers can set it but never read it back through this
    ''' interface.
    ''' </summary>
    WriteOnly Property BrokerageDB() As Object
   
    ReadOnly Property DefaultTemplate() As String

    ReadOnly Property FulcrumManager() As IFulcrumManager

End Interface
