' Computes the indWILLR series from the data provider's high, low and close arrays, using the
' first parameter as the period. Plot draws it as a full-pane indicator with fixed -20 and -80
' reference lines, and GetEntryFilterData returns it as entry-filter data. Both make the same
' library call and neither checks the period; that rule lives only in ValidParameters. Each member
' catches an exception only when modOTError.FilterNativeException accepts it, and then logs it
' instead of rethrowing.
Option Strict Off
Option Explicit On

Imports System
Imports System.Collections
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports ObroVia
Imports BradaTia

Public NotInheritable Class CWILLR
  Inherits CIndicatorBase
  Public Overrides Sub Plot(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotExBase, ByVal oSignals As CVoteLineBase)

    Dim sFuncName As String = String.Empty

    Try

      Dim afData() As Single
      Dim afLinefeed(1) As Single
      Dim asLine(1) As String

      With oDP
        ' The library fills afData over records 0 through NumRec. When it returns False, nothing
        ' is drawn, not even the reference lines.
        If oIndicators.indWILLR(0, .NumRec, .ArrHigh, .ArrLow, .ArrClose, mafParamValue(0), afData) Then
          oPlot.PlotFullIndicator(0, .NumRec - 1, afData, manLineColor(0), manLineStyle(0), manLineWidth(0), afData, afData)
          ' The two arrays pair by index: slot 0 holds the -20 level and its label, and slot 1
          ' holds the -80 level. The count of 2 passed below must match their length.
          afLinefeed(1) = -80
          afLinefeed(0) = -20
          asLine(1) = "-80"
          asLine(0) = "-20"
          oPlot.PlotFullScaleCustom(2, afLinefeed, asLine, afData, afData, False, oPlot.Palette(enuPCDPalette.MONOCHROME))
        End If

      End With


    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sFuncName)
      ' Exceptions the filter rejects propagate to the caller. Accepted ones are logged, and Plot
      ' then just returns.
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFuncName, False)

    End Try
  End Sub

  Public Overrides Function ValidParameters(ByRef sErrorDescription As String) As Boolean

    Dim sFuncName As String = String.Empty

    Try

      ' A Boolean function that exits early returns False. A period of 1 therefore yields False
      ' together with this message.
      If (mafParamValue(0) < 2) Then
        sErrorDescription = "Periods cannot be less than two (2)."
        Exit Function
      End If

      ValidParameters = True

    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sFuncName)
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFuncName, False)

    End Try


  End Function

  Public Overrides Function GetEntryFilterData(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByRef afLongIndicator() As Single, ByRef afShortIndicator() As Single, ByRef bSeperateArrays As Boolean) As Boolean

    Dim sFuncName As String = String.Empty

    Try

      With oDP
        GetEntryFilterData = oIndicators.indWILLR(0, .NumRec, .ArrHigh, .ArrLow, .ArrClose, mafParamValue(0), afLongIndicator)
        If GetEntryFilterData Then
          ' Array assignment copies the reference, so the long and short outputs share one array.
          ' That is why bSeperateArrays is False: one series serves both sides.
          afShortIndicator = afLongIndicator
        End If
        bSeperateArrays = False
      End With

    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sFuncName)
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFuncName, False)

    End Try

  End Function

End Class
