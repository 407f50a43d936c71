Option Strict Off
Option Explicit On

Imports OTProcess2009

''' <summary>
''' The Seasonality Tool (goGlobals.goSeasonalityModule), which the seasonality toolbar opens: a
''' symbol's average change in each calendar month, from the program's seasonality database
''' (goSeasonality), worked out from the symbol's daily bars when it holds none.
''' </summary>
Public Class CSeasonalityTool
    Implements ObroVia.ISeasonalityModuleBase

    Private mfrmSeasonality As frmSeasonality

    Public Property MarketRelative() As Boolean Implements ObroVia.ISeasonalityModuleBase.MarketRelative
    Public Property ReferenceSymbol() As String Implements ObroVia.ISeasonalityModuleBase.ReferenceSymbol

    ''' <summary>
    ''' Opens the seasonality database where the program hasn't yet.
    ''' </summary>
    Public Sub Initialize(ByVal nParentHandle As Integer, ByVal bLoadSettings As Boolean) Implements ObroVia.ISeasonalityModuleBase.Initialize
        If goSeasonality Is Nothing Then
            goSeasonality = New CSeasonality
            goSeasonality.Initialize()
        End If
    End Sub

    Public Sub ShowUI(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) Implements ObroVia.ISeasonalityModuleBase.ShowUI
        If mfrmSeasonality Is Nothing OrElse mfrmSeasonality.IsDisposed Then mfrmSeasonality = New frmSeasonality(Me)
        mfrmSeasonality.Show()
        mfrmSeasonality.Activate()
        mfrmSeasonality.ShowSymbol(sSymbol, sCountry, sExchange, nSymbolType)
    End Sub

    ''' <summary>
    ''' Works the symbol's figures out again from its daily bars, through the program's data manager.
    ''' </summary>
    Public Sub Analyze(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal bReloadData As Boolean) Implements ObroVia.ISeasonalityModuleBase.Analyze
        Dim tSymbol As tSymbol
        goSeasonality.Update(goOTProcessCallback.DPMgr.GetDPEx(sSymbol, sCountry, sExchange, nSymbolType, tSymbol, enuPeriodicity.enuPeriodDaily, 1, Not bReloadData))
    End Sub

    Public Sub Dispose() Implements ObroVia.ISeasonalityModuleBase.Dispose
        If mfrmSeasonality IsNot Nothing Then mfrmSeasonality.Dispose()
        mfrmSeasonality = Nothing
    End Sub

End Class
