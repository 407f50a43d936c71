' Receives chart right-click events with the menu kind and the click position.
Imports System.Runtime.InteropServices

<Guid("744C5F06-CF79-40B4-AC36-22512BE402A9")> _
Public Interface INSChartMenuEvents

    Sub RightClick(ByVal nMenu As enuChartRightClick, ByVal fX As Single, ByVal fY As Single)

    ''' <summary>
    ''' The values are fixed from 0 to 7 and the enum carries its own Guid, so renumbering them
    ''' changes what COM clients receive.
    ''' </summary>
    <Guid("6A2B88A9-B412-43BD-B24A-363445D8EA4C")> _
    Enum enuChartRightClick
        enuChartRightClickMain = 0
        enuChartRightClickTemplates = 1
        enuChartRightClickTimeFrame = 2
        enuChartRightClickSymbol = 3
        enuChartRightClickSynchronization = 4
        enuChartRightClickAutoScale = 5
        enuChevronRightClick = 6
        enuStopsRightClick = 7
    End Enum
End Interface
