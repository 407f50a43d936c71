' Exposes the visibility of the sbStatus bar, through the ObroVia.IOTProcessStatus interface, and
' the checked state of the mnuViewFL menu item as form properties. Each getter and handler follows
' one pattern: an exception reaches the Catch only when ObroVia.modOTError.FilterNativeException
' returns True for it, and the Catch then passes the managed stack plus sNativeInfo to LogError.
Imports System.Runtime.InteropServices

Partial Public Class mdiMain
    Inherits System.Windows.Forms.Form
    Implements ObroVia.IOTProcessStatus

    Public Property sbStatusVisible() As Boolean Implements ObroVia.IOTProcessStatus.sbStatusVisible
        Get
            ' Declared before Try so the When filter, which runs before the Catch body, can
            ' receive it, and the logged message can then append its text.
            Dim sNativeInfo As String = String.Empty
            Try
                ' Assigning to the property name sets the return value; when a read fails and is
                ' logged, the getter returns False, the Boolean default.
                sbStatusVisible = sbStatus.Visible
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal bVisible As Boolean)
            ' The setter has no handler, so a failure here propagates to the caller.
            sbStatus.Visible = bVisible
        End Set
    End Property

    Public Property mnuViewFLChecked() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
                ' As with sbStatusVisible, a logged failure yields False.
                mnuViewFLChecked = mnuViewFL.Checked
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal bChecked As Boolean)
            ' Unguarded, like the sbStatusVisible setter.
            mnuViewFL.Checked = bChecked
        End Set
    End Property

    Public Sub CalculateClientAreaOffsets()
        Dim sNativeInfo As String = String.Empty
        Try
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    Public Property GameDocksVisible() As Boolean
        Get
            Dim sNativeInfo As String = String.Empty
            Try
            Catch ex As Exception When ObroVia.modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
                ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
        Set(ByVal bVisible As Boolean)

        End Set
    End Property
End Class
