Option Strict Off
Option Explicit On

Imports ObroVia

''' <summary>
''' The script's environment: the current symbol's series, the failure flag the functions set,
''' and the way plug-in indicators are created.
''' </summary>
<CLSCompliant(False)> _
Public Module _modMain

  ''' <summary>
  ''' Creates a plottable (indicator, stop...) from its ProgID.
  ''' </summary>
  Public Delegate Function delCreatePlottable(ByVal sProgID As String) As Object

  ''' <summary>
  ''' The current symbol's series; the script host sets it before a script runs.
  ''' </summary>
  Public SymbolData As CNSDPBase

  ''' <summary>
  ''' The host may point this at its own factory; by default the ProgID is created as COM would.
  ''' </summary>
  Public gdelCreatePlottable As delCreatePlottable = AddressOf CreatePlottable

  Private mbVBAFailure As Boolean

  ''' <summary>
  ''' Marks (or clears) that a function could not compute its result.
  ''' </summary>
  Public Sub _SetVBAFailure(ByVal bFailure As Boolean)
    mbVBAFailure = bFailure
  End Sub

  Public Function _GetVBAFailure() As Boolean
    Return mbVBAFailure
  End Function

  Private Function CreatePlottable(ByVal sProgID As String) As Object
    Return CreateObject(sProgID)
  End Function

  ''' <summary>
  ''' Closes of another symbol, one per bar of the current symbol: the reference's close on the
  ''' same date, else its last close before it (0 before its first bar).
  ''' </summary>
  Public Function GetClose(ByVal sSymbol As String) As Single()
    Dim afClose(SymbolData.NumRec - 1) As Single
    Dim adDate() As Date = SymbolData.ArrDate()
    Dim oRef As CNSDPBase
    Dim nRef As Integer = 0
    Dim n As Integer

    With SymbolData
      oRef = .GetDPEx(sSymbol, .Country, .Exchange, .SymbolType, .Periodicity, .Compression)
    End With
    If oRef Is Nothing OrElse oRef.NumRec = 0 Then
      _SetVBAFailure(True)
      Return afClose
    End If

    For n = 0 To SymbolData.NumRec - 1
      ' Both series are in date order, so the reference is walked once.
      Do While nRef < oRef.NumRec AndAlso oRef.Date(nRef) <= adDate(n)
        nRef += 1
      Loop
      If nRef > 0 Then afClose(n) = oRef.Close(nRef - 1)
    Next
    Return afClose
  End Function

  ''' <summary>
  ''' A copy of a parameter list, so later changes to the caller's array don't reach the stored one.
  ''' </summary>
  Public Function CopyParamInfo(ByVal atParam() As _modIndicators.ParameterInfo) As _modIndicators.ParameterInfo()
    Return CType(atParam.Clone(), _modIndicators.ParameterInfo())
  End Function

End Module
