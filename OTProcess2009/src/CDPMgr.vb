Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

''' <summary>
''' The data manager: hands out the price series of the symbols of the symbol list, made from the
''' bars of their data files (CSymbol.LoadData). With on-demand data (goGlobals.OnDemand) the bars
''' missing up to the last trade date are asked of the download plug-in (IOTDownload, created by its
''' ProgID) and added to the data file first. A series asked again is the one handed out before.
''' </summary>
<ComClass(CDPMgrClassID, CDPMgrInterfaceID)> _
Public Class CDPMgr
    Implements IOTDPMgr

    ''' <summary>
    ''' The end-of-day download plug-in, unless the INI's [Data] DownloadProgID names another.
    ''' </summary>
    Public Const DOWNLOAD_PROGID As String = "ObroVel.CEODNSData"
    ''' <summary>
    ''' How many bars back a symbol without data is downloaded from.
    ''' </summary>
    Private Const DOWNLOAD_BARS As Integer = 1000

    Private ReadOnly mcolDPs As New Dictionary(Of String, IOTDP)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly mcolRTData As New Dictionary(Of String, CRTData)(StringComparer.OrdinalIgnoreCase)
    Private moDownload As IOTDownload

    Public Function GetDPEx(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, _
                            ByRef tDPSymbol As tSymbol, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal bUselDP As Boolean) As IOTDP Implements IOTDPMgr.GetDPEx
        Dim sOTError As String = String.Empty
        Try
            Dim sKey As String = String.Join("|", sSymbol, sCountry, sExchange, CInt(nSymbolType), CInt(nPeriodicity), nCompression)
            Dim oDP As CDP
            Dim oSymbol As CSymbol
            Dim tSymbolFound As New tSymbol

            If mcolDPs.ContainsKey(sKey) Then Return mcolDPs(sKey)

            ' A symbol that the symbol list doesn't hold has no series.
            oSymbol = New CSymbol().GetConfirmSymbol(sSymbol, sCountry, sExchange, nSymbolType, tSymbolFound, False)
            If oSymbol Is Nothing Then Return Nothing

            oDP = LoadDP(oSymbol, nPeriodicity, nCompression)
            mcolDPs(sKey) = oDP
            Return oDP

        Catch oExc As Exception When FilterNativeException(Marshal.GetExceptionPointers, sOTError)
            LogError(oExc, Err.Number, Err.Description, oExc.StackTrace & vbCrLf & vbCrLf & _
                     "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOTError, False)
        End Try
    End Function

    ''' <summary>
    ''' The symbol's real-time data (one CRTData a symbol, kept while it is referenced) and its series,
    ''' loaded first.
    ''' </summary>
    Public Function GetDataReference(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, _
                                     ByRef tDPSymbol As tSymbol, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal bUselDP As Boolean, _
                                     ByRef oRTData As IOTRTData) As IOTDP Implements IOTDPMgr.GetDataReference
        Dim sKey As String = String.Join("|", sSymbol, sCountry, sExchange, CInt(nSymbolType))
        Dim oData As CRTData = Nothing

        If Not mcolRTData.TryGetValue(sKey, oData) Then
            oData = New CRTData
            oData.Initialize(sSymbol, sCountry, sExchange, nSymbolType)
            mcolRTData(sKey) = oData
        End If
        oData.AddReference()
        oRTData = oData
        oData.PCRecord(nPeriodicity, nCompression, 0)
        oData.LoadData()
        Return oData.GetDP(nPeriodicity, nCompression)
    End Function

    Public Sub FreeDataReference(ByVal oRTData As IOTRTData) Implements IOTDPMgr.FreeDataReference
        Dim oData As CRTData = TryCast(oRTData, CRTData)
        If oData Is Nothing Then Exit Sub
        If oData.ReleaseReference() = 0 Then mcolRTData.Remove(String.Join("|", oData.Symbol, oData.Country, oData.Exchange, CInt(oData.SymbolType)))
    End Sub

    Public Function GetTradePeriod(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As INSTradePeriodPC Implements IOTDPMgr.GetTradePeriod
        Return goTradePeriodMgr.GetReference(sSymbol, sCountry, sExchange, nPeriodicity, nCompression, enuNSTimeZone.NSTIMEZONE_EXCHANGE, Nothing)
    End Function

    ''' <summary>
    ''' The symbol that confirms the series' symbol: itself for another time frame, else the index,
    ''' sector, group or subgroup that its record names (the symbol's own exchange and country).
    ''' </summary>
    Public Sub GetConfirmingSymbolOT(ByVal nType As enuDPConfirmation, ByVal sDPSymbol As String, ByVal sDPCountry As String, ByVal sDPExchange As String, ByVal nDPSymbolType As enuSymbolType, _
                                     ByRef sSymbol As String, ByRef sCountry As String, ByRef sExchange As String, ByRef nSymbolType As enuSymbolType) Implements IOTDPMgr.GetConfirmingSymbolOT
        Dim tSymbolFound As New tSymbol
        Dim oSymbol As INSSymbol

        sSymbol = sDPSymbol
        sCountry = sDPCountry
        sExchange = sDPExchange
        nSymbolType = nDPSymbolType
        If nType = enuDPConfirmation.enuDPConfirmationTimeFrame Then Exit Sub

        oSymbol = New CSymbol().GetConfirmSymbol(sDPSymbol, sDPCountry, sDPExchange, nDPSymbolType, tSymbolFound, False)
        If oSymbol Is Nothing Then Exit Sub
        Select Case nType
            Case enuDPConfirmation.enuDPConfirmationIndex
                sSymbol = oSymbol.GetString("Index")
                nSymbolType = enuSymbolType.enuSymbolTypeIndex
            Case enuDPConfirmation.enuDPConfirmationSector
                sSymbol = oSymbol.GetString("Sector")
                nSymbolType = enuSymbolType.enuSymbolTypeGroup
            Case enuDPConfirmation.enuDPConfirmationGroup
                sSymbol = tSymbolFound.sGroup
                nSymbolType = enuSymbolType.enuSymbolTypeGroup
            Case enuDPConfirmation.enuDPConfirmationSubGroup
                sSymbol = oSymbol.GetString("SubGroup")
                nSymbolType = enuSymbolType.enuSymbolTypeGroup
        End Select
    End Sub

    Public Function GetSymbolObject(ByVal oDP As IOTDP) As INSSymbol Implements IOTDPMgr.GetSymbolObject
        Return New CSymbol().GetSymbol(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType)
    End Function

    ''' <summary>
    ''' A new series of the symbol with the bars of its data file (none for a symbol the list lacks).
    ''' </summary>
    Public Function CreateDP(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, _
                             ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As IOTDP Implements IOTDPMgr.CreateDP
        Dim oSymbol As New CSymbol
        oSymbol.Initialize(sSymbol, sCountry, sExchange, nSymbolType)
        Return LoadDP(oSymbol, nPeriodicity, nCompression)
    End Function

    ''' <summary>
    ''' A symbol named without country or exchange takes those of the reference symbol.
    ''' </summary>
    Public Function ResolveSymbol(ByRef tSymbolToResolve As tSymbol, ByRef tRefSymbol As tSymbol, ByRef tSymbolResolved As tSymbol) As Boolean Implements IOTDPMgr.ResolveSymbol
        tSymbolResolved = tSymbolToResolve
        If tSymbolResolved.sCountry = "" Then tSymbolResolved.sCountry = tRefSymbol.sCountry
        If tSymbolResolved.sExchange = "" Then tSymbolResolved.sExchange = tRefSymbol.sExchange
        Return New CSymbol().GetConfirmSymbol(tSymbolResolved.sSymbol, tSymbolResolved.sCountry, tSymbolResolved.sExchange, _
                                             tSymbolResolved.nSymbolType, tSymbolResolved, False) IsNot Nothing
    End Function

    Public Function InList(ByVal sList As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean Implements IOTDPMgr.InList
        ' The symbol lists are kept by the data server's list manager, which the data manager has no
        ' part of: no symbol is in a list here.
        Return False
    End Function

    Private Function NewDP(ByVal oSymbol As CSymbol, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As CDP
        Dim oDP As New CDP
        InitializeDP(oDP, oSymbol, nPeriodicity, nCompression)
        Return oDP
    End Function

    ''' <summary>
    ''' Gives the series the symbol's identity, trade period, COT and seasonality data (goCOTData and
    ''' goSeasonality, where the program has them), this manager and the profit data of the symbol's
    ''' record (as CRTData gives its series).
    ''' </summary>
    Friend Sub InitializeDP(ByVal oDP As CDP, ByVal oSymbol As CSymbol, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
        Dim oCOT As CCOTCommodityData = Nothing
        Dim oSeason As CSeasonalityData = Nothing

        If goCOTData IsNot Nothing AndAlso oSymbol.Commodity <> "" Then oCOT = goCOTData.GetCommodityData(oSymbol.Commodity, oSymbol.Exchange)
        If goSeasonality IsNot Nothing Then oSeason = goSeasonality.GetSeasonalityData(oSymbol.Symbol, oSymbol.Exchange)
        oDP.Initialize(oSymbol.Symbol, oSymbol.Country, oSymbol.Exchange, oSymbol.SymType, oSymbol.TickSize, nPeriodicity, nCompression, _
                       GetTradePeriod(oSymbol.Symbol, oSymbol.Country, oSymbol.Exchange, nPeriodicity, nCompression), Me, oCOT, oSeason)
        oDP.Name = oSymbol.GetString("Name")
        oDP.Group = oSymbol.GetString("Group")
        CRTData.SetDPWithProfitDataNET(False, oDP, oSymbol.SymType, oDP.TradePeriodPC, Me)
    End Sub

    ''' <summary>
    ''' A series of the symbol with the bars of its data file, those missing asked of the download
    ''' plug-in first when the data is on demand.
    ''' </summary>
    Private Function LoadDP(ByVal oSymbol As CSymbol, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As CDP
        Dim oDP As CDP = NewDP(oSymbol, nPeriodicity, nCompression)
        Dim adDate() As Date = Nothing
        Dim afOpen() As Single = Nothing, afHigh() As Single = Nothing, afLow() As Single = Nothing, afClose() As Single = Nothing
        Dim afVolume() As Single = Nothing, afOpenInt() As Single = Nothing
        Dim nNumRec As Integer

        If goGlobals.OnDemand Then DownloadMissingBars(oSymbol, oDP.TradePeriodPC)
        nNumRec = oSymbol.LoadData(adDate, afOpen, afHigh, afLow, afClose, afVolume, afOpenInt)
        If nNumRec > 0 Then oDP.AddBarsToDP(nNumRec, afOpen, afHigh, afLow, afClose, afVolume, adDate, afOpenInt)
        Return oDP
    End Function

    ''' <summary>
    ''' The download plug-in, created by its ProgID and logged in with the INI's [Data] User and
    ''' Password on first use; Nothing when it can't be had.
    ''' </summary>
    Public Property Download() As IOTDownload
        Get
            If moDownload Is Nothing Then
                Try
                    moDownload = CreateObject(CStr(IniValue("DownloadProgID", DOWNLOAD_PROGID)))
                    moDownload.Initialize(CStr(IniValue("User", "")), CStr(IniValue("Password", "")), CShort(IniValue("TimeOut", 30)), CShort(IniValue("ReTries", 3)), CShort(IniValue("LoginRetries", 3)))
                Catch oExc As Exception
                    LogException(oExc)
                    moDownload = Nothing
                End Try
            End If
            Return moDownload
        End Get
        Set(ByVal oValue As IOTDownload)
            moDownload = oValue
        End Set
    End Property

    ''' <summary>
    ''' The to-do run's data download: the bars missing from the data file of the symbol list's
    ''' entry sSymbol (by its name alone, whatever its type), asked of the download plug-in.
    ''' </summary>
    Public Sub DownloadData(ByVal sSymbol As String)
        Dim oSymbol As CSymbol = New CSymbol().GetConfirmSymbol(sSymbol, "", "", enuSymbolType.stNONE, New tSymbol, False)
        If oSymbol IsNot Nothing Then DownloadMissingBars(oSymbol, GetTradePeriod(oSymbol.Symbol, oSymbol.Country, oSymbol.Exchange, enuPeriodicity.Daily, 1))
    End Sub

    Private Shared Function IniValue(ByVal sKey As String, ByVal vDefault As Object) As Object
        If goGlobals.goIni Is Nothing Then Return vDefault
        Return goGlobals.goIni.LoadData("Data", sKey, vDefault)
    End Function

    ''' <summary>
    ''' Asks the download plug-in for the bars after the data file's last one, up to the last session
    ''' closed by now, and adds them to the data file.
    ''' </summary>
    Private Sub DownloadMissingBars(ByVal oSymbol As CSymbol, ByVal oTradePeriod As INSTradePeriodPC)
        Dim dNow As Date = goGlobals.OT_Now
        Dim dEnd As Date = If(oTradePeriod.MakeCloseDate(dNow) > dNow, oTradePeriod.PrevTradeDate(dNow), oTradePeriod.MakeTradeDate(dNow)).Date
        Dim dStart As Date = oSymbol.LastBarDate()
        Dim nNumRecs As Short
        Dim adDate() As Date = Nothing
        Dim afOpen() As Single = Nothing, afHigh() As Single = Nothing, afLow() As Single = Nothing, afClose() As Single = Nothing
        Dim afVolume() As Single = Nothing, afOpenInt() As Single = Nothing

        If dStart >= dEnd Then Exit Sub
        dStart = If(dStart = DATE_INVALID, oTradePeriod.DateBarsAfter(dEnd, -DOWNLOAD_BARS), dStart.AddDays(1))
        If Download Is Nothing Then Exit Sub
        If Not moDownload.Connected AndAlso Not moDownload.Connect() Then Exit Sub
        If moDownload.GetHistory(oSymbol.Symbol, oSymbol.Exchange, oSymbol.SymType, dStart, dEnd, nNumRecs, adDate, afOpen, afHigh, afLow, afClose, afVolume, afOpenInt) Then
            oSymbol.SaveData(nNumRecs, adDate, afOpen, afHigh, afLow, afClose, afVolume, afOpenInt)
        End If
    End Sub

End Class
