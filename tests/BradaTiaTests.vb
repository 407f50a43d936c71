Option Strict Off
Option Explicit On

Imports System.IO
Imports Xunit
Imports ObroVia
Imports BradaTia
Imports OTVotingEngine2009

Public Class BradaTiaTests

    <Fact>
    Public Sub CIniKeepsValuesForANewInstanceOnTheSameDatabase()
        ' Each run gets its own folder under the temp path, named with a new GUID, so runs never
        ' share a database file; the Finally deletes the whole folder with whatever the two
        ' instances wrote there.
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "BradaTiaTests_" & Guid.NewGuid().ToString("N"))
        ' Both CIni instances get this path and the "INI" table name, which is what lets the
        ' second one see the first one's data.
        Dim sPath As String = sDir & "\Database\OT.otd"
        Try
            Using oIni As New CIni(sPath, "INI")
                ' Width is saved twice and the second instance must read 800, so a save replaces
                ' the value of an existing key instead of adding a second entry.
                oIni.SaveData("Window", "Width", 640)
                oIni.SaveData("Window", "Width", 800)
                ' The apostrophe in the title checks that such text is stored and read back
                ' unchanged.
                oIni.SaveData("Window", "Title", "O'Neil")
                ' Boolean, Date and Byte-array values are saved as well, and each is checked
                ' against its own kind of default when it is read.
                oIni.SaveData("Window", "Maximized", True)
                oIni.SaveData("Chart", "Date", #3/5/2009 2:07:09 PM#)
                oIni.SaveData("Chart", "Rule", New Byte() {1, 2, 3})
            End Using

            ' The first instance was disposed by End Using, so a fresh instance on the same path
            ' can only see these values if they reached the database.
            Using oIni As New CIni(sPath, "INI")
                Assert.Equal(800.0, oIni.LoadData("Window", "Width", 0))
                ' Sections and keys are matched without regard to case: WINDOW and title find what
                ' was saved as Window and Title.
                Assert.Equal("O'Neil", oIni.LoadData("WINDOW", "title", ""))
                Assert.Equal("O'Neil", oIni.LoadData("Window", "Title", ""))
                Assert.Equal(True, oIni.LoadData("Window", "Maximized", False))
                Assert.Equal(#3/5/2009 2:07:09 PM#, oIni.LoadData("Chart", "Date", Date.MinValue))
                ' The default here is Nothing, so a passing check means the stored byte array came
                ' back; xUnit compares the arrays element by element.
                Assert.Equal(New Byte() {1, 2, 3}, oIni.LoadData("Chart", "Rule", Nothing))
                ' Left was never saved, so LoadData hands back the default 25 as given.
                Assert.Equal(25, oIni.LoadData("Window", "Left", 25))
                ' A section exists once a key has been saved in it; Toolbar never got one.
                Assert.True(oIni.IsExistSection("Chart"))
                Assert.False(oIni.IsExistSection("Toolbar"))
            End Using
        Finally
            ' The recursive delete removes the database and its folders even when an assertion has
            ' failed.
            Directory.Delete(sDir, True)
        End Try
    End Sub

    <Fact>
    Public Sub OTNowIsTheClockOrTheSimulatedDate()
        ' goGlobals is shared by the whole process, so its Mode is saved here and put back in the
        ' Finally.
        Dim nMode As enuMode = goGlobals.Mode
        Try
            ' With the lab mode off and real mode on, OT_Now follows the system clock; the
            ' ten-second window allows for the time between the calls.
            goGlobals.LabModeBegin = False
            goGlobals.Mode = enuMode.REAL_MODE
            Assert.InRange(goGlobals.OT_Now(), Now.AddSeconds(-5), Now.AddSeconds(5))

            goGlobals.LabMarketDate = #3/2/2009#
            ' Mode is still REAL_MODE here, yet OT_Now returns the lab market date, so the lab
            ' flag wins over the mode.
            goGlobals.LabModeBegin = True
            Assert.Equal(#3/2/2009#, goGlobals.OT_Now())
            Assert.False(goGlobals.UseLastBarOfData())

            goGlobals.LabModeBegin = False
            ' With the lab flag off again, the game-simulation mode takes its date from
            ' GameMarketDate.
            goGlobals.Mode = enuMode.enuModeGameSim
            goGlobals.GameMarketDate = #4/6/2009#
            Assert.Equal(#4/6/2009#, goGlobals.OT_Now())

            goGlobals.Mode = enuMode.enuModeTestProfile
            ' In the test-profile mode the date comes from the global profile's MarketDate, so
            ' goProfile is set before OT_Now is called.
            goProfile = New CProfile With {.ProfileMode = enuProfileMode.enuModeTestProfile, .MarketDate = #5/7/2009#}
            Assert.Equal(#5/7/2009#, goGlobals.OT_Now())
        Finally
            ' The profile is cleared, the lab flag is turned off and the mode is restored, so the
            ' shared globals are left as they were found.
            goProfile = Nothing
            goGlobals.LabModeBegin = False
            goGlobals.Mode = nMode
        End Try
    End Sub

    <Fact>
    Public Sub GetNextTradePairsEntriesWithExits()
        Dim oSignals As New CSignals
        ' nNextEntry and nLastExit are passed by reference on every call and are reset before the
        ' second list, since they carry where the previous search stopped.
        Dim nEntry, nExit, nNextEntry, nLastExit As Integer
        Dim fEntry As Single
        Dim bLong As Boolean

        ' Each entry pairs with the next exit: the buy at record 5 at price 10.5 closes at 8, and
        ' the short at 9 at price 12.0 closes at 11.
        oSignals.AddSignal(enuSignals.Buy, 10.5F, 5)
        oSignals.AddSignal(enuSignals.enuSignalsExit, 8)
        oSignals.AddSignal(enuSignals.Short, 12.0F, 9)
        oSignals.AddSignal(enuSignals.enuSignalsExit, 11)

        Assert.True(oSignals.GetNextTrade(0, nEntry, nExit, nNextEntry, nLastExit, fEntry, bLong))
        ' bLong gives the direction: True for the buy here, False for the short on the next call.
        Assert.Equal({5, 8, 10.5F, True}, New Object() {nEntry, nExit, fEntry, bLong})
        Assert.True(oSignals.GetNextTrade(0, nEntry, nExit, nNextEntry, nLastExit, fEntry, bLong))
        Assert.Equal({9, 11, 12.0F, False}, New Object() {nEntry, nExit, fEntry, bLong})
        ' A third call finds no entry left and returns False.
        Assert.False(oSignals.GetNextTrade(0, nEntry, nExit, nNextEntry, nLastExit, fEntry, bLong))

        ' Long only: the short entry is dropped.
        oSignals = New CSignals With {.AcceptableSignals = enumAcceptableSignals.LongOnly}
        ' Both are reset so that the search of the new list starts from its beginning.
        nNextEntry = 0 : nLastExit = 0
        ' The long-only filter refuses this short, so only the buy and the exit are counted.
        oSignals.AddSignal(enuSignals.Short, 2)
        oSignals.AddSignal(enuSignals.Buy, 5)
        oSignals.AddSignal(enuSignals.enuSignalsExit, 8)
        Assert.Equal(2, oSignals.NumberOfSignals)
        Assert.True(oSignals.GetNextTrade(0, nEntry, nExit, nNextEntry, nLastExit, fEntry, bLong))
        Assert.Equal({5, 8, True}, New Object() {nEntry, nExit, bLong})
        ' Zones set for the two signals leave room for more.
        oSignals.SetPCDChartZone({enuPCDChartZone.PriceChart, enuPCDChartZone.PriceChart})
        ' This signal goes to the volume plot zone, unlike the two signals whose zones were set to
        ' the price chart.
        oSignals.AddSignalToPlot(enuSignals.Buy, 9, 1, enuPCDChartZone.enuChartZoneVolumePlot)
        Assert.Equal(3, oSignals.NumberOfSignals)
    End Sub

    <Fact>
    Public Sub CSQLSplitsAQueryAndJoinsItAgain()
        ' Setting SQL splits the statement into source, criteria and sort; the keywords are found
        ' whatever their case (lowercase where, mixed-case Order By), and each part is stored
        ' without surrounding spaces.
        Dim oSQL As New CSQL With {.SQL = "SELECT * FROM [Symbols] where [Price] > 5 Order By [Symbol]"}

        Assert.Equal("SELECT * FROM [Symbols]", oSQL.Source)
        Assert.Equal("where [Price] > 5", oSQL.Criteria)
        Assert.Equal("Order By [Symbol]", oSQL.Sort)

        ' Reading SQL joins the three parts with single spaces, so the trailing space of the new
        ' criteria is gone.
        oSQL.Criteria = "WHERE [Volume] > 1000 "
        Assert.Equal("SELECT * FROM [Symbols] WHERE [Volume] > 1000 Order By [Symbol]", oSQL.SQL)
    End Sub

    <Fact>
    Public Sub OptimizationIntervalsSplitTheRecordsIntoBackAndForwardTest()
        ' Ten daily records, indices 0 to 9.
        Dim oDaily As CDP = DailySeries()
        ' The structure keeps each case's fields for the next one, so later cases change only what
        ' differs; the fixed cases must ignore the floating lengths left from the first.
        Dim tSettings As TypeAnalyzeSettings
        Dim nBegBT, nLenBT, nBegFT, nLenFT As Integer

        ' Floating: the back test ends at its end date and is nLenBT long; the forward test follows.
        tSettings.bFloatingBacktest = True
        ' The back test ends at record 7 and is 5 long, so it starts at 3 (records 3 to 7); the
        ' forward test starts at 8, and only records 8 and 9 remain, so its length 4 is cut to 2.
        tSettings.dBTEndDate = oDaily.Date(7)
        tSettings.nLenBT = 5
        tSettings.nLenFT = 4
        Assert.True(CStrategyBlockUtils.GetOptimizationIntervals(oDaily, tSettings, nBegBT, nLenBT, nBegFT, nLenFT))
        Assert.Equal({3, 5, 8, 2}, {nBegBT, nLenBT, nBegFT, nLenFT})

        ' Fixed back test, forward test floating to the last record.
        tSettings.bFloatingBacktest = False
        ' Fixed dates of records 1 and 4 give a back test of 4 records; the floating forward test
        ' runs from record 5 to the last record 9, which is 5 records.
        tSettings.dBTFixedStartDate = oDaily.Date(1)
        tSettings.dBTFixedEndDate = oDaily.Date(4)
        tSettings.bFloatingForwadTest = True
        Assert.True(CStrategyBlockUtils.GetOptimizationIntervals(oDaily, tSettings, nBegBT, nLenBT, nBegFT, nLenFT))
        Assert.Equal({1, 4, 5, 5}, {nBegBT, nLenBT, nBegFT, nLenFT})

        ' A back test ending before the data is empty; the fixed forward test keeps its dates.
        tSettings.dBTFixedStartDate = oDaily.Date(2)
        ' The end date lies before the first record, so the back test gets start 0 and length 0,
        ' yet the function still returns True.
        tSettings.dBTFixedEndDate = #1/1/2009#
        tSettings.bFloatingForwadTest = False
        ' Forward dates at records 5 and 8 give start 5 and length 4, with both ends counted.
        tSettings.dFTFixedStartDate = oDaily.Date(5)
        tSettings.dFTFixedEndDate = oDaily.Date(8)
        Assert.True(CStrategyBlockUtils.GetOptimizationIntervals(oDaily, tSettings, nBegBT, nLenBT, nBegFT, nLenFT))
        Assert.Equal({0, 0, 5, 4}, {nBegBT, nLenBT, nBegFT, nLenFT})
    End Sub

    <Fact>
    Public Sub ConvertRecordMapsBarsBetweenDailyAndWeekly()
        Dim oDaily As CDP = DailySeries()
        ' Two weekly bars dated on the days of daily records 0 and 5.
        Dim oWeekly As CDP = Series(enuPeriodicity.enuPeriodWeekly, {#3/2/2009#, #3/9/2009#})

        ' Wednesday 4 March lies in the first week; Friday 13 March in the second.
        Assert.Equal(0, CStrategyBlockUtils.ConvertRecord(oDaily, oWeekly, 2, False, False))
        Assert.Equal(1, CStrategyBlockUtils.ConvertRecord(oDaily, oWeekly, 9, False, False))
        ' The second week spans daily records 5 (its first day) to 9 (its last).
        Assert.Equal(5, CStrategyBlockUtils.ConvertRecord(oWeekly, oDaily, 1, False, False))
        ' The last argument picks the week's last daily record instead of its first: week 1 maps
        ' to 5 with False and to 9 with True.
        Assert.Equal(9, CStrategyBlockUtils.ConvertRecord(oWeekly, oDaily, 1, False, True))
        ' There is no week 2 (only indices 0 and 1), so ConvertRecord returns -1.
        Assert.Equal(-1, CStrategyBlockUtils.ConvertRecord(oWeekly, oDaily, 2, False, False))
        ' Both weeks are all ten days.
        Dim nStart As Integer = 0, nNum As Integer = 2
        ' AdjustInterval rewrites the weekly start 0 and count 2 in place in daily terms: start 0
        ' and 10 records.
        Assert.True(CStrategyBlockUtils.AdjustInterval(oWeekly, oDaily, nStart, nNum))
        Assert.Equal({0, 10}, {nStart, nNum})
    End Sub

    <Fact>
    Public Sub GraphGeometryFindsPointsAndCrossings()
        Dim tyIP As TypePoint

        ' The last argument 1 lets (5,1), one unit away from the segment from (0,0) to (10,0),
        ' still count as on it.
        Assert.True(PointOnSegment(5, 1, 0, 0, 10, 0, 1))
        ' (12,0) lies on the line through the segment but beyond its end at x = 10, so it is off
        ' the segment yet on the line.
        Assert.False(PointOnSegment(12, 0, 0, 0, 10, 0, 1))
        Assert.True(PointOnLine(12, 0, 0, 0, 10, 0, 1))

        ' The last argument decides whether the edge belongs to the rectangle: (4,3) lies on the
        ' right edge, so it is outside with False and inside with True.
        Assert.True(PointInRect(Pt(2, 3), Pt(0, 0), Pt(4, 4), False))
        Assert.False(PointInRect(Pt(4, 3), Pt(0, 0), Pt(4, 4), False))
        Assert.True(PointInRect(Pt(4, 3), Pt(0, 0), Pt(4, 4), True))

        ' The two diagonals of the square from (0,0) to (2,2) cross at its centre, (1,1).
        Assert.True(IntersectLineLine(Pt(0, 0), Pt(2, 2), Pt(0, 2), Pt(2, 0), tyIP))
        Assert.Equal({1.0, 1.0}, {tyIP.dX, tyIP.dY})
        ' The segment from (0,0) to (1,1) ends before it reaches the other segment, which crosses
        ' y = x at (2,2); as segments they miss, but as rays they meet there.
        Assert.False(IntersectLineLine(Pt(0, 0), Pt(1, 1), Pt(0, 4), Pt(4, 0), tyIP))
        Assert.True(IntersectRayRay(Pt(0, 0), Pt(1, 1), Pt(0, 4), Pt(4, 0), tyIP))
        Assert.Equal({2.0, 2.0}, {tyIP.dX, tyIP.dY})

        ' A line clipped to a rectangle: the first end is the crossing nearer the line's first point.
        Dim tyA, tyB As TypePoint
        ' The line from (1,-5) to (3,15) has slope 10, so it meets y = 0 at x = 1.5 and y = 10 at
        ' x = 2.5, both inside the rectangle's x range of 0 to 100.
        Assert.True(IntersectLineRect(Pt(1, -5), Pt(3, 15), Pt(0, 0), Pt(100, 10), tyA, tyB))
        Assert.Equal({1.5, 0.0, 2.5, 10.0}, {tyA.dX, tyA.dY, tyB.dX, tyB.dY})

        ' A highlight turns each channel to its other end: red gives cyan.
        Assert.Equal(Color.Cyan.ToArgb(), HighLightColor(Color.Red.ToArgb()))
    End Sub

    ''' <summary>
    ''' Builds a TypePoint so that the geometry calls read as coordinate pairs.
    ''' </summary>
    Private Shared Function Pt(ByVal dX As Double, ByVal dY As Double) As TypePoint
        Return New TypePoint With {.dX = dX, .dY = dY}
    End Function

    ''' <summary>
    ''' The ten weekdays from Monday 2 March 2009.
    ''' </summary>
    Private Shared Function DailySeries() As CDP
        Dim adDates As New List(Of Date)
        ' Days 2 to 13 with Saturdays and Sundays skipped leave ten weekdays, two full weeks.
        For nDay As Integer = 2 To 13
            Dim dDate As New Date(2009, 3, nDay)
            If dDate.DayOfWeek <> DayOfWeek.Saturday AndAlso dDate.DayOfWeek <> DayOfWeek.Sunday Then adDates.Add(dDate)
        Next
        Return Series(enuPeriodicity.enuPeriodDaily, adDates.ToArray())
    End Function

    ''' <summary>
    ''' The program's price series with a bar at each day's session open (9:30), as its trade period dates them.
    ''' </summary>
    Private Shared Function Series(ByVal nPeriodicity As enuPeriodicity, ByVal adDays() As Date) As CDP
        ' The trade period comes from the shared manager for the same symbol and periodicity as
        ' the series; it is used both to initialize the series and to compute each bar's second
        ' time value.
        Dim oTradePeriod As INSTradePeriodPC = goTradePeriodMgr.GetReference("TEST", "US", "", nPeriodicity, 1, enuNSTimeZone.NSTIMEZONE_EXCHANGE, Nothing)
        Dim oDP As New CDP
        oDP.Initialize("TEST", "US", "", enuSymbolType.enuSymbolTypeStock, 0.01, nPeriodicity, 1, oTradePeriod, Nothing, Nothing, Nothing)
        ' The capacity is set to the number of bars before any bar is added.
        oDP.InitialSize = adDays.Length
        For Each dDay As Date In adDays
            ' Every bar sits 9.5 hours after midnight and all its prices are 1, because only the
            ' bar times matter to these tests.
            oDP.AddBar(dDay.AddHours(9.5), oTradePeriod.ConvertDateToTBO(dDay.AddHours(9.5)), 1, 1, 1, 1, 0, 0, False)
        Next
        Return oDP
    End Function

End Class
