''' <summary>
''' A dialog for compile settings: debug or release build, Option Strict, pretty formatting, and
''' default versus custom references and imports. The caller fills it with Initialize, the user
''' edits it, and GetValues hands back the flags and the custom lists through ByRef parameters. The
''' default lists are only displayed and are never returned. The combo index mappings in GetValues
''' must mirror those in Initialize.
''' </summary>
Public Class frmBuildSettings
    Inherits ObroVia.frmBase

    Public Sub Initialize( _
        ByVal bDebug As Boolean, _
        ByVal bOptionStrict As Boolean, _
        ByVal bPrettyFormat As Boolean, _
        ByVal sDefaultReferences As String, _
        ByVal sReferences As String, _
        ByVal sDefaultImports As String, _
        ByVal sImports As String)

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            ' Index 0 means a debug build and index 1 a release build. GetValues reads index 0
            ' back as True, so both mappings must change together.
            Me.cmbDebug.SelectedIndex = IIf(bDebug, 0, 1)
            ' Option Strict uses the opposite order: index 1 means on, index 0 off.
            Me.cmbOptionStrict.SelectedIndex = IIf(bOptionStrict, 1, 0)
            Me.chkPrettyFormat.Checked = bPrettyFormat

            ' Entries whose trimmed text starts with "OT" or "VT" are left out of the displayed
            ' list. For example, "System, OTCore, System.Data" shows as "System, System.Data". New
            ' text is appended to whatever the box already holds.
            Dim saReferences As String() = sDefaultReferences.Split(New Char() {","})
            For i As Integer = 0 To saReferences.Length - 1
                ' references we include by default
                If saReferences(i).Trim().StartsWith("OT") = False AndAlso saReferences(i).Trim().StartsWith("VT") = False Then
                    Me.txtDefaultReferences.Text += saReferences(i).Trim + ", "
                End If
            Next
            ' Strips the trailing ", " left by the loop. If every entry was filtered out, the box
            ' stays as it was.
            If Me.txtDefaultReferences.Text.EndsWith(", ") Then
                Me.txtDefaultReferences.Text = Me.txtDefaultReferences.Text.Remove(Me.txtDefaultReferences.Text.Length - 2, 2)
            End If

            ' Applies the same comma split and "OT"/"VT" filtering to the default imports.
            Dim saImports As String() = sDefaultImports.Split(New Char() {","})
            For i As Integer = 0 To saImports.Length - 1
                ' imports we include by default
                If saImports(i).Trim().StartsWith("OT") = False AndAlso saImports(i).Trim().StartsWith("VT") = False Then
                    Me.txtDefaultImports.Text += saImports(i).Trim + ", "
                End If
            Next
            If Me.txtDefaultImports.Text.EndsWith(", ") Then
                Me.txtDefaultImports.Text = Me.txtDefaultImports.Text.Remove(Me.txtDefaultImports.Text.Length - 2, 2)
            End If

            ' The custom lists are shown verbatim, without trimming or filtering, so GetValues
            ' returns them unchanged unless the user edits them.
            Me.txtRereferences.Text = sReferences
            Me.txtImports.Text = sImports
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            ObroVia.modOTError.LogError( _
                ex, _
                Err.Number, _
                Err.Description, _
                (ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sNativeExceptionInfo), _
                False)
        End Try
    End Sub

    Public Sub GetValues( _
        ByRef bDebug As Boolean, _
        ByRef bOptionStrict As Boolean, _
        ByRef bPrettyFormat As Boolean, _
        ByRef sReferences As String, _
        ByRef sImports As String)

        Dim sNativeExceptionInfo As String = String.Empty

        Try
            ' Each comparison yields a Boolean. If nothing is selected the index is -1, so both
            ' flags come back False.
            bDebug = Me.cmbDebug.SelectedIndex = 0
            bOptionStrict = Me.cmbOptionStrict.SelectedIndex = 1
            bPrettyFormat = Me.chkPrettyFormat.Checked
            sReferences = Me.txtRereferences.Text
            sImports = Me.txtImports.Text
        Catch ex As Exception When ObroVia.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            ObroVia.modOTError.LogError( _
                ex, _
                Err.Number, _
                Err.Description, _
                (ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sNativeExceptionInfo), _
                False)
        End Try
    End Sub

    ''' <summary>
    ''' Captions go through TL for localization, but the tooltip strings are assigned as literals
    ''' without translation.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        Me.Text = ObroVia.modLocalize.TL("Compile Settings")

        Me.cmdOK.Text = ObroVia.modLocalize.TL("&OK")
        Me.cmdCancel.Text = ObroVia.modLocalize.TL("&Cancel")

        Me.lblDebug.Text = ObroVia.modLocalize.TL("Debug/Release Build:")
        Me.lblOptionStrict.Text = ObroVia.modLocalize.TL("Option Strict:")

        Me.lblDefaultReferences.Text = ObroVia.modLocalize.TL("Default References:")
        Me.lblCustomReferences.Text = ObroVia.modLocalize.TL("Custom References:")

        Me.lblDefaultImports.Text = ObroVia.modLocalize.TL("Default Imports:")
        Me.lblCustomImports.Text = ObroVia.modLocalize.TL("Custom Imports:")

        ToolTip1.SetToolTip(Me.cmdOK, "Accept the changes.")
        ToolTip1.SetToolTip(Me.cmdCancel, "Cancel the changes.")

        ToolTip1.SetToolTip(Me.cmbDebug, "Perform a release build, or a debug build.")
        ToolTip1.SetToolTip(Me.cmbOptionStrict, "Enable or disable strict type checking.")

        ToolTip1.SetToolTip(Me.txtRereferences, "Enter custom references, separated by commas.")
        ToolTip1.SetToolTip(Me.txtImports, "Enter custom project level imports, separated by commas.")
    End Sub
End Class
