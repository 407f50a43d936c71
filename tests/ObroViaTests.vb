Imports System.IO
Imports Xunit

Public Class ObroViaTests

    <Fact>
    Public Sub TLFillsArgumentsAndLineBreaks()
        ' The test expects %1 and %2 to take the arguments in order and \n to become vbNewLine, so
        ' 3 and 10 give "3 of 10" and a line break.
        Assert.Equal("3 of 10" & vbNewLine, ObroVia.TL("%1 of %2\n", 3, 10))
    End Sub

    Private Class frmTranslated
        Inherits ObroVia.frmBase
        ''' <summary>
        ''' Each override appends its name here, which lets the test check the order of the calls.
        ''' </summary>
        Public sSteps As String = ""
        Protected Overrides Sub InitializeNSComponents()
            sSteps &= "init;"
        End Sub
        Protected Overrides Sub TranslateForm()
            sSteps &= "translate;"
            Text = ObroVia.TL("Form %1", 1)
        End Sub
    End Class

    <Fact>
    Public Sub FormIsSetUpThenTranslatedWhenItLoads()
        Using oForm As New frmTranslated()
            oForm.Show()
            ' Show is expected to run the set-up before the translation, and each of them once.
            Assert.Equal("init;translate;", oForm.sSteps)
            Assert.Equal("Form 1", oForm.Text)
        End Using
    End Sub

    <Fact>
    Public Sub MousePointersAndCursorsConvert()
        Assert.Equal(ObroVia.enuMousePointers.enuHourGlass, ObroVia.frmBase.ConvertCursorToMousePointer(Cursors.WaitCursor))
        ' Assert.Same requires the shared Cursors.IBeam object itself, not an equal copy.
        Assert.Same(Cursors.IBeam, ObroVia.frmBase.ConvertMousePointerToCursor(ObroVia.enuMousePointers.enuIBeam))
    End Sub

    <Fact>
    Public Sub CheckExceptionThrowsOnOnlyWhenAskedTo()
        ObroVia.modMain.gbAutoTesting = True
        Dim ex As New InvalidOperationException("lost")
        ' With the fourth argument False the exception is not rethrown; with True the same
        ' instance comes back out.
        ObroVia.CheckException(ex, True, False, "Title")
        Assert.Same(ex, Assert.Throws(Of InvalidOperationException)(Sub() ObroVia.CheckException(ex, True, True, "Title")))
    End Sub

    <Fact>
    Public Sub IniValueIsReadFromItsSection()
        Dim sIni As String = Path.GetTempFileName()
        File.WriteAllText(sIni, "[Other]" & vbCrLf & "DistrSrv=wrong" & vbCrLf & "[OmniData]" & vbCrLf & " distrsrv = host:81 " & vbCrLf)
        ' The section and key match without regard to case, spaces around the key and value are
        ' trimmed, and the same key in [Other] is ignored.
        Assert.Equal("host:81", ObroVia.LoadStringFromIni(sIni, "omnidata", "DistrSrv", ""))
        ' A key absent from the section returns the given default.
        Assert.Equal("none", ObroVia.LoadStringFromIni(sIni, "OmniData", "Missing", "none"))
    End Sub

End Class
