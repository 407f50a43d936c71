' Declares the calls the host makes to push state into the toolbars: date text, broker connection
' and broker lists, chart book tabs, chart date and period ranges, periodicity choices,
' strategies, the to-do status and the remote's display. Every member is a Sub except
' ChartDateIsAtMaximum, the one query that hands a Boolean back to the host.
Imports System.Runtime.InteropServices

''' <summary>
''' This is a fixed COM identity, so keep the Guid and the member order unchanged for existing
''' callers.
''' </summary>
<Guid("330D7649-1EBC-4C4D-ADF2-29A3040257DE")> Public Interface INSToolbarUpdate
    Sub ShowToolbarsForm()

    Sub AdvanceDateSetDate(ByVal sDate As String)

    Sub BrokerConnectionStatus(ByVal bConnected As Boolean, ByVal bPaperBased As Boolean)
    Sub BrokerNotificationsAlert(ByVal bEnable As Boolean)

    ''' <summary>
    ''' The broker array is passed ByRef, as is the strategy array in StrategiesInitialize, so an
    ''' implementation can replace or resize the caller's array.
    ''' </summary>
    Sub BrokerageInitializeBrokerList(ByRef asBrokers() As String, ByVal sSelectedBroker As String, ByVal bConnected As Boolean, ByVal bPaperBased As Boolean)

    Sub ChartBookClear()
    Sub ChartBookSetTab(ByVal nTab As Integer, ByVal sCaption As String)
    Sub ChartBookSetNumTabs(ByVal nNumTabs As Integer)

    Sub ChartDateInitialize(ByVal nTBOMin As Integer, ByVal nTBOMax As Integer)
    Sub ChartDateSetTBO(ByVal nTBO As Integer, ByVal sDate As String)
    Function ChartDateIsAtMaximum() As Boolean

    Sub ChartMonthsReset()
    Sub ChartMonthsSetTimeFrame(ByVal nPeriodicity As ObroVia.enuPeriodicity)

    Sub ChartPeriodsInitialize(ByVal nPeriodsMin As Integer, ByVal nPeriodsMax As Integer)
    Sub ChartPeriodsSetPeriod(ByVal nPeriods As Integer)

    Sub DrawingSwitchtoPointer()

    Sub FLRecordPosition(ByVal fLeft As Single, ByVal fTop As Single)

    Sub PeriodicityFillPeriodNameComboBox(ByVal oStrategyMgr As OTVotingEngine2009.CStrategyManager, ByVal nSelectPeriodicity As ObroVia.enuPeriodicity, ByVal nSelectCompression As Integer, ByVal bEOD As Boolean)
    Sub PeriodicitySetPeriodicityCompression(ByVal nPeriodicity As ObroVia.enuPeriodicity, ByVal nCompression As Short)

    Sub RemoteDisplay(ByVal nButtonSize As Integer)
    Sub RemoteHide()
    Sub StrategiesInitialize(ByRef asStrategies() As String, ByVal sDefaultStrategy As String, ByVal bSelectDefaultStrategy As Boolean)

    Sub ViewsSetToDoStatus(ByVal bRT As Boolean, ByVal bExclamation As Boolean)
End Interface
