Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Reflection
Imports System.Text

''' <summary>
''' The script editor: a text box with line numbers, its own undo stack, line commands (comment,
''' indent) and a completion list of the script language's functions. Lines are counted from 0.
''' </summary>
Public Class TextEditorControl
  Inherits UserControl

  Private Const COMMENT_CHAR As String = "'"
  Private Const INDENT_SPACES As Integer = 4

  ' Reserved words of Visual Basic, which scripts are written in.
  Private Shared ReadOnly masKeywords() As String = Split( _
    "AddHandler AddressOf Alias And AndAlso As Boolean ByRef Byte ByVal Call Case Catch CBool CByte CChar CDate " & _
    "CDbl CDec Char CInt Class CLng CObj Const Continue CSByte CShort CSng CStr CType CUInt CULng CUShort Date " & _
    "Decimal Declare Default Delegate Dim DirectCast Do Double Each Else ElseIf End EndIf Enum Erase Error Event " & _
    "Exit False Finally For Friend Function Get GetType GetXMLNamespace Global GoSub GoTo Handles If Implements " & _
    "Imports In Inherits Integer Interface Is IsNot Let Lib Like Long Loop Me Mod Module MustInherit MustOverride " & _
    "MyBase MyClass Namespace Narrowing New Next Not Nothing NotInheritable NotOverridable Object Of On Operator " & _
    "Option Optional Or OrElse Overloads Overridable Overrides ParamArray Partial Private Property Protected Public " & _
    "RaiseEvent ReadOnly ReDim REM RemoveHandler Resume Return SByte Select Set Shadows Shared Short Single Static " & _
    "Step Stop String Structure Sub SyncLock Then Throw To True Try TryCast TypeOf UInteger ULong UShort Using " & _
    "Variant Wend When While Widening With WithEvents WriteOnly Xor", " ")

  Private WithEvents moBox As RichTextBox
  Private WithEvents moLineNumbers As Panel
  Private WithEvents moCompletion As ListBox
  Private ReadOnly moTextArea As TextAreaControl
  Private ReadOnly moDocument As TextDocument
  Private ReadOnly moProperties As New TextEditorProperties
  Private ReadOnly mbAdvancedMode As Boolean
  Private ReadOnly msAppPath As String
  Private ReadOnly masLanguageDlls() As String
  Private masCompletionNames() As String
  Private mbIntellisense As Boolean
  Private mbSetting As Boolean
  Private msLastText As String = ""
  Private moEncoding As Encoding = Encoding.Default

  Public Property IsIconBarVisible As Boolean
  Public Property ShowVRuler As Boolean
  Public Property ShowHRuler As Boolean

  ''' <summary>
  ''' bAdvancedMode adds Visual Basic's keywords to the completion list. sLanguageDll names the
  ''' script language's assembly below sAppPath (e.g. "\Dlls\OTLanguage2009.dll"); its functions
  ''' marked COTLanguageFunctions fill the completion list.
  ''' </summary>
  Public Sub New(ByVal bAdvancedMode As Boolean, ByVal sAppPath As String, ByVal sLanguageDll As String, _
                 ByVal bIntellisense As Boolean, ByVal bShowLineNumbers As Boolean)
    Me.New(bAdvancedMode, sAppPath, New String() {sLanguageDll}, bIntellisense, bShowLineNumbers)
  End Sub

  Public Sub New(ByVal bAdvancedMode As Boolean, ByVal sAppPath As String, ByVal asLanguageDlls() As String, _
                 ByVal bIntellisense As Boolean, ByVal bShowLineNumbers As Boolean)
    mbAdvancedMode = bAdvancedMode
    msAppPath = sAppPath
    masLanguageDlls = asLanguageDlls
    mbIntellisense = bIntellisense
    moTextArea = New TextAreaControl(Me)
    moDocument = New TextDocument(Me)

    moBox = New RichTextBox With {.Dock = DockStyle.Fill, .WordWrap = False, .AcceptsTab = True, _
      .DetectUrls = False, .ScrollBars = RichTextBoxScrollBars.Both, .Font = New Font(FontFamily.GenericMonospace, 10)}
    moLineNumbers = New Panel With {.Dock = DockStyle.Left, .Width = 40, .BackColor = SystemColors.Control}
    moCompletion = New ListBox With {.Visible = False, .Width = 220, .Height = 120}
    Controls.Add(moCompletion)
    Controls.Add(moBox)
    Controls.Add(moLineNumbers)
    moLineNumbers.Visible = bShowLineNumbers
  End Sub

  ''' <summary>
  ''' True when sKey is a reserved word of Visual Basic (case is ignored).
  ''' </summary>
  Public Shared Function IsValidDotNetKeyWord(ByVal sKey As String) As Boolean
    Return Array.Exists(masKeywords, Function(s) String.Compare(s, sKey, StringComparison.OrdinalIgnoreCase) = 0)
  End Function

#Region "Properties"

  ''' <summary>
  ''' The text with CR LF line ends. Setting it starts a new undo history.
  ''' </summary>
  Public Overrides Property Text() As String
    Get
      Return CurrentLf().Replace(vbLf, vbCrLf)
    End Get
    Set(ByVal value As String)
      SetBoxText(ToLf(value), 0, 0)
      moDocument.UndoStack.Clear()
    End Set
  End Property

  Public ReadOnly Property ActiveTextAreaControl() As TextAreaControl
    Get
      Return moTextArea
    End Get
  End Property

  Public ReadOnly Property Document() As TextDocument
    Get
      Return moDocument
    End Get
  End Property

  Public ReadOnly Property TextEditorProperties() As TextEditorProperties
    Get
      Return moProperties
    End Get
  End Property

  Public Property ShowLineNumbers() As Boolean
    Get
      Return moLineNumbers.Visible
    End Get
    Set(ByVal value As Boolean)
      moLineNumbers.Visible = value
    End Set
  End Property

#End Region

#Region "Files"

  Public Function GetCurrentText() As String
    Return Text
  End Function

  ''' <summary>
  ''' Loads a file (nCodePage 0: the system's code page) and returns its text as Text gives it.
  ''' </summary>
  Public Function LoadFile(ByVal sFileName As String, ByVal nCodePage As Integer, ByVal bDetectEncoding As Boolean) As String
    Dim oEncoding As Encoding = If(nCodePage = 0, Encoding.Default, Encoding.GetEncoding(nCodePage))
    Using oReader As New StreamReader(sFileName, oEncoding, bDetectEncoding)
      Text = oReader.ReadToEnd()
      moEncoding = oReader.CurrentEncoding
    End Using
    Return Text
  End Function

  Public Sub SaveFile(ByVal sFileName As String)
    File.WriteAllText(sFileName, Text, moEncoding)
  End Sub

  Public Sub NewFile()
    moEncoding = Encoding.Default
    Text = ""
  End Sub

#End Region

#Region "Edit commands"

  Public Sub Undo()
    If moDocument.UndoStack.CanUndo Then Restore(moDocument.UndoStack.Undo(CurrentLf()))
  End Sub

  Public Sub Redo()
    If moDocument.UndoStack.CanRedo Then Restore(moDocument.UndoStack.Redo(CurrentLf()))
  End Sub

  Public Sub CutText()
    If moBox.SelectionLength = 0 Then Exit Sub
    CopyText()
    InsertText("")
  End Sub

  Public Sub CopyText()
    If moBox.SelectionLength > 0 Then Clipboard.SetText(ToLf(moBox.SelectedText).Replace(vbLf, vbCrLf))
  End Sub

  Public Sub PasteText()
    If Clipboard.ContainsText() Then InsertText(Clipboard.GetText())
  End Sub

  ''' <summary>
  ''' Deletes the selection, or else the character after the caret.
  ''' </summary>
  Public Sub Delete()
    Dim sText As String = CurrentLf()
    Dim nStart As Integer = moBox.SelectionStart
    Dim nLength As Integer = Math.Max(SelectedLength(), If(nStart < sText.Length, 1, 0))
    If nLength > 0 Then Replace(sText, nStart, nLength, "")
  End Sub

  ''' <summary>
  ''' Replaces the selection with sText and puts the caret after it.
  ''' </summary>
  Public Sub InsertText(ByVal sText As String)
    Replace(CurrentLf(), moBox.SelectionStart, SelectedLength(), ToLf(sText))
  End Sub

  Public Sub SelectAll()
    moBox.SelectAll()
  End Sub

  Public Sub AddCommentBlock()
    ChangeLines(Function(s) COMMENT_CHAR & s)
  End Sub

  Public Sub RemoveCommentBlock()
    ChangeLines(Function(s)
                  Dim nAt As Integer = s.Length - s.TrimStart().Length
                  Return If(s.Substring(nAt).StartsWith(COMMENT_CHAR), s.Remove(nAt, 1), s)
                End Function)
  End Sub

  Public Sub IncreaseLineIndent()
    ChangeLines(Function(s) vbTab & s)
  End Sub

  ''' <summary>
  ''' Removes one leading tab, or up to four leading spaces.
  ''' </summary>
  Public Sub DecreaseLineIndent()
    ChangeLines(Function(s)
                  If s.StartsWith(vbTab) Then Return s.Substring(1)
                  Return s.Substring(Math.Min(INDENT_SPACES, s.Length - s.TrimStart(" "c).Length))
                End Function)
  End Sub

  ''' <summary>
  ''' Turns on the completion list: Ctrl+Space lists the names that begin with the word before
  ''' the caret.
  ''' </summary>
  Public Sub Intellisense()
    mbIntellisense = True
  End Sub

#End Region

#Region "Text and positions"

  Private Shared Function ToLf(ByVal sText As String) As String
    Return If(sText, "").Replace(vbCrLf, vbLf).Replace(vbCr, vbLf)
  End Function

  ''' <summary>
  ''' The box's text with LF line ends. Line ends of another kind (typed or pasted) are turned to
  ''' LF in the box first, so positions in the box and in the returned text agree.
  ''' </summary>
  Private Function CurrentLf() As String
    Dim sRaw As String = moBox.Text
    If sRaw.IndexOf(vbCr) < 0 Then Return sRaw
    Dim nStart As Integer = ToLf(sRaw.Substring(0, moBox.SelectionStart)).Length
    Dim nEnd As Integer = ToLf(sRaw.Substring(0, moBox.SelectionStart + SelectedLength())).Length
    mbSetting = True
    moBox.Text = ToLf(sRaw)
    moBox.Select(nStart, nEnd - nStart)
    mbSetting = False
    msLastText = moBox.Text
    Return msLastText
  End Function

  ''' <summary>
  ''' The selection's length in the box's text. Mono's SelectionLength counts each line end in
  ''' the selection as two characters; SelectedText holds them once, as Text and SelectionStart do.
  ''' </summary>
  Private Function SelectedLength() As Integer
    Return moBox.SelectedText.Length
  End Function

  ''' <summary>
  ''' Puts sText into the box and selects nLength characters from nStart, without an undo step.
  ''' </summary>
  Private Sub SetBoxText(ByVal sText As String, ByVal nStart As Integer, ByVal nLength As Integer)
    mbSetting = True
    moBox.Text = sText
    moBox.Select(nStart, nLength)
    mbSetting = False
    msLastText = sText
    moLineNumbers.Invalidate()
  End Sub

  ''' <summary>
  ''' Replaces nLength characters at nStart as one undo step and puts the caret after the new text.
  ''' </summary>
  Private Sub Replace(ByVal sText As String, ByVal nStart As Integer, ByVal nLength As Integer, ByVal sNew As String)
    moDocument.UndoStack.Push(sText)
    SetBoxText(sText.Substring(0, nStart) & sNew & sText.Substring(nStart + nLength), nStart + sNew.Length, 0)
    moBox.ScrollToCaret()
  End Sub

  ''' <summary>
  ''' Shows an undone or redone text with the caret where it differs from the text shown before.
  ''' </summary>
  Private Sub Restore(ByVal sText As String)
    Dim sOld As String = moBox.Text
    Dim nAt As Integer = 0
    Do While nAt < sOld.Length AndAlso nAt < sText.Length AndAlso sOld(nAt) = sText(nAt)
      nAt += 1
    Loop
    SetBoxText(sText, nAt, 0)
    moBox.ScrollToCaret()
  End Sub

  ''' <summary>
  ''' Changes each line of the selection (or the caret's line) as one undo step. A selection
  ''' ending at the start of a line leaves that line out; afterwards the changed lines are selected.
  ''' </summary>
  Private Sub ChangeLines(ByVal oChange As Func(Of String, String))
    Dim sText As String = CurrentLf()
    Dim asLines() As String = sText.Split(CChar(vbLf))
    Dim nFirst As Integer = LineOf(sText, moBox.SelectionStart)
    Dim nLast As Integer = LineOf(sText, moBox.SelectionStart + SelectedLength())
    If nLast > nFirst AndAlso ColumnOf(sText, moBox.SelectionStart + SelectedLength()) = 0 Then nLast -= 1
    Dim bSelection As Boolean = (moBox.SelectionLength > 0)
    Dim nColumn As Integer = ColumnOf(sText, moBox.SelectionStart)
    Dim nOldLength As Integer = asLines(nFirst).Length
    For nLine As Integer = nFirst To nLast
      asLines(nLine) = oChange(asLines(nLine))
    Next
    Dim sNew As String = String.Join(vbLf, asLines)
    Dim nStart As Integer = LineStart(sNew, nFirst)
    moDocument.UndoStack.Push(sText)
    If bSelection Then
      SetBoxText(sNew, nStart, LineStart(sNew, nLast) + asLines(nLast).Length - nStart)
    Else
      SetBoxText(sNew, nStart + Math.Max(0, nColumn + asLines(nFirst).Length - nOldLength), 0)
    End If
  End Sub

  Friend Shared Function LineOf(ByVal sText As String, ByVal nPos As Integer) As Integer
    Dim nLine As Integer = 0
    For nAt As Integer = 0 To Math.Min(nPos, sText.Length) - 1
      If sText(nAt) = vbLf Then nLine += 1
    Next
    Return nLine
  End Function

  Friend Shared Function LineStart(ByVal sText As String, ByVal nLine As Integer) As Integer
    Dim nAt As Integer = 0
    For n As Integer = 1 To nLine
      nAt = sText.IndexOf(vbLf, nAt) + 1
    Next
    Return nAt
  End Function

  Friend Shared Function ColumnOf(ByVal sText As String, ByVal nPos As Integer) As Integer
    Return nPos - LineStart(sText, LineOf(sText, nPos))
  End Function

  Friend Shared Function LineLength(ByVal sText As String, ByVal nLine As Integer) As Integer
    Dim nStart As Integer = LineStart(sText, nLine)
    Dim nEnd As Integer = sText.IndexOf(vbLf, nStart)
    Return If(nEnd < 0, sText.Length, nEnd) - nStart
  End Function

  Friend ReadOnly Property Box() As RichTextBox
    Get
      Return moBox
    End Get
  End Property

  Friend Function LfText() As String
    Return CurrentLf()
  End Function

#End Region

#Region "Events"

  Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
    MyBase.OnGotFocus(e)
    moBox.Focus()
  End Sub

  Private Sub moBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles moBox.TextChanged
    If mbSetting Then Exit Sub
    ' A change typed in the box: the text before it becomes an undo step.
    moDocument.UndoStack.Push(msLastText)
    msLastText = moBox.Text
    moLineNumbers.Invalidate()
  End Sub

  Private Sub moBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles moBox.KeyDown
    Dim bDone As Boolean = True
    Select Case e.KeyData
      Case Keys.Control Or Keys.Z : Undo()
      Case Keys.Control Or Keys.Y : Redo()
      Case Keys.Control Or Keys.V, Keys.Shift Or Keys.Insert : PasteText()
      Case Keys.Control Or Keys.Space
        If mbIntellisense Then ShowCompletion() Else bDone = False
      Case Else : bDone = False
    End Select
    If bDone Then e.Handled = True : e.SuppressKeyPress = True
  End Sub

  Private Sub moBox_VScroll(ByVal sender As Object, ByVal e As EventArgs) Handles moBox.VScroll, moBox.Resize, moBox.SelectionChanged
    moLineNumbers.Invalidate()
  End Sub

  ''' <summary>
  ''' Draws the numbers (from 1, as people count) of the lines in view.
  ''' </summary>
  Private Sub moLineNumbers_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles moLineNumbers.Paint
    Dim sText As String = moBox.Text
    Dim nLines As Integer = LineOf(sText, sText.Length) + 1
    Dim nLine As Integer = LineOf(sText, moBox.GetCharIndexFromPosition(New Point(1, 1)))
    moLineNumbers.Width = TextRenderer.MeasureText(New String("0"c, Math.Max(3, CStr(nLines).Length)), moBox.Font).Width + 6
    Do While nLine < nLines
      Dim nY As Integer = moBox.GetPositionFromCharIndex(LineStart(sText, nLine)).Y
      If nY > moLineNumbers.Height Then Exit Do
      TextRenderer.DrawText(e.Graphics, CStr(nLine + 1), moBox.Font, New Rectangle(0, nY, moLineNumbers.Width - 3, moBox.Font.Height), _
        SystemColors.GrayText, TextFormatFlags.Right)
      nLine += 1
    Loop
  End Sub

#End Region

#Region "Completion"

  ''' <summary>
  ''' The script language's functions (and, in advanced mode, Visual Basic's keywords), read once.
  ''' </summary>
  Private Function CompletionNames() As String()
    If masCompletionNames IsNot Nothing Then Return masCompletionNames
    Dim oNames As New SortedSet(Of String)(StringComparer.OrdinalIgnoreCase)
    If mbAdvancedMode Then oNames.UnionWith(masKeywords)
    For Each sDll As String In If(masLanguageDlls, New String() {})
      Dim sPath As String = msAppPath & sDll
      If String.IsNullOrEmpty(sDll) OrElse Not File.Exists(sPath) Then Continue For
      Dim aoTypes() As Type
      Try
        aoTypes = Assembly.LoadFrom(sPath).GetTypes()
      Catch ex As ReflectionTypeLoadException
        aoTypes = ex.Types
      End Try
      For Each oType As Type In aoTypes
        If oType Is Nothing Then Continue For
        For Each oMethod As MethodInfo In oType.GetMethods(BindingFlags.Public Or BindingFlags.Static Or BindingFlags.Instance)
          If oMethod.IsDefined(GetType(COTLanguageFunctionsAttribute), False) Then oNames.Add(oMethod.Name)
        Next
      Next
    Next
    masCompletionNames = oNames.ToArray()
    Return masCompletionNames
  End Function

  ''' <summary>
  ''' The word (letters, digits, _) that ends at the caret.
  ''' </summary>
  Private Function WordBeforeCaret() As String
    Dim sText As String = CurrentLf()
    Dim nAt As Integer = moBox.SelectionStart
    Do While nAt > 0 AndAlso (Char.IsLetterOrDigit(sText(nAt - 1)) OrElse sText(nAt - 1) = "_"c)
      nAt -= 1
    Loop
    Return sText.Substring(nAt, moBox.SelectionStart - nAt)
  End Function

  Private Sub ShowCompletion()
    Dim sWord As String = WordBeforeCaret()
    Dim asNames() As String = Array.FindAll(CompletionNames(), Function(s) s.StartsWith(sWord, StringComparison.OrdinalIgnoreCase))
    If asNames.Length = 0 Then Exit Sub
    If asNames.Length = 1 Then
      CompleteWith(asNames(0))
      Exit Sub
    End If
    moCompletion.Items.Clear()
    moCompletion.Items.AddRange(asNames)
    moCompletion.SelectedIndex = 0
    Dim oAt As Point = moBox.GetPositionFromCharIndex(moBox.SelectionStart)
    moCompletion.Location = New Point(moBox.Left + oAt.X, Math.Min(moBox.Top + oAt.Y + moBox.Font.Height, Math.Max(0, Height - moCompletion.Height)))
    moCompletion.Visible = True
    moCompletion.BringToFront()
    moCompletion.Focus()
  End Sub

  Private Sub CompleteWith(ByVal sName As String)
    Dim nLength As Integer = WordBeforeCaret().Length
    Replace(CurrentLf(), moBox.SelectionStart - nLength, nLength, sName)
  End Sub

  Private Sub moCompletion_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles moCompletion.KeyDown
    If e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Tab OrElse e.KeyCode = Keys.Escape Then
      e.Handled = True
      e.SuppressKeyPress = True
      CloseCompletion(e.KeyCode <> Keys.Escape)
    End If
  End Sub

  Private Sub moCompletion_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles moCompletion.DoubleClick
    CloseCompletion(True)
  End Sub

  Private Sub moCompletion_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles moCompletion.Leave
    moCompletion.Visible = False
  End Sub

  Private Sub CloseCompletion(ByVal bInsert As Boolean)
    moCompletion.Visible = False
    If bInsert AndAlso moCompletion.SelectedItem IsNot Nothing Then CompleteWith(CStr(moCompletion.SelectedItem))
    moBox.Focus()
  End Sub

#End Region

End Class

''' <summary>
''' The editor's text area: its caret, its selection and scrolling to the caret.
''' </summary>
Public Class TextAreaControl
  Private ReadOnly moEditor As TextEditorControl
  Private ReadOnly moCaret As Caret
  Private ReadOnly moSelection As SelectionManager

  Friend Sub New(ByVal oEditor As TextEditorControl)
    moEditor = oEditor
    moCaret = New Caret(oEditor)
    moSelection = New SelectionManager(oEditor)
  End Sub

  Public ReadOnly Property Caret() As Caret
    Get
      Return moCaret
    End Get
  End Property

  Public ReadOnly Property SelectionManager() As SelectionManager
    Get
      Return moSelection
    End Get
  End Property

  Public Sub ScrollToCaret()
    moEditor.Box.ScrollToCaret()
  End Sub
End Class

''' <summary>
''' The caret's place: Line and Column count from 0 and are kept inside the text.
''' </summary>
Public Class Caret
  Private ReadOnly moEditor As TextEditorControl

  Friend Sub New(ByVal oEditor As TextEditorControl)
    moEditor = oEditor
  End Sub

  Public Property Line() As Integer
    Get
      Return TextEditorControl.LineOf(moEditor.LfText(), moEditor.Box.SelectionStart)
    End Get
    Set(ByVal value As Integer)
      MoveTo(value, Column)
    End Set
  End Property

  Public Property Column() As Integer
    Get
      Return TextEditorControl.ColumnOf(moEditor.LfText(), moEditor.Box.SelectionStart)
    End Get
    Set(ByVal value As Integer)
      MoveTo(Line, value)
    End Set
  End Property

  Private Sub MoveTo(ByVal nLine As Integer, ByVal nColumn As Integer)
    Dim sText As String = moEditor.LfText()
    nLine = Math.Max(0, Math.Min(nLine, TextEditorControl.LineOf(sText, sText.Length)))
    nColumn = Math.Max(0, Math.Min(nColumn, TextEditorControl.LineLength(sText, nLine)))
    moEditor.Box.Select(TextEditorControl.LineStart(sText, nLine) + nColumn, 0)
  End Sub
End Class

''' <summary>
''' The text area's selection.
''' </summary>
Public Class SelectionManager
  Private ReadOnly moEditor As TextEditorControl

  Friend Sub New(ByVal oEditor As TextEditorControl)
    moEditor = oEditor
  End Sub

  Public ReadOnly Property HasSomethingSelected() As Boolean
    Get
      Return moEditor.Box.SelectionLength > 0
    End Get
  End Property

  ''' <summary>
  ''' Drops the selection and leaves the caret at its start.
  ''' </summary>
  Public Sub ClearSelection()
    moEditor.Box.Select(moEditor.Box.SelectionStart, 0)
  End Sub
End Class

''' <summary>
''' The edited document: its line count and undo history.
''' </summary>
Public Class TextDocument
  Private ReadOnly moEditor As TextEditorControl
  Private ReadOnly moUndoStack As New UndoStack

  Friend Sub New(ByVal oEditor As TextEditorControl)
    moEditor = oEditor
  End Sub

  Public ReadOnly Property TotalNumberOfLines() As Integer
    Get
      Dim sText As String = moEditor.LfText()
      Return TextEditorControl.LineOf(sText, sText.Length) + 1
    End Get
  End Property

  Public ReadOnly Property UndoStack() As UndoStack
    Get
      Return moUndoStack
    End Get
  End Property
End Class

''' <summary>
''' Texts to go back and forward to. A new change drops the redo texts.
''' </summary>
Public Class UndoStack
  Private ReadOnly moUndo As New Stack(Of String)
  Private ReadOnly moRedo As New Stack(Of String)

  Public ReadOnly Property CanUndo() As Boolean
    Get
      Return moUndo.Count > 0
    End Get
  End Property

  Public ReadOnly Property CanRedo() As Boolean
    Get
      Return moRedo.Count > 0
    End Get
  End Property

  Friend Sub Push(ByVal sBefore As String)
    moUndo.Push(sBefore)
    moRedo.Clear()
  End Sub

  Friend Function Undo(ByVal sCurrent As String) As String
    moRedo.Push(sCurrent)
    Return moUndo.Pop()
  End Function

  Friend Function Redo(ByVal sCurrent As String) As String
    moUndo.Push(sCurrent)
    Return moRedo.Pop()
  End Function

  Friend Sub Clear()
    moUndo.Clear()
    moRedo.Clear()
  End Sub
End Class

''' <summary>
''' Display settings callers set. This editor draws no rulers, so VerticalRulerRow (like
''' ShowVRuler, ShowHRuler and IsIconBarVisible) is only kept.
''' </summary>
Public Class TextEditorProperties
  Public Property VerticalRulerRow As Integer = 80
End Class
