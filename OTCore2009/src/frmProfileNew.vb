' Runs a modal dialog that gathers a new profile's name, description, mode and type, and returns
' them through ByRef arguments. ShowUI restores the saved window position, caps the name length,
' sets which options are available through UpdateUI, then shows the form and blocks. cmdOK_Click
' sets DialogResult to OK only when ValidData passes, so invalid input keeps the dialog open. The
' three mode options call UpdateUI again whenever they change, so the Mutual Funds option follows
' the chosen mode. Each entry point catches an exception only when
' modOTError.FilterNativeException returns True, and then logs it with strNativeError appended to
' the stack text.
Imports System.IO
Imports ObroVia
Imports BradaTia

<ComClass("18D75000-1C37-4AA2-936E-7601DFAE461E", "6F658F4F-DAAF-499A-8552-332D495381B8")> _
Public Class frmProfileNew
    Inherits ObroVia.frmBase

    ''' <summary>
    ''' Returns True only when the dialog closed with OK, and only then writes the ByRef arguments;
    ''' on any other result the caller's values stay as passed. If the filter catches an exception,
    ''' control falls through to End Function and the function returns the default False.
    ''' </summary>
    Public Function ShowUI(ByRef sProfileName As String, _
                           ByRef sDescription As String, _
                           ByRef nProfileMode As ObroVia.enuProfileMode, _
                           ByRef nProfileType As ObroVia.enuProfileType) As Boolean


        Dim strNativeError As String = String.Empty

        Try

            goGlobals.goIni.RestoreFormPosition(Me, Me.Location, Me.Size)

            ' This matches the 30-character limit that ValidData checks again after trimming.
            txtProfileName.MaxLength = 30

            ' Runs before the form is shown so the Futures and Real Time options already reflect
            ' the authorization flags when the user first sees them.
            UpdateUI()

            Dim blnShowUIReturn As Boolean = (Me.ShowDialog() = DialogResult.OK)

            ' The position is saved whether the user confirmed or cancelled.
            goGlobals.goIni.SaveFormPosition(Me)

            If blnShowUIReturn Then
                sProfileName = txtProfileName.Text.Trim
                sDescription = txtDescription.Text.Trim

                ' Select Case True takes the first option that is checked; if none is checked, the
                ' mode falls back to EOD.
                Select Case True
                    Case optRT.Checked
                        nProfileMode = enuProfileMode.kProfileModeRT

                    Case optTest.Checked
                        nProfileMode = enuProfileMode.kProfileModeTEST
                    Case optEOD.Checked
                        nProfileMode = enuProfileMode.kProfileModeEOD
                    Case Else
                        nProfileMode = enuProfileMode.kProfileModeEOD
                End Select

                ' Same pattern for the type, with STOCKS as the fallback when no type option is
                ' checked.
                Select Case True
                    Case optStocks.Checked
                        nProfileType = enuProfileType.kProfileTypeSTOCKS
                    Case optFutures.Checked
                        nProfileType = enuProfileType.kProfileTypeFUTURES
                    Case optFunds.Checked
                        nProfileType = enuProfileType.kProfileTypeFUNDS
                    Case Else
                        nProfileType = enuProfileType.kProfileTypeSTOCKS
                End Select
            End If
            Return blnShowUIReturn

        Catch exError As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strNativeError)
            modOTError.LogError(exError, Err.Number, Err.Description, exError.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeError, False)
        End Try

    End Function
    ''' <summary>
    ''' Funds is re-enabled first on every call, so going back to EOD makes it selectable again.
    ''' Example: pick Funds, then Real Time, and Funds is cleared and greyed out; switch back to
    ''' End-of-Day and Funds is enabled but stays unchecked, so ValidData will ask for a type.
    ''' </summary>
    Private Sub UpdateUI()

        optFunds.Enabled = True
        optFutures.Enabled = goSecurity.AuthorizedFutures
        optRT.Enabled = goSecurity.AuthorizedRT

        'Make sure that if you are going to performance or testing mode then you can not pick MuhualFunds
        If optRT.Checked OrElse optTest.Checked Then
            ' Unchecking before disabling ensures a greyed-out Funds choice cannot reach ShowUI's
            ' type mapping.
            optFunds.Checked = False
            optFunds.Enabled = False
        End If

    End Sub

#Region " Form Validation "

    ''' <summary>
    ''' The checks run in a fixed order, and the first one that fails shows its message and returns
    ''' False, so the user sees one problem at a time.
    ''' </summary>
    Private Function ValidData() As Boolean
        Dim sProfileName As String
        Dim sStr As String
        Dim nIndex As Integer
        Dim nIndex2 As Integer
        Dim saInvalidChars() As Char

        ' Check for Null or empty file name
        sProfileName = Trim(txtProfileName.Text)
        ' Trim removes leading and trailing blanks, so a name of only spaces counts as empty here.
        If sProfileName.Length = 0 Then
            MsgBox(TL("Please enter a profile name."), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, TL("Invalid profile name"))
            Return False
        ElseIf sProfileName.Length > 30 Then
            ' The value 30 is passed as the second argument to fill the %1 placeholder in the
            ' message.
            MsgBox(TL("The profile name is too long. " & _
                                   "The maximum length is %1 characters.", 30), _
                                   MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, TL("Invalid profile name"))
            Return False
        End If


        'Profile name cannot begin with underscore sing '_'
        If (sProfileName.StartsWith("_")) Then
            MsgBox(TL("Profile you create cannot begine with an '_' character!"), _
                                   MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, TL("Invalid profile name"))
            Return False
        End If

        'Check for Existing File
        If File.Exists(AppPath() & "\Profiles\" & sProfileName & ".otp") Then
            Call MsgBox(TL("A profile by that name already exists. " & _
                                   "Please select a different profile name."), _
                                   MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, TL("Profile already exists!"))
            Return False
        End If

        'Check that the mode is picked
        If optEOD.Checked = False AndAlso optRT.Checked = False AndAlso optTest.Checked = False Then
            MsgBox(TL("Please select a profile mode."), _
                           MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, TL("No profile mode selected!"))
            Return False
        End If

        'Check that type is picked
        If optStocks.Checked = False AndAlso optFunds.Checked = False AndAlso optFutures.Checked = False Then
            MsgBox(TL("Please select a profile type."), _
                           MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, TL("No profile type selected!"))
            Return False
        End If

        'Check for invalid characters
        saInvalidChars = Path.GetInvalidFileNameChars

        ' On the first invalid character found, the message lists every printable invalid
        ' file-name character, not just the offending one. Example: "a:b" contains ':' and
        ' triggers a list of all of them, each followed by a space.
        For nIndex = 0 To saInvalidChars.Length - 1
            If sProfileName.Contains(saInvalidChars(nIndex)) Then
                sStr = ""
                For nIndex2 = 0 To saInvalidChars.Length - 1
                    ' Control characters are left out of the list because they cannot be displayed
                    ' in the message.
                    If Not Char.IsControl(saInvalidChars(nIndex2)) Then
                        sStr = sStr & saInvalidChars(nIndex2) & " "
                    End If
                Next
                Call MsgBox(TL("The profile name cannot contain any of the " & _
                                       "following characters:\n\t\t%1", sStr), _
                                       MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, TL("Invalid characters in profile!"))
                Return False
            End If
        Next nIndex


        Return True
    End Function

#End Region

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim strNativeError As String = String.Empty

        Try

            ' Leaving the handler without setting DialogResult keeps the modal dialog open so the
            ' user can correct the input.
            If ValidData() = False Then Exit Sub

            ' Setting DialogResult closes the modal form and makes ShowDialog in ShowUI return OK.
            Me.DialogResult = DialogResult.OK

        Catch exError As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strNativeError)
            modOTError.LogError(exError, Err.Number, Err.Description, exError.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeError, True)
        End Try

    End Sub

    ''' <summary>
    ''' A change of mode raises CheckedChanged on both the option being cleared and the one being
    ''' set, so UpdateUI can run twice per click; the second run sees the final state.
    ''' </summary>
    Private Sub optEOD_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optEOD.CheckedChanged
        Dim strNativeError As String = String.Empty

        Try

            UpdateUI()

        Catch exError As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strNativeError)
            modOTError.LogError(exError, Err.Number, Err.Description, exError.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeError, True)
        End Try

    End Sub

    Private Sub optRT_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optRT.CheckedChanged
        Dim strNativeError As String = String.Empty

        Try

            UpdateUI()

        Catch exError As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strNativeError)
            modOTError.LogError(exError, Err.Number, Err.Description, exError.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeError, True)
        End Try

    End Sub

    Private Sub optTest_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optTest.CheckedChanged
        Dim strNativeError As String = String.Empty

        Try

            UpdateUI()

        Catch exError As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, strNativeError)
            modOTError.LogError(exError, Err.Number, Err.Description, exError.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & strNativeError, True)
        End Try

    End Sub


    ''' <summary>
    ''' All visible captions and tooltips are assigned here through TL rather than in the designer;
    ''' the '&amp;' in the button captions marks the keyboard access key.
    ''' </summary>
    Protected Overrides Sub TranslateForm()

        Me.Text = TL("New Profile")
        lblProfileName.Text = TL("Profile Name:")
        lblDescription.Text = TL("Description:")
        fraProfileMode.Text = TL("Profile Mode:")
        optEOD.Text = TL("End-of-Day")
        optRT.Text = TL("Real Time")
        optTest.Text = TL("Test")
        fraProfileType.Text = TL("Profile Type:")
        optStocks.Text = TL("Stocks")
        optFunds.Text = TL("Mutual Funds")
        optFutures.Text = TL("Futures")

        cmdCancel.Text = TL("&Cancel")
        cmdOK.Text = TL("&OK")

        ToolTip1.SetToolTip(txtProfileName, TL("Enter the name of the profile to create."))
        ToolTip1.SetToolTip(txtDescription, TL("Enter a description for the profile (optional)."))
        ToolTip1.SetToolTip(optEOD, TL("Creates an end-of-day profile."))
        ToolTip1.SetToolTip(optRT, TL("Creates a realtime profile."))
        ToolTip1.SetToolTip(optTest, TL("Creates a test profile."))
        ToolTip1.SetToolTip(optStocks, TL("Creates a profile for stocks."))
        ToolTip1.SetToolTip(optFunds, TL("Creates a profile for mutual funds."))
        ToolTip1.SetToolTip(optFutures, TL("Creates a profile for future contracts."))
        ToolTip1.SetToolTip(cmdCancel, TL("Cancel, and do not create a profile."))
        ToolTip1.SetToolTip(cmdOK, TL("Create a profile with the specified settings."))

    End Sub

End Class
