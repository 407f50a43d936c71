' Declares the COM-visible contract for a stop or exit rule. CalculateExit works on one position
' from its entry record and entry value, and writes back through the ByRef advisor arrays and the
' TypeExitInfo record. CalculateParam produces a single stop level for a span of records that
' begins at the entry. Plot draws using the same pair of advisor arrays. The settable options sit
' alongside read-only flags.
Imports System.Runtime.InteropServices

''' <summary>
''' The Guid pins the COM interface identifier, so changing it breaks any caller already bound to
''' the old one.
''' </summary>
<Guid("F794E554-93B7-4669-97AD-1F4943DF773D")>
Public Interface INSStops
    ReadOnly Property StopLossType() As Boolean
    ''' <summary>
    ''' Members declared with Dim in a Structure are Public, and a structure defaults to sequential
    ''' layout, so reordering these fields changes the layout that interop callers see.
    ''' </summary>
    <Guid("F88C237F-0C5A-4575-8364-3DA310CB755B")>
    Structure TypeExitInfo
        Dim nExitBar As Integer
        Dim nSigExit As enuStops
        Dim fCurrentLossLevel As Single
        Dim fNextLossLevel As Single
        Dim fCurrentProfitLevel As Single
        Dim fNextProfitLevel As Single
        Dim fThreshold As Single
        Dim bActive As Boolean
        Dim nActiveBar As Integer
    End Structure
    <Guid("4B1E3D9C-972D-47E8-8322-B6A60C3E1CCB")>
    Enum enuEntryCalcOptions
        enuHighLow
        enuClose
        enuEntry
        enuOpen
    End Enum
    ''' <summary>
    ''' tExitInfo is ByRef, so the implementation can write into the caller's structure in place.
    ''' The advisor arrays are also ByRef, so the implementation may resize or replace them.
    ''' </summary>
    Sub CalculateExit(ByVal bLong As Boolean, _
                ByVal oDP As INSDP, _
                ByVal oIndicators As INSIndicatorLib, _
                ByVal lEntryRec As Integer, _
                ByVal fEntryValue As Single, _
                ByVal bCloseThruStop As Boolean, _
                ByRef anLongAdvisor() As Short, _
                ByRef anShortAdvisor() As Short, _
                ByRef tExitInfo As TypeExitInfo)
    Sub Plot(ByVal oDP As INSDP, _
            ByVal oSignals As IOTSignals, _
            ByVal oIndicators As INSIndicatorLib, _
            ByVal oPlot As IOTSystemPlot, _
            ByRef anLongAdvisor() As Short, _
            ByRef anShortAdvisor() As Short)
    Property UseClosePrice() As Boolean
    Property Unit() As enuPriceUnit
    Property EntryCalcOption() As enuEntryCalcOptions
    Property Term() As enuTerm
    ReadOnly Property TermUsed() As Boolean
    ReadOnly Property CalcOptionUsed() As Boolean

    ''' <summary>
    ''' fStopLevel is the only ByRef argument, which makes it the output. lEntryRec and lEndRec
    ''' bound the records the calculation receives.
    ''' </summary>
    Sub CalculateParam(ByVal fEntryValue As Single, _
                ByRef fStopLevel As Single, _
                ByVal oDP As INSDP, ByVal oIndicators As INSIndicatorLib, _
                ByVal lEntryRec As Integer, _
                ByVal lEndRec As Integer, _
                ByVal bLong As Boolean)
    ReadOnly Property PriceBased() As Boolean  'Some stops are not price based, i.e. Parabolic or time
    ReadOnly Property ActiveOptionUsed() As Boolean
    Property Active() As Boolean

End Interface
