Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices
Imports ObroVia

Public Module modRTFilters
	'provide a HighGapFilter, which is the only filter calculated on the higher timepositions of the HTF (15m or Daily)
	'provide a R2V filter, which uses the range information of 1Hr
	'--------------------------------------------------------------
	Function GetRTFilters(lEndRec As Integer, oDP As CNSDPBase, oIndicators As CIndicatorLibBase, _
					ByRef afHighGapFilter() As Single, ByRef afR2V() As Single) As Boolean

		Const LOOKBACK_PERIOD As Integer = 12
		Dim afBarHigherATR() As Single	'this hack is needed when the HTF = 1D and Dataprovider is on 15minutes
		Dim afHighestHigh() As Single
		Dim afLowestLow() As Single
		Dim afHumpsHH() As Single
		Dim afHumpsLL() As Single
		Dim afHumpAverage() As Single
		Dim lInd As Integer
		Dim sInfo As String : sInfo = String.Empty
		'=================================

		Try
			'Set references and initialize the Array buffers
			ReDim afBarHigherATR(lEndRec)
			' Every buffer holds indexes 0 to lEndRec, which is why each indicator call gets count
			' lEndRec + 1.
			ReDim afHighGapFilter(lEndRec)
			ReDim afHighestHigh(lEndRec)
			ReDim afLowestLow(lEndRec)
			ReDim afHumpsHH(lEndRec)
			ReDim afHumpsLL(lEndRec)
			ReDim afHumpAverage(lEndRec)
			ReDim afR2V(lEndRec)

			'calculate a R2V and a high-gap filter
			If Not oIndicators.indHighestHigh(0, lEndRec + 1, oDP.ArrHigh(), LOOKBACK_PERIOD, afHighestHigh) Then Return False
			If Not oIndicators.indLowestLow(0, lEndRec + 1, oDP.ArrLow(), LOOKBACK_PERIOD, afLowestLow) Then Return False
			For lInd = 0 To lEndRec
				afHumpsLL(lInd) = oDP.ArrHigh(lInd) - oDP.ArrLow(lInd)
			Next
			If Not oIndicators.indSimpleMovAvg(0, lEndRec + 1, afHumpsLL, LOOKBACK_PERIOD, afHumpAverage) Then Return False

			' Starts at 1 because the gap needs the previous close, so bar 0 keeps gap flag 0 and
			' R2V 0.
			For lInd = 1 To lEndRec
				' Gap in either direction: open 105 after close 100 with ATR 2 gives 5 > 4, flag
				' 1.
				If Math.Abs(oDP.ArrOpen(lInd) - oDP.ArrClose(lInd - 1)) > oDP.ATREx(lInd, 14) * 2 Then
					afBarHigherATR(lInd) = 1
				Else
					afBarHigherATR(lInd) = 0
				End If
				' A zero average range would divide by zero, so R2V stays 0 there.
				If afHumpAverage(lInd) <> 0 Then
					' For example, high 110, low 100 and average range 2 give 5.
					afR2V(lInd) = (afHighestHigh(lInd) - afLowestLow(lInd)) / afHumpAverage(lInd)
				End If
			Next

			If Not oIndicators.indHighestHigh(0, lEndRec + 1, afBarHigherATR, LOOKBACK_PERIOD, afHighGapFilter) Then Return False

			Return True
		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sInfo)
			LogError(ex, Err.Number, Err.Description, String.Concat(ex.StackTrace, ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine, sInfo), False)
		End Try
	End Function
End Module
