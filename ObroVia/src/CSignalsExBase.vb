Option Strict Off
Option Explicit On

''' <summary>
''' Which entries a signal list keeps.
''' </summary>
<System.Runtime.InteropServices.Guid(modGUIDs.enumAcceptableSignals_GUID)> _
Public Enum enumAcceptableSignals
    ''' <summary>
    ''' No member has the value 0, which is the default of an unassigned field of this type. Both
    ''' equals LongOnly Or ShortOnly (1 Or 2 = 3).
    ''' </summary>
    LongOnly = 1
    ShortOnly = 2
    Both = 3
End Enum

''' <summary>
''' Base of the signal lists that pair entries with exits (BradaTia.CSignals).
''' </summary>
Public MustInherit Class CSignalsExBase
    Inherits CSignalsBase

    ''' <summary>
    ''' The two overloads differ only in fValue, a value passed along with the signal for its
    ''' record.
    ''' </summary>
    Public MustOverride Sub AddSignal(ByVal nSignal As enuSignals, ByVal nRecordNumber As Integer)
    Public MustOverride Sub AddSignal(ByVal nSignal As enuSignals, ByVal fValue As Single, ByVal nRecordNumber As Integer)
    Public MustOverride Sub AddSignalToPlot(ByVal nSignal As enuSignals, ByVal nRec As Integer, ByVal fPlotAtValue As Single, ByVal nZone As enuPCDChartZone)
    Public MustOverride ReadOnly Property LastSignal() As enuSignals
    Public MustOverride Sub Reset()
    Public MustOverride ReadOnly Property NumberOfSignals() As Integer
    ''' <summary>
    ''' The records, entry value and side come back through the ByRef arguments. An argument passed
    ''' as an expression instead of a variable loses its result.
    ''' </summary>
    Public MustOverride Function GetNextTrade(ByVal nStartRec As Integer, ByRef nEntryRec As Integer, ByRef nExitRec As Integer, ByRef nNextEntryRec As Integer, ByRef nLastExitRec As Integer, ByRef fEntryValue As Single, ByRef bLong As Boolean) As Boolean
    Public MustOverride ReadOnly Property ArrRecordNumbers() As Integer()
    Public MustOverride ReadOnly Property ArrSignals() As enuSignals()
    Public MustOverride ReadOnly Property ArrZone() As enuPCDChartZone()
    Public MustOverride ReadOnly Property ArrPlotAtValues() As Single()
    Public MustOverride Property AcceptableSignals() As enumAcceptableSignals

End Class
