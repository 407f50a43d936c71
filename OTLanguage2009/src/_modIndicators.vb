Imports System.Runtime.InteropServices
Imports ObroVia
Imports OTIndi2009
Imports Editor

<CLSCompliant(False)> _
Partial Public Module _modIndicators
  ''' <summary>
  ''' Provides for very, very large negative numbers that aren't near the
  ''' IEEE 64-bit floating point minimum value.
  ''' </summary>
  Private Const FLT_FLOOR As Single = -3.4028234663852886E+38

  Private moIndicators As ObroVia.CIndicatorLibBase
  Private moSeasonality As CSeasonalityIndicator = New CSeasonalityIndicator
  Private moNetLongs As CCOTNetLongs = New CCOTNetLongs
  Private moCOTIndex As CCOTIndex = New CCOTIndex
  Private moParamsList As SortedList = New SortedList

  <CLSCompliantAttribute(False)> _
  Public Sub _Initialize(ByVal oIndicators As CIndicatorLibBase)
    Dim sError As String = String.Empty

    Try
      ' Every indicator function below calls through moIndicators, so this must run before any of
      ' them. Until it does, moIndicators is Nothing and each indicator call fails when it
      ' dereferences it.
      moIndicators = oIndicators
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sError)
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & _
        "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sError, False)
    End Try
  End Sub

  <CLSCompliantAttribute(False)> _
  Public Property ParamsInfo(ByVal sKey As String) As ParameterInfo()
    Get
      Dim sError As String = String.Empty
      Dim oInfo() As ParameterInfo

      Try
        ' A key that was never registered gives Nothing rather than an error, so callers must
        ' check for Nothing before using the result.
        If Not moParamsList.ContainsKey(sKey) Then
          oInfo = Nothing
        Else
          ' Only the setter adds entries, so every stored value is a ParameterInfo array and this
          ' cast matches what was stored.
          oInfo = CType(moParamsList(sKey), ParameterInfo())
        End If
      Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sError)
        modOTError.LogError(ex, Err.Number, Err.Description, _
          ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sError, False)
      End Try

      ' If the lookup throws and the filter accepts it, oInfo is never assigned and Nothing is
      ' returned, the same as for an unknown key.
      Return oInfo
    End Get

    Set(ByVal Value As ParameterInfo())
      ' Only the first value set for a key is kept. A later set with the same key is ignored
      ' without any error, so changing a key's parameters means removing or replacing its entry
      ' some other way.
      If Not moParamsList.ContainsKey(sKey) Then moParamsList.Add(sKey, CopyParamInfo(Value))
    End Set
  End Property

  ''' <summary>
  ''' This get property allows native code applications to access the entire Base portion of the environment object.
  ''' </summary>
  <CLSCompliantAttribute(False)> _
  Public ReadOnly Property _IndicatorLibBase() As CIndicatorLibBase
    Get
      Dim sError As String = String.Empty

      Try
        ' If the filter accepts an exception here, the property falls through and returns Nothing.
        Return moIndicators
      Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sError)
        modOTError.LogError(ex, Err.Number, Err.Description, _
          ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sError, False)
      End Try
    End Get
  End Property

  ''' <summary>
  ''' This is an Accumulation/Distribution indicator implementation for
  ''' Money Flow.
  ''' </summary>
  ''' <returns>Price change array</returns>
  <CProperty("AD", "OTIndi2009.CAccumDist", "Indicator", "", "", "H,L,C,V", CProperty.enuLongsShorts.clpLongsShorts)> _
  <COTLanguageFunctions()> _
  Public Function AccumulationDistribution() As Single()
    Dim sError As String = String.Empty

    Try
      ' This overload feeds the current symbol's High, Low, Close and Volume into the array
      ' overload, so both overloads share one failure path.
      AccumulationDistribution = AccumulationDistribution(SymbolData.ArrHigh, _
                                                          SymbolData.ArrLow, _
                                                          SymbolData.ArrClose, _
                                                          SymbolData.ArrVolume)
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sError)
      modOTError.LogError(ex, Err.Number, Err.Description, _
        ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sError, False)
    End Try
  End Function

  ''' <summary>
  ''' This is an Accumulation/Distribution indicator implementation for
  ''' Money Flow.
  ''' </summary>
  ''' <param name="afHigh">High value array for the period.</param>
  ''' <param name="afLow">Low value array for the period.</param>
  ''' <param name="afClose">Closing value array for the period.</param>
  ''' <param name="afVolume">Trading volume array for the period.</param>
  ''' <returns>Price change array</returns>
  <CProperty("AD", "OTIndi2009.CAccumDist", "Indicator", "", "", "H,L,C,V", CProperty.enuLongsShorts.clpLongsShorts)> _
  <COTLanguageFunctions()> _
  Public Function AccumulationDistribution(ByVal afHigh() As Single, _
                                           ByVal afLow() As Single, _
                                           ByVal afClose() As Single, _
                                           ByVal afVolume() As Single) As Single()
    Dim sError As String = String.Empty

    Try
      ' This stays Nothing unless the native call fills it. On failure it is replaced below, so
      ' the caller never receives Nothing from this branch.
      Dim afAD() As Single

      ' The bar count comes from afHigh alone. afLow, afClose and afVolume must each hold at least
      ' that many elements, because no other length is passed.
      If moIndicators.indAccumDist(0, afHigh.Length, afHigh, afLow, afClose, afVolume, afAD) Then
        CIndicatorLib.CleanData(afAD)
      Else
        _SetVBAFailure(True)
        ' On a native failure the result is still one value per input bar, all zeros. For example,
        ' 250 bars gives ReDim afAD(249), which is 250 zeros. Those zeros look the same as real
        ' zero readings, so the failure flag set above is the only signal that something went
        ' wrong. An empty input gives ReDim afAD(-1), which is a zero-length array.
        ReDim afAD(afHigh.Length - 1)
      End If

      ' When an exception is caught, this assignment is skipped and the function returns its
      ' default value, Nothing, not a zero-filled array.
      AccumulationDistribution = afAD
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sError)
      modOTError.LogError(ex, Err.Number, Err.Description, _
        ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sError, False)
    End Try
  End Function

  ''' <summary>
  ''' This function calculates the Accumulation Swing Index.
  ''' </summary>
  ''' <param name="nPeriods">Number of periods for the calculation</param>
  ''' <param name="fLimitMove">Value to consider, if any, as a limit move</param>
  ''' <returns>Indicator output data</returns>
  <CProperty("ASWING", "OTIndi2009.CAccumulationSwingIndex", "Indicator", "", "", "O,H,L,C", CProperty.enuLongsShorts.clpLongsShorts)> _
  <COTLanguageFunctions()> Public Function AccumulationSwingIndex(ByVal nPeriods As Integer, _
                                                                  ByVal fLimitMove As Single) As Single()
    Dim sError As String = String.Empty

    Try
      ' This overload uses the current symbol's Open, High, Low and Close, in that order, which is
      ' the argument order the array overload expects.
      AccumulationSwingIndex = AccumulationSwingIndex(SymbolData.ArrOpen, _
                                                      SymbolData.ArrHigh, _
                                                      SymbolData.ArrLow, _
                                                      SymbolData.ArrClose, _
                                                      nPeriods, _
                                                      fLimitMove)
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sError)
      modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sError, False)
    End Try
  End Function

  ''' <summary>
  ''' This function calculates the Accumulation Swing Index from the given price data.
  ''' </summary>
  ''' <param name="afOpen">Period Open price array</param>
  ''' <param name="afHigh">Period High price array</param>
  ''' <param name="afLow">Period Low price array</param>
  ''' <param name="afClose">Period Close price array</param>
  ''' <param name="nPeriods">Number of periods for the calculation</param>
  ''' <param name="fLimitMove">Value to consider, if any, as a limit move</param>
  ''' <returns>Indicator output data</returns>
  <CProperty("ASWING", "OTIndi2009.CAccumulationSwingIndex", "Indicator", "", "", "O,H,L,C", CProperty.enuLongsShorts.clpLongsShorts)> _
  <COTLanguageFunctions()> Public Function AccumulationSwingIndex(ByVal afOpen() As Single, _
                                                                  ByVal afHigh() As Single, _
                                                                  ByVal afLow() As Single, _
                                                                  ByVal afClose() As Single, _
                                                                  ByVal nPeriods As Integer, _
                                                                  ByVal fLimitMove As Single) As Single()
    Dim sError As String = String.Empty

    Try
      Dim afASI() As Single

      ' The bar count comes from afOpen. The High, Low and Close arrays must be at least as long.
      ' fLimitMove is passed to the library unchanged.
      If moIndicators.indAccumulationSwingIndex(0, afOpen.Length, afOpen, afHigh, afLow, afClose, nPeriods, fLimitMove, afASI) Then
        CIndicatorLib.CleanData(afASI)
      Else
        _SetVBAFailure(True)
        ' The fallback has the same length as afOpen, so the result lines up bar for bar with the
        ' inputs even on failure.
        ReDim afASI(afOpen.Length - 1)
      End If

      AccumulationSwingIndex = afASI
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sError)
      modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sError, False)
    End Try
  End Function

  ''' <summary>
  ''' This function provides for a Welles Wilder ADX implementation.
  ''' </summary>
  ''' <param name="nPeriods">The period to use for Direction, if zero, Period is used</param>
  ''' <returns>Indicator output data</returns>
  <CProperty("ADX", "OTIndi2009.CADX", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.clpLongsShorts)> _
  <COTLanguageFunctions()> Public Function AverageDirectionalMovementIndex(ByVal nPeriods As Integer) As Single()
    Dim sError As String = String.Empty

    Try
      ' This overload uses the current symbol's High, Low and Close data.
      AverageDirectionalMovementIndex = AverageDirectionalMovementIndex(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nPeriods)
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sError)
      modOTError.LogError(ex, Err.Number, Err.Description, _
              ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sError, False)
    End Try
  End Function

  ''' <summary>
  ''' This function provides for a Welles Wilder ADX implementation.
  ''' </summary>
  ''' <param name="afHigh">High value array for the period.</param>
  ''' <param name="afLow">Low value array for the period.</param>
  ''' <param name="afClose">Closing value array for the period.</param>
  ''' <param name="nPeriods">The period to use for Direction, if zero, Period is used</param>
  ''' <returns>Indicator output data</returns>
  <CProperty("ADX", "OTIndi2009.CADX", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.clpLongsShorts)> _
  <COTLanguageFunctions()> Public Function AverageDirectionalMovementIndex(ByVal afHigh() As Single, _
                                                                           ByVal afLow() As Single, _
                                                                           ByVal afClose() As Single, _
                                                                           ByVal nPeriods As Integer) As Single()
    Dim sError As String = String.Empty

    Try
      Dim afADX() As Single
      Dim afAdxR() As Single
      Dim afAdxPlusDi() As Single
      Dim afAdxMinusDi() As Single

      ' indADX fills four series in one pass: ADX, ADX rating, +DI and -DI. Only ADX is kept and
      ' cleaned here. The other three are thrown away, and AverageDirectionalMovementRating
      ' repeats the same native call to get its output.
      If moIndicators.indADX(0, afHigh.Length, afHigh, afLow, afClose, nPeriods, afADX, afAdxR, afAdxPlusDi, afAdxMinusDi) Then
        CIndicatorLib.CleanData(afADX)
      Else
        _SetVBAFailure(True)
        ' The fallback length follows afHigh, matching the count passed to indADX.
        ReDim afADX(afHigh.Length - 1)
      End If

      AverageDirectionalMovementIndex = afADX
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sError)
      modOTError.LogError(ex, Err.Number, Err.Description, _
        ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sError, False)
    End Try
  End Function

  ''' <summary>
  ''' This function provides for a Welles Wilder ADX_R rating.
  ''' </summary>
  ''' <param name="nPeriods">The period to use for Direction, if zero, Period is used</param>
  ''' <returns>Indicator output data</returns>
  <CProperty("ADX_R", "OTIndi2009.CADX", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.clpYoYo)> _
  <COTLanguageFunctions()> Public Function AverageDirectionalMovementRating(ByVal nPeriods As Integer) As Single()
    Dim sError As String = String.Empty

    Try
      ' This overload uses the current symbol's High, Low and Close data.
      AverageDirectionalMovementRating = AverageDirectionalMovementRating(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nPeriods)
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sError)
      modOTError.LogError(ex, Err.Number, Err.Description, _
        ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sError, False)
    End Try
  End Function

  ''' <summary>
  ''' This function provides for a Welles Wilder ADX R implementation.
  ''' </summary>
  ''' <param name="afHigh">High value array for the period.</param>
  ''' <param name="afLow">Low value array for the period.</param>
  ''' <param name="afClose">Closing value array for the period.</param>
  ''' <returns>Indicator output data</returns>
  <CProperty("ADX_R", "OTIndi2009.CADX", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.clpYoYo)> _
  <COTLanguageFunctions()> Public Function AverageDirectionalMovementRating(ByVal afHigh() As Single, _
                                                                            ByVal afLow() As Single, _
                                                                            ByVal afClose() As Single, _
                                                                            ByVal nPeriods As Integer) As Single()
    Dim sError As String = String.Empty

    Try
      Dim afADX() As Single
      Dim afAdxR() As Single
      Dim afAdxPlusDi() As Single
      Dim afAdxMinusDi() As Single

      ' This makes the same indADX call as the ADX function but keeps only the rating series.
      ' CleanData runs on afAdxR alone, so the other outputs are left as the library returned
      ' them.
      If moIndicators.indADX(0, afHigh.Length, afHigh, afLow, afClose, nPeriods, afADX, afAdxR, afAdxPlusDi, afAdxMinusDi) Then
        CIndicatorLib.CleanData(afAdxR)
      Else
        _SetVBAFailure(True)
        ' The fallback length follows afHigh, matching the count passed to indADX.
        ReDim afAdxR(afHigh.Length - 1)
      End If

      AverageDirectionalMovementRating = afAdxR
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sError)
      modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sError, False)
    End Try
  End Function

  ''' <summary>
  ''' This function plots the Aroon Down indicator.
  ''' </summary>
  ''' <param name="nPeriods">Aroon low period</param>
  ''' <returns>Indicator output data</returns>
  <CProperty("AR_DOWN", "OTIndi2009.CAroon", "Indicator", "", "", "C", CProperty.enuLongsShorts.clpShorts)> _
  <COTLanguageFunctions()> Public Function AroonDown(ByVal nPeriods As Integer) As Single()
    Dim sError As String = String.Empty

    Try
      ' This overload works on Close data only.
      AroonDown = AroonDown(SymbolData.ArrClose, nPeriods)
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sError)
      modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sError, False)
    End Try
  End Function

  ''' <summary>
  ''' This function plots the Aroon Down indicator.
  ''' </summary>
  ''' <param name="afData">Period Close price array</param>
  ''' <param name="nPeriods">Aroon low period</param>
  ''' <returns>Indicator output data</returns>
  <CProperty("AR_DOWN", "OTIndi2009.CAroon", "Indicator", "", "", "C", CProperty.enuLongsShorts.clpShorts)> _
  <COTLanguageFunctions()> Public Function AroonDown(ByVal afData() As Single, _
                                                     ByVal nPeriods As Integer) As Single()
    Dim sError As String = String.Empty

    Try
      Dim afArUp() As Single, afArDown() As Single, afArOsc() As Single

      ' Aroon Up, Aroon Down and the oscillator all come from this single call. AroonDown, AroonUp
      ' and AroonOscillator each repeat it and keep a different one of the three outputs.
      If moIndicators.indAroonOscillator(0, _
                                         afData.Length, _
                                         afData, _
                                         nPeriods, _
                                         afArUp, _
                                         afArDown, _
                                         afArOsc) Then
        ' Only the Down series is cleaned, because it is the only one returned.
        CIndicatorLib.CleanData(afArDown)
      Else
        _SetVBAFailure(True)
        ReDim afArDown(afData.Length - 1)
      End If

      AroonDown = afArDown
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sError)
      modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sError, False)
    End Try
  End Function

  ''' <summary>
  ''' This function plots the Aroon Up indicator.
  ''' </summary>
  ''' <param name="nPeriods">Aroon high period</param>
  ''' <returns>Indicator output data</returns>
  <CProperty("AR_UP", "OTIndi2009.CAroon", "Indicator", "", "", "C", CProperty.enuLongsShorts.clpLongs)> _
  <COTLanguageFunctions()> Public Function AroonUp(ByVal nPeriods As Integer) As Single()
    Dim sError As String = String.Empty

    Try
      ' This overload works on Close data only.
      AroonUp = AroonUp(SymbolData.ArrClose, nPeriods)
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sError)
      modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sError, False)
    End Try
  End Function

  ''' <summary>
  ''' This function plots the Aroon Up indicator.
  ''' </summary>
  ''' <param name="afData">Period Close price array</param>
  ''' <param name="nPeriods">Aroon high period</param>
  ''' <returns>Indicator output data</returns>
  <CProperty("AR_UP", "OTIndi2009.CAroon", "Indicator", "", "", "C", CProperty.enuLongsShorts.clpLongs)> _
  <COTLanguageFunctions()> Public Function AroonUp(ByVal afData() As Single, _
                                                   ByVal nPeriods As Integer) As Single()
    Dim sError As String = String.Empty

    Try
      Dim afArUp() As Single, afArDown() As Single, afArOsc() As Single

      ' This is the same three-output call as in AroonDown. This function keeps afArUp.
      If moIndicators.indAroonOscillator(0, _
                                         afData.Length, _
                                         afData, _
                                         nPeriods, _
                                         afArUp, _
                                         afArDown, _
                                         afArOsc) Then
        ' Only the Up series is cleaned, because it is the only one returned.
        CIndicatorLib.CleanData(afArUp)
      Else
        _SetVBAFailure(True)
        ReDim afArUp(afData.Length - 1)
      End If

      AroonUp = afArUp
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sError)
      modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sError, False)
    End Try
  End Function

  ''' <summary>
  ''' This function will calculate the Aroon Oscillator.
  ''' </summary>
  ''' <param name="nPeriods">The period to use to calculate</param>
  ''' <returns>Indicator output data</returns>
  <CProperty("AROSC", "OTIndi2009.CAroonOscillator", "Indicator", "", "", "C", CProperty.enuLongsShorts.clpLongsShorts)> _
  <COTLanguageFunctions()> Public Function AroonOscillator(ByVal nPeriods As Integer) As Single()
    Dim sError As String = String.Empty

    Try
      ' This overload works on Close data only.
      AroonOscillator = AroonOscillator(SymbolData.ArrClose, nPeriods)
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sError)
      modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sError, False)
    End Try
  End Function

  ''' <summary>
  ''' This function will calculate the Aroon Oscillator.
  ''' </summary>
  ''' <param name="afData">Period Close data</param>
  ''' <param name="nPeriods">The period to use to calculate</param>
  ''' <returns>Indicator output data</returns>
  <CProperty("AROSC", "OTIndi2009.CAroonOscillator", "Indicator", "", "", "C", CProperty.enuLongsShorts.clpLongsShorts)> _
  <COTLanguageFunctions()> Public Function AroonOscillator(ByVal afData() As Single, _
                                                           ByVal nPeriods As Integer) As Single()
    Dim sError As String = String.Empty

    Try
      Dim afArUp() As Single, afArDown() As Single, afArOsc() As Single

      ' This is the same three-output call as in AroonDown and AroonUp. This function keeps the
      ' oscillator series.
      If moIndicators.indAroonOscillator(0, _
                                         afData.Length, _
                                         afData, _
                                         nPeriods, _
                                         afArUp, _
                                         afArDown, _
                                         afArOsc) Then
        ' Only the oscillator series is cleaned, because it is the only one returned.
        CIndicatorLib.CleanData(afArOsc)
      Else
        _SetVBAFailure(True)
        ReDim afArOsc(afData.Length - 1)
      End If

      AroonOscillator = afArOsc
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sError)
      modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sError, False)
    End Try
  End Function

  ''' <summary>
  ''' This function will calculate the Balance Of Power (BOP) indicator.
  ''' </summary>
  ''' <param name="nPeriods">The period to use to calculate</param>
  ''' <returns>Indicator output data</returns>
  <CProperty("BOP", "OTIndi2009.CBalanceOfPower", "Indicator", "", "", "O,H,L,C", CProperty.enuLongsShorts.clpLongsShorts)> _
  <COTLanguageFunctions()> Public Function BalanceOfPower(ByVal nPeriods As Integer) As Single()
    Dim sError As String = String.Empty

    Try
      ' This overload uses the current symbol's Open, High, Low and Close data, in the order the
      ' array overload expects.
      BalanceOfPower = BalanceOfPower(SymbolData.ArrOpen, _
                                      SymbolData.ArrHigh, _
                                      SymbolData.ArrLow, _
                                      SymbolData.ArrClose, _
                                      nPeriods)
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sError)
      modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sError, False)
    End Try
  End Function

  ''' <summary>
  ''' This function will calculate the Balance Of Power (BOP) indicator.
  ''' </summary>
  ''' <param name="afOpen">Period Open price array</param>
  ''' <param name="afHigh">Period High price array</param>
  ''' <param name="afLow">Period Low price array</param>
  ''' <param name="afClose">Period Close price array</param>
  ''' <param name="nPeriods">The period to use to calculate</param>
  ''' <returns>Indicator output data</returns>
  <CProperty("BOP", "OTIndi2009.CBalanceOfPower", "Indicator", "", "", "O,H,L,C", CProperty.enuLongsShorts.clpLongsShorts)> _
  <COTLanguageFunctions()> Public Function BalanceOfPower(ByVal afOpen() As Single, _
                                                          ByVal afHigh() As Single, _
                                                          ByVal afLow() As Single, _
                                                          ByVal afClose() As Single, _
                                                          ByVal nPeriods As Integer) As Single()
    Dim sError As String = String.Empty

    Try
      Dim afBop() As Single

      ' The bar count comes from afOpen. The High, Low and Close arrays must be at least as long.
      If moIndicators.indBalanceOfPower(0, afOpen.Length, afOpen, afHigh, afLow, afClose, nPeriods, afBop) Then
        CIndicatorLib.CleanData(afBop)
      Else
        _SetVBAFailure(True)
        ' The fallback length follows afOpen, matching the count passed to the library.
        ReDim afBop(afOpen.Length - 1)
      End If

      BalanceOfPower = afBop
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sError)
      modOTError.LogError(ex, Err.Number, Err.Description, _
              ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sError, False)
    End Try
  End Function

  ''' <summary>
  ''' This function will calculate the Bear Power indicator as described by Dr. Alexander Elder.
  ''' </summary>
  ''' <param name="nPeriods">The number of periods to use for the calculation</param>
  ''' <returns>Indicator output data</returns>
  ''' <remarks>
  ''' Requires: Low and Close data.
  ''' </remarks>
  <CProperty("BEAR", "OTIndi2009.CBearPower", "Indicator", "", "", "L,C", CProperty.enuLongsShorts.clpLongsShorts)> _
  <COTLanguageFunctions()> Public Function BearPower(ByVal nPeriods As Integer) As Single()
    Dim sError As String = String.Empty

    Try
      ' Bear Power needs only Low and Close, so only those two series are passed on.
      BearPower = BearPower(SymbolData.ArrLow, SymbolData.ArrClose, nPeriods)
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sError)
      modOTError.LogError(ex, Err.Number, Err.Description, _
          ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sError, False)
    End Try
  End Function

  ''' <summary>
  ''' This function will calculate the Bear Power indicator as described by Dr. Alexander Elder.
  ''' </summary>
  ''' <param name="afLow">Period Low price array</param>
  ''' <param name="afClose">Period Close price array</param>
  ''' <param name="nPeriods">The number of periods to use for the calculation</param>
  ''' <returns>Indicator output data</returns>
  ''' <remarks>
  ''' Requires: Low and Close data.
  ''' </remarks>
  <CProperty("BEAR", "OTIndi2009.CBearPower", "Indicator", "", "", "L,C", CProperty.enuLongsShorts.clpLongsShorts)> _
  <COTLanguageFunctions()> Public Function BearPower(ByVal afLow() As Single, _
                                                     ByVal afClose() As Single, _
                                                     ByVal nPeriods As Integer) As Single()
    Dim sError As String = String.Empty

    Try
      Dim afBearPower() As Single

      ' The bar count comes from afLow, so afClose must be at least as long.
      If moIndicators.indBearPower(0, afLow.Length, afLow, afClose, nPeriods, afBearPower) Then
        CIndicatorLib.CleanData(afBearPower)
      Else
        _SetVBAFailure(True)
        ' The fallback length follows afLow, matching the count passed to the library.
        ReDim afBearPower(afLow.Length - 1)
      End If

      BearPower = afBearPower
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sError)
      modOTError.LogError(ex, Err.Number, Err.Description, _
          ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sError, False)
    End Try
  End Function

  ''' <summary>
  ''' This function calculates Beta against a reference symbol.
  ''' </summary>
  ''' <param name="nPeriods">Number of periods to calculate over</param>
  ''' <param name="sRefSymbol">Reference symbol whose Close data is compared</param>
  ''' <returns>Indicator output data</returns>
  <CProperty("BETA", "OTIndi2009.CBeta", "Indicator", "", "", "", CProperty.enuLongsShorts.clpLongsShorts)> _
  <COTLanguageFunctions()> Public Function Beta(ByVal nPeriods As Integer, _
                                                ByVal sRefSymbol As String) As Single()
    Dim sError As String = String.Empty

    Try
      ' The symbol's own Close series is compared with the reference symbol's Close series.
      Beta = Beta(SymbolData.ArrClose, nPeriods, sRefSymbol)
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sError)
      modOTError.LogError(ex, Err.Number, Err.Description, _
                    ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sError, False)
    End Try
  End Function

  ''' <summary>
  ''' This function calculates Beta against a reference symbol.
  ''' </summary>
  ''' <param name="afData">Period Close price array</param>
  ''' <param name="nPeriods">Number of periods to calculate over</param>
  ''' <param name="sRefSymbol">Reference symbol whose Close data is compared</param>
  ''' <returns>Indicator output data</returns>
  <CProperty("BETA", "OTIndi2009.CBeta", "Indicator", "", "", "", CProperty.enuLongsShorts.clpLongsShorts)> _
  <COTLanguageFunctions()> Public Function Beta(ByVal afData() As Single, _
                                                ByVal nPeriods As Integer, _
                                                ByVal sRefSymbol As String) As Single()
    Dim sError As String = String.Empty

    Try
      Dim afBeta() As Single

      ' The bar count comes from afData alone. The reference symbol's Close array, fetched here on
      ' every call, is passed with that same count, so it must cover at least as many bars as
      ' afData.
      If moIndicators.indBeta(0, afData.Length, nPeriods, afData, _
                              GetClose(sRefSymbol), afBeta) Then
        CIndicatorLib.CleanData(afBeta)
      Else
        _SetVBAFailure(True)
        ' The fallback length follows afData, not the reference series, so the output always lines
        ' up with the symbol being tested.
        ReDim afBeta(afData.Length - 1)
      End If

      Beta = afBeta
    Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sError)
      modOTError.LogError(ex, Err.Number, Err.Description, _
              ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sError, False)
    End Try
  End Function

End Module
