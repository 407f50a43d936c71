Imports System.IO
Imports Xunit

Public Class EditorTests

    ''' <summary>
    ''' frmIDE's "go to line" sets Caret.Line to the 0-based line (clamped by the editor too);
    ''' Comment then acts on that line only, and Undo brings the text back.
    ''' </summary>
    <Fact>
    Public Sub GoToLineThenCommentActsOnThatLine()
        Using oForm As New Form, oEditor As New Editor.TextEditorControl(False, "", "", False, True)
            oForm.Controls.Add(oEditor)
            oForm.Show()
            oEditor.Text = "a" & vbCrLf & "  b" & vbCrLf & "c"
            oEditor.ActiveTextAreaControl.Caret.Line = 1
            oEditor.AddCommentBlock()
            Assert.Equal("a" & vbCrLf & "'  b" & vbCrLf & "c", oEditor.GetCurrentText())
            oEditor.ActiveTextAreaControl.Caret.Line = 99
            Assert.Equal(2, oEditor.ActiveTextAreaControl.Caret.Line)
            oEditor.Undo()
            Assert.Equal("a" & vbCrLf & "  b" & vbCrLf & "c", oEditor.GetCurrentText())
        End Using
    End Sub

    ''' <summary>
    ''' frmIDE keeps LoadFile's result and saves only when GetCurrentText differs from it, so an
    ''' unedited file (here with LF line ends) must compare equal.
    ''' </summary>
    <Fact>
    Public Sub LoadedFileCountsAsUnchanged()
        Dim sFile As String = Path.GetTempFileName()
        File.WriteAllText(sFile, "Return 0" & vbLf & "' end" & vbLf)
        Using oEditor As New Editor.TextEditorControl(False, "", "", False, True)
            Dim sCode As String = oEditor.LoadFile(sFile, 0, True)
            Assert.Equal(sCode, oEditor.GetCurrentText())
            Assert.Equal(3, oEditor.Document.TotalNumberOfLines)
        End Using
        File.Delete(sFile)
    End Sub

    ''' <summary>
    ''' Edit > Select All, then frmIDE's Insert button (or Ctrl+V) replaces the whole text: the
    ''' selection spans line ends, which Mono's RichTextBox counts twice in SelectionLength.
    ''' </summary>
    <Fact>
    Public Sub InsertAfterSelectAllReplacesEveryLine()
        Using oForm As New Form, oEditor As New Editor.TextEditorControl(False, "", "", False, True)
            oForm.Controls.Add(oEditor)
            oForm.Show()
            oEditor.Text = "a" & vbCrLf & "b" & vbCrLf
            oEditor.SelectAll()
            oEditor.InsertText("Return 1")
            Assert.Equal("Return 1", oEditor.GetCurrentText())
        End Using
    End Sub

End Class
