Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ObroVia

''' <summary>
''' Floor pivot levels drawn on price: each bar gets the level worked from the previous bar's
''' high, low and close. Parameter 0 is the level: 0 pivot, 1 R1, 2 S1, 3 R2, 4 S2, 5 R3 (the script
''' functions fold level 6 onto 0).
''' </summary>
Public Class CFloorPivot
  Inherits CIndicatorBase

  Public Sub New()
    manParamType(0) = enuParamType.enuParamTypeInteger
  End Sub

  ''' <summary>
  ''' One floor pivot level from a period's high, low and close.
  ''' </summary>
  Friend Shared Function Level(ByVal fHigh As Single, ByVal fLow As Single, ByVal fClose As Single, ByVal nLevel As Integer) As Single
    Dim fPivot As Single = (fHigh + fLow + fClose) / 3

    Select Case nLevel
      Case 1 : Return 2 * fPivot - fLow
      Case 2 : Return 2 * fPivot - fHigh
      Case 3 : Return fPivot + (fHigh - fLow)
      Case 4 : Return fPivot - (fHigh - fLow)
      Case 5 : Return fHigh + 2 * (fPivot - fLow)
      Case Else : Return fPivot
    End Select
  End Function

  Public Overrides Sub Plot(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotExBase, ByVal oSignals As CVoteLineBase)
    Dim sFuncName As String = String.Empty
    Dim afData() As Single

    Try
      ' The first bar has no previous bar, so the line starts at the second.
      If oDP.NumRec > 1 AndAlso GetEntryFilterData(oDP, oIndicators, afData, afData, False) Then
        oPlot.PlotPriceIndicator(1, oDP.NumRec - 1, afData, manLineColor(0), manLineStyle(0), manLineWidth(0))
      End If
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sFuncName)
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFuncName, False)
    End Try
  End Sub

  Public Overrides Function ValidParameters(ByRef sErrorDescription As String) As Boolean
    If mafParamValue(0) < 0 Or mafParamValue(0) > 5 Then
      sErrorDescription = "Level must be from zero (0) to five (5)."
      Return False
    End If
    Return True
  End Function

  Public Overrides Function GetEntryFilterData(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByRef afLongIndicator() As Single, ByRef afShortIndicator() As Single, ByRef bSeperateArrays As Boolean) As Boolean
    Dim afHigh() As Single = oDP.ArrHigh()
    Dim afLow() As Single = oDP.ArrLow()
    Dim afClose() As Single = oDP.ArrClose()
    Dim afLevel(oDP.NumRec - 1) As Single
    Dim lRec As Integer

    For lRec = 1 To oDP.NumRec - 1
      afLevel(lRec) = Level(afHigh(lRec - 1), afLow(lRec - 1), afClose(lRec - 1), CInt(mafParamValue(0)))
    Next

    afLongIndicator = afLevel
    afShortIndicator = afLevel
    bSeperateArrays = False
    Return True
  End Function

End Class
