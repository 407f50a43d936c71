Imports Xunit
Imports ObroVia
Imports BradaTia
Imports OTVotingEngine2009

''' <summary>
''' The program's trade periods (goTradePeriodMgr): weekdays 9:30 to 16:00, bars dated by their
''' opening time. 6 March 2009 is a Friday.
''' </summary>
Public Class TradePeriodTests

    <Fact>
    Public Sub OTNowSnapsAFixedMarketDateToTheMainPeriodsBar()
        Dim nMode As enuMode = goGlobals.Mode
        Try
            goGlobals.LabModeBegin = False
            goGlobals.Mode = enuMode.REAL_MODE
            goProfile = New CProfile With {.FixedMarketDate = True, .MarketDate = #3/5/2009#}

            ' The date becomes 23:59, past the close: the day's bar, or its last 5-minute bar.
            goGlobals.MainPeriodicity = enuPeriodicity.Daily
            goGlobals.MainCompression = 1
            Assert.Equal(#3/5/2009 9:30:00 AM#, goGlobals.OT_Now())
            goGlobals.MainPeriodicity = enuPeriodicity.Intraday
            goGlobals.MainCompression = 5
            Assert.Equal(#3/5/2009 3:55:00 PM#, goGlobals.OT_Now())
        Finally
            goProfile = Nothing
            goGlobals.Mode = nMode
            goGlobals.MainPeriodicity = Nothing
            goGlobals.MainCompression = 0
        End Try
    End Sub

    <Fact>
    Public Sub MinuteBarsStartEveryNMinutesFromTheOpen()
        Dim oTP As INSTradePeriodPC = goTradePeriodMgr(enuPeriodicity.Intraday, 5)
        Dim dValid As Date
        Dim lTBO As Integer

        Assert.Equal(#3/6/2009 3:55:00 PM#, oTP.MakeTradeDate(#3/6/2009 3:58:00 PM#))
        ' Outside the sessions (the weekend, Monday before the open) is Friday's last bar.
        Assert.Equal(#3/6/2009 3:55:00 PM#, oTP.MakeTradeDate(#3/7/2009 12:00:00 PM#))
        Assert.Equal(#3/6/2009 3:55:00 PM#, oTP.MakeTradeDate(#3/9/2009 9:00:00 AM#))
        Assert.Equal(#3/9/2009 9:30:00 AM#, oTP.NextTradeDate(#3/6/2009 3:55:00 PM#))
        Assert.Equal(#3/6/2009 4:00:00 PM#, oTP.MakeCloseDate(#3/6/2009 3:58:00 PM#))
        ' 78 bars a session, none between sessions.
        Assert.Equal(1, oTP.NumTradeBarsBetween(#3/6/2009 3:55:00 PM#, #3/9/2009 9:30:00 AM#))
        Assert.Equal(78, oTP.NumTradeBarsBetween(#3/9/2009 9:30:00 AM#, #3/10/2009 9:30:00 AM#))
        Assert.Equal(#3/9/2009 10:05:00 AM#, oTP.ConvertTBOToDate(oTP.ConvertDateToTBO(#3/9/2009 10:07:00 AM#)))

        Assert.True(oTP.ValidateDate(#3/9/2009 10:07:00 AM#, dValid, lTBO))
        Assert.Equal(#3/9/2009 10:05:00 AM#, dValid)
        Assert.Equal(oTP.ConvertDateToTBO(dValid), lTBO)
        Assert.False(oTP.ValidateDate(#3/9/2009 4:00:00 PM#, dValid, lTBO))
        ' An hour bar from 15:30 is cut short by the close.
        Assert.Equal(#3/9/2009 4:00:00 PM#, goTradePeriodMgr(enuPeriodicity.Intraday, 60).MakeCloseDate(#3/9/2009 3:40:00 PM#))
    End Sub

    <Fact>
    Public Sub DailyAndLongerBarsStartOnTheirFirstWeekday()
        Dim oDaily As INSTradePeriodPC = goTradePeriodMgr(enuPeriodicity.Daily, 1)
        Dim oWeekly As INSTradePeriodPC = goTradePeriodMgr(enuPeriodicity.Weekly, 1)
        Dim oMonthly As INSTradePeriodPC = goTradePeriodMgr(enuPeriodicity.Monthly, 1)
        Dim dAdjusted As Date

        Assert.True(oDaily.AdjustDailyDate(#3/4/2009#, False, dAdjusted))
        Assert.Equal(#3/4/2009 9:30:00 AM#, dAdjusted)
        Assert.False(oDaily.AdjustDailyDate(#3/7/2009#, False, dAdjusted))
        Assert.True(oWeekly.AdjustDailyDate(#3/7/2009#, False, dAdjusted))
        ' Monday before the open still belongs to Friday.
        Assert.Equal(#3/6/2009 9:30:00 AM#, oDaily.MakeTradeDate(#3/9/2009 8:00:00 AM#))
        Assert.Equal(#3/6/2009 9:30:00 AM#, oDaily.PrevTradeDate(#3/9/2009 9:30:00 AM#))

        Assert.Equal(#3/9/2009 9:30:00 AM#, oWeekly.MakeTradeDate(#3/13/2009 12:00:00 PM#))
        Assert.Equal(#3/13/2009 4:00:00 PM#, oWeekly.MakeCloseDate(#3/9/2009 9:30:00 AM#))
        ' March 2009 runs from Monday the 2nd (the 1st is a Sunday) to Tuesday the 31st.
        Assert.Equal(#3/2/2009 9:30:00 AM#, oMonthly.MakeTradeDate(#3/18/2009#))
        Assert.Equal(#3/31/2009 4:00:00 PM#, oMonthly.MakeCloseDate(#3/18/2009#))
        Assert.Equal(1, oMonthly.NumTradeBarsBetween(#2/27/2009#, #3/2/2009 10:00:00 AM#))
    End Sub

    ''' <summary>
    ''' ProcessDP dates each bar through the trade period: the Saturday bar is dropped, the others
    ''' open at 9:30 and their TBOs follow on across the weekend.
    ''' </summary>
    <Fact>
    Public Sub ProcessDPDropsADayWithoutASession()
        Dim oDP As New CDP
        oDP.Initialize("ABC", "US", "NYSE", enuSymbolType.enuSymbolTypeStock, 0.01, enuPeriodicity.Daily, 1, goTradePeriodMgr.GetReference("ABC", "US", "NYSE", enuPeriodicity.Daily, 1, enuNSTimeZone.NSTIMEZONE_EXCHANGE, Nothing), Nothing, Nothing, Nothing)
        Dim adDates() As Date = {#3/6/2009#, #3/7/2009#, #3/9/2009#}
        For n As Integer = 0 To 2
            oDP.AddBar(adDates(n), 0, 10, 11, 9, 10 + n, 100, 0, False)
        Next

        oDP.ProcessDP(True, True, 0, False)

        Assert.Equal(2, oDP.NumRec)
        Assert.Equal(#3/9/2009 9:30:00 AM#, oDP.Date(1))
        Assert.Equal(12.0F, oDP.Close(1))
        Assert.Equal(1, oDP.TBO(1) - oDP.TBO(0))
    End Sub

End Class
