Option Strict Off
Option Explicit On

Imports ObroVia
Imports OTIndi2009

''' <summary>
''' What the trade-plan engine (CTradePlanUtils) uses beside its class: price comparison, exit
''' names, commissions, the Fulcrum plot's lines and its timing trace.
''' </summary>
Friend Module modTradePlan

    ''' <summary>
    ''' The indicators trade-plan stops and conditions are computed with.
    ''' </summary>
    Friend goIndiLib As CIndicatorLibBase = New CIndicatorLib

    ''' <summary>
    ''' 0 when dValue and fValue are within dTolerance of each other, else -1 or 1 as dValue is
    ''' below or above fValue.
    ''' </summary>
    Friend Function CompareDoubleToSingle(ByVal dValue As Double, ByVal fValue As Single, ByVal dTolerance As Double) As Integer
        If Math.Abs(dValue - fValue) <= dTolerance Then Return 0
        Return IIf(dValue < fValue, -1, 1)
    End Function

    ''' <summary>
    ''' The name of an exit code (the enuStops codes; &amp;H170 a trade plan's own exit).
    ''' </summary>
    Friend Function SigExitName(ByVal nExitCode As Integer) As String
        Select Case nExitCode And &H1F0
            Case enuStops.enuStopReversing : Return TL("Reversing")
            Case enuStops.enuStopSystemDefined : Return TL("System Defined")
            Case enuStops.enuStopFixedLoss : Return TL("Fixed Loss")
            Case enuStops.enuStopLossPivot : Return TL("Loss Pivot")
            Case enuStops.enuStopInactivity : Return TL("Inactivity")
            Case enuStops.enuStopFixedProfit : Return TL("Fixed Profit")
            Case enuStops.enuStopProfitPivot : Return TL("Profit Pivot")
            Case enuStops.enuStopProfitTrail : Return TL("Profit Trail")
            Case enuStops.enuStopBreakEven : Return TL("Break Even")
            Case enuStops.enuStopTrailPivot : Return TL("Trail Pivot")
            Case enuStops.enuStopNextPivot : Return TL("Next Pivot")
            Case enuStops.enuStopMovAvgXOver : Return TL("Moving Average Crossover")
            Case enuStops.enuStop2MovAvgXOver : Return TL("Two Moving Averages Crossover")
            Case enuStops.enuStopEights : Return TL("Eights")
            Case enuStops.enuStopUserDefined : Return TL("User Defined")
            Case enuStops.enuStopNBar : Return TL("N-Bar")
            Case enuStops.enuStopTimeBoundary : Return TL("Time Boundary")
            Case &H170 : Return TL("Trade Plan Exit")
            Case enuStops.enuStopEndOfData : Return TL("End of Data")
        End Select
        Return TL("Exit")
    End Function

    ''' <summary>
    ''' The commission of one trade plan fill: a fixed amount per fill, or a percent of its value
    ''' (price, quantity, price factor and exchange rate), entry or exit as bEntry says.
    ''' </summary>
    Friend Function CalcTradePlanCommissions(ByVal tCommissions As TypeTradeCommissions, ByVal oProfitData As IProfitData, ByVal fPrice As Single, ByVal fQuantity As Single, ByVal bEntry As Boolean) As Single
        Dim fCommission As Single = IIf(bEntry, tCommissions.fEntryCommission, tCommissions.fExitCommission)
        If tCommissions.nCalculationMethod = enuCalculationMethod.enuCalculationMethodNet Then Return fCommission
        Return Math.Abs(fPrice * fQuantity) * oProfitData.PriceFactor * oProfitData.ExchangeRate * fCommission / 100
    End Function

    ''' <summary>
    ''' The commissions of a round trip per unit traded: fixed amounts, or percents of the entry and
    ''' exit values, plus the slippage.
    ''' </summary>
    Friend Function CalculateCommissions(ByVal tCommissions As TypeTradeCommissions, ByVal oProfitData As IProfitData, ByVal fEntryValue As Single, ByVal fExitValue As Single) As Single
        If tCommissions.nCalculationMethod = enuCalculationMethod.enuCalculationMethodNet Then
            Return tCommissions.fEntryCommission + tCommissions.fExitCommission + tCommissions.fSlippage
        End If
        Return (fEntryValue * tCommissions.fEntryCommission + fExitValue * tCommissions.fExitCommission) / 100 * oProfitData.PriceFactor + tCommissions.fSlippage
    End Function

    ''' <summary>
    ''' Adds a line from (nRec1, fValue1) to (nRec2, fValue2) as line nLine of the arrays, and
    ''' counts it in nNumLines.
    ''' </summary>
    Friend Sub PlotLine(ByVal nRec1 As Integer, ByVal fValue1 As Single, ByVal nRec2 As Integer, ByVal fValue2 As Single, ByVal nLine As Integer, _
                        ByRef aafLineX()() As Single, ByRef aafLineY()() As Single, ByRef anSigRec() As Integer, ByRef anSigDir() As Short, ByRef nNumLines As Integer)
        If aafLineX Is Nothing OrElse nLine >= aafLineX.Length Then
            ReDim Preserve aafLineX(nLine), aafLineY(nLine), anSigRec(nLine), anSigDir(nLine)
        End If
        aafLineX(nLine) = New Single() {nRec1, nRec2}
        aafLineY(nLine) = New Single() {fValue1, fValue2}
        anSigRec(nLine) = nRec1
        anSigDir(nLine) = 0
        nNumLines = nLine + 1
    End Sub

    ''' <summary>
    ''' Plots the first nNumLines lines of the arrays on the price chart, each in its colour, style
    ''' and width; a bar outside a line's span gets no value.
    ''' </summary>
    Friend Sub PlotPriceMultiLine(ByVal oPlot As CSystemPlotBase, ByVal nStartRec As Integer, ByVal nEndRec As Integer, _
                                  ByVal aafLineX()() As Single, ByVal aafLineY()() As Single, ByVal anSigRec() As Integer, ByVal anSigDir() As Short, ByVal nNumLines As Integer, _
                                  ByVal anLineColor() As Integer, ByVal anLineStyle() As enuLineStyle, ByVal anLineWidth() As Short)
        For nLine As Integer = 0 To nNumLines - 1
            Dim afValues(nEndRec) As Single
            For nRec As Integer = 0 To nEndRec
                afValues(nRec) = Single.NaN
            Next
            Dim nFrom As Integer = CInt(aafLineX(nLine)(0)), nTo As Integer = CInt(aafLineX(nLine)(1))
            For nRec As Integer = Math.Max(nFrom, nStartRec) To Math.Min(nTo, nEndRec)
                afValues(nRec) = aafLineY(nLine)(0) + (aafLineY(nLine)(1) - aafLineY(nLine)(0)) * IIf(nTo = nFrom, 0, (nRec - nFrom) / (nTo - nFrom))
            Next
            oPlot.PlotPriceIndicator(nStartRec, nEndRec, afValues, anLineColor(nLine), anLineStyle(nLine), anLineWidth(nLine))
        Next
    End Sub

    ''' <summary>
    ''' Traces how long a step took since nStartTicks.
    ''' </summary>
    Friend Sub TraceTiming(ByVal nStartTicks As Long, ByVal sNotification As String)
        Trace.WriteLine(sNotification & " " & TimeSpan.FromTicks(Now.Ticks - nStartTicks).TotalMilliseconds & " ms")
    End Sub

    ''' <summary>
    ''' Adds parameter sName of type nType and size nSize, bound to column sSourceColumn, to oCommand.
    ''' </summary>
    Friend Sub AddParameter(ByVal oCommand As Common.DbCommand, ByVal sName As String, ByVal nType As DbType, ByVal nSize As Integer, ByVal sSourceColumn As String)
        Dim oParameter As Common.DbParameter = oCommand.CreateParameter()
        oParameter.ParameterName = sName
        oParameter.DbType = nType
        oParameter.Size = nSize
        oParameter.SourceColumn = sSourceColumn
        oCommand.Parameters.Add(oParameter)
    End Sub

End Module
