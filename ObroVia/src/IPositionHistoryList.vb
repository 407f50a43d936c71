' Index-based list of historical positions, unlike the key-based live collection: AddPosition
' returns an Integer, entries are read or replaced through the integer default indexer, and both
' Positions and PositionsByAccount have overloads that take a closing date.
Option Explicit On
Option Strict On

<System.Runtime.InteropServices.Guid("DA32C24A-F979-4967-B7B6-D5B7B9F30D5C")>
Public Interface IPositionHistoryList

#Region "Methods"
    Sub ClearPositions()

    Function AddPosition(ByVal oHistPosition As IPosition) As Integer

    Sub RemovePosition(ByVal oHistPosition As IPosition)

    Sub RemovePositionAt(ByVal nIndex As Integer)

    Function IndexOfPosition(ByVal oHistPosition As IPosition) As Integer

    Function PositionsByAccount(ByVal sAccountName As String) As IPosition()

    Function PositionsByAccount(ByVal sAccountName As String, ByVal dClosedDate As Date) As IPosition()

#End Region

#Region "Properties"

    Default Property [Position](ByVal nIndex As Integer) As IPosition

    ReadOnly Property Positions(ByVal dClosedDate As Date) As IPosition()

    ReadOnly Property Positions() As IPosition()

    ReadOnly Property NumPositions() As Integer

#End Region

End Interface
