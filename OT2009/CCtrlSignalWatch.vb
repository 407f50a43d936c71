Imports ObroVia
Imports BradaTia

''' <summary>
''' The program as its plug-ins watch it (OT2009.CCtrlSignalWatch, IOTSignalWatch): the mode, time
''' frame and profile, the price series and the notifications they subscribe to, answered from the
''' program's own objects (goGlobals, goProfile, ObroVel.modMain.goDPMgr, goTradePeriodMgr). Charts are not kept
''' here: the chart calls find none.
''' </summary>
Public Class CCtrlSignalWatch
    Implements IOTSignalWatch

    ''' <summary>
    ''' The subscribers by their handle.
    ''' </summary>
    Private ReadOnly mcolSubscribers As New Dictionary(Of String, Object)

    ''' <summary>
    ''' Read from goGlobals on every call rather than cached. A mode set through
    ''' CCtrlWalkforward.ChangeMode, SetModeReal or SetModeLab shows here at once.
    ''' </summary>
    Public ReadOnly Property Mode() As enuMode Implements IOTSignalWatch.Mode
        Get
            Return goGlobals.Mode
        End Get
    End Property

    Public ReadOnly Property Periodicity() As enuPeriodicity Implements IOTSignalWatch.Periodicity
        Get
            ' This is the shared main time frame. PeriodicityCompression writes it, and
            ' GetDataReference, LoadedPCs and CCtrlWalkforward.GetDP read it.
            Return goGlobals.MainPeriodicity
        End Get
    End Property

    Public ReadOnly Property Compression() As Short Implements IOTSignalWatch.Compression
        Get
            Return goGlobals.MainCompression
        End Get
    End Property

    Public ReadOnly Property ProfileName() As String Implements IOTSignalWatch.ProfileName
        Get
            ' If() evaluates only the chosen branch, so goProfile.Name is not touched when no
            ' profile is open. Callers then get "" rather than an exception.
            Return If(goProfile Is Nothing, "", goProfile.Name)
        End Get
    End Property

    Public ReadOnly Property NewLabProfileName() As String Implements IOTSignalWatch.NewLabProfileName
        Get
            ' There is no separate lab profile: this always equals ProfileName.
            Return ProfileName
        End Get
    End Property

    Public ReadOnly Property IndicatorLib() As CIndicatorLibBase Implements IOTSignalWatch.IndicatorLib
        Get
            ' This is the shared indicator library that Startup creates and passes to _Initialize.
            ' Before that it is whatever the field holds.
            Return ObroVel.modMain.goIndiLib
        End Get
    End Property

    Public ReadOnly Property TimeZoneMgr() As INSTimeZoneMgr Implements IOTSignalWatch.TimeZoneMgr
        Get
            ' Always Nothing, so a plug-in must work without a time zone manager.
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns empty arrays rather than Nothing, together with a count of 0. A caller looping from
    ''' 0 to UBound (which is -1 here) therefore runs no iterations and does not fail on a null
    ''' array.
    ''' </summary>
    Public Function GetAllStops(ByRef asNames() As String, ByRef asProgIDs() As String) As Integer Implements IOTSignalWatch.GetAllStops
        asNames = New String() {}
        asProgIDs = New String() {}
        Return 0
    End Function

    Public Function CreatePlottable(ByVal sProgID As String) As INSPlottable Implements IOTSignalWatch.CreatePlottable
        ' CreateObject late-binds by ProgID. It raises an exception when the ProgID cannot be
        ' created, and CType throws InvalidCastException when the object does not implement
        ' INSPlottable.
        Return CType(CreateObject(sProgID), INSPlottable)
    End Function

    Public Sub RefreshChart(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) Implements IOTSignalWatch.RefreshChart
        ' The symbol arguments are ignored; every chart window is repainted.
        RefreshCharts()
    End Sub

    Public Sub RefreshCharts() Implements IOTSignalWatch.RefreshCharts
        ' Charts are taken to be the MDI child windows. Refresh repaints each one synchronously
        ' before this returns.
        For Each oForm As Form In Application.OpenForms
            If oForm.IsMdiChild Then oForm.Refresh()
        Next
    End Sub

    Public Sub ReplaceChart(ByVal sSymbol As String) Implements IOTSignalWatch.ReplaceChart
        RefreshCharts()
    End Sub

    Public Sub PeriodicityCompression(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) Implements IOTSignalWatch.PeriodicityCompression
        ' Writes the program-wide time frame without checking the values. Later calls to
        ' GetDataReference, LoadedPCs, Periodicity and Compression, and the walkforward's GetDP,
        ' all use the new pair.
        goGlobals.MainPeriodicity = nPeriodicity
        goGlobals.MainCompression = nCompression
    End Sub

    ''' <summary>
    ''' Only the main time frame is reported, so both arrays have length 1 and the count returned is
    ''' always 1.
    ''' </summary>
    Public Function LoadedPCs(ByRef anPeriodicities() As enuPeriodicity, ByRef anCompressions() As Short) As Integer Implements IOTSignalWatch.LoadedPCs
        anPeriodicities = New enuPeriodicity() {goGlobals.MainPeriodicity}
        anCompressions = New Short() {goGlobals.MainCompression}
        Return 1
    End Function

    ''' <summary>
    ''' The request always uses the main time frame, whatever a plug-in has open. oDataNotify is not
    ''' passed on, so the caller is not registered for updates through this call. oRTData starts as
    ''' Nothing, so a caller gets Nothing unless the manager fills it.
    ''' </summary>
    Public Function GetDataReference(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal oDataNotify As IOTDataNotify) As IOTRTData Implements IOTSignalWatch.GetDataReference
        Dim tSymbol As New tSymbol
        Dim oRTData As IOTRTData = Nothing
        ' The data manager exists only once Startup has run. Before that, every caller gets
        ' Nothing.
        If ObroVel.modMain.goDPMgr Is Nothing Then Return Nothing
        ObroVel.modMain.goDPMgr.GetDataReference(sSymbol, sCountry, sExchange, nSymbolType, tSymbol, goGlobals.MainPeriodicity, goGlobals.MainCompression, False, oRTData)
        Return oRTData
    End Function

    Public Sub FreeDataReference(ByVal oData As IOTRTData, ByVal oDataNotify As IOTDataNotify) Implements IOTSignalWatch.FreeDataReference
        ' Both the manager and the series are checked, so freeing Nothing, or freeing before
        ' Startup, does nothing.
        If ObroVel.modMain.goDPMgr IsNot Nothing AndAlso oData IsNot Nothing Then ObroVel.modMain.goDPMgr.FreeDataReference(oData)
    End Sub

    ''' <summary>
    ''' Every notification kind goes into this one dictionary. Assigning through the indexer adds
    ''' the entry, or would overwrite one with the same key.
    ''' </summary>
    Private Function Subscribe(ByVal oNotify As Object) As String
        ' A fresh GUID string per subscription means handles from different kinds never collide.
        ' It also means any UnSubscribe method removes any handle, whatever its kind.
        Dim sHandle As String = Guid.NewGuid().ToString()
        mcolSubscribers(sHandle) = oNotify
        Return sHandle
    End Function

    Public Sub SubscribeAnalyzeNotification(ByVal oNotify As INSAnalyzeNotify, ByRef sHandle As String) Implements IOTSignalWatch.SubscribeAnalyzeNotification
        sHandle = Subscribe(oNotify)
    End Sub

    Public Sub UnSubscribeAnalyzeNotification(ByVal sHandle As String) Implements IOTSignalWatch.UnSubscribeAnalyzeNotification
        ' Dictionary.Remove returns False for an unknown handle, so unsubscribing twice does no
        ' harm. A handle of Nothing throws ArgumentNullException.
        mcolSubscribers.Remove(sHandle)
    End Sub

    Public Sub SubscribeAlertNotification(ByVal oNotify As IAlertNotify, ByRef sHandle As String) Implements IOTSignalWatch.SubscribeAlertNotification
        sHandle = Subscribe(oNotify)
    End Sub

    Public Sub UnSubscribeAlertNotification(ByVal sHandle As String) Implements IOTSignalWatch.UnSubscribeAlertNotification
        mcolSubscribers.Remove(sHandle)
    End Sub

    Public Sub SubscribeOrderNotification(ByVal oNotify As IOrderEventsNotify, ByRef sHandle As String) Implements IOTSignalWatch.SubscribeOrderNotification
        sHandle = Subscribe(oNotify)
    End Sub

    Public Sub UnSubscribeOrderNotification(ByVal sHandle As String) Implements IOTSignalWatch.UnSubscribeOrderNotification
        mcolSubscribers.Remove(sHandle)
    End Sub

    Public Sub SubscribeBrokerNotification(ByVal oNotify As IBrokerEventsNotify, ByRef sHandle As String) Implements IOTSignalWatch.SubscribeBrokerNotification
        sHandle = Subscribe(oNotify)
    End Sub

    Public Sub UnSubscribeBrokerNotification(ByVal sHandle As String) Implements IOTSignalWatch.UnSubscribeBrokerNotification
        mcolSubscribers.Remove(sHandle)
    End Sub

    Public Sub SubscribePositionNotification(ByVal oNotify As IPositionEventsNotify, ByRef sHandle As String) Implements IOTSignalWatch.SubscribePositionNotification
        sHandle = Subscribe(oNotify)
    End Sub

    Public Sub UnSubscribePositionNotification(ByVal sHandle As String) Implements IOTSignalWatch.UnSubscribePositionNotification
        mcolSubscribers.Remove(sHandle)
    End Sub

    Public Function GetSymbol(ByVal sSymbol As String, ByVal sCountry As String) As INSSymbol Implements IOTSignalWatch.GetSymbol
        ' No symbol list is kept here. Lookups find nothing and AddSymbol reports failure, so
        ' callers must handle Nothing and False.
        Return Nothing
    End Function

    Public Function AddSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean Implements IOTSignalWatch.AddSymbol
        Return False
    End Function

    Public Sub RefreshRowFL(ByVal sSymbol As String) Implements IOTSignalWatch.RefreshRowFL
    End Sub

    Public Function AddGraph(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oGraph As IOTGraph) As Boolean Implements IOTSignalWatch.AddGraph
        ' The graph calls all report failure or Nothing, because charts are not kept here.
        Return False
    End Function

    Public Function ChangeGraph(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oGraph As IOTGraph) As Boolean Implements IOTSignalWatch.ChangeGraph
        Return False
    End Function

    Public Function DeleteGraph(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oGraph As IOTGraph) As Boolean Implements IOTSignalWatch.DeleteGraph
        Return False
    End Function

    Public Function GetGraph(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nGraphType As enuGraphType, ByVal nTag As Integer) As IOTGraph Implements IOTSignalWatch.GetGraph
        Return Nothing
    End Function

    Public Function GetMarketDate(ByVal oTP As INSTradePeriodPC) As Date Implements IOTSignalWatch.GetMarketDate
        ' The trade period argument is ignored. Every caller gets the program's current date and
        ' time from OT_Now.
        Return goGlobals.OT_Now()
    End Function

    Public Sub EnableTrendlineAlert(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nAlertID As Integer, ByVal bEnable As Boolean, ByVal nAlertLine As Short) Implements IOTSignalWatch.EnableTrendlineAlert
    End Sub

    Public Sub RemoveTrendlineAlert(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nAlertID As Integer, ByVal bRemoveChart As Boolean) Implements IOTSignalWatch.RemoveTrendlineAlert
    End Sub

    Public Sub RemoveFulcrum(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nFulcrumID As Integer) Implements IOTSignalWatch.RemoveFulcrum
    End Sub

    Public Sub SetBroker(ByVal sBroker As String) Implements IOTSignalWatch.SetBroker
    End Sub

    Public Sub NotificationsAlert(ByVal bEnable As Boolean) Implements IOTSignalWatch.NotificationsAlert
    End Sub

    Public Sub PerformNirvanaSubCheck() Implements IOTSignalWatch.PerformNirvanaSubCheck
    End Sub

    Public Sub RefreshBrokerList() Implements IOTSignalWatch.RefreshBrokerList
    End Sub

    Public Sub BrokerReconnected() Implements IOTSignalWatch.BrokerReconnected
    End Sub

    Public Sub BrokerDisconnected() Implements IOTSignalWatch.BrokerDisconnected
    End Sub

    Public Function DoBrokerageAgreementCheck() As Boolean Implements IOTSignalWatch.DoBrokerageAgreementCheck
        Return False
    End Function

    Public Function ResetOpenPositions() As Boolean Implements IOTSignalWatch.ResetOpenPositions
        Return False
    End Function

    Public Sub MainWindowDetails(ByRef oWindow As IWindowInfo) Implements IOTSignalWatch.MainWindowDetails
        ' goMainWindow is set near the end of Startup. Before that, the caller gets whatever the
        ' field holds.
        oWindow = goMainWindow
    End Sub

    Public Sub MainChartDetails(ByRef oWindow As IWindowInfo) Implements IOTSignalWatch.MainChartDetails
        ' There is no main chart, so the window is always Nothing.
        oWindow = Nothing
    End Sub

    Public Function CurrentOrderDetails(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef dSignalDate As Date, ByRef dEntryDate As Date, ByRef nAdvisor As Integer, ByRef sClosestStop As String, ByRef fClosestStopLevel As Single) As Boolean Implements IOTSignalWatch.CurrentOrderDetails
        ' Returns False and leaves every ByRef output unchanged, so callers must not read them.
        Return False
    End Function

End Class
