' Computes the indZeroLagExponentialMovingAverage of closing prices, using the first parameter as
' the period. Plot overlays the result on the price chart, and GetEntryFilterData returns it as
' entry-filter data. Both make the same library call, and the lower bound of 1 on the period is
' enforced only in ValidParameters. Errors pass through modOTError's native-exception filter and
' are logged rather than rethrown.
Option Strict Off
Option Explicit On

Imports System
Imports System.Collections
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports ObroVia
Imports BradaTia

Public NotInheritable Class CZeroLagExpMovAvg
  Inherits CIndicatorBase
  Public Overrides Sub Plot(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotExBase, ByVal oSignals As CVoteLineBase)

    Dim sFuncName As String = String.Empty

    Try

      Dim afData() As Single

      With oDP
        ' Only the close series is used. PlotPriceIndicator draws the result on the price scale
        ' over indices 0 to NumRec - 1, and a False result from the library skips drawing.
        If oIndicators.indZeroLagExponentialMovingAverage(0, .NumRec, .ArrClose, mafParamValue(0), afData) Then
          oPlot.PlotPriceIndicator(0, .NumRec - 1, afData, manLineColor(0), manLineStyle(0), manLineWidth(0))
        End If
      End With


    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sFuncName)
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFuncName, False)

    End Try

  End Sub

  Public Overrides Function ValidParameters(ByRef sErrorDescription As String) As Boolean

    Dim sFuncName As String = String.Empty

    Try

      ' Periods of 1 or more pass. Anything lower sets the message and leaves the default False
      ' return.
      If (mafParamValue(0) < 1) Then
        sErrorDescription = "Periods cannot be less than one (1)."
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
        ' The library call's result is both the return value and the success flag. On failure,
        ' afShortIndicator is left untouched.
        GetEntryFilterData = oIndicators.indZeroLagExponentialMovingAverage(0, .NumRec, .ArrClose, mafParamValue(0), afLongIndicator)

        If GetEntryFilterData Then
          ' Both outputs now reference the same array, so a caller changing one changes the other.
          afShortIndicator = afLongIndicator
        End If

        bSeperateArrays = False
      End With

    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sFuncName)
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sFuncName, False)

    End Try

  End Function

End Class
