Option Strict Off
Option Explicit On

Imports ObroVia
Imports BradaTia

''' <summary>
''' What every block of the flowchart shares: its unique ID, its numeric settings (kept in the
''' strategy file's INI table, in the section named by the unique ID) and their editing.
''' </summary>
<Serializable()> _
Public MustInherit Class CBlockBase
    Inherits CStrategyBlockBase

    Private msUniqueID As String = ""
    Private mbDirty As Boolean
    Private mdSettingsDate As Date
    Protected mcolParameters As New SortedList(New CaseInsensitiveComparer)

    ''' <summary>
    ''' Each block starts with its own settings at their default values.
    ''' </summary>
    Protected Sub New(ByVal asNames() As String, ByVal afDefaults() As Single)
        For i As Integer = 0 To asNames.Length - 1
            mcolParameters.Add(asNames(i), afDefaults(i))
        Next
    End Sub

    Public Overrides Function Description() As String
        Dim sText As String = ""
        For Each sName As String In mcolParameters.Keys
            sText &= IIf(sText = "", "", ", ") & sName & " " & mcolParameters(sName)
        Next
        Return sText
    End Function

    Public Overrides Property UniqueID() As String
        Get
            Return msUniqueID
        End Get
        Set(ByVal Value As String)
            msUniqueID = Value
        End Set
    End Property

    Public Overrides ReadOnly Property Symbol() As String
        Get
            Return ""
        End Get
    End Property

    Public Overrides ReadOnly Property Dirty() As Boolean
        Get
            Return mbDirty
        End Get
    End Property

    Public Overrides ReadOnly Property SettingsDate() As Date
        Get
            Return mdSettingsDate
        End Get
    End Property

    Public Overrides ReadOnly Property AcceptsMultipleConnections() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property AllowedAsLastBlock() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' The block's settings by name (a copy).
    ''' </summary>
    Public Function GetParameters() As SortedList
        Return CType(mcolParameters.Clone(), SortedList)
    End Function

    ''' <summary>
    ''' Sets the settings named in colValues; names the block doesn't have are ignored.
    ''' </summary>
    Public Sub SetParameters(ByVal colValues As SortedList)
        For Each sName As String In colValues.Keys
            If mcolParameters.Contains(sName) AndAlso CSng(mcolParameters(sName)) <> CSng(colValues(sName)) Then
                mcolParameters(sName) = CSng(colValues(sName))
                mbDirty = True
            End If
        Next
    End Sub

    Public Overrides Sub LoadSettings(ByVal sStrategyPath As String, ByVal sProfilePath As String, ByVal sResultsPath As String, ByVal sStrategyPassWord As String)
        Using oIni As New CIni(sStrategyPath, "INI")
            For Each sName As String In New ArrayList(mcolParameters.Keys)
                mcolParameters(sName) = CSng(oIni.LoadData(msUniqueID, sName, mcolParameters(sName)))
            Next
            mdSettingsDate = CDate(oIni.LoadData(msUniqueID, "SettingsDate", mdSettingsDate))
        End Using
        mbDirty = False
    End Sub

    Public Overrides Sub SaveSettings(ByVal sPath As String, ByVal bReSave As Boolean)
        If Not (mbDirty Or bReSave) Then Exit Sub
        mdSettingsDate = Now
        Using oIni As New CIni(sPath, "INI")
            For Each sName As String In mcolParameters.Keys
                oIni.SaveData(msUniqueID, sName, mcolParameters(sName))
            Next
            oIni.SaveData(msUniqueID, "SettingsDate", mdSettingsDate)
        End Using
        mbDirty = False
    End Sub

    Public Overrides Sub DeleteSettings(ByVal sPath As String)
        Using oIni As New CIni(sPath, "INI")
            For Each sName As String In mcolParameters.Keys
                oIni.SaveData(msUniqueID, sName, Nothing)
            Next
            oIni.SaveData(msUniqueID, "SettingsDate", Nothing)
        End Using
    End Sub

    Public Overrides Function EditSettingsEx(ByVal sProfileName As String, ByVal sPath As String, ByVal delAddParam As DelegateAddStrategyFinderParameter) As Boolean
        Dim frm As New frmBlockSettings
        frm.Initialize(Me, delAddParam)
        If gbAutoTesting Then
            frm.Show()
            Return True
        End If
        If frm.ShowDialog() <> DialogResult.OK OrElse delAddParam IsNot Nothing Then Return False
        SaveSettings(sPath, False)
        Return True
    End Function

    Protected Function Setting(ByVal sName As String) As Single
        Return CSng(mcolParameters(sName))
    End Function

    ''' <summary>
    ''' The block's signals over oDP (each an array of one signal code a bar) from those of the
    ''' blocks that feed it; a block with no rule of its own for the run passes them on.
    ''' </summary>
    Friend Overridable Function Run(ByVal sStrategy As String, ByVal oDP As CNSDPBase, ByVal aanInputs As List(Of Integer())) As List(Of Integer())
        Return aanInputs
    End Function

    ''' <summary>
    ''' Walks the signals anSig as a position. A signal is decided at a bar's close and filled at the
    ''' next bar's open (the last bar's close on the last bar). A long or short entry opens a position
    ''' when none is open; an exit, the opposite entry, or a close that has lost fStopLossPct or gained
    ''' fProfitTargetPct percent of the entry (0 for none) closes it, and the opposite entry then opens
    ''' the next. Returns the entries and exits (an exit and an entry on one bar are both set), and
    ''' adds each closed trade's profit a share to afProfits.
    ''' </summary>
    Friend Shared Function Trades(ByVal oDP As CNSDPBase, ByVal anSig() As Integer, ByVal fStopLossPct As Single, ByVal fProfitTargetPct As Single, ByVal afProfits As List(Of Single)) As Integer()
        Dim anTrades(oDP.NumRec - 1) As Integer
        Dim nPosition As Integer, fEntry As Single
        For nRec As Integer = 0 To oDP.NumRec - 1
            Dim nEntry As Integer = anSig(nRec) And 3
            If nPosition <> 0 Then
                Dim fGainPct As Single = (oDP.Close(nRec) - fEntry) * 100 / fEntry * If(nPosition = 1, 1, -1)
                If (anSig(nRec) And enuSignals.enuSignalsExit) <> 0 OrElse nEntry = 3 - nPosition OrElse _
                   (fStopLossPct > 0 AndAlso fGainPct <= -fStopLossPct) OrElse (fProfitTargetPct > 0 AndAlso fGainPct >= fProfitTargetPct) Then
                    anTrades(nRec) = enuSignals.enuSignalsExit
                    afProfits.Add((oDP.FillPrice(nRec) - fEntry) * If(nPosition = 1, 1, -1))
                    nPosition = 0
                End If
            End If
            If nPosition = 0 AndAlso (nEntry = 1 OrElse nEntry = 2) Then
                anTrades(nRec) = anTrades(nRec) Or nEntry
                nPosition = nEntry
                fEntry = oDP.FillPrice(nRec)
            End If
        Next
        Return anTrades
    End Function

    ''' <summary>
    ''' Hands the setting sName to the Strategy Finder, with the range around its value to start from.
    ''' </summary>
    Friend Sub AddParameter(ByVal sName As String, ByVal delAddParam As DelegateAddStrategyFinderParameter)
        Dim fValue As Single = CSng(mcolParameters(sName))
        delAddParam(New String() {"", msUniqueID, sName}, enuFieldType.enuFieldTypeSingle, True, fValue / 2, fValue * 2, Math.Max(fValue / 10, 1))
    End Sub

    Public Overrides Sub ClickVote(ByVal nButton As Short, ByVal nShift As Short, ByVal sStrategyID As String, ByVal sBlockId As String, _
                                   ByVal oDP As CNSDPBase, ByVal oResult As CVotingResultBase, ByVal oSignals As CVotingSignalsBase, ByVal oSymbol As INSSymbol, _
                                   ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal lRec As Integer, ByVal sStrategyPath As String)
        Dim nFirst As enuSignals, nSecond As enuSignals
        frmStrategyMain.GetBlockSignal(oDP, oSignals, lRec, nFirst, nSecond)
        If Not gbAutoTesting Then
            MsgBox(TL("%1 on %2: %3", Name(), Format(oDP.Date(lRec), "Long Date"), nFirst.ToString()), MsgBoxStyle.Information, Name())
        End If
    End Sub

End Class
