Option Strict Off
Option Explicit On

Imports ObroVia
Imports BradaTia

''' <summary>
''' The parts the main window opens and whose items the designer lacks (one item each under Tools),
''' and the designer's File > Toolbar and File > Report.
''' </summary>
Partial Public Class mdiMain

    Public WithEvents mnuToolsIDE As New MenuItem("Script &IDE...")
    Public WithEvents mnuToolsOmniPilot As New MenuItem("Omni&Pilot...")
    Public WithEvents mnuToolsCriteriaLibrary As New MenuItem("&Criteria Library...")
    Public WithEvents mnuToolsTradeCopierClient As New MenuItem("Trade Copier C&lient...")
    Public WithEvents mnuToolsTradeCopierServer As New MenuItem("Trade Copier Ser&ver...")
    Public WithEvents mnuToolsFolioFN As New MenuItem("&FOLIOfn Account...")

    ''' <summary>
    ''' The toolbars, created on the first File > Toolbar.
    ''' </summary>
    Private moToolBars As OTToolbars2009.CToolBars

    ''' <summary>
    ''' The focus list's positions, as the FOLIOfn account sets them.
    ''' </summary>
    Private ReadOnly moBrokerComm As New CBrokerComm

    Private Sub mnuToolsIDE_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolsIDE.Click
        OTVBA2009.CIDE.GetInstance().ShowIDE(modMain.goSecurity.AuthorizedPRO())
    End Sub

    Private Sub mnuToolsOmniPilot_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolsOmniPilot.Click
        Dim oForm As New OmniPilot2009.frmMain
        oForm.Show()
    End Sub

    Private Sub mnuToolsCriteriaLibrary_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolsCriteriaLibrary.Click
        ObroVel.CCriteriaRuleLibrary.GetInstance().ShowCriteriaLibrary()
    End Sub

    ''' <summary>
    ''' The trade copier's windows stay behind the licence (the broker manager refuses them).
    ''' </summary>
    Private Sub mnuToolsTradeCopierClient_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolsTradeCopierClient.Click
        goBrokerManager.EditTradeProcessorSettingsClient()
    End Sub

    Private Sub mnuToolsTradeCopierServer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolsTradeCopierServer.Click
        goBrokerManager.EditTradeProcessorSettingsServer()
    End Sub

    ''' <summary>
    ''' The FOLIOfn account window, on the program's settings, its symbol object and the focus list's positions.
    ''' </summary>
    Private Sub mnuToolsFolioFN_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolsFolioFN.Click
        Call New QualeZa.CFOLIOfnLib().ShowFolioManager(moBrokerComm, OTProcess2009.modMain.goDataSymbolObject, AppPath() & "\OT.otd")
    End Sub

    Private Sub mnuFileToolbar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFileToolbar.Click
        If moToolBars Is Nothing Then
            moToolBars = New OTToolbars2009.CToolBars
            moToolBars.Initialize(New CToolbarExecute)
        End If
        moToolBars.ShowToolbarsForm()
    End Sub

    ''' <summary>
    ''' File > Report: the report set-up on the open profile's strategies, time frames and symbols
    ''' (Database\Symbols.otd); each symbol's trades come from the strategy run (goVote.RunStrategy).
    ''' </summary>
    Private Sub mnuFileExport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFileExport.Click
        Dim asStrategies() As String = Nothing
        Dim anPeriodicities() As enuPeriodicity = Nothing
        Dim anCompressions() As Short = Nothing
        Dim tSettings As TypeAnalyzeSettings = Nothing
        Dim oEngine As New RalviVio.CReportingEngineLib

        If goProfile Is Nothing Then Exit Sub
        OTVotingEngine2009.modMain.goVote.GetStrategyNames(asStrategies)
        OTVotingEngine2009.modMain.goVote.PCArrays(anPeriodicities, anCompressions)
        goProfile.GetAnalyzeSettings(Nothing, -1, 0, tSettings)
        oEngine.Initialize(ProfileSymbols(), AddressOf OTVotingEngine2009.modMain.goVote.RunStrategy)
        oEngine.ShowReportSetup(goProfile.ProfileDatabase, goProfile.Name, asStrategies, anPeriodicities, anCompressions, tSettings)
    End Sub

    Public Shared Function ProfileSymbols() As String()
        Dim colSymbols As New List(Of String)
        Dim sPath As String = AppPath() & OTProcess2009.CSymbol.SYMBOLSDATABASE
        If Not IO.File.Exists(sPath.Replace("\"c, IO.Path.DirectorySeparatorChar)) Then Return colSymbols.ToArray()
        Dim oDB As DAO.Database = New DAO.DBEngine().OpenDatabase(sPath)
        Dim oRS As DAO.Recordset = oDB.OpenRecordset("SELECT [Symbol] FROM [Symbols] ORDER BY [Symbol]")
        While Not oRS.EOF
            colSymbols.Add(oRS.Fields("Symbol").Value)
            oRS.MoveNext()
        End While
        oRS.Close()
        oDB.Close()
        Return colSymbols.ToArray()
    End Function

    Private Sub TerminateToolBars()
        If moToolBars IsNot Nothing Then moToolBars.Terminate()
        moToolBars = Nothing
    End Sub

End Class
