Option Strict Off
Option Explicit On

Imports System.IO
Imports Xunit
Imports ObroVia
Imports BradaTia
Imports OTVotingEngine2009
Imports OTProcess2009

Public Class ProcessTests

    Private Shared Function TempDir() As String
        Return Path.Combine(Path.GetTempPath(), "ProcessTests_" & Guid.NewGuid().ToString("N"))
    End Function

    Private Shared Function DailyDP(ByVal sSymbol As String, ByVal adDate() As Date, ByVal afClose() As Single) As CDP
        Dim oDP As New CDP
        oDP.Initialize(sSymbol, "US", "NYSE", enuSymbolType.enuSymbolTypeStock, 0.01, enuPeriodicity.Daily, 1, goTradePeriodMgr.GetReference(sSymbol, "US", "NYSE", enuPeriodicity.Daily, 1, enuNSTimeZone.NSTIMEZONE_EXCHANGE, Nothing), Nothing, Nothing, Nothing)
        For nBar As Integer = 0 To adDate.Length - 1
            oDP.AddBar(adDate(nBar), nBar, afClose(nBar), afClose(nBar), afClose(nBar), afClose(nBar), 1000, 0, False)
        Next
        Return oDP
    End Function

    <Fact>
    Public Sub SeasonalityAndCOTDataReadBackForASymbol()
        Dim sDir As String = TempDir()
        Dim oSeason As New CSeasonality
        Dim oCOT As New CCOTData
        Try
            ' Month ends: January +10% in 2008 and +10% in 2009, February -10% in 2008; the gap from
            ' February to December 2008 and the open February of 2009 give no figure.
            Dim oDP As CDP = DailyDP("ABC", New Date() {#12/31/2007#, #1/31/2008#, #2/29/2008#, #12/31/2008#, #1/30/2009#, #2/27/2009#}, _
                                     New Single() {100, 110, 99, 200, 220, 230})
            Assert.True(oSeason.Initialize(sDir & "\Database\season32.otd"))
            oSeason.Update(oDP)
            Dim oData As CSeasonalityData = oSeason.GetSeasonalityData("ABC", "NYSE")
            Assert.Equal(10.0F, oData.MonthlyChange(1), 3)
            Assert.Equal(2S, oData.NumYears(1))
            Assert.Equal(-10.0F, oData.MonthlyChange(2), 3)
            Assert.Equal(1S, oData.NumYears(2))
            Assert.Equal(0S, oData.NumYears(12))
            Assert.Null(oSeason.GetSeasonalityData("XYZ", "NYSE"))

            ' The COT reports come in as rows of cot32.otd.
            Assert.True(oCOT.Initialize(sDir & "\Database\cot32.otd"))
            Dim oDB As DAO.Database = New DAO.DBEngine().OpenDatabase(sDir & "\Database\cot32.otd")
            oDB.Execute("INSERT INTO COT VALUES ('C', 'CBOT', 'Corn', #3/10/2009#, 1, 2, 3, 4, 5, 6)")
            oDB.Execute("INSERT INTO COT VALUES ('C', 'CBOT', 'Corn', #3/3/2009#, 10, 20, 30, 40, 50, 60)")
            oDB.Close()
            oCOT.Update()
            Assert.Equal("20090310", oCOT.CurrentDBStamp)
            Dim oCmdty As CCOTCommodityData = oCOT.GetCommodityData("C", "CBOT")
            Assert.Equal("Corn", oCmdty.Description)
            Assert.Equal(New Date() {#3/3/2009#, #3/10/2009#}, oCmdty.ArrDate())
            Assert.Equal(New Single() {30, 3}, oCmdty.ArrLong(1))
            Assert.Equal(New Single() {60, 6}, oCmdty.ArrShort(2))
        Finally
            oSeason.Terminate()
            oCOT.Terminate()
            Directory.Delete(sDir, True)
        End Try
    End Sub

End Class
