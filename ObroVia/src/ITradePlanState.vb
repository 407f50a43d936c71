' Declares the COM-visible contract for a trade plan's runtime state. Orders and stops are
' appended with AddOrder and AddStop, which record an index, step, abbreviation, level and flags.
' The recorded values are then read back position by position through the indexed read-only
' properties, alongside counts and the current step and condition. Terminate ends the state
' object's use.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices

<Guid("9ADEF65C-C280-42FB-8272-AC8E6F146176")> _
Public Interface ITradePlanState
	Sub AddStepRecord(ByVal nRec As Integer)
	''' <summary>
	''' The stop level arrives as Single, while StopLevel returns Double, so a read widens the
	''' stored value.
	''' </summary>
	Sub AddStop(ByVal nStopIndex As Integer, ByVal nStopStep As Integer, ByVal sStopAbbrev As String, ByVal fStopLevel As Single, ByVal bPriceBased As Boolean, ByVal bStopLossType As Boolean)
	Sub AddOrder(ByVal nOrderIndex As Integer, ByVal nOrderStep As Integer, ByVal sOrderAbbrev As String, ByVal dOrderLevel As Double, ByVal bOrderError As Boolean, ByVal bOrderLossType As Boolean)
	Sub Terminate()
	Property Periodicity() As enuPeriodicity
	Property Compression() As Short
	Property LastEntryPrice() As Double
	Property LastOrderAbbrev() As String
	Property InitialError() As Boolean
	Property NumSteps() As Integer
	Property NumOrders() As Integer
	Property NumStops() As Integer
	Property IsLong() As Boolean
	Property Active() As Boolean
	Property Exists() As Boolean
	Property EditMode() As Boolean
	Property CurrentStep() As Integer
	Property CurrentCondition() As Integer
	''' <summary>
	''' Marked Default, so state(i) reads the order abbreviation at position i without naming the
	''' property.
	''' </summary>
	Default ReadOnly Property OrderAbbrev(ByVal nIndex As Integer) As String
	''' <summary>
	''' Each indexed property below returns one recorded field for position nIndex. NumOrders,
	''' NumStops and NumSteps give the counts those indexes range over.
	''' </summary>
	ReadOnly Property OrderIndexes(ByVal nIndex As Integer) As Integer
	ReadOnly Property OrderLevel(ByVal nIndex As Integer) As Double
	ReadOnly Property OrderLossType(ByVal nIndex As Integer) As Boolean
	ReadOnly Property OrderError(ByVal nIndex As Integer) As Boolean
	ReadOnly Property StopAbbrev(ByVal nIndex As Integer) As String
	ReadOnly Property StopIndexes(ByVal nIndex As Integer) As Integer
	ReadOnly Property StopLevel(ByVal nIndex As Integer) As Double
	ReadOnly Property StopLossType(ByVal nIndex As Integer) As Boolean
	ReadOnly Property PriceBased(ByVal nIndex As Integer) As Boolean
	ReadOnly Property StepRecs(ByVal nIndex As Integer) As Integer
	ReadOnly Property OrderSteps(ByVal nIndex As Integer) As Integer
	ReadOnly Property StopSteps(ByVal nIndex As Integer) As Integer
End Interface
