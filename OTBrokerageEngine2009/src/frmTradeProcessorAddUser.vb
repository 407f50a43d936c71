' Adds or edits one trade processor user through a modal dialog. ShowForm fills the fields from
' the stored user when it gets a positive customer number, or leaves them blank for a new user. OK
' checks the input with ValidData, builds a fresh user from the fields, puts it into the trade
' processor's user collection under its customer number, and saves all users.
Imports ObroVia.modLocalize
Imports ObroVia.modOTError
Imports BradaTia.modUtilityMain

Partial Friend Class frmTradeProcessorAddUser
    Inherits ObroVia.frmBase


    ''' <summary>
    ''' A customer number of zero or less selects add mode and leaves every field as designed.
    ''' </summary>
    Friend Sub ShowForm(ByVal nCustNum As Integer)
        If nCustNum > 0 Then
            Me.Text = TL("Edit User Settings")
            Dim oUser As CTradeProcessorUser = CTradeProcessorServer.LoadUser(nCustNum)
            Me.txtCustNum.Text = nCustNum.ToString
            ' The customer number is the collection key, so it is locked while editing to keep the
            ' saved entry under the same key.
            Me.txtCustNum.Enabled = False
            Me.txtName.Text = oUser.msName
            Me.txtAccountValue.Text = oUser.mdClientAccountSize.ToString
            Me.txtAllocation.Text = oUser.mfPercAllocation.ToString
            Me.chkStocks.Checked = oUser.mbAuthorizedStocks
            Me.chkFutures.Checked = oUser.mbAuthorizedFutures
        Else
            Me.Text = TL("Add New User")
        End If
        Me.ShowDialog()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim sKey As String = String.Empty
        Try

            Dim oUser As New CTradeProcessorUser

            ' On invalid input the sub leaves before DialogResult is set, so the dialog stays open
            ' for correction.
            If Me.ValidData() = False Then Exit Sub

            oUser.mnCustNum = CInt(Me.txtCustNum.Text)
            oUser.msName = Me.txtName.Text.Trim
            oUser.mdClientAccountSize = CDbl(Me.txtAccountValue.Text)
            oUser.mfPercAllocation = CSng(Me.txtAllocation.Text)
            oUser.mbAuthorizedStocks = Me.chkStocks.Checked
            oUser.mbAuthorizedFutures = Me.chkFutures.Checked
            ' The user is stored under its customer number before SaveAllUsers writes the whole
            ' collection.
            DirectCast(goBrokerManager, CBrokerManager).TradeProcessor.mcolUsers.Item(oUser.mnCustNum) = oUser
            DirectCast(goBrokerManager, CBrokerManager).TradeProcessor.SaveAllUsers()

            Me.DialogResult = Windows.Forms.DialogResult.OK

        Catch exception As System.Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sKey)
            ' Only exceptions accepted by FilterNativeException reach this handler; sKey then
            ' holds the native details that are appended to the logged stack trace.
            LogError(exception, Err.Number, Err.Description, exception.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sKey, True)

        End Try
    End Sub

    ''' <summary>
    ''' Runs the checks in order and stops at the first failure with a message. Allocation may be 0
    ''' to 400 inclusive, so 400 passes and 400.5 fails.
    ''' </summary>
    Private Function ValidData() As Boolean

        If Not IsNumeric(Me.txtCustNum.Text) Then
            MsgBox(TL("Customer number needs to be numeric!"), MsgBoxStyle.Exclamation, TL("Invalid Customer Number"))
            Return False
        End If
        If CInt(Me.txtCustNum.Text) <= 0 Then
            MsgBox(TL("Customer number needs to be a positive number!"), MsgBoxStyle.Exclamation, TL("Invalid Customer Number"))
            Return False
        End If

        If Not IsNumeric(Me.txtAccountValue.Text) Then
            MsgBox(TL("Account Value needs to be numeric!"), MsgBoxStyle.Exclamation, TL("Invalid Account Value"))
            Return False
        End If
        If CDbl(Me.txtAccountValue.Text) <= 0 Then
            MsgBox(TL("Account Value needs to be a positive number!"), MsgBoxStyle.Exclamation, TL("Invalid Account Value"))
            Return False
        End If

        If Not IsNumeric(Me.txtAllocation.Text) Then
            MsgBox(TL("Allocation needs to be numeric!"), MsgBoxStyle.Exclamation, TL("Invalid Allocation"))
            Return False
        End If
        If CSng(Me.txtAllocation.Text) < 0 OrElse CSng(Me.txtAllocation.Text) > 400 Then
            MsgBox(TL("Invalid allocation percent!"), MsgBoxStyle.Exclamation, TL("Invalid Allocation"))
            Return False
        End If


        Return True
    End Function

    Protected Overrides Sub TranslateForm()
    End Sub
End Class
