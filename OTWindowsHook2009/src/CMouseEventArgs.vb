' Extends Windows Forms mouse event arguments with a writable Handled flag, kept in a private
' field, so code receiving these arguments can mark the event as dealt with.
Option Strict On
Option Explicit On
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports ObroVia


Public Class CMouseEventArgs
    Inherits MouseEventArgs
    Public Sub New(ByVal nButton As MouseButtons, ByVal nClicks As Integer, ByVal nX As Integer, ByVal nY As Integer, ByVal nDelta As Integer)
        MyBase.New(nButton, nClicks, nX, nY, nDelta)
    End Sub
    Private mbHandled As Boolean
    Public Shadows Property Handled() As Boolean
        Get
            Dim sExcep As String = String.Empty
            Try
                Return mbHandled
            Catch ehExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExcep)
                LogError(ehExcept, Err.Number, Err.Description, ehExcept.StackTrace & ControlChars.CrLf & ControlChars.CrLf & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.CrLf & sExcep, False)
            End Try
        End Get
        Set(ByVal value As Boolean)
            mbHandled = value
        End Set
    End Property
End Class
