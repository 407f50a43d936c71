Imports System.IO
Imports System.Reflection
Imports Xunit
Imports BradaTia
Imports OTToolbars2009

''' <summary>
''' The toolbars (022, through CToolBars as the main window's Toolbar item reaches them) and the symbol
''' performance report (008).
''' </summary>
Public Class ToolbarReportTests

    Public Sub New()
        ObroVia.modMain.gbAutoTesting = True
        goGlobals.goIni = New CIni()
    End Sub

    Private Shared Sub RaiseMouse(ByVal sEvent As String, ByVal oCtrl As Control, ByVal nX As Integer, ByVal nY As Integer)
        GetType(Control).GetMethod("On" & sEvent, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(oCtrl, New Object() {New MouseEventArgs(MouseButtons.Left, 1, nX, nY, 0)})
    End Sub

    ''' <summary>
    ''' The toolbars, with no image saved yet.
    ''' </summary>
    Private Shared Function NewToolBars(ByVal sFolder As String) As CToolBars
        If Directory.Exists(sFolder) Then Directory.Delete(sFolder, True)
        NewToolBars = New CToolBars
        NewToolBars.Initialize(Nothing)
    End Function

    Private Shared Function SnapButton(ByVal oTBs As CToolBars, ByVal sButton As String) As Button
        oTBs.ShowToolBar("ScreenShot")
        Return CType(oTBs.Item("ScreenShot").Form.Controls(sButton), Button)
    End Function

    <Fact>
    Public Sub ToolbarsShownHiddenAndTheirPlacesKept()
        Dim oTBs As New CToolBars
        oTBs.Initialize(Nothing)
        oTBs.ShowToolBar("ScreenShot")
        oTBs.Item("ScreenShot").Form.Location = New Point(123, 45)
        oTBs.Item("ScreenShot").Vertical = True
        Assert.True(oTBs.Item("ScreenShot").Form.Visible)
        oTBs.HideToolBar("Seasonality")
        oTBs.Terminate()

        oTBs = New CToolBars
        oTBs.Initialize(Nothing)
        Assert.True(oTBs.Item("ScreenShot").Form.Visible)
        Assert.Equal(New Point(123, 45), oTBs.Item("ScreenShot").Form.Location)
        Assert.True(oTBs.Item("ScreenShot").Vertical)
        Assert.False(oTBs.Item("Seasonality").Form.Visible)
        oTBs.HideToolBar("ScreenShot")
        Assert.False(oTBs.Item("ScreenShot").Form.Visible)
        oTBs.Terminate()
    End Sub

    <Fact>
    Public Sub SnapshotCapturesAWindowAndKeepsTheNewestFour()
        Dim sFolder As String = Path.Combine(AppPath(), "_NSImg")
        Dim oTBs As CToolBars = NewToolBars(sFolder)
        Using frmChart As New Form With {.Size = New Size(220, 140)}
            frmChart.Show()
            For n As Integer = 1 To 5
                SnapButton(oTBs, "cmdCaptureWindowSmall").PerformClick()
                RaiseMouse("MouseDown", frmChart, 10, 10)
                RaiseMouse("MouseUp", frmChart, 10, 10)
            Next
        End Using
        oTBs.Terminate()
        Dim asFiles() As String = Directory.GetFiles(sFolder, "*.png")
        Assert.Equal(4, asFiles.Length)
        Using oImage As Image = Image.FromFile(asFiles(0))
            Assert.Equal(New Size(220, 140), oImage.Size)
        End Using
    End Sub

    <Fact>
    Public Sub SnapshotRefusesARegionWithNoSize()
        Dim sFolder As String = Path.Combine(AppPath(), "_NSImg")
        Dim oTBs As CToolBars = NewToolBars(sFolder)
        Using frmChart As New Form With {.Size = New Size(220, 140)}
            frmChart.Show()
            SnapButton(oTBs, "cmdCaptureRegionSmall").PerformClick()
            RaiseMouse("MouseDown", frmChart, 30, 20)
            RaiseMouse("MouseUp", frmChart, 30, 20)
            Assert.False(Directory.Exists(sFolder))

            SnapButton(oTBs, "cmdCaptureRegionSmall").PerformClick()
            RaiseMouse("MouseDown", frmChart, 30, 20)
            RaiseMouse("MouseUp", frmChart, 80, 50)
        End Using
        oTBs.Terminate()
        Using oImage As Image = Image.FromFile(Directory.GetFiles(sFolder, "*.png")(0))
            Assert.Equal(New Size(50, 30), oImage.Size)
        End Using
    End Sub

End Class
