Option Strict Off
Option Explicit On
Imports System.ComponentModel
Imports System.Runtime.InteropServices

''' <summary>
''' The first GUID is the COM class ID and the second the interface ID. COM clients bind by them, so
''' changing either breaks existing registrations. The generated COM interface takes its dispatch
''' ids from member order, so inserting, removing or reordering public members changes it for
''' early-bound callers.
''' </summary>
<ComClass("9652F3E4-2AF5-4FE8-A4A9-0E46C81D473C", "CD7629FB-BA35-41AC-9AFA-5A61F5DAA35D")> Public Class CGlobals

    '********************************************************
    '  Globals class
    '
    '  Purpose - holds global variables/constants
    '
    '  Assumptions - None
    '********************************************************
    'local constants
    Public ReadOnly Property ALL_ANALYZED_LIST_ID() As String
        Get
            ' Handed to the exception filter to carry the native fault details, which are then
            ' appended to the logged stack text.
            Dim sNativeInfo As String = String.Empty
            ' The When clause runs FilterNativeException before the stack unwinds, which is why
            ' Marshal.GetExceptionPointers can still describe the fault at that point. If the
            ' filter returns False, the Catch is skipped and the exception travels on to the
            ' caller untouched, so only exceptions the filter accepts are logged and swallowed.
            Try
                ' The property name serves as the return variable. If the Try fails and the
                ' exception is caught, the getter returns the type's default (Nothing, 0 or
                ' False). Every getter in this class follows the same pattern.
                ALL_ANALYZED_LIST_ID = "1"
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ' Logs and carries on without rethrowing, so a caller only sees the default value.
                ' Setters have no such wrapper and let exceptions through.
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property
    ''' <summary>
    ''' The three list-id properties return the distinct strings "0", "1" and "2". They are typed
    ''' String, so comparing one with a number relies on VB's run-time conversion under Option
    ''' Strict Off rather than on a compile-time check.
    ''' </summary>
    Public ReadOnly Property STATIC_SYMBOLS_LIST_ID() As String
        Get
            ' Declared inside the getter and reset to empty on every call, so details gathered for
            ' one failure never carry into the log entry of a later one.
            Dim sNativeInfo As String = String.Empty
            Try
                ' Assigning a literal leaves nothing of its own to fail, so here the Try and Catch
                ' only keep the shape that every getter in the class shares.
                STATIC_SYMBOLS_LIST_ID = "0"
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ' The logged text is the managed stack trace, a blank line, a fixed heading and
                ' then whatever the filter wrote into sNativeInfo; when the filter adds nothing,
                ' the heading is followed by an empty section.
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Read-only with no backing field, so every read rebuilds the same literal and no caller can
    ''' change the value at run time through this class.
    ''' </summary>
    Public ReadOnly Property POSITIONS_LIST_ID() As String
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                POSITIONS_LIST_ID = "2"
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ' Err.Number and Err.Description are read at the top of the Catch, where VB has
                ' just filled the Err object from ex; moving other calls ahead of LogError could
                ' let them reset Err and change what gets logged.
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    'these need to be here for binary compatibility
    Private mnMode As ObroVia.enuMode
    ''' <summary>
    ''' Game simulation, test profile and profiler manager values change what OT_Now and
    ''' UseLastBarOfData return, unless LabModeBegin is True.
    ''' </summary>
    Public Property Mode() As ObroVia.enuMode
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ' An enum field that has never been set reads as the member whose value is 0,
                ' because enums default to zero like the Integer beneath them.
                Mode = mnMode
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ' When this logs, the getter returns that same zero-valued enuMode, so a failed
                ' read and an unset field look alike to the caller.
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As ObroVia.enuMode)
            ' Any enuMode value is accepted, including a number with no named member, because VB
            ' does not range-check enum assignments. GetTestingEnvironment treats such a value
            ' like every other ordinary mode and chooses the default environment.
            mnMode = value
        End Set
    End Property
    Private mnLimitBarsDaily As Integer
    ''' <summary>
    ''' Stored as given: zero and negative values are kept, and the value starts at 0 until a caller
    ''' sets it. No member of this class reads it.
    ''' </summary>
    Public Property LimitBarsDaily() As Integer
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                LimitBarsDaily = mnLimitBarsDaily
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Integer)
            ' No clamping happens on write, so any limit must be enforced by the code that reads
            ' the value.
            mnLimitBarsDaily = value
        End Set
    End Property
    Private mnChartSpeed As ObroVia.enuChartSpeed
    ''' <summary>
    ''' A plain enum store like Mode, with no validation; unlike Mode it plays no part in OT_Now or
    ''' UseLastBarOfData.
    ''' </summary>
    Public Property ChartSpeed() As ObroVia.enuChartSpeed
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ChartSpeed = mnChartSpeed
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As ObroVia.enuChartSpeed)
            mnChartSpeed = value
        End Set
    End Property
    ''' <summary>
    ''' Starts False, so a fresh instance is never in lab mode. GetTestingEnvironment reads this
    ''' flag through goGlobals, so setting it on any other CGlobals instance leaves OT_Now and
    ''' UseLastBarOfData unchanged.
    ''' </summary>
    Private mbLabModeBegin As Boolean
    ''' <summary>
    ''' While True, lab mode overrides Mode: OT_Now returns LabMarketDate and UseLastBarOfData
    ''' returns False.
    ''' </summary>
    Public Property LabModeBegin() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                LabModeBegin = mbLabModeBegin
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Boolean)
            ' Nothing is cached from this flag: GetTestingEnvironment reads it again on each call,
            ' so the change applies from the very next OT_Now or UseLastBarOfData call.
            mbLabModeBegin = value
        End Set
    End Property


    '****************************************************************************
    '  Data days adjustments
    '****************************************************************************

    Private mbOmniDataSplitsAdjustment As Boolean
    ''' <summary>
    ''' The three adjustment flags are independent Booleans, each False until set. This class never
    ''' reads any of them, so their effect lies entirely with the code that queries them.
    ''' </summary>
    Public Property OmniDataSplitAdjustment() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                OmniDataSplitAdjustment = mbOmniDataSplitsAdjustment
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Boolean)
            mbOmniDataSplitsAdjustment = value
        End Set
    End Property
    Private mbOmniDataDividendsAdjustment As Boolean
    ''' <summary>
    ''' Set separately from the split and distributions flags; every combination of the three is
    ''' accepted, including all True or all False.
    ''' </summary>
    Public Property OmniDataDividendsAdjustment() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                OmniDataDividendsAdjustment = mbOmniDataDividendsAdjustment
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Boolean)
            mbOmniDataDividendsAdjustment = value
        End Set
    End Property
    Private mbOmniDataDistributionsAdjustment As Boolean
    ''' <summary>
    ''' Like the other two adjustment flags, a bare store with no side effect on set.
    ''' </summary>
    Public Property OmniDataDistributionsAdjustment() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                OmniDataDistributionsAdjustment = mbOmniDataDistributionsAdjustment
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Boolean)
            mbOmniDataDistributionsAdjustment = value
        End Set
    End Property


    ''' <summary>
    ''' Only the copy held by goGlobals matters to OT_Now, since it reads goGlobals.GameMarketDate
    ''' rather than Me.
    ''' </summary>
    Private mdGameMarketDate As Date
    ''' <summary>
    ''' OT_Now returns this in game simulation; if it is never set, that is 1 January 0001.
    ''' </summary>
    Public Property GameMarketDate() As Date
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                GameMarketDate = mdGameMarketDate
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Date)
            ' Date is a value type, so the setter keeps its own copy; later changes to the
            ' caller's variable do not reach this field.
            mdGameMarketDate = value
        End Set
    End Property

    ''' <summary>
    ''' Read on every OT_Now call rather than copied anywhere, so changing it while lab mode is on
    ''' moves the reported time at once.
    ''' </summary>
    Private mdLabMarketDate As Date
    ''' <summary>
    ''' OT_Now returns this while LabModeBegin is True; it has the same default if never set.
    ''' </summary>
    Public Property LabMarketDate() As Date
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                LabMarketDate = mdLabMarketDate
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Date)
            mdLabMarketDate = value
        End Set
    End Property
    Private msConfigDatabase As String
    ''' <summary>
    ''' A plain string store: Nothing until set, with no check that the path exists or that it names
    ''' the same file as gdbConfig.
    ''' </summary>
    Public Property ConfigDatabasePath() As String
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ConfigDatabasePath = msConfigDatabase
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As String)
            msConfigDatabase = value
        End Set
    End Property
    ''' <summary>
    ''' Holds only the reference; this class neither opens nor closes the database.
    ''' </summary>
    Private mdbProfile As dao.Database
    ''' <summary>
    ''' CLSCompliant(False) tells the compiler this member need not follow CLS rules, which it would
    ''' otherwise check for the dao.Database type when the assembly claims compliance; it changes
    ''' nothing at run time.
    ''' </summary>
    <CLSCompliant(False)> _
     Public Property gdbProfile() As dao.Database
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                gdbProfile = mdbProfile
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As dao.Database)
            ' Nothing is accepted too, which clears the stored reference with no effect on the
            ' database object that was held before.
            mdbProfile = value
        End Set
    End Property
    ''' <summary>
    ''' Like gdbProfile, a stored reference only.
    ''' </summary>
    Private mdbConfig As dao.Database
    ''' <summary>
    ''' Carries the same CLSCompliant(False) marking as gdbProfile, for the same dao.Database type.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Property gdbConfig() As dao.Database
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                gdbConfig = mdbConfig
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As dao.Database)
            ' gdbConfig and gdbProfile are separate fields, so the same Database object may be
            ' stored in both, and changing one slot leaves the other as it was.
            mdbConfig = value
        End Set
    End Property
    Private mbGroupTrader As Boolean
    ''' <summary>
    ''' A plain flag, False until set; no member of this class reads it.
    ''' </summary>
    Public Property GroupTrader() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                GroupTrader = mbGroupTrader
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Boolean)
            mbGroupTrader = value
        End Set
    End Property
    Private mbExit As Boolean
    ''' <summary>
    ''' gbExit and ExitStarted are separate fields, and setting one never changes the other, so any
    ''' order between them is kept by callers, not here.
    ''' </summary>
    Public Property gbExit() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                gbExit = mbExit
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Boolean)
            mbExit = value
        End Set
    End Property
    Private mbExitStarted As Boolean
    ''' <summary>
    ''' Nothing in this class resets the flag; once set True it stays True for the life of the
    ''' instance unless a caller sets it back.
    ''' </summary>
    Public Property ExitStarted() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ExitStarted = mbExitStarted
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Boolean)
            mbExitStarted = value
        End Set
    End Property
    Private mbLabShowPatterns As Boolean
    ''' <summary>
    ''' Unlike LabModeBegin and LabMarketDate, this lab setting is not consulted by
    ''' GetTestingEnvironment or OT_Now, so changing it does not alter the reported time.
    ''' </summary>
    Public Property LabShowPatterns() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                LabShowPatterns = mbLabShowPatterns
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Boolean)
            mbLabShowPatterns = value
        End Set
    End Property
    Private mbLabmodeDump As Boolean
    ''' <summary>
    ''' Another lab flag stored without effect inside this class; it is independent of LabModeBegin,
    ''' so it can be True while lab mode is off.
    ''' </summary>
    Public Property LabmodeDump() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                LabmodeDump = mbLabmodeDump
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Boolean)
            mbLabmodeDump = value
        End Set
    End Property
    Private mdLabModeStartDate As Date
    ''' <summary>
    ''' No check keeps the start date before LabModeEndDataDate; both default to 1 January 0001 and
    ''' either can be set alone.
    ''' </summary>
    Public Property LabModeStartDate() As Date
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                LabModeStartDate = mdLabModeStartDate
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Date)
            mdLabModeStartDate = value
        End Set
    End Property
    Private mdLabModeEndDataDate As Date
    ''' <summary>
    ''' Neither lab range date bounds LabMarketDate: OT_Now returns LabMarketDate even if it falls
    ''' outside LabModeStartDate to LabModeEndDataDate.
    ''' </summary>
    Public Property LabModeEndDataDate() As Date
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                LabModeEndDataDate = mdLabModeEndDataDate
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Date)
            mdLabModeEndDataDate = value
        End Set
    End Property

    Private mbLabModePatternStats As Boolean
    ''' <summary>
    ''' A plain Boolean store, False until set, independent of the other lab flags.
    ''' </summary>
    Public Property LabModePatternStats() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                LabModePatternStats = mbLabModePatternStats
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Boolean)
            mbLabModePatternStats = value
        End Set
    End Property
    Private mbOmniScans As Boolean
    ''' <summary>
    ''' Stored with no side effect; no member of this class reads it.
    ''' </summary>
    Public Property OmniScans() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                OmniScans = mbOmniScans
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Boolean)
            mbOmniScans = value
        End Set
    End Property
    Private mbOnDemand As Boolean
    ''' <summary>
    ''' Same pattern as OmniScans: False until set and never read here.
    ''' </summary>
    Public Property OnDemand() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                OnDemand = mbOnDemand
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Boolean)
            mbOnDemand = value
        End Set
    End Property
    ''' <summary>
    ''' OT_Now uses this together with MainCompression to pick the trade-period manager for a fixed
    ''' market date.
    ''' </summary>
    Private mnMainPeriodicity As ObroVia.enuPeriodicity
    ''' <summary>
    ''' Only goGlobals' value reaches OT_Now, which reads goGlobals.MainPeriodicity; the value held
    ''' by any other instance is ignored there.
    ''' </summary>
    Public Property MainPeriodicity() As ObroVia.enuPeriodicity
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                MainPeriodicity = mnMainPeriodicity
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As ObroVia.enuPeriodicity)
            mnMainPeriodicity = value
        End Set
    End Property
    ''' <summary>
    ''' Paired with MainPeriodicity when OT_Now snaps a fixed market date.
    ''' </summary>
    Private mnMainCompression As Short
    ''' <summary>
    ''' A Short, so it holds -32768 to 32767; whatever value is stored, including the unset 0, is
    ''' passed to goTradePeriodMgr without a range check here.
    ''' </summary>
    Public Property MainCompression() As Short
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                MainCompression = mnMainCompression
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Short)
            mnMainCompression = value
        End Set
    End Property
    Private msSymbolDir As String
    ''' <summary>
    ''' Stored as given; no trailing separator is added or checked, and it is Nothing until set.
    ''' </summary>
    Public Property SymbolDir() As String
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                SymbolDir = msSymbolDir
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As String)
            msSymbolDir = value
        End Set
    End Property
    ''' <summary>
    ''' Like gdbProfile, a stored reference only.
    ''' </summary>
    Private mdbSymbols As dao.Database
    ''' <summary>
    ''' The same attribute as on gdbProfile, written with its full System.CLSCompliant name; the two
    ''' forms are identical to the compiler.
    ''' </summary>
    <System.CLSCompliant(False)> _
     Public Property gdbSymbols() As dao.Database
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                gdbSymbols = mdbSymbols
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As dao.Database)
            ' Like the other database slots, any Database reference or Nothing may be stored.
            mdbSymbols = value
        End Set
    End Property
    ''' <summary>
    ''' Nothing until a list is assigned; this class never creates one, so a read before any set
    ''' returns Nothing.
    ''' </summary>
    Private mcolProfiles As System.Collections.SortedList
    ''' <summary>
    ''' The getter hands out the stored list itself, not a copy, so a caller's changes are seen by
    ''' every other holder of this object.
    ''' </summary>
    Public Property gcolProfiles() As System.Collections.SortedList
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                gcolProfiles = mcolProfiles
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As System.Collections.SortedList)
            ' Assigning a new list swaps the reference only; code still holding the old list keeps
            ' working on it and does not see the new one.
            mcolProfiles = value
        End Set
    End Property

    '  Window class instances
    <System.Obsolete("Use goMouse directly!")> _
    Public Property goMouseVB6 As CBusy
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ' No field of its own: it reads and writes modMain.goMouse, so both names always
                ' refer to the same object.
                goMouseVB6 = ObroVia.modMain.goMouse
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As CBusy)
            ' Assigning here replaces modMain.goMouse for every reader of that module field, not
            ' just for this CGlobals instance.
            ObroVia.modMain.goMouse = value
        End Set
    End Property
    Private moIni As CIni
    ''' <summary>
    ''' goIni shares its backing field with goIniVB6, so a value set through either name is what the
    ''' other returns.
    ''' </summary>
    Public Property goIni() As CIni
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                goIni = moIni
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As CIni)
            ' Setting goIni to Nothing also makes goIniVB6 return Nothing, as both read moIni.
            moIni = value
        End Set
    End Property
    ''' <summary>
    ''' Shares moIni with goIni. Under Option Strict Off, a value set here is converted to CIni at
    ''' run time, and the set throws if it is not one. A read converts the stored CIni back to
    ''' INSINI.
    ''' </summary>
    <Obsolete("Please use goIni / CIni")> _
     Public Property goIniVB6() As ObroVia.INSINI
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                goIniVB6 = moIni
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As ObroVia.INSINI)
            moIni = value
        End Set
    End Property
    Private moSeasonality As ObroVia.ISeasonalityModuleBase
    ''' <summary>
    ''' Holds whichever implementation of ISeasonalityModuleBase is assigned, or Nothing until then;
    ''' the getter does not create one on first use.
    ''' </summary>
    Public Property goSeasonalityModule() As ObroVia.ISeasonalityModuleBase
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                goSeasonalityModule = moSeasonality
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As ObroVia.ISeasonalityModuleBase)
            moSeasonality = value
        End Set
    End Property
    'debug/tracing info ////////////////////////////////////////////
    Private mbTraceData As Boolean
    ''' <summary>
    ''' TraceData, BypassDataFilter and DebugStats are plain Booleans, False until set and read
    ''' nowhere in this class.
    ''' </summary>
    Public Property TraceData() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                TraceData = mbTraceData
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Boolean)
            mbTraceData = value
        End Set
    End Property
    Private mbBypassDataFilter As Boolean
    ''' <summary>
    ''' Stored only; this class applies no data filter itself, whatever the flag holds.
    ''' </summary>
    Public Property BypassDataFilter() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                BypassDataFilter = mbBypassDataFilter
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Boolean)
            mbBypassDataFilter = value
        End Set
    End Property
    Private mbDebugStats As Boolean
    ''' <summary>
    ''' Like TraceData, a bare switch with no effect inside this class.
    ''' </summary>
    Public Property DebugStats() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                DebugStats = mbDebugStats
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Boolean)
            mbDebugStats = value
        End Set
    End Property
    'code profiling
    Private mnNumRunsSignals As Integer
    ''' <summary>
    ''' Counters are plain get/set, so an increment is a separate read and write by the caller. VB
    ''' Integer addition throws OverflowException past Integer.MaxValue unless the project removes
    ''' overflow checks.
    ''' </summary>
    Public Property NumRunsSignals() As Integer
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                NumRunsSignals = mnNumRunsSignals
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Integer)
            ' The setter stores the value as given, so a caller can reset the count to 0 or set it
            ' to any other value, including a negative one.
            mnNumRunsSignals = value
        End Set
    End Property
    Private mdTotalTimeSignals As Double
    ''' <summary>
    ''' Nothing ties this total to NumRunsSignals in this class; each is set separately, so a caller
    ''' dividing one by the other must guard against a zero count, since Double division by 0 gives
    ''' Infinity or NaN rather than an exception.
    ''' </summary>
    Public Property TotalTimeSignals() As Double
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                TotalTimeSignals = mdTotalTimeSignals
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Double)
            mdTotalTimeSignals = value
        End Set
    End Property
    Private mnNumRunsPatterns As Integer
    ''' <summary>
    ''' Another plain Integer counter, 0 at start, with the same separate read and write on each
    ''' increment as NumRunsSignals.
    ''' </summary>
    Public Property NumRunsPatterns() As Integer
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                NumRunsPatterns = mnNumRunsPatterns
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Integer)
            mnNumRunsPatterns = value
        End Set
    End Property
    Private mdTotalTimePatterns As Double
    ''' <summary>
    ''' A Double total like TotalTimeSignals; Double addition does not throw, so very large totals
    ''' lose precision or reach Infinity instead of raising an error.
    ''' </summary>
    Public Property TotalTimePatterns() As Double
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                TotalTimePatterns = mdTotalTimePatterns
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Double)
            mdTotalTimePatterns = value
        End Set
    End Property
    Private mnNumUpdatesFL As Integer
    ''' <summary>
    ''' Integer counter with the same overflow behaviour as NumRunsSignals.
    ''' </summary>
    Public Property NumUpdatesFL() As Integer
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                NumUpdatesFL = mnNumUpdatesFL
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Integer)
            mnNumUpdatesFL = value
        End Set
    End Property
    Private mdTotalTimeUpdateFL As Double
    ''' <summary>
    ''' Double total kept apart from NumUpdatesFL; the two are not updated together by this class.
    ''' </summary>
    Public Property TotalTimeUpdateFL() As Double
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                TotalTimeUpdateFL = mdTotalTimeUpdateFL
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Double)
            mdTotalTimeUpdateFL = value
        End Set
    End Property
    Private mnNumUpdatesPS As Integer
    ''' <summary>
    ''' Integer counter, 0 at start; no member here resets it, so it keeps its value until a caller
    ''' writes a new one.
    ''' </summary>
    Public Property NumUpdatesPS() As Integer
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                NumUpdatesPS = mnNumUpdatesPS
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Integer)
            mnNumUpdatesPS = value
        End Set
    End Property
    Private mdTotalTimeUpdatePS As Double
    ''' <summary>
    ''' Double total, independent of NumUpdatesPS in this class.
    ''' </summary>
    Public Property TotalTimeUpdatePS() As Double
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                TotalTimeUpdatePS = mdTotalTimeUpdatePS
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Double)
            mdTotalTimeUpdatePS = value
        End Set
    End Property
    Private mnNumAnalysis As Integer
    ''' <summary>
    ''' Integer counter like the others, with no reset of its own.
    ''' </summary>
    Public Property NumAnalysis() As Integer
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                NumAnalysis = mnNumAnalysis
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Integer)
            mnNumAnalysis = value
        End Set
    End Property
    Private mdTotalTimeAnalysis As Double
    ''' <summary>
    ''' Double total with no link to NumAnalysis inside this class.
    ''' </summary>
    Public Property TotalTimeAnalysis() As Double
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                TotalTimeAnalysis = mdTotalTimeAnalysis
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Double)
            mdTotalTimeAnalysis = value
        End Set
    End Property
    ''' <summary>
    ''' AndAlso skips goProfile.IsEODProfile whenever this flag is False, so an unset flag never
    ''' touches the profile at all.
    ''' </summary>
    Private mbBatchDownload As Boolean
    Public Property BatchDownload() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ' goProfile may be Nothing here, and then the stored flag is used alone.
                If goProfile IsNot Nothing Then
                    ' While a profile is loaded, the stored flag counts only for an end-of-day
                    ' profile. Set True and read with a non-EOD profile, it gives False; with no
                    ' profile, it comes back as set. The setter stores the raw value without this
                    ' check.
                    BatchDownload = mbBatchDownload AndAlso goProfile.IsEODProfile
                Else
                    BatchDownload = mbBatchDownload
                End If
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Boolean)
            ' Because the profile check happens on read, a True stored while a non-EOD profile is
            ' loaded will read as True later, with no new set, once an end-of-day profile is
            ' loaded or the profile is unloaded.
            mbBatchDownload = value
        End Set
    End Property
    Private mbGeometryServer As Boolean
    ''' <summary>
    ''' A plain Boolean store, False until set.
    ''' </summary>
    Public Property GeometryServer() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                GeometryServer = mbGeometryServer
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Boolean)
            mbGeometryServer = value
        End Set
    End Property
    Private moLoadSave As ObroVia.INSLoadSave
    ''' <summary>
    ''' goLoadSave, goLSNSData and goLSCSVData are three separate INSLoadSave slots; nothing stops
    ''' one object being assigned to several of them.
    ''' </summary>
    Public Property goLoadSave() As ObroVia.INSLoadSave
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                goLoadSave = moLoadSave
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As ObroVia.INSLoadSave)
            moLoadSave = value
        End Set
    End Property
    Private moLSNSData As ObroVia.INSLoadSave
    ''' <summary>
    ''' Nothing until set; the getter does not create a loader on demand.
    ''' </summary>
    Public Property goLSNSData() As ObroVia.INSLoadSave
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                goLSNSData = moLSNSData
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As ObroVia.INSLoadSave)
            moLSNSData = value
        End Set
    End Property
    Private moLSCSVData As ObroVia.INSLoadSave
    ''' <summary>
    ''' Same as the other two slots: a stored reference that starts as Nothing.
    ''' </summary>
    Public Property goLSCSVData() As ObroVia.INSLoadSave
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                goLSCSVData = moLSCSVData
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As ObroVia.INSLoadSave)
            moLSCSVData = value
        End Set
    End Property
    ''' <summary>
    ''' A fixed display string with no setter or field; it is not derived from PRODUCT_MAJOR or
    ''' REVISION, so each must be changed on its own.
    ''' </summary>
    Public ReadOnly Property DISPLAY_VER() As String
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                DISPLAY_VER = "2009"
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property
    Public ReadOnly Property PRODUCT_MAJOR() As String
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ' A String, so comparing two of these as text orders them character by character
                ' and "9" sorts after "14"; convert with CInt before comparing them as numbers.
                PRODUCT_MAJOR = "14"
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property
    Public ReadOnly Property PRODUCT_DRIVE() As String
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ' A fixed drive string with a colon and no backslash; "W:" & "x" would name a
                ' drive-relative path, so callers joining paths must add the separator.
                PRODUCT_DRIVE = "W:" 'possible scheme for net appications
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property
    ''' <summary>
    ''' REVISION reads this through CInt, so it must stay numeric text; a non-digit value would make
    ''' REVISION throw inside its own Try.
    ''' </summary>
    Public ReadOnly Property PRODUCT_VERSION_RELEASE() As String
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                PRODUCT_VERSION_RELEASE = "3" 'possible scheme for net appications
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property
    Public ReadOnly Property REVISION_LETTER() As String
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ' Stands alone: neither REVISION nor BUILD_NUMBER reads it.
                REVISION_LETTER = "V" 'possible scheme for net appications
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property
    ''' <summary>
    ''' CInt parses the text at run time; a non-numeric value would throw here and go through the
    ''' filter below.
    ''' </summary>
    Public ReadOnly Property BUILD_NUMBER() As Integer
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                'manually updated at every build
                'possible scheme for net appications
                BUILD_NUMBER = CInt("67")
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property
    ''' <summary>
    ''' REVISION reads PRODUCT_VERSION_RELEASE through Me, so that getter's own Try and filter run
    ''' first, inside this getter's Try.
    ''' </summary>
    Public ReadOnly Property REVISION() As Integer
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ' Release 3 and build 67 give 3 * 1000 + 67 = 3067. The build number is a separate
                ' literal here, not a read of BUILD_NUMBER, so both must change together. A build
                ' number of 1000 or more would spill into the release digit.
                REVISION = CInt(Me.PRODUCT_VERSION_RELEASE) * 1000 + CInt("67")
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Not part of REVISION.
    ''' </summary>
    Public ReadOnly Property BUILD_OFFSET() As Integer
        Get
            ' BUILD_NUMBER does not read it either, so changing it moves neither of those values.
            Dim sNativeInfo As String = String.Empty
            Try
                'manually updated at every build just after release
                BUILD_OFFSET = 4
                'possible scheme for net appications
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Returns one fixed enum member; like the other version properties it has no setter and no
    ''' backing field.
    ''' </summary>
    Public ReadOnly Property RELEASE_TYPE() As ObroVia.enuReleaseType
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                'manually updated at every build
                RELEASE_TYPE = ObroVia.enuReleaseType.RELEASE_TYPE_RELEASE 'possible alternative for net appications
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    Private mnGraphMode As ObroVia.enuPCDGraphMode
    ''' <summary>
    ''' Plain enum store, starting at the zero-valued member of enuPCDGraphMode.
    ''' </summary>
    Public Property GraphMode() As ObroVia.enuPCDGraphMode
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                GraphMode = mnGraphMode
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As ObroVia.enuPCDGraphMode)
            mnGraphMode = value
        End Set
    End Property
    Private msChartTemplate As String
    ''' <summary>
    ''' Nothing until set; no check is made that the named template exists.
    ''' </summary>
    Public Property ChartTemplate() As String
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ChartTemplate = msChartTemplate
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As String)
            msChartTemplate = value
        End Set
    End Property

    ''' <summary>
    ''' Forwards to modMain.gbAutoTesting and keeps no state in this instance, so every CGlobals
    ''' instance sees the same flag.
    ''' </summary>
    Public Property AutoTesting() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                AutoTesting = ObroVia.modMain.gbAutoTesting
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Boolean)
            ObroVia.modMain.gbAutoTesting = value
        End Set
    End Property

    ''' <summary>
    ''' Stored in modMain like AutoTesting, so the value is shared by all instances.
    ''' </summary>
    Public Property InternetTimeOut() As Integer
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                InternetTimeOut = ObroVia.modMain.gnInternetTimeOut
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As Integer)
            ' Any Integer passes through, including zero or negative; this class applies no bounds
            ' and attaches no unit.
            ObroVia.modMain.gnInternetTimeOut = value
        End Set
    End Property

    Private moUtility As CUtility
    ''' <summary>
    ''' Holds a CUtility reference with no creation on first read; reads before a set return
    ''' Nothing.
    ''' </summary>
    Public Property Utility() As CUtility
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                Utility = moUtility
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As CUtility)
            moUtility = value
        End Set
    End Property

    ''' <summary>
    ''' Forwards to modUtilityMain.goBrokerManager. The Obsolete attribute only warns .NET callers
    ''' at compile time and does not affect COM callers.
    ''' </summary>
    <Obsolete(".Net should use goBrokerManager directly!")> _
     Public Property goBrokerManager() As ObroVia.IBrokerManager
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                goBrokerManager = modUtilityMain.goBrokerManager
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As ObroVia.IBrokerManager)
            ' Assigning here replaces the module-wide broker manager that .NET code reads
            ' directly, so both paths change together.
            modUtilityMain.goBrokerManager = value
        End Set
    End Property

    ''' <summary>
    ''' Forwards to modUtilityMain.goAlertManager, so this and the module field are one value.
    ''' </summary>
    <Obsolete(".Net should use goAlertManager directly!")> _
     Public Property goAlertManager() As ObroVia.IAlertManager
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                goAlertManager = modUtilityMain.goAlertManager
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As ObroVia.IAlertManager)
            modUtilityMain.goAlertManager = value
        End Set
    End Property

    ''' <summary>
    ''' Forwards to modUtilityMain.goMainWindow, so this and the module field are one value.
    ''' </summary>
    <Obsolete(".Net should use goMainWindow directly!")> _
     Public Property goMainWindow() As ObroVia.IWindowInfo
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                goMainWindow = modUtilityMain.goMainWindow
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(value As ObroVia.IWindowInfo)
            modUtilityMain.goMainWindow = value
        End Set
    End Property

    Private mbSWLiveInstalled As Boolean
    Public ReadOnly Property SWLiveInstalled() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                SWLiveInstalled = Me.mbSWLiveInstalled
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    Private msSWLivePath As String
    Public ReadOnly Property SWLivePath() As String
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                SWLivePath = Me.msSWLivePath
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returns the current time as the rest of the program should see it. If an exception passes
    ''' the native filter and is caught, nothing has been assigned, and the function returns Date's
    ''' default of 1 January 0001.
    ''' </summary>
    Public Function OT_Now() As Date
        Dim sNativeInfo As String = String.Empty
        ' Any exception the filter accepts, whether from GetTestingEnvironment, goProfile or the
        ' trade-period manager, is logged below and the function still returns normally.
        Try
            ' Each simulated environment answers with its own stored date instead of the system
            ' clock; only the default environment can reach Now. This reads goGlobals rather than
            ' Me, so any instance reports the shared instance's clock.
            Select Case GetTestingEnvironment()
                Case CGlobals.enuTestingEnvironment.enuTestingEnvironmentLab
                    ' The lab date is returned as stored. It gets neither the end-of-day
                    ' adjustment nor the trade-date snapping applied to a fixed profile date
                    ' below.
                    OT_Now = goGlobals.LabMarketDate
                Case CGlobals.enuTestingEnvironment.enuTestingEnvironmentGame
                    OT_Now = goGlobals.GameMarketDate
                Case CGlobals.enuTestingEnvironment.enuTestingEnvironmentTestProfile
                    ' GetTestingEnvironment returns this case only after checking that goProfile
                    ' IsNot Nothing. As with the lab and game dates, the profile date is returned
                    ' without adjustment.
                    OT_Now = goProfile.MarketDate
                ' Default covers live running and also a loaded profile whose ProfileMode is not
                ' test profile while Mode asks for one.
                Case CGlobals.enuTestingEnvironment.enuTestingEnvironmentDefault
                    ' In the default environment no profile may be loaded, and then the live clock
                    ' applies.
                    If goProfile IsNot Nothing Then
                        ' Only a profile with FixedMarketDate replaces the clock; a loaded profile
                        ' without it still gets live time.
                        If goProfile.FixedMarketDate Then
                            ' A local Date copy, so the midnight adjustment below never writes
                            ' back to goProfile.MarketDate.
                            Dim dTmp As System.DateTime
                            dTmp = goProfile.MarketDate
                            ' A fixed market date with no time part (exactly 00:00:00) is moved to
                            ' 23:59 of the same day, so the whole day counts as elapsed. For
                            ' example, 5 March 00:00 becomes 5 March 23:59, since 1439 = 24 * 60 -
                            ' 1 minutes. A date with any nonzero time is passed on unchanged.
                            If dTmp.TimeOfDay.Ticks = 0 Then dTmp = dTmp.AddMinutes(1439)
                            ' The fixed date is snapped by the trade-period manager for the main
                            ' periodicity and compression. Changing MainPeriodicity or
                            ' MainCompression therefore changes what OT_Now returns for the same
                            ' profile date.
                            OT_Now = goTradePeriodMgr(goGlobals.MainPeriodicity, goGlobals.MainCompression).MakeTradeDate(dTmp)
                        Else
                            ' Now is local system time with its time of day, and it does not go
                            ' through MakeTradeDate, so live time is never snapped to a trade
                            ' period.
                            OT_Now = Now
                        End If
                    Else
                        ' Same live clock; with no profile, MainPeriodicity and MainCompression
                        ' play no part.
                        OT_Now = Now
                    End If

                ' No current enum value reaches this case. It keeps the live clock for any value
                ' added without a matching Case.
                Case Else
                    OT_Now = Now
            End Select
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            ' A caller cannot tell this logged-failure default from an unset lab or game date,
            ' since both give 1 January 0001.
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Returns True only for the default (live) environment; lab, game and test-profile runs are
    ''' told to leave out the final bar. A caught exception makes it return False, the Boolean
    ''' default.
    ''' </summary>
    Public Function UseLastBarOfData() As Boolean
        Dim sNativeInfo As String = String.Empty
        Try
            ' GetTestingEnvironment is called afresh, so the answer follows LabModeBegin, Mode and
            ' the loaded profile at the moment of the call, and two calls around a mode change can
            ' differ.
            Select Case GetTestingEnvironment()
                Case CGlobals.enuTestingEnvironment.enuTestingEnvironmentLab
                    UseLastBarOfData = False
                Case CGlobals.enuTestingEnvironment.enuTestingEnvironmentGame
                    UseLastBarOfData = False
                Case CGlobals.enuTestingEnvironment.enuTestingEnvironmentTestProfile
                    ' Reached only with a loaded profile in test-profile ProfileMode; Mode set to
                    ' test profile or profiler manager without such a profile falls to the default
                    ' case and returns True.
                    UseLastBarOfData = False
                Case CGlobals.enuTestingEnvironment.enuTestingEnvironmentDefault
                    ' Includes the case where a profile with FixedMarketDate is loaded: OT_Now
                    ' then reports the fixed date, yet this still returns True.
                    UseLastBarOfData = True
                ' Matches the default case, so an environment value with no Case of its own
                ' behaves as live.
                Case Else
                    UseLastBarOfData = True
            End Select
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            ' On a logged failure the function returns False, the same answer as the lab, game and
            ' test-profile environments.
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' Private to this class. Default has the value 0, so an unassigned variable of this type means
    ''' the live environment.
    ''' </summary>
    Private Enum enuTestingEnvironment
        ''' <summary>
        ''' Lab, Game and TestProfile follow as 1, 2 and 3 by implicit numbering. Only the names are
        ''' compared in this class, so reordering the later members changes nothing here, but moving
        ''' Default off 0 would change what an unassigned variable means.
        ''' </summary>
        enuTestingEnvironmentDefault
        enuTestingEnvironmentLab
        enuTestingEnvironmentGame
        enuTestingEnvironmentTestProfile
    End Enum

    ''' <summary>
    ''' The order of the checks sets the precedence. LabModeBegin wins over any Mode, and game
    ''' simulation comes next. Test profile needs both a matching Mode and a loaded profile whose
    ''' own ProfileMode is test profile. There is no Try here, so an exception surfaces in the
    ''' calling OT_Now or UseLastBarOfData and goes through their filters.
    ''' </summary>
    Private Function GetTestingEnvironment() As enuTestingEnvironment

        ' Reads goGlobals, not Me, like its callers.
        If goGlobals.LabModeBegin Then
            ' Wins even when goProfile is Nothing, since the lab branch never looks at the
            ' profile.
            GetTestingEnvironment = CGlobals.enuTestingEnvironment.enuTestingEnvironmentLab
        ElseIf goGlobals.Mode = ObroVia.enuMode.enuModeGameSim Then
            ' Game simulation needs no profile either; the game date is used whether or not
            ' goProfile is loaded.
            GetTestingEnvironment = CGlobals.enuTestingEnvironment.enuTestingEnvironmentGame
        ElseIf goGlobals.Mode = ObroVia.enuMode.enuModeTestProfile Or goGlobals.Mode = ObroVia.enuMode.enuModeProfilerManager Then
            ' Without a loaded profile these modes fall back to the default environment, so OT_Now
            ' then returns the live clock and UseLastBarOfData returns True.
            If goProfile IsNot Nothing Then
                ' Compares the profile's own enuProfileMode, a separate enum from enuMode, so Mode
                ' alone can never select the test-profile environment.
                If goProfile.ProfileMode = ObroVia.enuProfileMode.enuModeTestProfile Then
                    GetTestingEnvironment = CGlobals.enuTestingEnvironment.enuTestingEnvironmentTestProfile
                Else
                    ' A loaded profile in another ProfileMode uses the default environment, where
                    ' OT_Now still returns its snapped market date if FixedMarketDate is set.
                    GetTestingEnvironment = CGlobals.enuTestingEnvironment.enuTestingEnvironmentDefault

                End If
            Else
                GetTestingEnvironment = CGlobals.enuTestingEnvironment.enuTestingEnvironmentDefault
            End If
        Else
            ' Every other Mode, including a value with no named member, lands here; with
            ' LabModeBegin False this is the live environment.
            GetTestingEnvironment = CGlobals.enuTestingEnvironment.enuTestingEnvironmentDefault
        End If

    End Function


End Class
