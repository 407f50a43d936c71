Option Strict Off
Option Explicit On

Imports System.Drawing
Imports ObroVia
Imports BradaTia
Imports OTVotingEngine2009

''' <summary>
''' A chart template: the chart's colours (a scheme, or the custom colours), the real-time statistics
''' it shows, its plots and its colour panes. It is kept in table msTable of the template file msPath
''' through CIni, and in memory between a Load and a Save. A template of an older version names its
''' plots by the older ProgIDs: Load converts them (ProgIDFixup).
''' </summary>
Partial Public Class CChartTemplate

    ''' <summary>
    ''' The template's version; 1 was the older one, whose ProgIDs are converted on load.
    ''' </summary>
    Public Const TEMPLATE_VERSION As Integer = 2

    Private Shared ReadOnly BLACK As Integer = Color.Black.ToArgb()
    Private Shared ReadOnly LIGHTYELLOW As Integer = Color.LightYellow.ToArgb()
    Private Shared ReadOnly MEDIUMBLUE As Integer = Color.MediumBlue.ToArgb()
    Private Shared ReadOnly BRIGHTBLUE As Integer = Color.Blue.ToArgb()
    Private Shared ReadOnly BRIGHTGREEN As Integer = Color.Lime.ToArgb()
    Private Shared ReadOnly MEDIUMGREEN As Integer = Color.FromArgb(0, 192, 0).ToArgb()
    Private Shared ReadOnly DARKGREEN As Integer = Color.DarkGreen.ToArgb()
    Private Shared ReadOnly BRIGHTRED As Integer = Color.Red.ToArgb()
    Private Shared ReadOnly MEDIUMRED As Integer = Color.FromArgb(192, 0, 0).ToArgb()
    Private Shared ReadOnly BRIGHTYELLOW As Integer = Color.Yellow.ToArgb()
    Private Shared ReadOnly MEDIUMGREY As Integer = Color.Gray.ToArgb()
    Private Shared ReadOnly DARKGREY As Integer = Color.DimGray.ToArgb()

    ' The namespaces of the older versions' indicator and system libraries, and the version ending of
    ' the older plug-in libraries.
    Private Shared ReadOnly masProjectDLLs() As String = {"NSIndi2008.", "OTIndi2008.", "NSIndicators."}
    Private Shared ReadOnly masSystemDLLs() As String = {"NSSystems2008.", "OTSystems2008.", "NSSystems."}
    Private Shared ReadOnly masProjectEnds() As String = {"2008.", "2007."}

    ' The colour names, as the template stores them.
    Private Shared ReadOnly masColorNames() As String = {"Background", "Title", "Text", "Divider", "Grid", "PriceBarEdgeUp", "PriceBarEdgeDown", "PriceUpBar", "PriceDownBar", _
        "HistoryMarker", "RTStatsBackground", "RTStatsText", "DataValuesBackground", "DataValuesText", "VolumeUp", "VolumeDown", "BTMarks", "TPMarkersBrokerage", "TPMarkersStrategies"}

    Private moIni As New CIni
    Private msPath As String = ""
    Private msTable As String = "INI"
    Private mcolPlots As New CPlotTemplateCollectionCore
    Private moColorChart As New CColorChart
    Private mbDirty As Boolean
    Private mbPlotVotedSignals As Boolean
    Private mbShowStops As Boolean
    Private mnNumRTStats As Integer
    Private manRTStats() As enuChartField = {}
    Private mnChartColorScheme As enuChartColorScheme = enuChartColorScheme.Normal
    Private mnUniqueID As Integer

    Private mnColorBackground, mnColorTitle, mnColorText, mnColorDivider, mnColorGrid As Integer
    Private mnColorPriceBarEdgeUp, mnColorPriceBarEdgeDown, mnColorPriceUpBar, mnColorPriceDownBar As Integer
    Private mnColorHistoryMarker, mnColorRTStatsBackground, mnColorRTStatsText, mnColorDataValuesBackground, mnColorDataValuesText As Integer
    Private mnColorVolumeUp, mnColorVolumeDown, mnColorBTMarks, mnColorTPMarkersBrokerage, mnColorTPMarkersStrategies As Integer

    Private mnColorBackgroundCustom, mnColorTitleCustom, mnColorTextCustom, mnColorDividerCustom, mnColorGridCustom As Integer
    Private mnColorPriceBarEdgeUpCustom, mnColorPriceBarEdgeDownCustom, mnColorPriceUpBarCustom, mnColorPriceDownBarCustom As Integer
    Private mnColorHistoryMarkerCustom, mnColorRTStatsBackgroundCustom, mnColorRTStatsTextCustom, mnColorDataValuesBackgroundCustom, mnColorDataValuesTextCustom As Integer
    Private mnColorVolumeUpCustom, mnColorVolumeDownCustom, mnColorBTMarksCustom, mnColorTPMarkersBrokerageCustom, mnColorTPMarkersStrategiesCustom As Integer

    ''' <summary>
    ''' A template kept in table sTable of the file sPath; "" keeps it in memory only.
    ''' </summary>
    Public Sub New(ByVal sPath As String, Optional ByVal sTable As String = "INI")
        msPath = sPath
        msTable = sTable
        SetColorScheme(enuChartColorScheme.Normal)
        DisplayPatterns()
        DisplayTradePlans()
    End Sub

    Public Property ColorScheme() As enuChartColorScheme
        Get
            Return mnChartColorScheme
        End Get
        Set(ByVal nScheme As enuChartColorScheme)
            mbDirty = mbDirty Or nScheme <> mnChartColorScheme
            SetColorScheme(nScheme)
        End Set
    End Property

    ''' <summary>
    ''' The colour sName (one of the template's colour names) that the chart is drawn in.
    ''' </summary>
    Public ReadOnly Property ChartColor(ByVal sName As String) As Color
        Get
            Return Drawing.Color.FromArgb(ColorField(sName, "").GetValue(Me))
        End Get
    End Property

    ''' <summary>
    ''' The custom scheme's colour sName; setting it applies it when the custom scheme is in use.
    ''' </summary>
    Public Property CustomColor(ByVal sName As String) As Color
        Get
            Return Drawing.Color.FromArgb(ColorField(sName, "Custom").GetValue(Me))
        End Get
        Set(ByVal oColor As Color)
            ColorField(sName, "Custom").SetValue(Me, oColor.ToArgb())
            mbDirty = True
            SetColorScheme(mnChartColorScheme)
        End Set
    End Property

    ''' <summary>
    ''' The field of colour sName (sSuffix "Custom" for the custom scheme's).
    ''' </summary>
    Private Shared Function ColorField(ByVal sName As String, ByVal sSuffix As String) As Reflection.FieldInfo
        Return GetType(CChartTemplate).GetField("mnColor" & sName & sSuffix, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
    End Function

    Public ReadOnly Property ColorChart() As CColorChart
        Get
            Return moColorChart
        End Get
    End Property

    Public Property PlotVotedSignals() As Boolean
        Get
            Return mbPlotVotedSignals
        End Get
        Set(ByVal bPlot As Boolean)
            mbPlotVotedSignals = bPlot
            DisplayVotedSignals()
        End Set
    End Property

    Public Property ShowStops() As Boolean
        Get
            Return mbShowStops
        End Get
        Set(ByVal bShow As Boolean)
            mbShowStops = bShow
            DisplayStops()
        End Set
    End Property

    ''' <summary>
    ''' True when the template changed since it was loaded or saved.
    ''' </summary>
    Public ReadOnly Property Dirty() As Boolean
        Get
            Return mbDirty
        End Get
    End Property

    ''' <summary>
    ''' Replaces the template's plots by copies of colPlots' plots.
    ''' </summary>
    Public Sub SetPlots(ByVal colPlots As CPlotTemplateCollectionCore)
        mbDirty = mbDirty Or IsPlotCollectionChanged(colPlots)
        CopyPlots(colPlots, True, mcolPlots)
    End Sub

    ''' <summary>
    ''' Puts a copy of each plot of colFrom into colTo, which is emptied first; bTakeObjects keeps the
    ''' plotting objects, else the copies get theirs anew.
    ''' </summary>
    Private Shared Sub CopyPlots(ByVal colFrom As CPlotTemplateCollectionCore, ByVal bTakeObjects As Boolean, ByVal colTo As CPlotTemplateCollectionCore)
        If colFrom Is colTo Then Exit Sub
        colTo.Clear()
        For n As Integer = 0 To colFrom.Count - 1
            Dim oPlot As CPlotTemplate = colFrom(n).Clone()
            If Not bTakeObjects Then oPlot.Plottable = colFrom(n).Plottable
            colTo.Add(oPlot)
        Next
    End Sub

    Private Sub RemovePlot(ByVal nIndex As Integer)
        CPlotTemplate.DisposePlottable(mcolPlots(nIndex).Plottable)
        mcolPlots.Remove(nIndex)
        mbDirty = True
    End Sub

    ''' <summary>
    ''' The SubProgID a new plot of sProgID gets: one past the highest in colPlots.
    ''' </summary>
    Private Shared Function GetNextSubProgId(ByVal sProgID As String, ByVal colPlots As CPlotTemplateCollectionCore) As Integer
        Dim nNext As Integer
        For n As Integer = 0 To colPlots.Count - 1
            If String.Equals(colPlots(n).ProgID, sProgID, StringComparison.OrdinalIgnoreCase) Then nNext = Math.Max(nNext, colPlots(n).SubProgID + 1)
        Next
        Return nNext
    End Function

    ''' <summary>
    ''' Moves the plot sProgID/nSubProgID to chart zone nChartZone; a custom zone gets its colour pane.
    ''' </summary>
    Private Sub UpdatePlotArea(ByVal sProgID As String, ByVal nSubProgID As Integer, ByVal nChartZone As enuPCDChartZone)
        For n As Integer = 0 To mcolPlots.Count - 1
            If String.Equals(mcolPlots(n).ProgID, sProgID, StringComparison.OrdinalIgnoreCase) AndAlso mcolPlots(n).SubProgID = nSubProgID Then mcolPlots(n).PlotArea = nChartZone
        Next
        If nChartZone >= enuPCDChartZone.Custom1 AndAlso nChartZone <= enuPCDChartZone.Custom16 AndAlso moColorChart.GetPaneIndex(nChartZone) = -1 Then
            moColorChart.Add(nChartZone, CColorPane.GetChartZonePane(nChartZone))
        End If
        mbDirty = True
    End Sub

    ''' <summary>
    ''' Applies the template's colour scheme again.
    ''' </summary>
    Public Sub Refresh()
        SetColorScheme(mnChartColorScheme)
    End Sub

#Region " Load and save "

    ''' <summary>
    ''' Writes the template to its file.
    ''' </summary>
    Public Sub Save()
        If msPath.Length > 0 Then moIni.SwitchToDB(msPath, msTable)

        moIni.SaveData("Template", "Version", TEMPLATE_VERSION)
        moIni.SaveData("Template", "ColorScheme", mnChartColorScheme)
        moIni.SaveData("Template", "PlotVotedSignals", mbPlotVotedSignals)
        moIni.SaveData("Template", "ShowStops", mbShowStops)
        For Each sName As String In masColorNames
            moIni.SaveData("Colors", sName, ColorField(sName, "Custom").GetValue(Me))
        Next
        moIni.SaveData("RTStats", "NumStats", mnNumRTStats)
        For n As Integer = 0 To mnNumRTStats - 1
            moIni.SaveData("RTStats", "Stat" & n, manRTStats(n))
        Next
        moIni.SaveData("Plots", "NumPlots", mcolPlots.Count)
        For n As Integer = 0 To mcolPlots.Count - 1
            moIni.SaveData("Plot_" & n, "Type", mcolPlots(n).Type)
            moIni.SaveData("Plot_" & n, "ProgID", mcolPlots(n).ProgID)
            moIni.SaveData("Plot_" & n, "SubProgID", mcolPlots(n).SubProgID)
            moIni.SaveData("Plot_" & n, "PlotArea", mcolPlots(n).PlotArea)
        Next
        SaveColorPanes(moIni, moColorChart)
        moIni.SwitchToMemory()

        ' Each plottable's settings (SavePlottable opens the file and returns to memory itself).
        For n As Integer = 0 To mcolPlots.Count - 1
            If TypeOf mcolPlots(n).Plottable Is CPlottableBase Then SavePlottable(mcolPlots(n).Plottable, True, True)
        Next
        mbDirty = False
    End Sub

    ''' <summary>
    ''' Reads the template from its file. The plots' objects are created anew by their ProgIDs; one
    ''' that can't be created stays in the template without its object.
    ''' </summary>
    Public Sub Load()
        If msPath.Length > 0 Then moIni.SwitchToDB(msPath, msTable)

        Dim nVersion As Integer = moIni.LoadData("Template", "Version", 1)
        mbDirty = False
        mbPlotVotedSignals = moIni.LoadData("Template", "PlotVotedSignals", False)
        mbShowStops = moIni.LoadData("Template", "ShowStops", False)
        For Each sName As String In masColorNames
            Dim oField As Reflection.FieldInfo = ColorField(sName, "Custom")
            oField.SetValue(Me, CInt(moIni.LoadData("Colors", sName, oField.GetValue(Me))))
        Next
        SetColorScheme(moIni.LoadData("Template", "ColorScheme", enuChartColorScheme.Normal))

        mnNumRTStats = moIni.LoadData("RTStats", "NumStats", 0)
        ReDim manRTStats(mnNumRTStats - 1)
        For n As Integer = 0 To mnNumRTStats - 1
            manRTStats(n) = moIni.LoadData("RTStats", "Stat" & n, enuChartField.enuChartFieldNone)
        Next

        mcolPlots.Clear()
        For n As Integer = 0 To moIni.LoadData("Plots", "NumPlots", 0) - 1
            Dim sProgID As String = moIni.LoadData("Plot_" & n, "ProgID", "")
            If nVersion < TEMPLATE_VERSION AndAlso ProgIDFixup(sProgID) Then mbDirty = True
            Dim oPlot As CPlotTemplate = mcolPlots.Add(moIni.LoadData("Plot_" & n, "PlotArea", enuPCDChartZone.PriceChart), moIni.LoadData("Plot_" & n, "Type", enuPlotType.enuPlotTypeNone), Nothing, sProgID, moIni.LoadData("Plot_" & n, "SubProgID", 0))
            If sProgID.Length > 0 Then
                Try
                    oPlot.Plottable = TryCast(CVotingEngineLib.CreatePlottableObject(sProgID), CPlottableBase)
                Catch ex As Exception
                    modOTError.Log("Chart template {0}: {1} can't be created ({2})", msPath, sProgID, ex.Message)
                End Try
            End If
            If TypeOf oPlot.Plottable Is CPlottableBase Then LoadPlottable(oPlot.Plottable)
        Next
        LoadColorPanes(moIni, moColorChart)

        moIni.SwitchToMemory()
    End Sub

    ''' <summary>
    ''' The counterpart of SaveColorPanes.
    ''' </summary>
    Private Shared Sub LoadColorPanes(ByVal oIni As CIni, ByVal oColorChart As CColorChart)
        oColorChart.Clear()
        For nPane As Integer = 0 To oIni.LoadData("ColorChart", "NumColorPanes", 0) - 1
            Dim oPane As CColorPane = oColorChart.Add(oIni.LoadData("ColorPane_" & nPane, "PlotZone", enuPCDChartZone.None), oIni.LoadData("ColorPane_" & nPane, "Pane", ""))
            For nArea As Integer = 0 To oIni.LoadData("ColorPane_" & nPane, "NumColorPaneAreas", 0) - 1
                Dim sArea As String = "ColorPane_" & nPane & "_" & nArea
                Dim oArea As CColorPane.CPaneArea = oPane.AddArea(oIni.LoadData(sArea, "ColorPaneArea", 0))
                For nCriteria As Integer = 0 To oIni.LoadData(sArea, "NumColorPaneCriteria", 0) - 1
                    Dim sRule As String = sArea & "_" & nCriteria
                    Dim sSymbol As String = oIni.LoadData(sRule, "CriteriaRuleSymbol", "")
                    Using oReader As New IO.BinaryReader(New IO.MemoryStream(CType(oIni.LoadData(sRule, "CriteriaRule", Nothing), Byte())))
                        oArea.AddRule(oReader.ReadString(), If(sSymbol = "", "Current", sSymbol), ColorTranslator.FromOle(oIni.LoadData(sRule, "CriteriaRuleColor", 0)), oIni.LoadData(sRule, "CriteriaRuleFunction", ""))
                    End Using
                Next
            Next
        Next
    End Sub

#End Region

#Region " IOTVBAScriptNotify "

    Public ReadOnly Property VBAScriptNotifyName() As String Implements IOTVBAScriptNotify.VBAScriptNotifyName
        Get
            Return "ChartTemplate " & msPath
        End Get
    End Property

    Public Property VBAScriptNotifyUniqueID() As Integer Implements IOTVBAScriptNotify.VBAScriptNotifyUniqueID
        Get
            Return mnUniqueID
        End Get
        Set(ByVal nID As Integer)
            mnUniqueID = nID
        End Set
    End Property

    Public ReadOnly Property VBAScriptNotifyPriority() As enumNotifyPriority Implements IOTVBAScriptNotify.VBAScriptNotifyPriority
        Get
            Return enumNotifyPriority.enuLowest
        End Get
    End Property

    ''' <summary>
    ''' A deleted script's plots leave the template.
    ''' </summary>
    Public Sub VBAScriptDeleted(ByVal nType As enumVBAScriptType, ByVal sProgID As String) Implements IOTVBAScriptNotify.VBAScriptDeleted
        For n As Integer = mcolPlots.Count - 1 To 0 Step -1
            If String.Equals(mcolPlots(n).ProgID, sProgID, StringComparison.OrdinalIgnoreCase) Then RemovePlot(n)
        Next
    End Sub

    ''' <summary>
    ''' A changed script's plots get their object anew from the compiled script.
    ''' </summary>
    Public Sub VBAScriptChanged(ByRef anType() As enumVBAScriptType, ByRef asProgID() As String) Implements IOTVBAScriptNotify.VBAScriptChanged
        For Each sProgID As String In asProgID
            For n As Integer = 0 To mcolPlots.Count - 1
                If String.Equals(mcolPlots(n).ProgID, sProgID, StringComparison.OrdinalIgnoreCase) Then
                    CPlotTemplate.DisposePlottable(mcolPlots(n).Plottable)
                    mcolPlots(n).Plottable = TryCast(CVotingEngineLib.CreatePlottableObject(sProgID), CPlottableBase)
                End If
            Next
        Next
    End Sub

    Public Sub VBAScriptChangedFinalCall() Implements IOTVBAScriptNotify.VBAScriptChangedFinalCall
        Refresh()
    End Sub

    Public Sub DelegatesUpdated(ByVal nType As enuVBACompileProject) Implements IOTVBAScriptNotify.DelegatesUpdated
    End Sub

#End Region

    Public Sub Dispose() Implements IDisposable.Dispose
        For n As Integer = 0 To mcolPlots.Count - 1
            CPlotTemplate.DisposePlottable(mcolPlots(n).Plottable)
        Next
        mcolPlots.Clear()
        moIni.Dispose()
    End Sub

End Class
