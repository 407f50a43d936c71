Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Xunit
Imports ObroVia

''' <summary>
''' The end-of-day download (033 CEODNSData through the OmniData stand-in server), the screening rules
''' of the criteria library (033), the vendor symbol table (013) and the data store (004).
''' </summary>
Public Class ObroVelTests

    ''' <summary>
    ''' The bars file has three daily rows for the first symbol (3/2 to 3/4) and one row on 3/3 for
    ''' the second; the download tests check against these numbers.
    ''' </summary>
    Private Const BARS As String = "Symbol,Date,Open,High,Low,Close,Volume" & vbLf &
        "MSFT,2009-03-02,16.1,16.3,15.9,16.0,1000" & vbLf & "MSFT,2009-03-03,16.0,16.5,15.8,16.4,1200" & vbLf &
        "MSFT,2009-03-04,16.4,17.0,16.2,16.9,1500" & vbLf & "IBM,2009-03-03,88.5,90.0,88.0,89.5,700" & vbLf

    ''' <summary>
    ''' Points the feed's GatewaySrv setting at a loopback port of this machine.
    ''' </summary>
    Private Shared Sub SetGateway(ByVal nPort As Integer)
        ' Nirvana.ini in AppPath\Database names host:port in GatewaySrv; the folder is created
        ' first because WriteAllText cannot create it.
        modMain.gbAutoTesting = True
        Directory.CreateDirectory(Path.Combine(BradaTia.AppPath(), "Database"))
        File.WriteAllText(Path.Combine(BradaTia.AppPath(), "Database", "Nirvana.ini"), "[OmniData]" & vbCrLf & "GatewaySrv=localhost:" & nPort & vbCrLf)
    End Sub

    Private Shared Function StartServer() As OmniDataServer.COmniDataServer
        ' A random folder holds the server's users and bars files; port 0 lets the system choose a
        ' free port, which SetGateway reads only after Start.
        Dim sFolder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(sFolder)
        File.WriteAllText(Path.Combine(sFolder, "users.txt"), "ann,secret" & vbLf)
        File.WriteAllText(Path.Combine(sFolder, "bars.csv"), BARS)
        Dim oServer As New OmniDataServer.COmniDataServer("localhost", 0, Path.Combine(sFolder, "users.txt"), Path.Combine(sFolder, "bars.csv"))
        oServer.Start()
        SetGateway(oServer.Port)
        Return oServer
    End Function

    <Fact>
    Public Sub DownloadsHistoryAndQuotesThroughGatewayAndDistributionServer()
        Dim oServer As OmniDataServer.COmniDataServer = StartServer()
        Try
            Dim oFeed As New ObroVel.CEODNSData()
            oFeed.Initialize("ann", "secret", 10, 1, 1)
            ' Connect logs on through the gateway, which names localhost as the distribution
            ' server.
            Assert.True(oFeed.Connect())
            Assert.Equal("localhost", oFeed.DistributionAddress)

            Dim nNumRecs As Short, adDate() As Date = Nothing, afOpen() As Single = Nothing, afHigh() As Single = Nothing
            Dim afLow() As Single = Nothing, afClose() As Single = Nothing, afVolume() As Single = Nothing, afOpenInt() As Single = Nothing
            ' Both ends of the date range are included: 3/3 to 3/4 gives two bars and leaves out
            ' 3/2, while a whole-month range for the second symbol gives its single bar.
            Assert.True(oFeed.GetHistory("MSFT", "", enuSymbolType.enuSymbolTypeStock, #3/3/2009#, #3/4/2009#, nNumRecs, adDate, afOpen, afHigh, afLow, afClose, afVolume, afOpenInt))
            Assert.Equal(2, nNumRecs)
            Assert.Equal({#3/3/2009#, #3/4/2009#}, adDate)
            Assert.Equal({16.4!, 16.9!}, afClose)
            Assert.Equal({1200.0!, 1500.0!}, afVolume)
            Assert.True(oFeed.GetHistory("IBM", "", enuSymbolType.enuSymbolTypeStock, #3/1/2009#, #3/31/2009#, nNumRecs, adDate, afOpen, afHigh, afLow, afClose, afVolume, afOpenInt))
            Assert.Equal(1, nNumRecs)
            Assert.Equal(88.5!, afOpen(0))

            Dim abSuccess() As Boolean = Nothing
            ' The quote arrays follow the order of the request: index 0 is the second symbol's 3/3
            ' close of 89.5, index 1 the first symbol's 3/3 high of 16.5, and the unknown third
            ' symbol gets False.
            Assert.True(oFeed.GetQuote(3, {"IBM", "MSFT", "XYZ"}, {"", "", ""}, {enuSymbolType.enuSymbolTypeStock, enuSymbolType.enuSymbolTypeStock, enuSymbolType.enuSymbolTypeStock}, #3/3/2009#, abSuccess, afOpen, afHigh, afLow, afClose, afVolume, afOpenInt))
            Assert.Equal({True, True, False}, abSuccess)
            Assert.Equal(89.5!, afClose(0))
            Assert.Equal(16.5!, afHigh(1))
            oFeed.Disconnect()
            Assert.False(oFeed.Connected)
        Finally
            oServer.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub WrongPasswordIsRefusedWithTheGatewaysMessage()
        Dim oServer As OmniDataServer.COmniDataServer = StartServer()
        Try
            Dim oFeed As New ObroVel.CEODNSData()
            oFeed.Initialize("ann", "guess", 10, 1, 1)
            ' With a wrong password, Connect returns False and StatusMessage puts the host before
            ' the gateway's own text.
            Assert.False(oFeed.Connect())
            Assert.False(oFeed.Connected)
            Assert.Equal("localhost: Logon into Gateway server failed: Invalid user name or password.", oFeed.StatusMessage)
        Finally
            oServer.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub DownloadBeforeInitializeFailsWithItsCode()
        Dim oFeed As New ObroVel.CEODNSData()
        Dim nNumRecs As Short, adDate() As Date = Nothing, afValues() As Single = Nothing
        ' A download before Initialize throws CNSException with enuNotInitialized; one array is
        ' passed for every output because none is filled.
        Dim ex As ObroVel.CNSException = Assert.Throws(Of ObroVel.CNSException)(Function() oFeed.GetHistory("MSFT", "", enuSymbolType.enuSymbolTypeStock, #3/3/2009#, #3/4/2009#, nNumRecs, adDate, afValues, afValues, afValues, afValues, afValues, afValues))
        Assert.Equal(ObroVel.enuNSError.enuNotInitialized, ex.ErrorCode)
    End Sub

    <Fact>
    Public Sub CancelStopsALoginTheServerDoesNotAnswer()
        ' The listener accepts connections on a free loopback port but never replies, so the login
        ' waits until Cancel is called from another thread after 500 ms.
        Dim oSilent As New TcpListener(IPAddress.Loopback, 0)
        oSilent.Start()
        Try
            SetGateway(DirectCast(oSilent.LocalEndpoint, IPEndPoint).Port)
            Dim oFeed As New ObroVel.CEODNSData()
            oFeed.Initialize("ann", "secret", 30, 1, 1)
            Dim oCancel As New Thread(Sub()
                                          Thread.Sleep(500)
                                          oFeed.Cancel()
                                      End Sub)
            Dim oWatch As Stopwatch = Stopwatch.StartNew()
            oCancel.Start()
            Assert.False(oFeed.Connect())
            ' Connect must return within 10 seconds with the cancel message.
            Assert.True(oWatch.Elapsed.TotalSeconds < 10)
            Assert.Equal("Canceled by the user.", oFeed.StatusMessage)
        Finally
            oSilent.Stop()
        End Try
    End Sub

    ''' <summary>
    ''' A new rule made in the fundamental rule editor and saved with OK; the library drops leftovers of
    ''' an earlier run first.
    ''' </summary>
    Private Shared Function NewRuleEditor(ByVal sName As String) As ObroVel.frmFundamentalRuleEditor
        modMain.gbAutoTesting = True
        ' Deleting the rule first removes anything an earlier run left under that name.
        ObroVel.CCriteriaRuleLibrary.GetInstance().DeleteRule(sName)
        Dim oForm As New ObroVel.frmFundamentalRuleEditor()
        ' The editor starts on an empty rule and is shown, so a click on OK is handled as it would
        ' be for a user.
        oForm.Initialize(New ObroVel.CCriteriaRule(""), False)
        oForm.Show()
        oForm.txtName.Text = sName
        Return oForm
    End Function

    <Fact>
    Public Sub RangeAndFormulaRulesAreSavedToTheLibraryAndReadBack()
        Using oForm As ObroVel.frmFundamentalRuleEditor = NewRuleEditor("LowPE")
            oForm.ctlRange.FieldShortName = "PE"
            oForm.ctlRange.UpperValue = 20
            oForm.ctlRange.LowerValue = 5.5D
            ' The group separator may be typed inside a whole number.
            Dim oBox As TextBox = oForm.ctlRange.GetType().GetProperty("txtUpperValue", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(oForm.ctlRange)
            Dim sText As String = oBox.Text
            ' With "1234" and the cursor after the first digit, the separator falls inside a whole
            ' number, and Handled false means the box accepts it.
            oBox.Text = "1234" : oBox.SelectionStart = 1
            Dim oKey As New KeyPressEventArgs(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator(0))
            GetType(TextBox).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(oBox, {oKey})
            Assert.False(oKey.Handled)
            ' The old text is put back, so the saved upper bound is still 20.
            oBox.Text = sText
            oForm.cmdOK.PerformClick()
            Assert.Equal(DialogResult.OK, oForm.DialogResult)
        End Using
        Using oForm As ObroVel.frmFundamentalRuleEditor = NewRuleEditor("GoodEarnings")
            oForm.optFormula.Checked = True
            oForm.txtFormula.Text = "[EPS] > 1 AND [DivYield] > 2"
            oForm.cmdOK.PerformClick()
        End Using

        ' Disposing the library makes GetInstance build a new one that reads the rules back from
        ' storage, so the asserts check what was saved.
        ObroVel.CCriteriaRuleLibrary.GetInstance().Dispose()
        Dim oLibrary As ObroVel.CCriteriaRuleLibrary = ObroVel.CCriteriaRuleLibrary.GetInstance()
        Dim oRange As ObroVel.CCriteriaRule = oLibrary.GetRuleByName("LowPE")
        Assert.Equal(ObroVel.enuCriteriaRuleType.enuFundamentalRangeBoth, oRange.CriteriaRuleType)
        ' A range with both bounds becomes an inclusive SQL condition that also excludes NULL, and
        ' its script keeps the field, the bounds and the display text.
        Assert.Equal("[PE] >= 5.5 AND [PE] <= 20 AND [PE] IS NOT NULL", oRange.SQLText)
        Assert.Equal("<CriteriaRule name=""LowPE"" type=""3"" count=""0"" desc="""" symbol="""" field=""PE"" fieldDisplay=""P/E Ratio"" usePercent=""0"" upperValue=""20"" lowerValue=""5.5"">P/E Ratio from 5.5 to 20</CriteriaRule>", oRange.Script)
        Dim oFormula As ObroVel.CCriteriaRule = oLibrary.GetRuleByName("GoodEarnings")
        Assert.Equal(ObroVel.enuCriteriaRuleType.enuFundamentalFormula, oFormula.CriteriaRuleType)
        Assert.Equal("[EPS] > 1 AND [DivYield] > 2", oFormula.SQLText)
        ' Saving a formula rule also registers a named formula under the rule's name.
        Assert.True(OTVBA2009.CNamedFormulaMgr.GetInstance().NameExists("GoodEarnings"))
    End Sub

    <Fact>
    Public Sub RuleWithoutNameIsRefused()
        ' With an empty name, OK leaves the editor open and the number of rules in the library is
        ' unchanged.
        Using oForm As ObroVel.frmFundamentalRuleEditor = NewRuleEditor("")
            Dim nRules As Integer = ObroVel.CCriteriaRuleLibrary.GetInstance().Count
            oForm.cmdOK.PerformClick()
            Assert.True(oForm.Visible)
            Assert.Equal(nRules, ObroVel.CCriteriaRuleLibrary.GetInstance().Count)
        End Using
    End Sub

    <Fact>
    Public Sub VendorSymbolTranslatesToTheVendorAndBack()
        Dim oUtils As OTVendorUtils2009.CVendorsUtils = OTVendorUtils2009.CVendorsUtils.GetInstance()
        ' The vendor table is read from Vendors.otd in the Dlls folder under AppPath.
        oUtils.InitDatabase(BradaTia.AppPath() & "\Dlls\Vendors.otd")
        ' An index symbol is translated to the vendor's form and back again, while a plain stock
        ' symbol keeps the same text.
        Assert.Equal("SPX.X", oUtils.VendorSymbol(-1, "NSData", "$SPX", "US", "", enuSymbolType.enuSymbolTypeIndex))
        Assert.Equal("$SPX", oUtils.GalvevanSymbol(-1, "NSData", "SPX.X", "US", "", enuSymbolType.enuSymbolTypeIndex))
        Assert.Equal("MSFT", oUtils.VendorSymbol(-1, "NSData", "MSFT", "US", "", enuSymbolType.enuSymbolTypeStock))
    End Sub

    <Fact>
    Public Sub DataStoreOpensAndCloses()
        Dim oLib As New OTDataStoreAPI2009.CDataStoreLib()
        ' Initialize sets the shared goDataStore, and Terminate sets it back to Nothing.
        oLib.Initialize()
        Assert.NotNull(OTDataStoreAPI2009.goDataStore)
        oLib.Terminate()
        Assert.Null(OTDataStoreAPI2009.goDataStore)
    End Sub

End Class
