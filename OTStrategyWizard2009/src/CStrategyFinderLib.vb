<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("Tests")>

''' <summary>
''' The Strategy Finder as the main window opens it: Display shows its window on the open profile.
''' </summary>
<ComClass(CStrategyFinderLibClassId, CStrategyFinderLibInterfaceId)> Public Class CStrategyFinderLib

    ''' <summary>
    ''' The Strategy Finder's window, or Nothing before Display.
    ''' </summary>
    Friend Property Form() As frmStrategyFinder

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Sets up the Strategy Finder's window on the open profile and shows it.
    ''' </summary>
    Public Sub Display()
        Form = New frmStrategyFinder
        Form.Initialize()
        Form.Show()
    End Sub

End Class
