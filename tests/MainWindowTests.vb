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

    Private ReadOnly moMain As mdiMain

    Public Sub New()
        ObroVia.modMain.gbAutoTesting = True
        moMain = OT2009.modStart.Startup()
        moMain.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        moMain.Close()
        moMain.Dispose()
        goProfile = Nothing
    End Sub

    Private Shared Function Captions(ByVal oItems As Menu.MenuItemCollection) As String()
        Return oItems.Cast(Of MenuItem)().Select(Function(o) o.Text.Replace("&", "")).ToArray()
    End Function

    ''' <summary>
    ''' The item sCaption of the main menu's top-level menu nMenu.
    ''' </summary>
    Private Function Item(ByVal nMenu As Integer, ByVal sCaption As String) As MenuItem
        Return moMain.Menu.MenuItems(nMenu).MenuItems.Cast(Of MenuItem)().First(Function(o) o.Text.Replace("&", "") = sCaption)
    End Function

    ''' <summary>
    ''' Clicks oItem. Each modal window that opens meanwhile is handed to the next of afnVisit (which
    ''' may fill it in and press its buttons) and is closed once it has been visited.
    ''' </summary>
    Private Shared Function ClickThrough(ByVal oItem As MenuItem, ByVal ParamArray afnVisit() As Action(Of Form)) As List(Of Form)
        Dim colVisited As New List(Of Form)
        Dim oTimer As New Timer With {.Interval = 50}
        AddHandler oTimer.Tick, Sub()
                                    Dim oTop As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(o) o.Modal)
                                    If oTop Is Nothing Then Exit Sub
                                    If colVisited.Contains(oTop) Then
                                        oTop.Close()
                                    Else
                                        colVisited.Add(oTop)
                                        If colVisited.Count <= afnVisit.Length Then afnVisit(colVisited.Count - 1)(oTop)
                                    End If
                                End Sub
        oTimer.Start()
        oItem.PerformClick()
        oTimer.Stop()
        oTimer.Dispose()
        Return colVisited
    End Function

    Private Shared Function Find(Of T As Control)(ByVal oForm As Form, ByVal sName As String) As T
        Return DirectCast(oForm.Controls.Find(sName, True)(0), T)
    End Function

    ''' <summary>
    ''' Presses the button sName of oForm once the visit is over.
    ''' </summary>
    Private Shared Sub Press(ByVal oForm As Form, ByVal sName As String)
        oForm.BeginInvoke(New Action(Sub() Find(Of Button)(oForm, sName).PerformClick()))
    End Sub

    Private Shared Function NewFolder() As String
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "MainWindowTests_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sDir)
        Return sDir
    End Function

    <Fact>
    Public Sub StartOpensTheMainWindowWithItsMenuAndStatus()
        Assert.Same(moMain, ObroVia.modMain.goMouse)
        Assert.Same(goOTProcessCallback, goDataServer)
        Assert.False(OTCore2009.modMain.goSecurity.AuthorizedRT())
        Assert.True(moMain.IsMdiContainer)
        Assert.Equal(New String() {"File", "Mode", "Tools", "Window", "Miscellaneous", "Help", "Debug", "Test"}, Captions(moMain.Menu.MenuItems))
        Assert.Contains("Strategy Finder", Captions(moMain.Menu.MenuItems(4).MenuItems))
        Assert.Contains("Exit", Captions(moMain.mnuFile.MenuItems))
        Assert.True(moMain.sbStatusVisible)
        Assert.Equal("Ready", moMain.sbMain.Text)
    End Sub

    <Fact>
    Public Sub ModeItemsChangeTheModeAndTheMenuShowsIt()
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
        goProfile = New CProfile With {.ProfileMode = enuProfileMode.eRealtime}
        moMain.mnuTools.PerformClick()
        Assert.False(moMain.mnuToolsInitRealtime.Enabled)
        Assert.False(goDataServer.RTInitialized)
    End Sub

    <Fact>
    Public Sub ImportPriorSettingsCopiesWhatThisVersionLacks()
        Dim sPrior As String = NewFolder()
        Try
            Using oIni As New CIni(sPrior & "\OT.otd", "INI")
                oIni.SaveData("Chart", "BackColor", "Navy")
                oIni.SaveData("Imported", "Layout", New Byte() {7, 8})
            End Using
            Directory.CreateDirectory(Path.Combine(sPrior, "Profiles"))
            File.WriteAllText(Path.Combine(sPrior, "Profiles", "PriorProfile.otp"), "")
            goGlobals.goIni.SaveData("Settings", "PriorVersionPath", sPrior)
            goGlobals.goIni.SaveData("Chart", "BackColor", "White")

            moMain.mnuToolsImportPriorSettings.PerformClick()

            Assert.Equal("White", goGlobals.goIni.LoadData("Chart", "BackColor", ""))
            Assert.Equal(New Byte() {7, 8}, goGlobals.goIni.LoadData("Imported", "Layout", Nothing))
            Assert.True(File.Exists(Path.Combine(AppPath(), "Profiles", "PriorProfile.otp")))
        Finally
            File.Delete(Path.Combine(AppPath(), "Profiles", "PriorProfile.otp"))
            Directory.Delete(sPrior, True)
        End Try
    End Sub

    <Fact>
    Public Sub RepairReportsTheDamagedTableAndKeepsTheOthers()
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
            nRootPage = oDB.OpenRecordset("SELECT rootpage FROM sqlite_master WHERE name = 'Quotes'").Fields(0).Value
            nPageSize = oDB.OpenRecordset("PRAGMA page_size").Fields(0).Value
            oDB.Close()
            Using oFile As New FileStream(sDB, FileMode.Open)
                oFile.Position = CLng(nRootPage - 1) * nPageSize
                oFile.Write(Enumerable.Repeat(CByte(&HFF), nPageSize).ToArray(), 0, nPageSize)
            End Using

            ClickThrough(moMain.mnuToolsRepairDB, Sub(oForm)
                                                     Find(Of TextBox)(oForm, "txtPath").Text = sDB
                                                     Find(Of Button)(oForm, "cmdRepair").PerformClick()
                                                     asResult = Find(Of ListBox)(oForm, "lstResult").Items.Cast(Of String)().ToArray()
                                                 End Sub)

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

End Class
