Option Strict Off
Option Explicit On

Imports System.IO
Imports ObroVia

''' <summary>
''' A profile: its name, description, mode and type, and its market date. Its database is
''' Profiles\&lt;Name&gt;.otp under the program's folder; naming an existing profile reads its
''' settings from there (section "Profile" of its INI table).
''' </summary>
Public Class CProfile
    Implements IDisposable

    Private Const PROFILE_SECTION As String = "Profile"
    Private msName As String = ""

    Public Property Name() As String
        Get
            Return msName
        End Get
        Set(ByVal sName As String)
            msName = sName
            If Not File.Exists(ProfileDatabase.Replace("\"c, Path.DirectorySeparatorChar)) Then Exit Property
            Using oIni As New CIni(ProfileDatabase, "INI")
                Description = oIni.LoadData(PROFILE_SECTION, "Description", Description)
                ProfileMode = oIni.LoadData(PROFILE_SECTION, "Mode", ProfileMode)
                ProfileType = oIni.LoadData(PROFILE_SECTION, "Type", ProfileType)
                FixedMarketDate = oIni.LoadData(PROFILE_SECTION, "FixedMarketDate", FixedMarketDate)
                MarketDate = oIni.LoadData(PROFILE_SECTION, "MarketDate", MarketDate)
            End Using
        End Set
    End Property

    Public Property Description() As String = ""
    Public Property ProfileMode() As enuProfileMode = enuProfileMode.enuEOD
    Public Property ProfileType() As enuProfileType = enuProfileType.enuStocks
    ''' <summary>
    ''' The date a test profile runs at; with FixedMarketDate, the date any profile runs at.
    ''' </summary>
    Public Property MarketDate() As Date
    Public Property FixedMarketDate() As Boolean

    ''' <summary>
    ''' The profile's database file.
    ''' </summary>
    Public ReadOnly Property ProfileDatabase() As String
        Get
            Return AppPath() & "\Profiles\" & msName & ".otp"
        End Get
    End Property

    Public ReadOnly Property IsEODProfile() As Boolean
        Get
            Return ProfileMode = enuProfileMode.enuEOD
        End Get
    End Property

    ''' <summary>
    ''' Writes the profile's settings to its database (created when it isn't there).
    ''' </summary>
    Public Sub Save()
        Using oIni As New CIni(ProfileDatabase, "INI")
            oIni.SaveData(PROFILE_SECTION, "Description", Description)
            oIni.SaveData(PROFILE_SECTION, "Mode", ProfileMode)
            oIni.SaveData(PROFILE_SECTION, "Type", ProfileType)
            oIni.SaveData(PROFILE_SECTION, "FixedMarketDate", FixedMarketDate)
            oIni.SaveData(PROFILE_SECTION, "MarketDate", MarketDate)
        End Using
    End Sub

    ''' <summary>
    ''' The profile holds nothing open; its settings stay readable.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

    ''' <summary>
    ''' True when test runs keep their orders for the reports and the portfolio simulation (the ToDo
    ''' list's test settings, section "Analyze" of the profile's INI); on unless switched off there.
    ''' </summary>
    Public ReadOnly Property EnableDataForReports() As Boolean
        Get
            Using oIni As New CIni(ProfileDatabase, "INI")
                Return oIni.LoadData("Analyze", "EnableDataForReports", True)
            End Using
        End Get
    End Property

    ''' <summary>
    ''' The profile's test settings (section "Analyze" of its INI): the back test runs over the
    ''' nLenBT bars before the forward test's last nLenFT bars, both floating with the data.
    ''' </summary>
    Public Function GetAnalyzeSettings(ByVal oTP As INSTradePeriodPC, ByVal nMinPeriodicity As enuPeriodicity, ByVal nMinCompression As Short, ByRef tSettings As TypeAnalyzeSettings) As Boolean
        Using oIni As New CIni(ProfileDatabase, "INI")
            tSettings.nLenBT = oIni.LoadData("Analyze", "BTLength", 500)
            tSettings.nLenFT = oIni.LoadData("Analyze", "FTLength", 100)
        End Using
        tSettings.bFloatingBacktest = True
        tSettings.bFloatingForwadTest = True
        tSettings.bFixedMarketDate = FixedMarketDate
        tSettings.dMarketDate = MarketDate
        Return True
    End Function

End Class
