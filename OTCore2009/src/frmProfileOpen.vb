' Shows a modal dialog that lists the profile files in the application's Profiles folder and
' returns the one the user picks. ShowUI fills the combo box, caching each profile in
' goGlobals.gcolProfiles by file name. It hides profiles the security check rejects and reserved
' names. The combo's events keep the description and Open button in step with the typed or picked
' name. Open, Enter or a double click close the dialog with OK only after ValidData confirms the
' file exists.
Imports System.IO
Imports System.Runtime.InteropServices
Imports ObroVia
Imports BradaTia

<ComClass("CDB85C57-1961-4B1E-A5CE-B46C6DFEDD2D", "AC7A8A2A-21A3-474B-9F47-5ABDDE15BBB1")> _
Public Class frmProfileOpen
    Inherits ObroVia.frmBase

    Public Function ShowUI(ByRef sProfileName As String) As Boolean

        Dim sNativeError As String = String.Empty

        Try

            goGlobals.goIni.RestoreFormPosition(Me, Location, Size)

            'add all the profiles to the list
            Dim files() As String = Directory.GetFiles(AppPath & "\Profiles\", "*.otp", SearchOption.TopDirectoryOnly)
            cmbProfiles.Items.Clear()

            For n As Integer = 0 To files.Length - 1
                ' The search pattern can also return longer extensions that begin with ".otp", so
                ' only an exact, case-insensitive ".otp" match is kept.
                If StrComp(System.IO.Path.GetExtension(files(n)), ".otp", CompareMethod.Text) = 0 Then
                    Dim sFileName As String = System.IO.Path.GetFileNameWithoutExtension(files(n))
                    Dim TmpProfile As CProfile

                    ' Profiles already cached are reused; new ones are added under their file
                    ' name, so a name is never added twice.
                    If goGlobals.gcolProfiles.ContainsKey(sFileName) Then
                        TmpProfile = DirectCast(goGlobals.gcolProfiles(sFileName), CProfile)
                    Else
                        TmpProfile = New CProfile
                        TmpProfile.Name = sFileName
                        goGlobals.gcolProfiles.Add(sFileName, TmpProfile)
                    End If

                    ' Authorization is judged from the profile's type and mode.
                    Dim bAuthorized As Boolean = goSecurity.AuthorizedProfile(TmpProfile.ProfileType, TmpProfile.ProfileMode)

                    If (TmpProfile Is goProfile) = False Then
                        TmpProfile.Dispose()
                    End If

                    ' Listed only if authorized and not reserved: any name starting with "_" is
                    ' hidden, and "labmode" or "StrategyFinder" are hidden in any letter case,
                    ' e.g. "LabMode.otp".
                    If (bAuthorized = True) _
                    AndAlso sFileName.StartsWith("_") = False _
                    AndAlso StrComp(sFileName, "_GAME", CompareMethod.Text) <> 0 _
                    AndAlso StrComp(sFileName, "labmode", CompareMethod.Text) <> 0 _
                    AndAlso StrComp(sFileName, "StrategyFinder", CompareMethod.Text) <> 0 Then
                        cmbProfiles.Items.Add(sFileName)
                    End If
                End If


            Next n

            'select the current profile in the list
            If goProfile IsNot Nothing Then
                ' Setting Text raises TextChanged, so the description and Open button are updated
                ' for the preselected profile.
                cmbProfiles.Text = goProfile.Name
            End If

            ' Blocks until a handler sets DialogResult; only OK counts as success.
            Dim bOK As Boolean = (MyBase.ShowDialog() = System.Windows.Forms.DialogResult.OK)

            ' The combo text is returned even when the dialog was cancelled, so callers must check
            ' the return value.
            sProfileName = cmbProfiles.Text

            goGlobals.goIni.SaveFormPosition(Me)

            Return bOK

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeError)
            ' When an exception is caught, the function returns the default False and sProfileName
            ' is left unchanged. sNativeError is filled by the filter and added to the log.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                     "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, False)
        End Try
    End Function

    Public Sub HideUI()
        Dim sNativeError As String = String.Empty
        Try
            ' Setting DialogResult on a modal form closes it.
            DialogResult = Windows.Forms.DialogResult.Cancel
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                     "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, False)
        End Try
    End Sub

    ''' <summary>
    ''' Handles TextChanged as well, so a typed name is looked up on each keystroke, not only on
    ''' list selection.
    ''' </summary>
    Private Sub cmbProfiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbProfiles.SelectedIndexChanged, cmbProfiles.TextChanged
        Dim sNativeError As String = String.Empty
        Try
            If goGlobals.gcolProfiles.ContainsKey(cmbProfiles.Text) Then
                Dim TempProfile As BradaTia.CProfile = CType(goGlobals.gcolProfiles(cmbProfiles.Text), BradaTia.CProfile)
                lblDescription.Text = TempProfile.Description
                cmdOpen.Enabled = True
            Else
                lblDescription.Text = ""
                cmdOpen.Enabled = False
            End If
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                     "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, True)
        End Try
    End Sub

    Private Sub cmbProfiles_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbProfiles.MouseClick
        Dim sNativeError As String = String.Empty
        ' Static keeps the time of the previous click across calls; the old start value means the
        ' first click can never count as a double click.
        Static dtLastClick As Date = #1/1/2008#
        Try
            ' With a 500 ms double-click time, clicks at 0 ms and 300 ms fall inside the window,
            ' so the second click tries to confirm.
            If Now < dtLastClick.AddMilliseconds(SystemInformation.DoubleClickTime) Then
                If ValidData() = True Then
                    DialogResult = Windows.Forms.DialogResult.OK
                End If
            End If
            ' Updated after every click, whether or not it confirmed.
            dtLastClick = Now
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                     "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, True)
        End Try
    End Sub

    ''' <summary>
    ''' Pressing Enter in the combo confirms like the Open button.
    ''' </summary>
    Private Sub cmbProfiles_EnterEntered(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbProfiles.EnterEntered
        Dim sNativeError As String = String.Empty
        Try
            If ValidData() = False Then Exit Sub
            DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                     "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, True)
        End Try
    End Sub

    Private Sub cmdOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOpen.Click
        Dim sNativeError As String = String.Empty
        Try
            If ValidData() = False Then Exit Sub
            DialogResult = Windows.Forms.DialogResult.OK
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                     "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeError, True)
        End Try
    End Sub

    Private Function ValidData() As Boolean
        Dim sLocalProfileName As String = cmbProfiles.Text
        ' Names longer than 29 characters are rejected with a message. An empty name is rejected
        ' silently.
        If sLocalProfileName.Length > 29 Then
            MsgBox(TL("Profile name is too long"), MsgBoxStyle.OkOnly, TL("Invalid profile name"))
            Return False
        End If

        If sLocalProfileName.Length = 0 Then Return False

        ' E.g. "Main" becomes AppPath\Profiles\Main.otp; the file must still exist at the moment
        ' of confirming.
        Dim sBase As String = AppPath & "\Profiles\" & sLocalProfileName
        Dim sFullFilename As String = sBase & ".otp"
        If System.IO.File.Exists(sFullFilename) = False Then
            ' TL fills %1 with the full path shown to the user.
            MsgBox(TL("The profile " & ChrW(39) & "%1" & ChrW(39) & " cannot be found.", sFullFilename), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, TL("Profile not found!"))
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Sets the caption texts through TL.
    ''' </summary>
    Protected Overrides Sub TranslateForm()
        Me.Text = ObroVia.modLocalize.TL("Open Profile")
        Me.cmdOpen.Text = ObroVia.modLocalize.TL("&Open")
        Me.cmdCancel.Text = ObroVia.modLocalize.TL("&Cancel")
        Me.fraDescription.Text = ObroVia.modLocalize.TL("Description")
    End Sub
End Class
