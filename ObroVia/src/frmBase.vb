Option Strict Off
Option Explicit On

''' <summary>
''' The base of the program's forms. When a form loads, InitializeNSComponents does the set-up the
''' designer can't, then TranslateForm sets its texts through TL; forms override either.
''' </summary>
Public Class frmBase
    Inherits Form

    Protected Overridable Sub InitializeNSComponents()
    End Sub

    Protected Overridable Sub TranslateForm()
    End Sub

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        If Not DesignMode Then
            InitializeNSComponents()
            TranslateForm()
        End If
        MyBase.OnLoad(e)
    End Sub

    ''' <summary>
    ''' The cursor of each mouse pointer, indexed by its enuMousePointers value. IconPointer (4) has
    ''' none of its own.
    ''' </summary>
    Private Shared Function MousePointerCursors() As Cursor()
        Return New Cursor() {Cursors.Default, Cursors.Arrow, Cursors.Cross, Cursors.IBeam, Nothing, Cursors.SizeAll, _
                             Cursors.SizeNESW, Cursors.SizeNS, Cursors.SizeNWSE, Cursors.SizeWE, Cursors.UpArrow, _
                             Cursors.WaitCursor, Cursors.No, Cursors.AppStarting, Cursors.Help, Cursors.SizeAll}
    End Function

    ''' <summary>
    ''' The mouse pointer a cursor shows; enuCustom for a cursor of the program's own.
    ''' </summary>
    Public Shared Function ConvertCursorToMousePointer(ByVal oCursor As Cursor) As enuMousePointers
        Dim aoCursors() As Cursor = MousePointerCursors()
        For n As Integer = aoCursors.Length - 1 To 0 Step -1
            If aoCursors(n) IsNot Nothing AndAlso aoCursors(n) Is oCursor Then Return CType(n, enuMousePointers)
        Next
        Return enuMousePointers.enuCustom
    End Function

    ''' <summary>
    ''' The cursor of a mouse pointer; the default cursor for IconPointer and Custom.
    ''' </summary>
    Public Shared Function ConvertMousePointerToCursor(ByVal nMousePointer As enuMousePointers) As Cursor
        Dim aoCursors() As Cursor = MousePointerCursors()
        If nMousePointer >= 0 AndAlso nMousePointer < aoCursors.Length AndAlso aoCursors(nMousePointer) IsNot Nothing Then
            Return aoCursors(nMousePointer)
        End If
        Return Cursors.Default
    End Function

End Class
