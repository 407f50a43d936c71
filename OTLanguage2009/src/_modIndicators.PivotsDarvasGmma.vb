Imports ObroVia
Imports Editor

Partial Public Module _modIndicators
    ''' <summary>
    ''' Every function in this module has the same shape: convert the arguments to Single, pass them
    ''' to PluginData or IndicatorData, and log and swallow any exception the filter accepts. A
    ''' swallowed exception leaves the function's return value unassigned, so the script receives
    ''' Nothing rather than an empty array.
    ''' </summary>
    <CProperty("TB", "OTTrendBreak2009.CTBIndicator", "Plugins", , , , CProperty.enuLongsShorts.Longs), COTLanguageFunctionsAttribute()> _
    Public Function TrendBreak(ByVal nPeriod As Integer) As Single()
        ' Starts empty and is handed to the filter in the Catch clause, then appended to the
        ' logged stack text. The filter runs before the stack unwinds, so the exception pointers
        ' it reads still describe the faulting frame. Exceptions for which the filter returns
        ' False are not caught here and propagate to the script caller.
        Dim strNativeException As String = String.Empty
        Try
            ' CSng is exact for Integer periods only up to 16777216. Above that, neighbouring
            ' values such as 16777217 round to the same Single and reach the plugin as 16777216.
            TrendBreak = PluginData("TB Indicator", True, CSng(nPeriod))
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeException)
            ' Inside a VB Catch block the Err object is filled from ex, so Err.Number and
            ' Err.Description describe the same exception as ex.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' PriceRetracement is registered as PRT against the CPriceRetracement class in the Plugins
    ''' group and marked Longs. Its name and class both differ from the Retracement entry below, so
    ''' the two are listed separately.
    ''' </summary>
    <CProperty("PRT", "TradabilityIndex2009.CPriceRetracement", "Plugins", , , , CProperty.enuLongsShorts.Longs), COTLanguageFunctionsAttribute()> _
     Public Function PriceRetracement(ByVal nPoint As Integer, ByVal nPriceType As Integer) As Single()
        ' This is a local that is reset to an empty string on each call, so native detail captured
        ' during one failed call can never appear in the log of a later call.
        Dim strNativeException As String = String.Empty
        Try
            ' nPoint is sent first and nPriceType second, each as a whole-number Single. For
            ' example, PriceRetracement(2, 1) reaches the plugin as 2.0 followed by 1.0.
            PriceRetracement = PluginData("Price Retracement", True, CSng(nPoint), CSng(nPriceType))
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeException)
            ' The logged text is the managed stack trace, a blank line, the heading line, and then
            ' whatever the filter wrote into strNativeException. If the filter wrote nothing, the
            ' section after the heading is empty.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' Retracement is registered as RET against CRetracement. This is a different class from
    ''' PriceRetracement's, although both functions reach PluginData with two whole-number values.
    ''' </summary>
    <CProperty("RET", "TradabilityIndex2009.CRetracement", "Plugins", , , , CProperty.enuLongsShorts.Longs), COTLanguageFunctionsAttribute()> _
    Public Function Retracement(ByVal nTerm As Integer, ByVal nPoint As Integer) As Single()
        Dim strNativeException As String = String.Empty
        Try
            ' Values are positional. nTerm goes before nPoint here, while PriceRetracement sends
            ' nPoint first, so reordering the parameters changes what the plugin reads.
            Retracement = PluginData("Retracement", True, CSng(nTerm), CSng(nPoint))
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' TradabilityIndex is registered as TI against CTradabilityIndex. The plugin name it uses in
    ''' the call, "Tradability Index Filter", is longer than the attribute name, so the two strings
    ''' are not interchangeable.
    ''' </summary>
    <CProperty("TI", "TradabilityIndex2009.CTradabilityIndex", "Plugins", , , , CProperty.enuLongsShorts.Longs), COTLanguageFunctionsAttribute()> _
    Public Function TradabilityIndex(ByVal nLookbackPeriod As Integer, ByVal nShortPeriod As Integer, ByVal nLongPeriod As Integer, ByVal fTILevel As Single) As Single()
        Dim strNativeException As String = String.Empty
        Try
            ' The three periods are converted with CSng, but fTILevel is already Single and is
            ' sent unchanged as the fourth value. For example, TradabilityIndex(20, 5, 30, 0.5)
            ' reaches the plugin as 20, 5, 30 and 0.5 in that order.
            TradabilityIndex = PluginData("Tradability Index Filter", True, CSng(nLookbackPeriod), CSng(nShortPeriod), CSng(nLongPeriod), fTILevel)
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' KnowSureThing is registered as KST against CIndKnowSureThing. The histogram variant below
    ''' uses its own class and plugin name, so changing one entry does not affect the other.
    ''' </summary>
    <CProperty("KST", "OTPring2009.CIndKnowSureThing", "Plugins", , , , CProperty.enuLongsShorts.Longs), COTLanguageFunctionsAttribute()> _
    Public Function KnowSureThing(ByVal nROCPeriod1 As Integer, ByVal nROCPeriod2 As Integer, ByVal nROCPeriod3 As Integer, ByVal nROCPeriod4 As Integer, ByVal nSMAPeriod1 As Integer, ByVal nSMAPeriod2 As Integer) As Single()
        Dim strNativeException As String = String.Empty
        Try
            ' The four nROCPeriod values go first and the two nSMAPeriod values follow, which
            ' makes exactly six values. Because the plugin reads them by position, swapping, for
            ' example, nROCPeriod4 and nSMAPeriod1 would silently change the result.
            KnowSureThing = PluginData("Know Sure Thing", True, CSng(nROCPeriod1), CSng(nROCPeriod2), CSng(nROCPeriod3), CSng(nROCPeriod4), CSng(nSMAPeriod1), CSng(nSMAPeriod2))
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' KnowSureThingHistogram is registered as KSTH against CIndKnowSureThingHistogram and takes
    ''' eight Integer parameters, all of which are forwarded.
    ''' </summary>
    <CProperty("KSTH", "OTPring2009.CIndKnowSureThingHistogram", "Plugins", , , , CProperty.enuLongsShorts.Longs), COTLanguageFunctionsAttribute()> _
    Public Function KnowSureThingHistogram(ByVal nROCPeriod1 As Integer, ByVal nROCPeriod2 As Integer, ByVal nROCPeriod3 As Integer, ByVal nROCPeriod4 As Integer, ByVal nSMAPeriod1 As Integer, ByVal nSMAPeriod2 As Integer, ByVal nHistPeriod1 As Integer, ByVal nHistPeriod2 As Integer) As Single()
        Dim strNativeException As String = String.Empty
        Try
            ' Sends the same six values as KnowSureThing in the same order, followed by the two
            ' histogram periods.
            KnowSureThingHistogram = PluginData("Know Sure Thing Histogram", True, CSng(nROCPeriod1), CSng(nROCPeriod2), CSng(nROCPeriod3), CSng(nROCPeriod4), CSng(nSMAPeriod1), CSng(nSMAPeriod2), CSng(nHistPeriod1), CSng(nHistPeriod2))
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeException, False)
        End Try
    End Function

#Region "GMMA"
    ''' <summary>
    ''' GAMSOscillator takes no parameters, so each call hands PluginData only the plugin name and
    ''' the True flag. Every call therefore makes an identical request.
    ''' </summary>
    <CProperty("GAMSOsc", "OTGMMA2009.CGAMSOInd", "Plugins", , , , CProperty.enuLongsShorts.Longs), COTLanguageFunctionsAttribute()> _
    Public Function GAMSOscillator() As Single()
        Dim strNativeException As String = String.Empty
        Try
            GAMSOscillator = PluginData("GAMS Oscillator", True)
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' GASeparation is registered as GASep against CGASepInd, with three Integer periods.
    ''' </summary>
    <CProperty("GASep", "OTGMMA2009.CGASepInd", "Plugins", , , , CProperty.enuLongsShorts.Longs), COTLanguageFunctionsAttribute()> _
    Public Function GASeparation(ByVal nPeriod1 As Integer, ByVal nPeriod2 As Integer, ByVal nPeriod3 As Integer) As Single()
        Dim strNativeException As String = String.Empty
        Try
            ' The periods are forwarded in declaration order, each converted to Single. For
            ' example, GASeparation(3, 5, 8) sends 3.0, 5.0 and 8.0.
            GASeparation = PluginData("GA Separation", True, CSng(nPeriod1), CSng(nPeriod2), CSng(nPeriod3))
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' GMMADivergence_Upper is registered as GMMAD_Upper against CGMMADInd. GMMADivergence_Lower
    ''' names the same class under GMMAD_Lower, so both entries lead to one class.
    ''' </summary>
    <CProperty("GMMAD_Upper", "OTGMMA2009.CGMMADInd", "Plugins", , , , CProperty.enuLongsShorts.Shorts), COTLanguageFunctionsAttribute()> _
    Public Function GMMADivergence_Upper() As Single()
        Dim strNativeException As String = String.Empty
        Try
            GMMADivergence_Upper = PluginData("GMMAD Indicator", True)
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' Upper and Lower use the same plugin name and the same settings, so the Boolean passed to
    ''' PluginData is the only thing that selects which series comes back. Their attributes also
    ''' differ, with Shorts for Upper and Both here.
    ''' </summary>
    <CProperty("GMMAD_Lower", "OTGMMA2009.CGMMADInd", "Plugins", , , , CProperty.enuLongsShorts.Both), COTLanguageFunctionsAttribute()> _
    Public Function GMMADivergence_Lower() As Single()
        Dim strNativeException As String = String.Empty
        Try
            GMMADivergence_Lower = PluginData("GMMAD Indicator", False)
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' GMMAOscillator is registered as GMMAOsc. The class name is used exactly as written, and any
    ''' change to its spelling would change the class the attribute names.
    ''' </summary>
    <CProperty("GMMAOsc", "OTGMMA2009.CGMMAOscilattor", "Plugins", , , , CProperty.enuLongsShorts.Longs), COTLanguageFunctionsAttribute()> _
    Public Function GMMAOscillator(ByVal nPeriod As Integer) As Single()
        Dim strNativeException As String = String.Empty
        Try
            ' The single period goes through CSng, so GMMAOscillator(12) sends 12.0 with the True
            ' flag.
            GMMAOscillator = PluginData("GMMA Oscillator", True, CSng(nPeriod))
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' Unlike most entries here, this attribute leaves its third argument empty instead of giving
    ''' "Plugins". That slot therefore takes whatever default CProperty declares for it.
    ''' </summary>
    <CProperty("GMMA", "OTGMMA2009.CGMMAInd", , , , , CProperty.enuLongsShorts.Longs), COTLanguageFunctionsAttribute()> _
    Public Function GMMA() As Single()
        Dim strNativeException As String = String.Empty
        Try
            ' Like GAMSOscillator, this passes only a name and True, so every call makes the same
            ' request.
            GMMA = PluginData("GMMA", True)
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeException, False)
        End Try
    End Function

#End Region

#Region "Darvas Box"
    ''' <summary>
    ''' DarvasNirvana also leaves the third attribute slot empty, as do DarvasClassic and
    ''' DarvasClassicSR below. The two separate resistance and support entries give "Plugins".
    ''' </summary>
    <CProperty("DarvasNirvana", "OTDBox2009.CDANInd", , , , , CProperty.enuLongsShorts.Longs), COTLanguageFunctionsAttribute()> _
    Public Function DarvasNirvana(ByVal fWarningLinePercent As Single) As Single()
        Dim strNativeException As String = String.Empty
        Try
            ' fWarningLinePercent is already Single and goes through without conversion.
            ' Fractional values such as 2.5 therefore reach the plugin intact, unlike the Integer
            ' parameters elsewhere, which can only carry whole numbers.
            DarvasNirvana = PluginData("Darvas Box Nirvana", True, fWarningLinePercent)
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' DarvasClassic has the same shape as DarvasNirvana. Only the class in the attribute and the
    ''' plugin name differ.
    ''' </summary>
    <CProperty("DarvasClassic", "OTDBox2009.CDARInd", , , , , CProperty.enuLongsShorts.Longs), COTLanguageFunctionsAttribute()> _
    Public Function DarvasClassic(ByVal fWarningLinePercent As Single) As Single()
        Dim strNativeException As String = String.Empty
        Try
            ' This call sends True, whereas DarvasBoxClassicResistance and DarvasBoxClassicSupport
            ' send False along with their own plugin names.
            DarvasClassic = PluginData("Darvas Box Classic", True, fWarningLinePercent)
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' DarvasClassicSR is registered as DBCSR against CDSRInd. The class names of the separate
    ''' resistance and support entries extend that same name.
    ''' </summary>
    <CProperty("DBCSR", "OTDBox2009.CDSRInd", , , , , CProperty.enuLongsShorts.Longs), COTLanguageFunctionsAttribute()> _
    Public Function DarvasClassicSR(ByVal fWarningLinePercent As Single) As Single()
        Dim strNativeException As String = String.Empty
        Try
            ' VB string literals have no escape sequences, so the backslash is a literal character
            ' in the name handed to PluginData.
            DarvasClassicSR = PluginData("Darvas Box Classic Support\Resistance", True, fWarningLinePercent)
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeException, False)
        End Try
    End Function

    <CProperty("DBCR", "OTDBox2009.CDSRIndResistance", "Plugins", , , , CProperty.enuLongsShorts.Longs), COTLanguageFunctionsAttribute()> _
    Public Function DarvasBoxClassicResistance(ByVal fWarningLinePercent As Single) As Single()
        Dim strNativeException As String = String.Empty
        Try
            ' This uses the False flag together with the warning-line percentage. The plugin name
            ' is the only thing that separates this call from the support call below.
            DarvasBoxClassicResistance = PluginData("Darvas Box Classic Resistance", False, fWarningLinePercent)
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeException, False)
        End Try
    End Function

    <CProperty("DBCS", "OTDBox2009.CDSRIndSupport", "Plugins", , , , CProperty.enuLongsShorts.Longs), COTLanguageFunctionsAttribute()> _
    Public Function DarvasBoxClassicSupport(ByVal fWarningLinePercent As Single) As Single()
        Dim strNativeException As String = String.Empty
        Try
            ' The call is the same as the resistance function apart from the plugin name, so
            ' DarvasBoxClassicSupport(3) and DarvasBoxClassicResistance(3) differ only in which
            ' name PluginData receives.
            DarvasBoxClassicSupport = PluginData("Darvas Box Classic Support", False, fWarningLinePercent)
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeException, False)
        End Try
    End Function
#End Region

#Region "FVE Oscillator"
    ''' <summary>
    ''' FVEOscillator is registered as FVEO against CFVEOscillator, with a single Integer period.
    ''' </summary>
    <CProperty("FVEO", "OTFVE2009.CFVEOscillator", "Plugins", , , , CProperty.enuLongsShorts.Longs), COTLanguageFunctionsAttribute()> _
    Public Function FVEOscillator(ByVal nPeriods As Integer) As Single()
        Dim strNativeException As String = String.Empty
        Try
            ' This sends the False flag and one period. For example, FVEOscillator(22) passes
            ' 22.0.
            FVEOscillator = PluginData("FVE Oscillator", False, CSng(nPeriods))
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeException, False)
        End Try
    End Function
#End Region

#Region "Woodie's CCI"
    ''' <summary>
    ''' WoodiesCCI is registered against CWoodiesCCI with four Integer periods, and all of them are
    ''' forwarded.
    ''' </summary>
    <CProperty("WoodiesCCI", "OTWoodiesCCI2009.CWoodiesCCI", "Plugins", , , , CProperty.enuLongsShorts.Longs), COTLanguageFunctionsAttribute()> _
    Public Function WoodiesCCI(ByVal nCCIPeriods As Integer, ByVal nTrendPeriods As Integer, ByVal nLSMAPeriods As Integer, ByVal nTCCIPeriods As Integer) As Single()
        Dim strNativeException As String = String.Empty
        Try
            ' The order is nCCIPeriods, nTrendPeriods, nLSMAPeriods, nTCCIPeriods. The plugin
            ' reads them by position, so this order must match what it expects.
            WoodiesCCI = PluginData("Woodies CCI", False, CSng(nCCIPeriods), CSng(nTrendPeriods), CSng(nLSMAPeriods), CSng(nTCCIPeriods))
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeException, False)
        End Try
    End Function

#End Region

#Region "Floor Pivot"
    ''' <summary>
    ''' This attribute gives no class name, and puts "Indicator" and "0" where the plugin entries
    ''' give "Plugins" and nothing. That matches the call below, which goes through IndicatorData
    ''' instead of PluginData.
    ''' </summary>
    <CProperty("FLOOR_PIV", , "Indicator", "0", , , CProperty.enuLongsShorts.Longs), COTLanguageFunctionsAttribute()> _
    Public Function FloorPivot(ByVal nLevel As Integer) As Single()
        Dim strNativeException As String = String.Empty
        Try
            ' Level 6 is folded onto 0, so both values request the same CFloorPivot series. Every
            ' other level passes through unchanged.
            If nLevel = 6 Then nLevel = 0
            ' The class name is passed directly as a string, the level arrives as Single, and the
            ' trailing -1 is the same on every call. For example, FloorPivot(6) is folded to 0 and
            ' sends 0.0, while FloorPivot(4) sends 4.0. Negative levels are passed through
            ' unchanged.
            FloorPivot = IndicatorData("OTIndi2009.CFloorPivot", False, CSng(nLevel), -1)
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' FloorPivotDaily has the same attribute shape as FloorPivot: no class, "Indicator", "0" and
    ''' Longs.
    ''' </summary>
    <CProperty("FLOOR_PIVD", , "Indicator", "0", , , CProperty.enuLongsShorts.Longs), COTLanguageFunctionsAttribute()> _
    Public Function FloorPivotDaily(ByVal nLevel As Integer) As Single()
        Dim strNativeException As String = String.Empty
        Try
            ' Same folding as FloorPivot: 6 and 0 select the same daily series.
            If nLevel = 6 Then nLevel = 0
            ' Only the class name differs from FloorPivot, so any level rule changed there has to
            ' be repeated here to keep the two consistent.
            FloorPivotDaily = IndicatorData("OTIndi2009.CFloorPivotDaily", False, CSng(nLevel), -1)
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeException, False)
        End Try
    End Function
#End Region

#Region "Cam Pivot"
    ''' <summary>
    ''' CamPivot is registered as CamPivot against CindCamPivot in the Plugins group.
    ''' </summary>
    <CProperty("CamPivot", "OTCamPivot2009.CindCamPivot", "Plugins", , , , CProperty.enuLongsShorts.Longs), COTLanguageFunctionsAttribute()> _
    Public Function CamPivot(ByVal nLevel As Integer) As Single()
        Dim strNativeException As String = String.Empty
        ' Overload resolution picks the three-parameter CamPivot because the arguments are
        ' Integer, Boolean and Boolean. This line is therefore a call to the other overload, not
        ' recursion.
        Try
            ' Delegates with both flags False, which reach the plugin as 0. The overload has its
            ' own filter and logging, so an exception it swallows comes back here as Nothing, not
            ' as an exception.
            CamPivot = CamPivot(nLevel, False, False)
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeException)
            ' An exception that the overload's filter rejects propagates into this Try, where this
            ' filter is evaluated for it again.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeException, False)
        End Try
    End Function

    ''' <summary>
    ''' Both CamPivot overloads carry the same CProperty name and class, so they are registered
    ''' under one entry.
    ''' </summary>
    <CProperty("CamPivot", "OTCamPivot2009.CindCamPivot", "Plugins", , , , CProperty.enuLongsShorts.Longs), COTLanguageFunctionsAttribute()> _
    Public Function CamPivot(ByVal nLevel As Integer, ByVal bShowCurrent As Boolean, ByVal bShowFirstSecond As Boolean) As Single()
        Dim strNativeException As String = String.Empty
        Try
            ' CSng(True) is -1 and CSng(False) is 0, so the plugin sees -1 or 0 for each flag,
            ' never 1.
            CamPivot = PluginData("CamPivot", False, CSng(nLevel), CSng(bShowCurrent), CSng(bShowFirstSecond))
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeException, False)
        End Try
    End Function
#End Region

#Region "Turtle Trade"
    ''' <summary>
    ''' This is the only attribute here whose fifth argument is set, and it repeats the plugin name
    ''' used in the call below.
    ''' </summary>
    <CProperty("TTLong", "OTTurtle2009.CLongTurtleInd", "Plugins", , "Turtle Trade Long Indicator", , CProperty.enuLongsShorts.Longs), COTLanguageFunctionsAttribute()> _
    Public Function LongTurtleProfit(ByVal nEntryPeriods As Integer, ByVal nExitPeriods As Integer, ByVal fStopLevel As Single, ByVal nATRPeriods As Integer) As Single()
        Dim strNativeException As String = String.Empty
        Try
            ' Unlike the other functions, the three Integer periods are passed without CSng and
            ' only fStopLevel is Single. Any conversion of the periods therefore follows the
            ' parameter types that PluginData declares.
            LongTurtleProfit = PluginData("Turtle Trade Long Indicator", False, nEntryPeriods, nExitPeriods, fStopLevel, nATRPeriods)
        Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), strNativeException)
            ' As in every other handler here, nothing is rethrown after logging, so the script
            ' continues with whatever LongTurtleProfit holds, which is Nothing if the call failed
            ' before assignment.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeException, False)
        End Try
    End Function
#End Region

End Module
