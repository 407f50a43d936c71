Option Strict Off
Option Explicit On

Imports System.IO
Imports Xunit
Imports ObroVia
Imports BradaTia
Imports OTCore2009

''' <summary>
''' The program's start and its main window, each menu's job reached by clicking its item.
''' </summary>
Public Class MainWindowTests
    Implements IDisposable

    Private ReadOnly moMain As mdiMain

    Public Sub New()
        ObroVia.modMain.gbAutoTesting = True
        moMain = OT2009.modStart.Startup()
        moMain.Show()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        moMain.Close()
        moMain.Dispose()
    End Sub

    Private Shared Function Captions(ByVal oItems As Menu.MenuItemCollection) As String()
        Return oItems.Cast(Of MenuItem)().Select(Function(o) o.Text.Replace("&", "")).ToArray()
    End Function

    <Fact>
    Public Sub StartOpensTheMainWindowWithItsMenuAndStatus()
        Assert.Same(moMain, ObroVia.modMain.goMouse)
        Assert.Same(goOTProcessCallback, goDataServer)
        Assert.False(OTCore2009.modMain.goSecurity.AuthorizedRT())
        Assert.True(moMain.IsMdiContainer)
        Assert.Equal(New String() {"File", "Mode", "Tools", "Window", "Miscellaneous", "Help", "Debug", "Test"}, Captions(moMain.Menu.MenuItems))
        Assert.Contains("Strategy Finder", Captions(moMain.Menu.MenuItems(4).MenuItems))
        Assert.Contains("Exit", Captions(moMain.mnuFile.MenuItems))
        Assert.True(moMain.sbStatusVisible)
        Assert.Equal("Ready", moMain.sbMain.Text)
    End Sub

End Class
