' Listener contract for position changes: a read-only Name and six callbacks passing the affected
' IPosition, three for live positions (added, removed, updated) and three for history entries.
Option Explicit On
Option Strict On

<System.Runtime.InteropServices.Guid("A5CCF8AF-6A5E-486E-8346-63B7E7F1232B")>
Public Interface IPositionEventsNotify

#Region "Properties"
    ReadOnly Property Name() As String

#End Region

#Region "Methods"

    Sub PositionAdded(ByVal oPosition As IPosition)

    Sub PositionRemoved(ByVal oPosition As IPosition)

    Sub PositionUpdated(ByVal oPosition As IPosition)

    Sub PositionHistoryAdded(ByVal oPosition As IPosition)

    Sub PositionHistoryRemoved(ByVal oPosition As IPosition)

    Sub PositionHistoryUpdated(ByVal oPosition As IPosition)

#End Region

End Interface
