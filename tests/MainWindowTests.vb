Option Strict Off
Option Explicit On

Imports System.IO
Imports Xunit
Imports ObroVia
Imports BradaTia
Imports OTCore2009

''' <summary>
''' The program's start and its main window: each menu's job reached by clicking its item.
''' </summary>
Public Class MainWindowTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets a freshly started main window in the constructor, and Dispose tears it down
    ''' again, because xUnit builds a new instance of the class for every test.
    ''' </summary>
    Private ReadOnly moMain As mdiMain

    ''' <summary>
    ''' The flag is set before Startup so that startup already runs with it, and the window is shown
    ''' only after the background login has finished.
    ''' </summary>
    Public Sub New()
        ObroVia.modMain.gbAutoTesting = True
        moMain = OT2009.modStart.Startup()
        ' The user's login, in the background, has answered (or logged its error) before a test begins.
        OT2009.modStart.moWebLogin.Wait()
        moMain.Show()
        ' DoEvents lets the messages queued by Show be handled before a test starts clicking
        ' menus.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The window is closed and disposed before Shutdown runs, and the shared goProfile is cleared
    ''' so a profile opened by one test is not seen by the next.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        moMain.Close()
        moMain.Dispose()
        OT2009.modStart.Shutdown()
        goProfile = Nothing
    End Sub

    ''' <summary>
    ''' The ampersand marks a menu item's access key in its text, so "&amp;File" is compared as
    ''' "File".
    ''' </summary>
    Private Shared Function Captions(ByVal oItems As Menu.MenuItemCollection) As String()
        Return oItems.Cast(Of MenuItem)().Select(Function(o) o.Text.Replace("&", "")).ToArray()
    End Function

    ''' <summary>
    ''' The item sCaption of the main menu's top-level menu nMenu.
    ''' </summary>
    Private Function Item(ByVal nMenu As Integer, ByVal sCaption As String) As MenuItem
        ' nMenu is the zero-based index among the top-level items whose order the start test
        ' asserts, so 3 is Window and 5 is Help; First throws if no item has that caption.
        Return moMain.Menu.MenuItems(nMenu).MenuItems.Cast(Of MenuItem)().First(Function(o) o.Text.Replace("&", "") = sCaption)
    End Function

    ''' <summary>
    ''' Clicks oItem. Each modal window that opens meanwhile is handed to the next of afnVisit (which
    ''' may fill it in and press its buttons) and is closed once it has been visited.
    ''' </summary>
    Private Shared Function ClickThrough(ByVal oItem As MenuItem, ByVal ParamArray afnVisit() As Action(Of Form)) As List(Of Form)
        ' Modal windows are added in the order they are first seen, and the list is returned so
        ' callers can check which windows appeared.
        Dim colVisited As New List(Of Form)
        ' A Windows Forms timer ticks on the UI thread, and it keeps ticking inside the message
        ' loop a modal window runs, so the handler reaches each window while PerformClick is still
        ' blocked.
        Dim oTimer As New Timer With {.Interval = 50}
        AddHandler oTimer.Tick, Sub()
                                    ' The last modal form in OpenForms is taken as the one on top.
                                    Dim oTop As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(o) o.Modal)
                                    If oTop Is Nothing Then Exit Sub
                                    ' A window already visited on an earlier tick is closed on a
                                    ' later one, about 50 ms on, and closing it lets the next
                                    ' modal window or the click itself return.
                                    If colVisited.Contains(oTop) Then
                                        oTop.Close()
                                    Else
                                        colVisited.Add(oTop)
                                        ' Visitors are matched to windows in order of appearance;
                                        ' windows beyond the number of visitors are recorded and
                                        ' closed without a visit, and a click that opens no modal
                                        ' window returns an empty list.
                                        If colVisited.Count <= afnVisit.Length Then afnVisit(colVisited.Count - 1)(oTop)
                                    End If
                                End Sub
        ' The timer must run before the click, because the click does not return until every modal
        ' window it opened has closed.
        oTimer.Start()
        oItem.PerformClick()
        oTimer.Stop()
        oTimer.Dispose()
        Return colVisited
    End Function

    Private Shared Function Find(Of T As Control)(ByVal oForm As Form, ByVal sName As String) As T
        ' Searching all children finds controls inside nested containers; if no control has the
        ' name, index 0 throws, and DirectCast throws if the control is another type.
        Return DirectCast(oForm.Controls.Find(sName, True)(0), T)
    End Function

    ''' <summary>
    ''' Presses the button sName of oForm once the visit is over.
    ''' </summary>
    Private Shared Sub Press(ByVal oForm As Form, ByVal sName As String)
        ' BeginInvoke queues the click, so the visit and its timer tick finish before the button's
        ' handler runs, which may close the form or open another modal window.
        oForm.BeginInvoke(New Action(Sub() Find(Of Button)(oForm, sName).PerformClick()))
    End Sub

    Private Shared Function NewFolder() As String
        ' The GUID in "N" format gives a folder name of its own on every run; each caller deletes
        ' the folder in its Finally block.
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "MainWindowTests_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sDir)
        Return sDir
    End Function

    <Fact>
    Public Sub StartOpensTheMainWindowWithItsMenuAndStatus()
        ' After startup the main window is registered as goMouse, a single object serves as both
        ' process callback and data server, and realtime is not authorized.
        Assert.Same(moMain, ObroVia.modMain.goMouse)
        Assert.Same(goOTProcessCallback, goDataServer)
        Assert.False(OTCore2009.modMain.goSecurity.AuthorizedRT())
        Assert.True(moMain.IsMdiContainer)
        ' The indexes used by Item and by the tests below depend on this order.
        Assert.Equal(New String() {"File", "Mode", "Tools", "Window", "Miscellaneous", "Help", "Debug", "Test"}, Captions(moMain.Menu.MenuItems))
        Assert.Contains("Strategy Finder", Captions(moMain.Menu.MenuItems(4).MenuItems))
        Assert.Contains("Exit", Captions(moMain.mnuFile.MenuItems))
        Assert.True(moMain.sbStatusVisible)
        Assert.Equal("Ready", moMain.sbMain.Text)
    End Sub

    <Fact>
    Public Sub ModeItemsChangeTheModeAndTheMenuShowsIt()
        ' The two mode items act as a pair: choosing one sets the mode and checks it while the
        ' other is unchecked.
        moMain.mnuModeSimulation.PerformClick()
        Assert.Equal(enuMode.eSim, goGlobals.Mode)
        Assert.True(moMain.mnuModeSimulation.Checked)
        Assert.False(moMain.mnuModeAuto.Checked)

        moMain.mnuModeAuto.PerformClick()
        Assert.Equal(enuMode.eAuto, goGlobals.Mode)
        Assert.True(moMain.mnuModeAuto.Checked)
    End Sub

    <Fact>
    Public Sub InitRealtimeStaysDisabledWithoutTheRealtimeLicence()
        ' The profile asks for realtime, but because realtime is not authorized, clicking Tools
        ' leaves Init Realtime disabled and the data server never initializes realtime.
        goProfile = New CProfile With {.ProfileMode = enuProfileMode.eRealtime}
        moMain.mnuTools.PerformClick()
        Assert.False(moMain.mnuToolsInitRealtime.Enabled)
        Assert.False(goDataServer.RTInitialized)
    End Sub

    <Fact>
    Public Sub ImportPriorSettingsCopiesWhatThisVersionLacks()
        ' The prior folder gets an INI with BackColor Navy and an extra Layout value, plus one
        ' profile file; the current INI has BackColor White.
        Dim sPrior As String = NewFolder()
        Try
            Using oIni As New CIni(sPrior & "\OT.otd", "INI")
                oIni.SaveData("Chart", "BackColor", "Navy")
                oIni.SaveData("Imported", "Layout", New Byte() {7, 8})
            End Using
            Directory.CreateDirectory(Path.Combine(sPrior, "Profiles"))
            File.WriteAllText(Path.Combine(sPrior, "Profiles", "PriorProfile.otp"), "")
            ' PriorVersionPath tells the import which folder to read.
            goGlobals.goIni.SaveData("Settings", "PriorVersionPath", sPrior)
            goGlobals.goIni.SaveData("Chart", "BackColor", "White")

            moMain.mnuToolsImportPriorSettings.PerformClick()

            ' The key that already exists keeps its current value (White), while the missing
            ' Layout bytes and the profile file are copied over.
            Assert.Equal("White", goGlobals.goIni.LoadData("Chart", "BackColor", ""))
            Assert.Equal(New Byte() {7, 8}, goGlobals.goIni.LoadData("Imported", "Layout", Nothing))
            Assert.True(File.Exists(Path.Combine(AppPath(), "Profiles", "PriorProfile.otp")))
        Finally
            ' Deleting the copied profile and the prior folder leaves AppPath as it was before the
            ' test.
            File.Delete(Path.Combine(AppPath(), "Profiles", "PriorProfile.otp"))
            Directory.Delete(sPrior, True)
        End Try
    End Sub

    <Fact>
    Public Sub RepairReportsTheDamagedTableAndKeepsTheOthers()
        ' CIni creates the database with an INI table, and DAO then adds a Quotes table with 50
        ' rows.
        Dim sDir As String = NewFolder()
        Dim sDB As String = Path.Combine(sDir, "Damaged.otd")
        Dim nRootPage, nPageSize As Integer
        Dim asResult() As String = Nothing
        Try
            Using oIni As New CIni(sDB, "INI")
                oIni.SaveData("Chart", "BackColor", "Navy")
            End Using
            Dim oDB As DAO.Database = New DAO.DBEngine().OpenDatabase(sDB)
            oDB.Execute("CREATE TABLE [Quotes] ([Symbol] TEXT(255), [Note] LONGTEXT)")
            For n As Integer = 1 To 50
                oDB.Execute("INSERT INTO [Quotes] VALUES ('S" & n & "', '" & New String("x"c, 400) & "')")
            Next
            ' rootpage is the Quotes table's first page as sqlite_master records it, and page_size
            ' is the database's page length in bytes.
            nRootPage = oDB.OpenRecordset("SELECT rootpage FROM sqlite_master WHERE name = 'Quotes'").Fields(0).Value
            nPageSize = oDB.OpenRecordset("PRAGMA page_size").Fields(0).Value
            oDB.Close()
            Using oFile As New FileStream(sDB, FileMode.Open)
                ' Page numbers start at 1, so page n begins at (n - 1) times the page size; root
                ' page 3 with 4096-byte pages begins at byte 8192. CLng keeps the product from
                ' overflowing Integer.
                oFile.Position = CLng(nRootPage - 1) * nPageSize
                ' Filling the whole root page with 0xFF bytes damages only the Quotes table and
                ' leaves the INI table intact.
                oFile.Write(Enumerable.Repeat(CByte(&HFF), nPageSize).ToArray(), 0, nPageSize)
            End Using

            ' The one visitor enters the path, runs the repair and reads the result list before
            ' ClickThrough closes the window.
            ClickThrough(moMain.mnuToolsRepairDB, Sub(oForm)
                                                     Find(Of TextBox)(oForm, "txtPath").Text = sDB
                                                     Find(Of Button)(oForm, "cmdRepair").PerformClick()
                                                     asResult = Find(Of ListBox)(oForm, "lstResult").Items.Cast(Of String)().ToArray()
                                                 End Sub)

            ' The result lines must report the INI table as OK and Quotes as damaged; after the
            ' repair the INI value is still readable and Quotes holds no rows.
            Assert.Contains(asResult, Function(s) s.StartsWith("INI: OK"))
            Assert.Contains(asResult, Function(s) s.StartsWith("Quotes: damaged"))
            Using oIni As New CIni(sDB, "INI")
                Assert.Equal("Navy", oIni.LoadData("Chart", "BackColor", ""))
            End Using
            Assert.True(New DAO.DBEngine().OpenDatabase(sDB).OpenRecordset("SELECT * FROM [Quotes]").EOF)
        Finally
            Directory.Delete(sDir, True)
        End Try
    End Sub

    <Fact>
    Public Sub WindowItemsArrangeTheChildWindowsAndCloseAllClosesThem()
        ' Three MDI children are shown and DoEvents lets them be created before the Window menu's
        ' state is checked.
        Dim aoChild(2) As Form
        For n As Integer = 0 To 2
            aoChild(n) = New Form With {.MdiParent = moMain, .Text = "Child " & n}
            aoChild(n).Show()
        Next
        Application.DoEvents()
        Assert.True(moMain.mnuWindowEnabled)

        moMain.mnuWindowCascade.PerformClick()
        ' Cascade places each child further right and further down than the one before it.
        Assert.True(aoChild(1).Left > aoChild(0).Left AndAlso aoChild(1).Top > aoChild(0).Top)
        moMain.mnuWindowTileHorizontal.PerformClick()
        ' Horizontal tiling stacks the children, so they share left edge and width and have three
        ' distinct tops; vertical tiling puts them side by side, so they share top and height and
        ' have three distinct lefts.
        Assert.True(aoChild.All(Function(o) o.Left = aoChild(0).Left AndAlso o.Width = aoChild(0).Width))
        Assert.Equal(3, aoChild.Select(Function(o) o.Top).Distinct().Count())
        moMain.mnuWindowTileVertical.PerformClick()
        Assert.True(aoChild.All(Function(o) o.Top = aoChild(0).Top AndAlso o.Height = aoChild(0).Height))
        Assert.Equal(3, aoChild.Select(Function(o) o.Left).Distinct().Count())

        ' Arrange Automatically turns on TileLock, so the children are re-tiled when the main
        ' window is resized.
        moMain.mnuWindowArrangeAutomatically.PerformClick()
        Assert.True(moMain.TileLock)
        Assert.True(moMain.mnuWindowArrangeAutomatically.Checked)
        Dim nWidth As Integer = aoChild(0).Width
        ' The last layout is vertical tiling, so the 90 pixels taken from the main window are
        ' shared by three children, about 30 each; the range of 20 to 40 leaves room for rounding
        ' and borders.
        moMain.Width -= 90
        Application.DoEvents()
        Assert.InRange(aoChild(0).Width, nWidth - 40, nWidth - 20)

        ' Close All is found by its caption under menu 3, the Window menu.
        Item(3, "Close All").PerformClick()
        Assert.Empty(moMain.MdiChildren)
    End Sub

    <Fact>
    Public Sub HelpItemsReachTheHelpStandInWithTheirFileAndCommand()
        ' The flat table holds four entries per case: caption, file relative to AppPath, help
        ' command and topic; the loop moves four entries at a time.
        Dim asCase() As Object = {
            "Contents", "\OmniTrader_Help.chm", HHCtrl.HH_DISPLAY_TOC, "",
            "Index", "\OmniTrader_Help.chm", HHCtrl.HH_DISPLAY_INDEX, "",
            "Search", "\OmniTrader_Help.chm", HHCtrl.HH_DISPLAY_SEARCH, "",
            "Systems", "\Systems.chm", HHCtrl.HH_DISPLAY_TOC, "",
            "OmniScan", "\Manuals\OmniScan_Help.chm", HHCtrl.HH_DISPLAY_TOC, "",
            "What's New", "\OmniTrader_Help.chm", HHCtrl.HH_DISPLAY_TOPIC, "HELP1Whats_New_in_this_release.htm",
            "Quick Start", "\Manuals\QuickStart.pdf", 0, ""}
        For n As Integer = 0 To asCase.Length - 1 Step 4
            Item(5, asCase(n)).PerformClick()
            ' HHCtrl keeps the file, command, topic and message of its last call, and every case
            ' expects a message containing "could not be shown".
            Assert.Equal(AppPath() & asCase(n + 1), HHCtrl.LastFile)
            Assert.Equal(asCase(n + 2), HHCtrl.LastCommand)
            Assert.Equal(asCase(n + 3), HHCtrl.LastTopic)
            Assert.Contains("could not be shown", HHCtrl.LastMessage)
        Next

        ' The online items pass an address that carries the customer number, which is 0 while the
        ' program is unregistered.
        moMain.mnuHelpOnlineForum.PerformClick()
        Assert.Equal("https://www.example.com/forum?customer=0", HHCtrl.LastFile)
        moMain.mnuHelpOnlineTechSupport.PerformClick()
        Assert.Equal("https://www.example.com/support?customer=0", HHCtrl.LastFile)
    End Sub

    <Fact>
    Public Sub AboutShowsTheEditionAndRegistrationRefusesACode()
        Dim sEdition As String = Nothing, sMessage As String = Nothing

        ' With no registration, About first shows the registration window, which the first visitor
        ' leaves untouched, and then About, whose last label holds the edition text.
        Dim colShown As List(Of Form) = ClickThrough(moMain.mnuHelpAbout, Sub(oRegistration) Exit Sub, Sub(oAbout) sEdition = oAbout.Controls.Cast(Of Control)().Last(Function(o) TypeOf o Is Label).Text)
        Assert.IsType(Of frmRegistration)(colShown(0))
        Assert.IsType(Of frmAbout)(colShown(1))
        Assert.EndsWith("(Unregistered)", sEdition)

        ' The code typed in is not accepted: the message repeats it, realtime stays unauthorized
        ' and the customer number stays 0.
        ClickThrough(moMain.mnuHelpRegistration, Sub(oForm)
                                                     Find(Of TextBox)(oForm, "txtCode").Text = "1234-5678-9ABC"
                                                     Find(Of Button)(oForm, "cmdRegister").PerformClick()
                                                     sMessage = Find(Of Label)(oForm, "lblMessage").Text
                                                 End Sub)
        Assert.Equal("The registration code '1234-5678-9ABC' is not valid.", sMessage)
        Assert.False(OTCore2009.modMain.goSecurity.AuthorizedRT())
        Assert.Equal(0, OTCore2009.modMain.goSecurity.CustomerNumber)
    End Sub

    <Fact>
    Public Sub NewProfileRefusesAForbiddenNameAndOpenOpensTheOneSaved()
        Dim sSaved As String = Path.Combine(AppPath(), "Profiles", "NewProfile.otp")
        Dim nListed As Integer = -1
        Try
            ' A name with a slash is refused: two windows appear, the new-profile form and a
            ' second one after OK, and no profile is set. Press is used because OK may open
            ' another modal window.
            Dim colShown As List(Of Form) = ClickThrough(moMain.mnuFileNew, Sub(oForm)
                                                                                Find(Of TextBox)(oForm, "txtProfileName").Text = "Bad/Name"
                                                                                Press(oForm, "cmdOK")
                                                                            End Sub)
            Assert.Equal(2, colShown.Count)
            Assert.Null(goProfile)

            ClickThrough(moMain.mnuFileNew, Sub(oForm)
                                                Find(Of TextBox)(oForm, "txtProfileName").Text = "NewProfile"
                                                Press(oForm, "cmdOK")
                                            End Sub)
            ' A valid name saves the profile file under AppPath\Profiles, and the new profile
            ' starts in EOD mode.
            Assert.True(File.Exists(sSaved))
            Assert.Equal("NewProfile", goProfile.Name)
            Assert.Equal(enuProfileMode.enuEOD, goProfile.ProfileMode)

            goProfile = Nothing
            ' goProfile is cleared first, so the profile that is later found set can only come
            ' from the Open dialog.
            ClickThrough(moMain.mnuFileOpen, Sub(oForm)
                                                 Dim oList As ComboBox = Find(Of ComboBox)(oForm, "cmbProfiles")
                                                 nListed = oList.Items.Count
                                                 ' The name is typed rather than picked, since the
                                                 ' test expects the list to hold no entries.
                                                 oList.Text = "NewProfile"
                                                 Press(oForm, "cmdOpen")
                                             End Sub)
            Assert.Equal(0, nListed)
            Assert.Equal("NewProfile", goProfile.Name)
            Assert.True(moMain.mnuStrategyFinderVisible)
        Finally
            ' The saved profile file is deleted even if an assertion fails.
            File.Delete(sSaved)
        End Try
    End Sub

    <Fact>
    Public Sub ChartTemplateKeepsItsColoursAndPlotsAndConvertsAnOldOne()
        Dim sDir As String = NewFolder()
        Dim sPath As String = Path.Combine(sDir, "Chart.ott")
        Try
            ' The first round saves a custom background colour, two plots of the same ProgID in
            ' the price zone and in Custom1, and a colour rule in Custom1.
            Using oTemplate As New CChartTemplate(sPath)
                Dim colPlots As New CPlotTemplateCollectionCore
                oTemplate.CustomColor("Background") = Color.Navy
                oTemplate.ColorScheme = enuChartColorScheme.Custom
                colPlots.Add(enuPCDChartZone.PriceChart, enuPlotType.enuPlotTypeIndicator, Nothing, "ZennoDex.CPatternGap", 0)
                colPlots.Add(enuPCDChartZone.Custom1, enuPlotType.enuPlotTypeIndicator, Nothing, "ZennoDex.CPatternGap", 1)
                oTemplate.SetPlots(colPlots)
                oTemplate.ColorChart.Add(enuPCDChartZone.Custom1, "Plot1").AddArea(0).AddRule("Close > Open", "Current", Color.Green, "Above")
                oTemplate.Save()
            End Using

            ' The second round reads everything back; giving back the very plots just read leaves
            ' Dirty false, so an identical plot set does not count as a change.
            Using oTemplate As New CChartTemplate(sPath)
                Dim colPlots As New CPlotTemplateCollectionCore
                oTemplate.Load()
                Assert.Equal(Color.Navy.ToArgb(), oTemplate.ChartColor("Background").ToArgb())
                oTemplate.GetPlots(colPlots)
                Assert.Equal(2, colPlots.Count)
                Assert.Equal(enuPCDChartZone.Custom1, colPlots(1).PlotArea)
                Assert.IsType(Of ZennoDex.CPatternGap)(colPlots(0).Plottable)
                Dim oArea As CColorPane.CPaneArea = oTemplate.ColorChart(0)(0)
                Assert.Equal("Close > Open", oArea.Rule(0))
                Assert.Equal("Current", oArea.Symbol(0))
                Assert.Equal(Color.Green.ToArgb(), oArea.Color(0).ToArgb())
                oTemplate.SetPlots(colPlots)
                Assert.False(oTemplate.Dirty)
            End Using

            ' The file is rewritten as a version-1 template whose plots name older ProgIDs, in
            ' mixed letter case.
            Using oOld As New CIni(sPath, "INI")
                oOld.SaveData("Template", "Version", 1)
                oOld.SaveData("Plot_0", "ProgID", "OTIndi2008.CWILLR")
                oOld.SaveData("Plot_1", "ProgID", "NSGMMA2008.CGMMA")
                oOld.SaveData("Plot_2", "ProgID", "otindi2008.CWILLR")
                oOld.SaveData("Plot_3", "ProgID", "nssystems2008.CSys")
                oOld.SaveData("Plots", "NumPlots", 4)
            End Using
            Using oTemplate As New CChartTemplate(sPath)
                Dim colPlots As New CPlotTemplateCollectionCore
                oTemplate.Load()
                oTemplate.GetPlots(colPlots)
                ' Each old ProgID is mapped to its 2009 name whatever its case, so both CWILLR
                ' entries become one name; sorting makes the comparison independent of plot order,
                ' and the conversion leaves the template Dirty.
                Assert.Equal(New String() {"OTGMMA2009.CGMMA", "OTIndi2009.CWILLR", "OTIndi2009.CWILLR", "OTSystems2009.CSys"}, colPlots.Values.Cast(Of CPlotTemplate)().Select(Function(o) o.ProgID).OrderBy(Function(s) s).ToArray())
                Assert.True(oTemplate.Dirty)
            End Using
        Finally
            Directory.Delete(sDir, True)
        End Try
    End Sub

    <Fact>
    Public Sub StrategyFinderOpensOnTheOpenProfile()
        Dim oProfile As New CProfile With {.Name = "FinderProfile"}
        Try
            oProfile.Save()
            moMain.OpenProfile("FinderProfile")
            ' The error flag is cleared after the profile opens, so the later check counts only
            ' errors raised while opening the finder.
            ObroVia.modOTError.ResetError()

            ' Menu 4 is Miscellaneous, and its first item is taken by index; the finder is not
            ' modal, so it is looked up among the open forms.
            moMain.Menu.MenuItems(4).MenuItems(0).PerformClick()

            Dim oFinder As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(o) o.GetType().Name = "frmStrategyFinder")
            Assert.NotNull(oFinder)
            Assert.False(ObroVia.modOTError.ErrorOccurred())
            oFinder.Close()
        Finally
            ' ProfileDatabase is written with backslashes, which are swapped for the platform's
            ' separator before the delete.
            File.Delete(oProfile.ProfileDatabase.Replace("\"c, Path.DirectorySeparatorChar))
        End Try
    End Sub

    ''' <summary>
    ''' The window of type name sType that clicking oItem opened (closed again), or Nothing.
    ''' </summary>
    Private Shared Function Opened(ByVal oItem As MenuItem, ByVal sType As String) As String
        ' With no visitors, every modal window is closed after one tick; the modal windows are
        ' searched first, then the forms still open, and Nothing is returned if neither holds the
        ' type.
        Dim colModal As List(Of Form) = ClickThrough(oItem)
        Dim oForm As Form = colModal.Concat(Application.OpenForms.Cast(Of Form)()).FirstOrDefault(Function(o) o.GetType().Name = sType)
        If oForm Is Nothing Then Return Nothing
        ' A modal window has already been closed and disposed by ClickThrough, so only a window
        ' that is still open is closed here.
        If Not oForm.IsDisposed Then oForm.Close()
        Return oForm.GetType().Name
    End Function

    <Fact>
    Public Sub ToolsAndFileItemsOpenThePartsWindowsBehindTheLicence()
        Dim oProfile As New CProfile With {.Name = "ToolsProfile"}
        Try
            oProfile.Save()
            moMain.OpenProfile("ToolsProfile")
            Assert.Equal("frmIDE", Opened(moMain.mnuToolsIDE, "frmIDE"))
            Assert.Equal("frmMain", Opened(moMain.mnuToolsOmniPilot, "frmMain"))
            Assert.Equal("frmCriteriaLibrary", Opened(moMain.mnuToolsCriteriaLibrary, "frmCriteriaLibrary"))
            Assert.Equal("frmFolioView", Opened(moMain.mnuToolsFolioFN, "frmFolioView"))
            ' Both trade copier items open no window of the expected type.
            Assert.Null(Opened(moMain.mnuToolsTradeCopierClient, "frmTradeProcessorClient"))
            Assert.Null(Opened(moMain.mnuToolsTradeCopierServer, "frmTradeProcessorServer"))
            Assert.Equal("frmToolBars", Opened(moMain.mnuFileToolbar, "frmToolBars"))
            Assert.Equal("frmReportSetup", Opened(moMain.mnuFileExport, "frmReportSetup"))
        Finally
            File.Delete(oProfile.ProfileDatabase.Replace("\"c, Path.DirectorySeparatorChar))
        End Try
    End Sub

    <Fact>
    Public Sub PatternEngineAnalysesTheOpenProfilesFirstSymbol()
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "PatternEngine_" & Guid.NewGuid().ToString("N"))
        Dim oProfile As New CProfile With {.Name = "PatternProfile"}
        Try
            ' The symbol list's first symbol: its fourth bar's low (11.5) above the third's high (11).
            goGlobals.SymbolDir = sDir
            Directory.CreateDirectory(sDir)
            ' The symbol is registered first, then its price file is written with one line per
            ' bar: date, open, high, low, close, volume and a final 0.
            Call New OTProcess2009.CSymbol().GetConfirmSymbol("AAGAP", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, New tSymbol, True)
            File.WriteAllLines(Path.Combine(sDir, "AAGAP.csv"), {"2009-03-02 00:00:00,10,10.5,9.5,10,1000,0", "2009-03-03 00:00:00,10.2,10.7,9.7,10.2,1000,0",
                "2009-03-04 00:00:00,10.5,11,10,10.5,1000,0", "2009-03-05 00:00:00,12,12.5,11.5,12,1000,0"})
            oProfile.Save()
            moMain.OpenProfile("PatternProfile")

            moMain.mnuPatternEngine.PerformClick()
            ' Single throws unless exactly one pattern tool window is open; the variable is typed
            ' Object so that, with Option Strict Off, ResultLines is reached by late binding.
            Dim frmTool As Object = Application.OpenForms.Cast(Of Form)().Single(Function(o) o.GetType().Name = "frmPatternTool")
            Assert.Equal("Pattern Manager - AAGAP", frmTool.Text)
            Assert.Contains("Buy", frmTool.ResultLines(0))
        Finally
            ' The shared pattern tool is disposed and SymbolDir is reset so later tests do not
            ' read this folder.
            OTPatternEngine2009.goPatternTool.Dispose()
            goGlobals.SymbolDir = Nothing
            File.Delete(oProfile.ProfileDatabase.Replace("\"c, Path.DirectorySeparatorChar))
            Directory.Delete(sDir, True)
        End Try
    End Sub

    <Fact>
    Public Sub ToDoRunDownloadsTheProfilesSymbolsThroughTheStandIn()
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "ToDo_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sDir)
        File.WriteAllText(Path.Combine(sDir, "users.txt"), "ann,secret" & vbLf)
        File.WriteAllText(Path.Combine(sDir, "bars.csv"), "Symbol,Date,Open,High,Low,Close,Volume" & vbLf & "TODO,2009-03-02,16.1,16.3,15.9,16.0,1000" & vbLf &
                          "TODO,2009-03-03,16.0,16.5,15.8,16.4,1200" & vbLf & "TODO,2009-03-04,16.4,17.0,16.2,16.9,1500" & vbLf)
        ' Port 0 lets the operating system pick a free port, which is read back from Port after
        ' Start and written to GatewaySrv.
        Dim oServer As New OmniDataServer.COmniDataServer("localhost", 0, Path.Combine(sDir, "users.txt"), Path.Combine(sDir, "bars.csv"))
        Try
            oServer.Start()
            Directory.CreateDirectory(Path.Combine(AppPath(), "Database"))
            File.WriteAllText(Path.Combine(AppPath(), "Database", "Nirvana.ini"), "[OmniData]" & vbCrLf & "GatewaySrv=localhost:" & oServer.Port & vbCrLf)
            goGlobals.goIni.SaveData("Data", "User", "ann")
            goGlobals.goIni.SaveData("Data", "Password", "secret")
            goGlobals.SymbolDir = sDir
            goGlobals.LabMarketDate = #3/5/2009#
            goGlobals.LabModeBegin = True
            Call New OTProcess2009.CSymbol().GetConfirmSymbol("TODO", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, New tSymbol, True)
            ' The local file holds only the 3/2 bar; the bars for 3/3 and 3/4 are downloaded,
            ' which gives 1 + 2 = 3 lines.
            File.WriteAllLines(Path.Combine(sDir, "TODO.csv"), {"2009-03-02 00:00:00,16.1,16.3,15.9,16,1000,0"})

            ' The bars after the file's last one, up to the trade date before 3/5, are downloaded.
            Call New OT2009.CCtrlWalkforward().RunToDo(False, False, False, True, False, False, False, False, False, False, False, False, True)
            Assert.Equal(3, File.ReadAllLines(Path.Combine(sDir, "TODO.csv")).Length)
        Finally
            ' The server is stopped, lab mode is turned off and the stored login is cleared, so
            ' later tests start from blank settings.
            oServer.Stop()
            goGlobals.LabModeBegin = False
            goGlobals.SymbolDir = Nothing
            goGlobals.goIni.SaveData("Data", "User", "")
            goGlobals.goIni.SaveData("Data", "Password", "")
            Directory.Delete(sDir, True)
        End Try
    End Sub

    <Fact>
    Public Sub OptionsKeepTheSettingsThePartsRead()
        ClickThrough(moMain.mnuToolsOptions, Sub(oForm)
                                                 ' Both values are set on the Options form and
                                                 ' accepted with OK; afterwards they must be found in
                                                 ' goGlobals, in the data server and in the INI file.
                                                 Find(Of NumericUpDown)(oForm, "nudTimeOut").Value = 45
                                                 Find(Of NumericUpDown)(oForm, "nudMaxBarsSaved").Value = 500
                                                 Press(oForm, "cmdOK")
                                             End Sub)
        Assert.Equal(45, goGlobals.InternetTimeOut)
        Assert.Equal(500, goDataServer.MaxBarsSaved())
        ' LoadData with a default of 0 returns the stored value, compared here as 45.0.
        Assert.Equal(45.0, goGlobals.goIni.LoadData("Options", "InternetTimeOut", 0))
    End Sub

End Class
