' Stores and restores chart-template settings through the shared moIni store, manages special
' plots in the plot collection, applies chart color schemes, rewrites legacy ProgIDs to their 2009
' names, and exposes the real-time stats and plot list. Several methods that write through moIni
' point it at the database when msPath is set and return it to memory afterwards, so each session
' of calls starts and ends in memory mode. The plot-toggling methods either edit mcolPlots
' directly or take a copy with GetPlots and push it back with SetPlots. SetColorScheme copies one
' of several fixed palettes, or the saved custom colors, into the active mnColor* fields.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports ObroVia
Imports OTProcess2009
Imports BradaTia
Imports OTEditor2009
Imports OTLoadSave2009
Imports OTStrategyWizard2009
Imports OTIndicator2009
Imports OTVotingEngine2009
Imports OTPatternEngine2009
Imports OTVBA2009
Imports otReporting2009

<ComClass("0D5527EC-E24E-443A-99F0-C43346814F8D", "240C3A5A-68F0-4955-A2A5-099917CD0BE2", "FA6BEC26-2C5E-4916-86F1-7F80655D1333")> _
Partial Public Class CChartTemplate
    Implements IOTVBAScriptNotify
    Implements IDisposable

    '*************************************************************************
    'Private methods
    Private Shared Sub SaveColorPanes(ByVal oIni As CIni, ByVal oColorChart As CColorChart)
        Dim nPane As Integer
        Dim oMem As System.IO.MemoryStream
        Dim oWriter As System.IO.BinaryWriter
        Dim sSymbol As String
        Dim nArea As Integer, nCriteria As Integer

        ' Each count is written before the items it counts, so a reader can tell how many indexed
        ' sections follow. Section names nest the indexes: pane 1, area 0, criterion 2 is stored
        ' under "ColorPane_1_0_2".
        oIni.SaveData("ColorChart", "NumColorPanes", oColorChart.NumColorPanes)

        For nPane = 0 To oColorChart.NumColorPanes - 1
            oIni.SaveData("ColorPane_" & nPane, "PlotZone", oColorChart.Item(nPane).ChartZone)
            oIni.SaveData("ColorPane_" & nPane, "Pane", oColorChart.Item(nPane).Pane)
            oIni.SaveData("ColorPane_" & nPane, "NumColorPaneAreas", oColorChart.Item(nPane).NumColorPaneAreas)

            For nArea = 0 To oColorChart.Item(nPane).NumColorPaneAreas - 1
                oIni.SaveData("ColorPane_" & nPane & "_" & nArea, "ColorPaneArea", oColorChart.Item(nPane).Item(nArea).Area)
                oIni.SaveData("ColorPane_" & nPane & "_" & nArea, "NumColorPaneCriteria", oColorChart.Item(nPane).Item(nArea).NumCriteriaRules)

                For nCriteria = 0 To oColorChart.Item(nPane).Item(nArea).NumCriteriaRules - 1
                    ' A new stream and writer are made for each criterion, so each saved byte
                    ' array holds the binary form of one rule only.
                    oMem = New System.IO.MemoryStream
                    oWriter = New System.IO.BinaryWriter(oMem)

                    sSymbol = oColorChart.Item(nPane).Item(nArea).Symbol(nCriteria)
                    ' The symbol "Current" is stored as an empty string.
                    If sSymbol = "Current" Then sSymbol = ""

                    oWriter.Write(oColorChart.Item(nPane).Item(nArea).Rule(nCriteria))
                    oIni.SaveData("ColorPane_" & nPane & "_" & nArea & "_" & nCriteria, "CriteriaRule", oMem.ToArray)
                    oIni.SaveData("ColorPane_" & nPane & "_" & nArea & "_" & nCriteria, "CriteriaRuleSymbol", sSymbol)
                    ' ColorTranslator.ToOle stores the color as an OLE color integer rather than
                    ' as an ARGB value.
                    oIni.SaveData("ColorPane_" & nPane & "_" & nArea & "_" & nCriteria, "CriteriaRuleColor", ColorTranslator.ToOle(oColorChart.Item(nPane).Item(nArea).Color(nCriteria)))
                    oIni.SaveData("ColorPane_" & nPane & "_" & nArea & "_" & nCriteria, "CriteriaRuleFunction", oColorChart.Item(nPane).Item(nArea).[Function](nCriteria))

                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Reads a Stop, Pattern or TradePlan plottable from the section "&lt;Type&gt;_&lt;Name&gt;_0",
    ''' the same key SavePlottable writes. It does not switch moIni to the database, so it reads
    ''' from whatever store moIni currently uses. Any other plot type is left untouched.
    ''' </summary>
    Friend Sub LoadPlottable(ByVal oPlottable As CPlottableBase)

        Const PROCEDURE As String = "LoadPlottable"

        Select Case oPlottable.PlotType
            Case enuPlotType.Stop
                CPlottableUtil.LoadPlottable(oPlottable, False, True, moIni, "Stop_" & oPlottable.Name & "_0")

            Case enuPlotType.Pattern
                CPlottableUtil.LoadPlottable(oPlottable, False, True, moIni, "Pattern_" & oPlottable.Name & "_0")

            Case enuPlotType.TradePlan
                CPlottableUtil.LoadPlottable(oPlottable, False, True, moIni, "TradePlan_" & oPlottable.Name & "_0")

        End Select

    End Sub

    ''' <summary>
    ''' Fills exactly four fulcrum entries with fixed names and loads each one's color, width and
    ''' style from the section "Fulcrum_" plus that name, for example "Fulcrum_Trade Cushion".
    ''' SaveFulcrumPlotInfo writes the same keys.
    ''' </summary>
    Friend Sub LoadFulcrumPlotInfo(ByRef atFulcrumInfo() As CPlottableBase.TypeFulcrumPlotInfo)
        Dim i As Integer
        Dim nDefaultStyle As enuLineStyle

        ReDim atFulcrumInfo(3)
        atFulcrumInfo(0).sName = "Long Position"
        atFulcrumInfo(1).sName = "Short Position"
        atFulcrumInfo(2).sName = "Trade Cushion"
        atFulcrumInfo(3).sName = "Fulcrum Zone"

        ' The database is used only when a path is set; with an empty msPath the values come from
        ' the in-memory store.
        If msPath.Length > 0 Then
            moIni.SwitchToDB(msPath, msTable)
        End If

        For i = 0 To atFulcrumInfo.Length - 1
            ' When no value is stored, the default is black, converted to a Win32 color integer to
            ' match how colors are kept here.
            atFulcrumInfo(i).nColor = moIni.LoadData("Fulcrum_" & atFulcrumInfo(i).sName, "Color", ColorTranslator.ToWin32(Color.Black))
            atFulcrumInfo(i).nWidth = CShort(moIni.LoadData("Fulcrum_" & atFulcrumInfo(i).sName, "Width", 1))

            ' nDefaultStyle is never reset inside the loop. Entries 0 and 1 default to the enum's
            ' zero value, and once i reaches 2 the Dashed default also applies to entry 3.
            If i > 1 Then nDefaultStyle = enuLineStyle.Dashed '1
            atFulcrumInfo(i).nStyle = CType(moIni.LoadData("Fulcrum_" & atFulcrumInfo(i).sName, "Style", _
                            nDefaultStyle), enuLineStyle)
        Next

        ' moIni is returned to memory mode so later reads and writes elsewhere do not go to the
        ' database.
        moIni.SwitchToMemory()
    End Sub

    ''' <summary>
    ''' Writes Stop, Pattern and TradePlan plottables under the same "&lt;Type&gt;_&lt;Name&gt;_0"
    ''' sections that LoadPlottable reads, passing the caller's flags on to choose whether
    ''' parameters and line styles are written.
    ''' </summary>
    Friend Sub SavePlottable(ByVal oPlottable As CPlottableBase, ByVal bSaveParameters As Boolean, ByVal bSaveLineStyles As Boolean)
        If msPath.Length > 0 Then
            moIni.SwitchToDB(msPath, msTable)
        End If

        Select Case oPlottable.PlotType
            Case enuPlotType.Stop
                CPlottableUtil.SavePlottable(oPlottable, bSaveParameters, bSaveLineStyles, moIni, "Stop_" & oPlottable.Name & "_0")

            Case enuPlotType.Pattern
                CPlottableUtil.SavePlottable(oPlottable, bSaveParameters, bSaveLineStyles, moIni, "Pattern_" & oPlottable.Name & "_0")

            Case enuPlotType.TradePlan
                CPlottableUtil.SavePlottable(oPlottable, bSaveParameters, bSaveLineStyles, moIni, "TradePlan_" & oPlottable.Name & "_0")

            ' Other plot types write nothing, but moIni is still returned to memory mode before
            ' leaving.
            Case Else
                moIni.SwitchToMemory()
                Exit Sub

        End Select

        moIni.SwitchToMemory()
    End Sub

    ''' <summary>
    ''' Uses the same keys as LoadFulcrumPlotInfo. It writes every entry of the array passed in,
    ''' whatever its length, so a caller should pass the four-entry array that the load method
    ''' produced.
    ''' </summary>
    Friend Sub SaveFulcrumPlotInfo(ByVal atFulcrumInfo() As CPlottableBase.TypeFulcrumPlotInfo)
        Dim i As Integer
        If msPath.Length > 0 Then
            moIni.SwitchToDB(msPath, msTable)
        End If

        For i = 0 To atFulcrumInfo.Length - 1
            moIni.SaveData("Fulcrum_" & atFulcrumInfo(i).sName, "Color", atFulcrumInfo(i).nColor)
            moIni.SaveData("Fulcrum_" & atFulcrumInfo(i).sName, "Width", atFulcrumInfo(i).nWidth)
            moIni.SaveData("Fulcrum_" & atFulcrumInfo(i).sName, "Style", atFulcrumInfo(i).nStyle)
        Next

        moIni.SwitchToMemory()
    End Sub

    ''' <summary>
    ''' Returns True only when sProgID was rewritten. IDs that already begin with "OTIndi2009." or
    ''' "OTSystems2009." (ignoring case) are left as they are and return False.
    ''' </summary>
    Private Shared Function ProgIDFixup(ByRef sProgID As String) As Boolean
        'Fix up the progid to the current vsn
        Dim i As Integer
        Dim sOldProgID As String

        If (sProgID.ToUpper.StartsWith("OTIndi2009.".ToUpper) OrElse sProgID.ToUpper.StartsWith("OTSystems2009.".ToUpper)) Then
            Return False
        End If

        sOldProgID = sProgID

        'Is it a project dll?
        For i = 0 To masProjectDLLs.Length - 1
            ' A known project-DLL prefix is cut off and replaced with "OTIndi2009.". For a prefix
            ' n characters long, the remainder from character n onwards is kept.
            If (sProgID.ToUpper.StartsWith(masProjectDLLs(i).ToUpper)) Then
                sProgID = "OTIndi2009." & sProgID.Substring(masProjectDLLs(i).Length)
                Return True
            End If
        Next

        'Is it a systemsdll
        For i = 0 To masSystemDLLs.Length - 1
            ' System-DLL prefixes are handled the same way, but the new prefix is
            ' "OTSystems2009.".
            If (sProgID.ToUpper.StartsWith(masSystemDLLs(i).ToUpper)) Then
                sProgID = "OTSystems2009." & sProgID.Substring(masSystemDLLs(i).Length)
                Return True
            End If
        Next

        'Is it a project name
        For i = 0 To masProjectEnds.Length - 1
            ' InStr with CompareMethod.Text finds the project-name ending anywhere in the ID,
            ' ignoring case. The first ending found is then replaced with "2009.".
            If (InStr(sProgID, masProjectEnds(i), CompareMethod.Text) > 0) Then
                sProgID = sProgID.Replace(masProjectEnds(i), "2009.")
                ' An ID that still does not begin with "OT" after the replacement is passed to
                ' ConvertProgIDToCurrentProduct, which can rename its namespace to a known product
                ' name.
                If Not sProgID.ToUpper.StartsWith("OT".ToUpper) Then
                    ConvertProgIDToCurrentProduct(sProgID)
                End If
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Checks the known product names one after another and stops at the first one CheckDllName
    ''' rewrites. If none match, sProgId is left unchanged. Exceptions that pass the
    ''' native-exception filter are logged and not rethrown.
    ''' </summary>
    Public Shared Sub ConvertProgIDToCurrentProduct(ByRef sProgId As String)
        'Convert a prog ID for an OT DLL into a form compatible with the current
        'Indicator DLL version (e.g. OTIndi2009 or OTSystems2009)

        Const PROCEDURE As String = "ConvertProgIDToCurrentProduct"

        Dim sNativeError As String = String.Empty

        Try
            ' Each check needs the old namespace to end with "<name>2009" and to have the same
            ' length as the new namespace. "PatternSystemsTwo2009" therefore does not match the
            ' "PatternSystems" check, because it does not end with "PatternSystems2009".
            If CheckDllName(sProgId, "GMMA", "OTGMMA2009") Then Exit Sub
            If CheckDllName(sProgId, "PatternSystems", "OTPatternSystems2009") Then Exit Sub
            If CheckDllName(sProgId, "PatternSystemsTwo", "OTPatternSystemsTwo2009") Then Exit Sub
            If CheckDllName(sProgId, "CandlePatternSystems", "OTCandlePatternSystems2009") Then Exit Sub
            If CheckDllName(sProgId, "TLBSystemsTwo", "OTTLBSystemsTwo2009") Then Exit Sub
            If CheckDllName(sProgId, "TLBSystems", "OTTLBSystems2009") Then Exit Sub
            If CheckDllName(sProgId, "TrendBreak", "OTTrendBreak2009") Then Exit Sub
            If CheckDllName(sProgId, "RSITLB", "OTRSITLB2009") Then Exit Sub
            If CheckDllName(sProgId, "CamPivot", "OTCamPivot2009") Then Exit Sub
            If CheckDllName(sProgId, "ARMSupport", "OTARMSupport2009") Then Exit Sub
            If CheckDllName(sProgId, "VolumeSystems", "OTVolumeSystems2009") Then Exit Sub
            If CheckDllName(sProgId, "DBox", "OTDBox2009") Then Exit Sub
            If CheckDllName(sProgId, "FVE", "OTFVE2009") Then Exit Sub
            If CheckDllName(sProgId, "Pring", "OTPring2009") Then Exit Sub
            If CheckDllName(sProgId, "ValidTrendLine", "ValidTrendLine2009") Then Exit Sub
            If CheckDllName(sProgId, "TradabilityIndex", "TradabilityIndex2009") Then Exit Sub

        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                    "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, False)
        End Try
    End Sub


    ''' <summary>
    ''' Takes the namespace as the text before the first dot. It matches when that text ends with
    ''' sNameOnly &amp; "2009" (ignoring case) and has the same length as sNameSpace, so only the
    ''' leading characters may differ. For example, "XYTrendBreak2009.CSignal" becomes
    ''' "OTTrendBreak2009.CSignal". It returns False when there is no dot or no match, and also
    ''' after a caught exception.
    ''' </summary>
    Public Shared Function CheckDllName(ByRef sProgId As String, ByVal sNameOnly As String, ByVal sNameSpace As String) As Boolean
        Const PROCEDURE As String = "CheckDllName"

        Dim sNativeError As String = String.Empty
        Dim sOldNameSpace As String

        Try
            If sProgId.IndexOf(".") = -1 Then Return False
            sOldNameSpace = sProgId.Substring(0, sProgId.IndexOf(".")) 'Get namespace
            If sOldNameSpace.ToUpper.EndsWith((sNameOnly & "2009").ToUpper) AndAlso sOldNameSpace.Length = sNameSpace.Length() Then
                ' String.Replace changes every occurrence of the old namespace in the ID, not only
                ' the leading one.
                sProgId = sProgId.Replace(sOldNameSpace, sNameSpace)
                Return True
            End If

        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                    "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, False)
        End Try
    End Function

    ''' <summary>
    ''' When mbPlotVotedSignals is set, adds one "Voted Signals" system plot to the price chart if
    ''' no plot of that name is present. Otherwise it disposes of and removes every plot with that
    ''' name. It works on a copy from GetPlots, writes the copy back with SetPlots, then saves and
    ''' refreshes.
    ''' </summary>
    Private Sub DisplayVotedSignals()
        Dim bFound As Boolean
        Dim colPlots As New CPlotTemplateCollectionCore
        Dim i As Integer
        Dim nChartZone As enuPCDChartZone
        Dim nSubProgId As Integer
        Dim oPlottable As INSPlottable
        Dim sProgID As String
        Dim sName As String = "Voted Signals"

        nSubProgId = 0
        nChartZone = enuPCDChartZone.PriceChart

        If mbPlotVotedSignals Then
            bFound = False
            GetPlots(colPlots)

            For i = 0 To colPlots.Count - 1
                ' Plots are matched by the plottable's Name with a case-sensitive comparison.
                ' Entries without a plottable are skipped.
                If colPlots(i).Plottable IsNot Nothing AndAlso String.Compare(colPlots(i).Plottable.Name, sName) = 0 Then
                    bFound = True
                    Exit For
                End If
            Next

            ' The ProgID is looked up by display name in the voting engine's indicator collection.
            sProgID = CStr(OTVotingEngine2009.modSDK.gcolAllIndicators(sName))

            If Not bFound And oPlottable Is Nothing Then
                oPlottable = CVotingEngineLib.CreatePlottableObject(sProgID)
                ' A sub-ID from GetNextSubProgId tells this instance apart from other plots with
                ' the same ProgID in the copy.
                nSubProgId = GetNextSubProgId(sProgID, colPlots)
                colPlots.Add(nChartZone, enuPlotType.System, oPlottable, sProgID, nSubProgId)
                SetPlots(colPlots)
                UpdatePlotArea(sProgID, nSubProgId, nChartZone)
            End If
        Else
            GetPlots(colPlots)

            ' The loop runs backwards so that Remove(i) only shifts items that have already been
            ' checked.
            For i = colPlots.Count - 1 To 0 Step -1
                If colPlots(i).Plottable IsNot Nothing AndAlso String.Compare(colPlots(i).Plottable.Name, sName) = 0 Then
                    oPlottable = colPlots(i).Plottable
                    If oPlottable IsNot Nothing Then
                        oPlottable.Dispose()
                    End If
                    colPlots.Remove(i)
                End If
            Next
        End If

        SetPlots(colPlots)
        Save()
        Refresh()

        ' The working copy is cleared once its contents have been written back with SetPlots.
        colPlots.Clear()
        colPlots = Nothing
    End Sub

    ''' <summary>
    ''' When stops are shown, there is one Stop entry: it is added if missing, or reset in place if
    ''' present. When stops are hidden, every Stop entry is removed.
    ''' </summary>
    Private Sub DisplayStops()
        Dim nIndex As Integer

        If mbShowStops Then
            nIndex = mcolPlots.IndexOfKey(mcolPlots.GetKey(enuPlotType.Stop))
            If nIndex = -1 Then
                mcolPlots.Add(enuPlotType.Stop)
            Else
                ' Reset would lose the chart zone, so the zone is saved first and put back
                ' afterwards, keeping the plot where the user placed it.
                Dim nPlotArea As enuPCDChartZone = mcolPlots(nIndex).PlotArea
                mcolPlots(nIndex).Reset(enuPlotType.Stop)
                mcolPlots(nIndex).PlotArea = nPlotArea
            End If
        Else
            nIndex = 0
            ' The index moves on only when nothing was removed, because RemovePlot shifts the
            ' following entries down into the current position.
            Do While nIndex < mcolPlots.Count
                If mcolPlots(nIndex).Type = enuPlotType.Stop Then
                    RemovePlot(nIndex)
                Else
                    nIndex += 1
                End If
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Makes sure there is one Pattern entry: it is added if missing, or reset in place while
    ''' keeping its chart zone. Unlike DisplayStops, there is no path that removes it.
    ''' </summary>
    Private Sub DisplayPatterns()
        Dim nIndex As Integer = mcolPlots.IndexOfKey(mcolPlots.GetKey(enuPlotType.Pattern))

        If nIndex = -1 Then
            mcolPlots.Add(enuPlotType.Pattern)
        Else
            Dim nPlotArea As enuPCDChartZone = mcolPlots(nIndex).PlotArea
            mcolPlots(nIndex).Reset(enuPlotType.Pattern)
            mcolPlots(nIndex).PlotArea = nPlotArea
        End If
    End Sub

    ''' <summary>
    ''' Works the same way as DisplayPatterns, but for the TradePlan entry.
    ''' </summary>
    Private Sub DisplayTradePlans()
        Dim nIndex As Integer = mcolPlots.IndexOfKey(mcolPlots.GetKey(enuPlotType.TradePlan))

        If nIndex = -1 Then
            mcolPlots.Add(enuPlotType.TradePlan)
        Else
            Dim nPlotArea As enuPCDChartZone = mcolPlots(nIndex).PlotArea
            mcolPlots(nIndex).Reset(enuPlotType.TradePlan)
            mcolPlots(nIndex).PlotArea = nPlotArea
        End If
    End Sub

    ''' <summary>
    ''' Records the chosen scheme, then overwrites the active color fields with that palette.
    ''' Unknown values fall back to the Normal palette.
    ''' </summary>
    Friend Sub SetColorScheme(ByVal nChartColorScheme As enuChartColorScheme)
        mnChartColorScheme = nChartColorScheme

        Select Case nChartColorScheme
            Case enuChartColorScheme.Custom
                SetColorSchemeCustom()
            Case enuChartColorScheme.Normal
                SetColorSchemeNormal()
            Case enuChartColorScheme.BlackWhite
                SetColorSchemeBlackWhite()
            Case enuChartColorScheme.Grey
                SetColorSchemeGrey()
            Case enuChartColorScheme.Reversed
                SetColorSchemeReversed()
            Case enuChartColorScheme.ClassicOT
                SetColorSchemeClassicOT()
            Case Else
                SetColorSchemeNormal()
        End Select
    End Sub

    ''' <summary>
    ''' Copies the saved *Custom values into the active fields, so those values must already be
    ''' loaded or set before Custom is chosen.
    ''' </summary>
    Private Sub SetColorSchemeCustom()
        mnColorBackground = mnColorBackgroundCustom
        mnColorTitle = mnColorTitleCustom
        mnColorText = mnColorTextCustom
        mnColorDivider = mnColorDividerCustom
        mnColorGrid = mnColorGridCustom
        mnColorPriceBarEdgeUp = mnColorPriceBarEdgeUpCustom
        mnColorPriceBarEdgeDown = mnColorPriceBarEdgeDownCustom
        mnColorPriceUpBar = mnColorPriceUpBarCustom
        mnColorPriceDownBar = mnColorPriceDownBarCustom
        mnColorHistoryMarker = mnColorHistoryMarkerCustom
        mnColorRTStatsBackground = mnColorRTStatsBackgroundCustom
        mnColorRTStatsText = mnColorRTStatsTextCustom
        mnColorDataValuesBackground = mnColorDataValuesBackgroundCustom
        mnColorDataValuesText = mnColorDataValuesTextCustom
        mnColorVolumeUp = mnColorVolumeUpCustom
        mnColorVolumeDown = mnColorVolumeDownCustom
        mnColorBTMarks = mnColorBTMarksCustom
        mnColorTPMarkersBrokerage = mnColorTPMarkersBrokerageCustom
        mnColorTPMarkersStrategies = mnColorTPMarkersStrategiesCustom
    End Sub

    Private Sub SetColorSchemeNormal()
        ' ToArgb keeps the alpha byte here, while the Reversed, Grey and BlackWhite schemes mask
        ' their backgrounds down to RGB.
        mnColorBackground = Color.FromKnownColor(KnownColor.Control).ToArgb
        mnColorRTStatsBackground = mnColorBackground
        mnColorDataValuesBackground = LIGHTYELLOW
        mnColorTitle = BLACK
        mnColorText = MEDIUMBLUE
        mnColorRTStatsText = BLACK
        mnColorDataValuesText = BLACK
        mnColorPriceBarEdgeUp = BLACK
        mnColorPriceBarEdgeDown = BLACK
        mnColorPriceUpBar = BRIGHTGREEN
        mnColorPriceDownBar = BRIGHTRED
        mnColorVolumeUp = BLACK
        mnColorVolumeDown = BLACK
        mnColorDivider = MEDIUMRED
        mnColorGrid = MEDIUMBLUE
        mnColorHistoryMarker = BRIGHTRED
        mnColorBTMarks = MEDIUMGREY
        mnColorTPMarkersStrategies = BLACK
        mnColorTPMarkersBrokerage = BLACK
    End Sub

    Private Sub SetColorSchemeClassicOT()
        mnColorBackground = BLACK
        mnColorRTStatsBackground = BLACK
        mnColorDataValuesBackground = Color.FromKnownColor(KnownColor.Control).ToArgb
        mnColorTitle = BRIGHTBLUE
        mnColorText = BRIGHTBLUE
        mnColorRTStatsText = BRIGHTBLUE
        mnColorDataValuesText = BLACK
        mnColorPriceBarEdgeUp = BRIGHTYELLOW
        mnColorPriceBarEdgeDown = BRIGHTYELLOW
        mnColorPriceUpBar = BLACK
        mnColorPriceDownBar = BRIGHTYELLOW
        mnColorVolumeUp = BRIGHTGREEN
        mnColorVolumeDown = BRIGHTGREEN
        mnColorDivider = MEDIUMGREEN
        mnColorGrid = MEDIUMBLUE
        mnColorHistoryMarker = BRIGHTRED
        mnColorBTMarks = MEDIUMGREY
        mnColorTPMarkersStrategies = -1
        mnColorTPMarkersBrokerage = -1
    End Sub

    Private Sub SetColorSchemeReversed()
        mnColorBackground = Color.FromKnownColor(KnownColor.Control).ToArgb
        ' Masking with &HFFFFFF clears the alpha byte and leaves only the RGB part. For example,
        ' -1 (&HFFFFFFFF) becomes &HFFFFFF, which is 16777215.
        mnColorBackground = mnColorBackground And &HFFFFFF
        mnColorRTStatsBackground = mnColorBackground
        mnColorDataValuesBackground = MEDIUMGREEN
        mnColorTitle = BLACK
        mnColorText = MEDIUMBLUE
        mnColorRTStatsText = BLACK
        mnColorDataValuesText = BLACK
        mnColorPriceBarEdgeUp = BLACK
        mnColorPriceBarEdgeDown = BLACK
        mnColorPriceUpBar = Color.FromKnownColor(KnownColor.Control).ToArgb
        mnColorPriceDownBar = BLACK
        mnColorVolumeUp = DARKGREEN
        mnColorVolumeDown = DARKGREEN
        mnColorDivider = MEDIUMRED
        mnColorGrid = DARKGREY
        mnColorHistoryMarker = BRIGHTRED
        mnColorBTMarks = MEDIUMGREY
        mnColorTPMarkersStrategies = BLACK
        mnColorTPMarkersBrokerage = BLACK
    End Sub

    Private Sub SetColorSchemeGrey()
        ' The grey background &HFFA0A0A0 is masked down to &HA0A0A0 on the next line.
        mnColorBackground = &HFFA0A0A0
        mnColorBackground = mnColorBackground And &HFFFFFF
        mnColorRTStatsBackground = mnColorBackground
        mnColorDataValuesBackground = -1
        mnColorTitle = BLACK
        mnColorText = BLACK
        mnColorRTStatsText = BLACK
        mnColorDataValuesText = BLACK
        mnColorPriceBarEdgeUp = BLACK
        mnColorPriceBarEdgeDown = BLACK
        mnColorPriceUpBar = -1
        mnColorPriceDownBar = BLACK
        mnColorVolumeUp = BLACK
        mnColorVolumeDown = BLACK
        mnColorDivider = BLACK
        mnColorGrid = DARKGREY
        mnColorHistoryMarker = BLACK
        mnColorBTMarks = MEDIUMGREY
        mnColorTPMarkersStrategies = BLACK
        mnColorTPMarkersBrokerage = BLACK
    End Sub

    Private Sub SetColorSchemeBlackWhite()
        ' -1 becomes &HFFFFFF after the mask on the next line, and the real-time stats background
        ' copies that value.
        mnColorBackground = -1
        mnColorBackground = mnColorBackground And &HFFFFFF
        mnColorRTStatsBackground = mnColorBackground
        mnColorDataValuesBackground = -1
        mnColorTitle = BLACK
        mnColorText = BLACK
        mnColorRTStatsText = BLACK
        mnColorDataValuesText = BLACK
        mnColorPriceBarEdgeUp = BLACK
        mnColorPriceBarEdgeDown = BLACK
        mnColorPriceUpBar = -1
        mnColorPriceDownBar = BLACK
        mnColorVolumeUp = BLACK
        mnColorVolumeDown = BLACK
        mnColorDivider = BLACK
        mnColorGrid = DARKGREY
        mnColorHistoryMarker = BLACK
        mnColorBTMarks = MEDIUMGREY
        mnColorTPMarkersStrategies = BLACK
        mnColorTPMarkersBrokerage = BLACK
    End Sub

    ''' <summary>
    ''' Returns the count and the stored array itself. Array assignment copies the reference, so the
    ''' caller shares manRTStats with this object.
    ''' </summary>
    Public Sub GetRTStats(ByRef nNumStats As Integer, ByRef anRTStats() As enuChartField)
        Dim sNativeError As String = String.Empty

        Try
            nNumStats = mnNumRTStats
            anRTStats = manRTStats

        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                    "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, False)
        End Try
    End Sub

    ''' <summary>
    ''' Sets mbDirty when the count changes, or when any of the first mnNumRTStats entries differ
    ''' from the new array. It never clears mbDirty. Afterwards the caller's array reference becomes
    ''' the stored array.
    ''' </summary>
    Public Sub SetRTStats(ByVal nNumStats As Integer, ByRef anRTStats() As enuChartField)
        Dim sNativeError As String = String.Empty

        Try
            Dim i As Integer

            If mnNumRTStats <> nNumStats Then
                mbDirty = True
            Else
                For i = 0 To mnNumRTStats - 1
                    ' The flag is combined with Or, so a single differing entry keeps it True for
                    ' the rest of the loop.
                    mbDirty = mbDirty Or (manRTStats(i) <> anRTStats(i))
                Next
            End If

            mnNumRTStats = nNumStats
            manRTStats = anRTStats

        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                    "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, False)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the caller's collection by copying mcolPlots into it, so callers can edit the copy and
    ''' then hand it back with SetPlots.
    ''' </summary>
    Public Sub GetPlots(ByVal colPlots As CPlotTemplateCollectionCore)
        Dim sNativeError As String = String.Empty

        Try
            CopyPlots(mcolPlots, False, colPlots)

        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                    "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, False)
        End Try
    End Sub

    ''' <summary>
    ''' Reports a change when the counts differ, or when any plot at the same position has a
    ''' different chart zone, type or ProgID. Reordering therefore counts as a change, while other
    ''' plot properties are not compared.
    ''' </summary>
    Private Function IsPlotCollectionChanged(ByVal colPlots As CPlotTemplateCollectionCore) As Boolean
        If mcolPlots.Count <> colPlots.Count Then
            Return True
        End If

        Dim i As Integer
        For i = 0 To colPlots.Count - 1
            Dim oPlot As CPlotTemplate = mcolPlots(i)
            If Not (oPlot.PlotArea = colPlots(i).PlotArea) Or Not (oPlot.Type = colPlots(i).Type) Or Not (oPlot.ProgID = colPlots(i).ProgID) Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Scans the zones from Custom1 to Custom16 in the enum's numeric order and returns the pane
    ''' name of the first zone that has no color pane yet. The ByRef loop variable itself carries
    ''' that zone back to the caller. If every custom zone is in use, it sets None and returns an
    ''' empty string.
    ''' </summary>
    Public Function GetNextAvailableChartZone(ByRef nChartZone As enuPCDChartZone) As String
        Dim sNativeError As String = String.Empty

        Try
            For nChartZone = enuPCDChartZone.Custom1 To enuPCDChartZone.Custom16
                If moColorChart.GetPaneIndex(nChartZone) = -1 Then
                    Return CColorPane.GetChartZonePane(nChartZone)
                End If
            Next

            nChartZone = enuPCDChartZone.None
            Return ""

        Catch ex As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                    "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, False)
        End Try
    End Function

End Class
