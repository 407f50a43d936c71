' Passes executed orders out to a remote trade processor and takes orders in from it.
' CTradeProcessorClient listens for order events. When an order executes on an account flagged for
' sending, it keys the order by symbol and the trade plan's UTC start time, then hands it to a
' CTradeProcessorWorker queue. The endpoint settings and per-account send flags are read from and
' saved to the brokerage INI table, and the send flags are also cached in memory.
' CTradeProcessorNotifyOrder is a MarshalByRefObject whose SendOrder converts an incoming order,
' tags it with the customer number and plan key, and forwards it to the broker manager's
' TradeProcessor.
Option Explicit On

Imports ObroVia
Imports NSTradeProcessorInterface
Imports OTBrokerageUtility2009
Imports RalviVio
Imports BradaTia

Friend Class CTradeProcessorClient
    Implements ObroVia.IOrderEventsNotify

    ''' <summary>
    ''' Created and configured in the constructor; Dispose stops its thread.
    ''' </summary>
    Private moQueue As CTradeProcessorWorker
    Private msURI As String
    Private mnPort As Integer
    Private mnSendTimeout As Integer

    ''' <summary>
    ''' Cache of send flags, keyed first by broker and then by account name, with both levels
    ''' case-insensitive under the current culture.
    ''' </summary>
    Private mcolSend As New SortedList(Of String, SortedList(Of String, Boolean))(StringComparer.CurrentCultureIgnoreCase)


    ''' <summary>
    ''' If the INI holds no values, these fall back to an empty URI, port 7821 and a 30 second
    ''' timeout. The worker receives them before any order event can reach Add.
    ''' </summary>
    Public Sub New()
        'Load the trade processor settings
        Dim oVendorIni As New CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)
        msURI = oVendorIni.LoadData("TradeProcessor", "URI", "")
        mnPort = CType(oVendorIni.LoadData("TradeProcessor", "Port", 7821), Integer)
        mnSendTimeout = CType(oVendorIni.LoadData("TradeProcessor", "SendTimeout", 30), Integer)
        oVendorIni.Dispose()
        oVendorIni = Nothing

        moQueue = New CTradeProcessorWorker(False)
        moQueue.SetURI(msURI, mnPort, mnSendTimeout)
    End Sub
    Public Sub Dispose()
        moQueue.ThreadStop()
    End Sub


    ''' <summary>
    ''' Loads a flag lazily and defaults to False when the INI has no entry. The INI section is
    ''' "TradeProcessor_" plus the broker key.
    ''' </summary>
    Default Friend Property SendTrades(ByVal sBroker As String, ByVal sAccountName As String, ByVal bEliteTrader As Boolean) As Boolean
        Get
            ' Keeps Elite trader flags apart: broker "X" becomes key "EliteTrader_X" and INI
            ' section "TradeProcessor_EliteTrader_X".
            If bEliteTrader = True Then sBroker = "EliteTrader_" & sBroker

            If mcolSend.ContainsKey(sBroker) = False Then mcolSend.Add(sBroker, New SortedList(Of String, Boolean)(StringComparer.CurrentCultureIgnoreCase))
            Dim colAccountSend As SortedList(Of String, Boolean) = mcolSend(sBroker)
            ' Only the first read of an account goes to the INI. Later reads come from the cache,
            ' so INI edits made elsewhere are not seen.
            If colAccountSend.ContainsKey(sAccountName) = False Then
                Dim oIni As New CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)
                colAccountSend.Add(sAccountName, oIni.LoadData("TradeProcessor_" & sBroker, sAccountName, False))
                oIni.Dispose()
                oIni = Nothing
            End If
            Return colAccountSend(sAccountName)
        End Get
        Set(ByVal Value As Boolean)
            ' The getter runs first to fill the cache and to skip an unchanged write. It must run
            ' before the prefix is added, because the getter adds the prefix itself and would
            ' otherwise double it.
            If Value = SendTrades(sBroker, sAccountName, bEliteTrader) Then Return
            If bEliteTrader = True Then sBroker = "EliteTrader_" & sBroker

            Dim colAccountSend As SortedList(Of String, Boolean)
            Dim oIni As New CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)
            oIni.SaveData("TradeProcessor_" & sBroker, sAccountName, Value)
            oIni.Dispose()
            oIni = Nothing

            If mcolSend.ContainsKey(sBroker) = False Then mcolSend.Add(sBroker, New SortedList(Of String, Boolean)(StringComparer.CurrentCultureIgnoreCase))
            colAccountSend = mcolSend(sBroker)
            ' Indexer assignment overwrites the existing entry or adds a new one.
            colAccountSend(sAccountName) = Value
        End Set
    End Property


    Friend Sub GetTradeProcessorURL(ByRef sIPAddress As String, ByRef nPort As Integer, ByRef nSendTimeout As Integer)
        sIPAddress = msURI
        nPort = mnPort
        nSendTimeout = mnSendTimeout
    End Sub
    ''' <summary>
    ''' Saves the settings and pushes them to the running worker, so they take effect without
    ''' building a new client.
    ''' </summary>
    Friend Sub SetTradeProcessorURL(ByVal sIPAddress As String, ByVal nPort As Integer, ByVal nSendTimeout As Integer)
        msURI = sIPAddress
        mnPort = nPort
        mnSendTimeout = nSendTimeout

        Dim oIni As New CIni(CDBUtils.BrokerageDBPath, CDBUtils.INITableName)
        oIni.SaveData("TradeProcessor", "URI", sIPAddress)
        oIni.SaveData("TradeProcessor", "Port", nPort)
        oIni.SaveData("TradeProcessor", "SendTimeout", nSendTimeout)
        oIni.Dispose()
        oIni = Nothing

        moQueue.SetURI(sIPAddress, nPort, nSendTimeout)
    End Sub
    Public ReadOnly Property Name() As String Implements ObroVia.IOrderEventsNotify.Name
        Get
            Return "CTradeProcessorClient"
        End Get
    End Property

    ''' <summary>
    ''' Acts only when the security check passes and the order's account belongs to the default
    ''' broker. The flag is always looked up under that broker's name without the Elite prefix.
    ''' </summary>
    Public Sub OrderExecuted(ByVal oOrder As ObroVia.IOrder) Implements ObroVia.IOrderEventsNotify.OrderExecuted
        Dim sStartTime As String = ""
        If goSecurity.AuthorizedTradeProcessorClient() = False Then Return

        Dim oTradePlan As ITradePlan
        Dim dStart As Date
        'Get the trade plan for our symbol
        Dim sBroker As String = goBrokerManager.DefaultBroker.Name
        If goBrokerManager.DefaultBroker.AccountCollection.ContainsAccount(oOrder.AccountName) = True Then
            Dim oAccount As ObroVia.IAccount = goBrokerManager.DefaultBroker.AccountCollection.Account(oOrder.AccountName)
            If SendTrades(sBroker, oAccount.AccountName, False) = True Then
                oTradePlan = goBrokerManager.DefaultBroker.TradePlanManager.TradePlan(oOrder.Symbol, oOrder.Country, oOrder.Exchange, oOrder.SymbolType)
                If oTradePlan IsNot Nothing Then
                    dStart = oTradePlan.StartDate
                    dStart = dStart.ToUniversalTime
                    ' Every part is zero-padded to a fixed width, for example month 3 becomes
                    ' "03", which gives a 14-digit yyyyMMddHHmmss string.
                    sStartTime = Format(dStart.Year, "0000") & Format(dStart.Month, "00") & Format(dStart.Day, "00") & Format(dStart.Hour, "00") & Format(dStart.Minute, "00") & Format(dStart.Second, "00")
                End If
                ' With no trade plan, sStartTime stays empty and the key becomes just the symbol
                ' followed by "_".
                Dim sUnique As String = oOrder.Symbol & "_" & sStartTime
                moQueue.Add(oOrder, sUnique)
            End If
        End If
    End Sub


#Region " Unhandled events "
    Public Sub OrderAcknowledged(ByVal oOrder As ObroVia.IOrder) Implements ObroVia.IOrderEventsNotify.OrderAcknowledged
    End Sub
    Public Sub OrderSubmitted(ByVal oOrder As ObroVia.IOrder) Implements ObroVia.IOrderEventsNotify.OrderSubmitted
    End Sub
    Public Sub OrderSubmissionError(ByVal oOrder As ObroVia.IOrder, ByVal sError As String) Implements ObroVia.IOrderEventsNotify.OrderSubmissionError
    End Sub
    Public Sub OrderRemoved(ByVal oOrder As ObroVia.IOrder) Implements ObroVia.IOrderEventsNotify.OrderRemoved
    End Sub
    Public Sub OrderReplacePlaced(ByVal oOrder As ObroVia.IOrder) Implements ObroVia.IOrderEventsNotify.OrderReplacePlaced
    End Sub
    Public Sub OrderReplaceRejected(ByVal oOrder As ObroVia.IOrder) Implements ObroVia.IOrderEventsNotify.OrderReplaceRejected
    End Sub
    Public Sub OrderHistoryAdded(ByVal oOrder As ObroVia.IOrder) Implements ObroVia.IOrderEventsNotify.OrderHistoryAdded
    End Sub
    Public Sub OrderHistoryRemoved(ByVal oOrder As ObroVia.IOrder) Implements ObroVia.IOrderEventsNotify.OrderHistoryRemoved
    End Sub
#End Region

End Class

''' <summary>
''' Remotable entry point that the remote trade processor calls to push orders into this process.
''' </summary>
Public Class CTradeProcessorNotifyOrder
    Inherits MarshalByRefObject
    Implements ITradeProcessorVersion
    Implements ITradeProcessor

#Region " Version of the interface "
    Public Function GetInterfaceVersion() As Integer Implements NSTradeProcessorInterface.ITradeProcessorVersion.GetInterfaceVersion
        Dim sNativeInfo As String = String.Empty
        Try
            ' Interface version 1 is reported to callers. The catch below runs only when
            ' FilterNativeException returns True; any other exception propagates.
            GetInterfaceVersion = 1
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, False)
        End Try
    End Function
#End Region

#Region " ITradeProcessor Implementation "
    ''' <summary>
    ''' bAccepted is False when there is no broker manager, when it has no TradeProcessor, or when a
    ''' filtered exception is caught.
    ''' </summary>
    Public Sub SendOrder(ByVal oInfo As ITradeProcessorClientInfo, ByVal sTradePlanKey As String, ByVal oTPOrder As ITradeProcessorOrder, ByRef bAccepted As Boolean) Implements ITradeProcessor.SendOrder
        Dim sNativeInfo As String = String.Empty
        Try
            If goBrokerManager Is Nothing Then
                bAccepted = False
            ElseIf CType(goBrokerManager, CBrokerManager).TradeProcessor Is Nothing Then
                bAccepted = False
            Else
                ' Set to True before conversion and forwarding; a filtered exception from either
                ' step resets it to False in the catch.
                bAccepted = True
                Dim oOrder As IOrder = CTradeProcessorWorker.ConvertOrder(oTPOrder)


                ' Ties the order back to its source, so customer 42 with plan key "ABC" gives
                ' RemoteID "42_ABC".
                oOrder.RemoteID = CStr(oInfo.CustNum) & "_" & sTradePlanKey

                CTradeProcessorWorker.LogTP(oInfo, oOrder, "Received Order")
                CType(goBrokerManager, CBrokerManager).TradeProcessor.SendOrder(oInfo, sTradePlanKey, oOrder)
            End If
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeInfo, False)
            bAccepted = False
        End Try
    End Sub

#End Region

End Class
