Option Strict Off
Option Explicit On

Imports System.IO
Imports ObroVia

''' <summary>
''' The program's process callback (goOTProcessCallback, and goDataServer for the data side): the
''' main window and the libraries hand it their commands (mode changes, realtime start, settings
''' import, database repair, registration) and ask it for the state of the realtime data.
''' </summary>
Public Class CProcessCallback
    Implements IOTProcessV2

    ''' <summary>
    ''' Raised after a SetMode command changed goGlobals.Mode, so the main window shows it.
    ''' </summary>
    Public Event ModeChanged(ByVal nMode As enuMode)

    Private ReadOnly moSecurity As CSecurity
    Private mbCancel As Boolean
    Private mbPending As Boolean
    Private mbRTInitialized As Boolean
    Private mbPaused As Boolean
    Private moRTLoadSave As INSLoadSave
    Private msGlobalSymbol As String = ""
    Private mnGlobalSymbolType As enuSymbolType

    ''' <summary>
    ''' The data manager that loads a symbol's bars (set by the start once it exists).
    ''' </summary>
    Public Property DPMgr() As IOTDPMgr

    Public Sub New(ByVal oSecurity As CSecurity)
        moSecurity = oSecurity
    End Sub

    ''' <summary>
    ''' Runs a command of the program. SetMode takes the new enuMode as vData.
    ''' </summary>
    Public Sub CmdRequest(ByVal nCommand As enuCommandId, ByVal vData As Object, ByVal nRequire As enuProcessRequire)
        mbCancel = False
        mbPending = True
        Try
            Select Case nCommand
                Case enuCommandId.SetMode
                    goGlobals.Mode = CType(vData, enuMode)
                    RaiseEvent ModeChanged(goGlobals.Mode)
            End Select
        Finally
            mbPending = False
        End Try
    End Sub

    Public Sub Cancel() Implements IOTProcessV2.Cancel
        mbCancel = True
    End Sub

    Public Function ProcessIsPending() As Boolean Implements IOTProcessV2.ProcessIsPending
        Return mbPending
    End Function

    ''' <summary>
    ''' True once Cancel was asked since the last command began.
    ''' </summary>
    Public ReadOnly Property Cancelled() As Boolean
        Get
            Return mbCancel
        End Get
    End Property

#Region " Realtime data "

    Public Sub StartupRealtime(ByVal nStartup As enuRTStartup)
        mbRTInitialized = True
        mbPaused = False
    End Sub

    Public ReadOnly Property RTInitialized() As Boolean
        Get
            Return mbRTInitialized
        End Get
    End Property

    Public ReadOnly Property Paused() As Boolean
        Get
            Return mbPaused
        End Get
    End Property

    ''' <summary>
    ''' Resumes paused realtime data.
    ''' </summary>
    Public Sub PauseDone()
        mbPaused = False
    End Sub

    ''' <summary>
    ''' The store of the realtime bars; Nothing until realtime data is started with a store.
    ''' </summary>
    Public Function goRTLoadSave() As INSLoadSave
        Return moRTLoadSave
    End Function

    ''' <summary>
    ''' The fewest bars a realtime series keeps when it is saved ([RealTime] MaxBarsSaved).
    ''' </summary>
    Public Function MaxBarsSaved() As Integer
        If goGlobals.goIni Is Nothing Then Return 0
        Return goGlobals.goIni.LoadData("RealTime", "MaxBarsSaved", 0)
    End Function

    ''' <summary>
    ''' Makes sSymbol the symbol the data server works on.
    ''' </summary>
    Public Sub SetGlobalSymbol(ByVal sSymbol As String, ByVal nSymbolType As enuSymbolType)
        msGlobalSymbol = sSymbol
        mnGlobalSymbolType = nSymbolType
    End Sub

    ''' <summary>
    ''' Loads the bars of oSymbol (a symbol object: Symbol, Country, Exchange, SymbolType) through
    ''' the data manager; bLoadedFromDataBase tells whether any came back.
    ''' </summary>
    Public Function LoadOTDataNET(ByVal oSymbol As Object, ByVal dEndDate As Date, ByVal nNumRecs As Integer, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef bLoadedFromDataBase As Boolean, ByRef dStartDate As Date) As Object
        Dim oDP As IOTDP = Nothing

        bLoadedFromDataBase = False
        If DPMgr IsNot Nothing Then
            oDP = DPMgr.CreateDP(oSymbol.Symbol, oSymbol.Country, oSymbol.Exchange, oSymbol.SymbolType, nPeriodicity, nCompression)
        End If
        If oDP IsNot Nothing Then
            bLoadedFromDataBase = oDP.NumRec > 0
            If bLoadedFromDataBase Then dStartDate = oDP.Date(0)
        End If
        Return oDP
    End Function

#End Region

#Region " Tools "

    ''' <summary>
    ''' Copies the settings of the prior version ([Settings] PriorVersionPath, else the OT2008 folder
    ''' beside the program's): each setting of its OT.otd that this version lacks, and each of its
    ''' profiles that this version lacks. Returns how many were copied.
    ''' </summary>
    Public Function ImportPriorSettings(ByVal bSilent As Boolean) As Integer
        Dim sPrior As String = goGlobals.goIni.LoadData("Settings", "PriorVersionPath", Path.GetDirectoryName(AppPath()) & "\OT2008")
        Dim sPriorIni As String = sPrior & "\OT.otd"
        Dim nCopied As Integer

        If Not File.Exists(sPriorIni.Replace("\"c, Path.DirectorySeparatorChar)) Then
            Tell(bSilent, TL("No settings of a prior version were found in %1.", sPrior))
            Return 0
        End If
        Dim oDB As DAO.Database = New DAO.DBEngine().OpenDatabase(sPriorIni)
        Dim oRS As DAO.Recordset = oDB.OpenRecordset("SELECT [Section], [Item] FROM [INI]")
        Using oPriorIni As New CIni(sPriorIni, "INI")
            While Not oRS.EOF
                If goGlobals.goIni.LoadData(oRS.Fields("Section").Value, oRS.Fields("Item").Value, Nothing) Is Nothing Then
                    goGlobals.goIni.SaveData(oRS.Fields("Section").Value, oRS.Fields("Item").Value, oPriorIni.LoadData(oRS.Fields("Section").Value, oRS.Fields("Item").Value, Nothing))
                    nCopied += 1
                End If
                oRS.MoveNext()
            End While
        End Using
        oRS.Close()
        oDB.Close()

        Dim sProfiles As String = (sPrior & "\Profiles").Replace("\"c, Path.DirectorySeparatorChar)
        If Directory.Exists(sProfiles) Then
            Dim sTarget As String = (AppPath() & "\Profiles").Replace("\"c, Path.DirectorySeparatorChar)
            Directory.CreateDirectory(sTarget)
            For Each sFile As String In Directory.GetFiles(sProfiles, "*.otp")
                If Not File.Exists(Path.Combine(sTarget, Path.GetFileName(sFile))) Then
                    File.Copy(sFile, Path.Combine(sTarget, Path.GetFileName(sFile)))
                    nCopied += 1
                End If
            Next
        End If
        Tell(bSilent, TL("%1 settings were imported from %2.", nCopied, sPrior))
        Return nCopied
    End Function

    ''' <summary>
    ''' Tools > Repair Database: the repair window.
    ''' </summary>
    Public Sub ShowRepairForm()
        Using oForm As New frmRepairDB
            oForm.ShowDialog()
        End Using
    End Sub

    Private Shared Sub Tell(ByVal bSilent As Boolean, ByVal sMessage As String)
        ObroVia.modOTError.Log(sMessage)
        If Not bSilent AndAlso Not ObroVia.modMain.gbAutoTesting Then MsgBox(sMessage, MsgBoxStyle.Information, AppName())
    End Sub

#End Region

#Region " Registration "

    ''' <summary>
    ''' Help > Registration: the registration window (the program's state; a code entered is checked).
    ''' </summary>
    Public Sub ShowRegistration()
        Using oForm As New frmRegistration(moSecurity, Edition(True))
            oForm.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' The edition the licence allows: "Unregistered" while no registration is held.
    ''' </summary>
    Public Function Edition(ByVal bShort As Boolean) As String
        Dim sEdition As String

        If moSecurity Is Nothing OrElse moSecurity.CustomerNumber = 0 Then
            sEdition = TL("Unregistered")
        ElseIf moSecurity.AuthorizedPRO Then
            sEdition = TL("Professional")
        Else
            sEdition = TL("Standard")
        End If
        If bShort Then Return sEdition
        Return TL("%1 %2 (%3)", AppName(), goGlobals.DISPLAY_VER, sEdition)
    End Function

#End Region

End Class
