Option Strict Off
Option Explicit On

''' <summary>
''' The indicator library that scripts, strategies and chart indicators are handed. It computes in
''' Visual Basic through CIndicatorLibBase; the native OTIndi2009.dll entry points in modMain are not
''' called.
''' </summary>
Public Class CIndicatorLib
  Inherits ObroVia.CIndicatorLibBase

  ''' <summary>
  ''' Makes a result safe to plot and compute with: values that are not numbers or are infinite (a
  ''' logarithm of a negative value, a division by zero) become 0.
  ''' </summary>
  Public Shared Sub CleanData(ByRef afData() As Single)
    For i As Integer = 0 To afData.Length - 1
      If Single.IsNaN(afData(i)) OrElse Single.IsInfinity(afData(i)) Then afData(i) = 0
    Next
  End Sub

End Class
