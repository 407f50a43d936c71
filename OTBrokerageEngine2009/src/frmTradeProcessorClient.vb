' A settings dialog lists each account of the default broker with a flag for whether its trades go
' to the trade processor. In client mode it also edits the processor's address, port and timeout.
' DisplayForm loads the current values from goBrokerManager.OTUtility into the text boxes and into
' a DataTable bound to the grid, then shows the form modally. cmdOK_Click validates the input,
' saves the connection settings in client mode only, and saves one send flag per grid row.
' DisplayForm must run first, because it sets the mode flag that the other handlers read.
Option Strict On
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports C1.Win.C1TrueDBGrid
Imports BradaTia.modUtilityMain
Imports System.Data.SqlClient
Imports BradaTia.CGrid
Imports BradaTia
Imports ObroVia
Imports ObroVia.modLocalize
Imports ObroVia.modOTError
Imports ObroVia.modReporting


Friend Class frmTradeProcessorClient
    Inherits frmBase

    Private moGrid As CGrid
    ''' <summary>
    ''' Set by DisplayForm to choose between elite-trader and client mode. In elite mode the
    ''' connection fields are hidden, and they are neither validated nor saved.
    ''' </summary>
    Private mbEliteTrader As Boolean

    Friend Sub DisplayForm(ByVal bEliteTrader As Boolean)

        Dim objBroker As IBrokerClient
        Dim IAcct As IAccount
        Dim bSend As Boolean
        Dim lPort As Integer, lSendTimeout As Integer
        Dim sURI As String
        Dim dt As New DataTable

        Me.mbEliteTrader = bEliteTrader
        If Not mbEliteTrader Then
            ' Fills sURI, lPort and lSendTimeout from stored settings. In elite mode this is
            ' skipped, so the text boxes keep their designer values.
            goBrokerManager.OTUtility.GetTradeProcessorURL(sURI, lPort, lSendTimeout)
            Me.txtIPAddress.Text = sURI
            Me.txtPort.Text = lPort.ToString
            Me.txtSendTimeout.Text = lSendTimeout.ToString
        End If
        Me.fraConnection.Visible = Not mbEliteTrader

        'Setup the grid to display
        dt.Columns.Add("Broker", GetType(String))
        dt.Columns.Add("Account", GetType(String))
        ' cmdOK_Click reads these columns back by name, and the lock code below uses the same
        ' names, so renaming a column here breaks both.
        dt.Columns.Add("Send", GetType(Boolean))

        'Set the form to eithe Elite Trader mode or Client mode based on the function call
        If bEliteTrader Then

            Me.Text = TL("Elite Trader Settings")

            'Expand the grid to fill the bottom
            Me.fraAccounts.Anchor = CType(AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right, AnchorStyles)

        Else
            Me.Text = TL("Trade Processor Settings")
        End If

        objBroker = goBrokerManager.DefaultBroker

        'Add the trades row for each account
        For Each IAcct In objBroker.AccountCollection.Accounts

            'Get the send option for this combination
            bSend = goBrokerManager.OTUtility.GetSendTradesToTradeProcessor(objBroker.Name, IAcct.AccountName, bEliteTrader)

            With dt.Rows
                .Add(New Object() {objBroker.Name, IAcct.AccountName, bSend})
            End With

        Next

        'Set the datasource
        Me.tdbSendTrades.DataSource = dt

        'Initialize the grid components
        CGrid.InitGrid(Me.tdbSendTrades)
        ' Built after the DataSource is assigned, so the wrapper works on the populated grid.
        moGrid = New CGrid(Me.tdbSendTrades, CGrid.enuMultiSelect.DisplayCheckBox, False)

        'Lock the name and account columns in the grid
        Me.tdbSendTrades.Splits(0).DisplayColumns("Broker").Locked = True
        Me.tdbSendTrades.Splits(0).DisplayColumns("Account").Locked = True

        Me.fraAccounts.Text = TL("Account Selection: %1", objBroker.Name)

        'Move the grid up into the space of the hidden connection settings
        If mbEliteTrader Then
            ' For example, if fraConnection.Top is 10 and fraAccounts.Top is 120, the frame grows
            ' by 110 and moves up to 10, filling the hidden connection area.
            Me.fraAccounts.Height += Me.fraAccounts.Top - Me.fraConnection.Top
            Me.fraAccounts.Top = Me.fraConnection.Top
        End If

        ' The result is not used afterwards, because saving already happened in cmdOK_Click before
        ' the dialog closed.
        If Me.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Return
        End If

    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click

        Dim sError As String = String.Empty

        Try
            Dim bSend As Boolean
            Dim dt As New DataTable
            Dim port As Integer
            Dim timeout As Integer
            Dim sAccount As String
            Dim sBroker As String
            Dim sURI As String

            'Check the entered values before saving
            If Not ValidateData() Then Exit Sub

            'Save off the connection information and Send Settings
            If Not mbEliteTrader Then

                sURI = Me.txtIPAddress.Text.Trim
                ' ValidateData has confirmed both values are numeric. IsNumeric also accepts
                ' decimals, which CInt rounds, so "8080.6" is stored as 8081.
                port = CInt(Me.txtPort.Text)
                timeout = CInt(Me.txtSendTimeout.Text)

                goBrokerManager.OTUtility.SetTradeProcessorURL(sURI, port, timeout)

            End If


            ' This is the same DataTable DisplayForm bound to the grid, so checkbox edits are read
            ' from its rows.
            dt = CType(tdbSendTrades.DataSource, DataTable)

            For Each dr As DataRow In dt.Rows

                'Return the values from the row
                sBroker = CStr(dr.Item("Broker"))
                sAccount = CStr(dr.Item("Account"))
                bSend = CBool(dr.Item("Send"))
                goBrokerManager.OTUtility.SetSendTradesToTradeProcessor(sBroker, sAccount, mbEliteTrader, bSend)

            Next

            ' Setting DialogResult closes the modal form and makes ShowDialog return OK. A
            ' validation failure or a caught exception leaves the form open.
            Me.DialogResult = Windows.Forms.DialogResult.OK

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sError)
            ' Only exceptions that FilterNativeException accepts are caught here, and they are
            ' logged with the native details it wrote into sError. All others propagate to the
            ' caller.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, True)
        End Try

    End Sub

    Private Function ValidateData() As Boolean

        If Not mbEliteTrader Then

            If Not IsNumeric(Me.txtPort.Text) Then
                ' During automated tests the message is suppressed, but the check still fails.
                If Not gbAutoTesting Then MsgBox(TL("Port needs to be a numeric value."), MsgBoxStyle.Exclamation, TL("Invalid Port Number"))
                Return False
            ElseIf CInt(Me.txtPort.Text) < 0 Then
                If Not gbAutoTesting Then MsgBox(TL("Port needs to be a positive number."), MsgBoxStyle.Exclamation, TL("Invalid Port Number"))
                Return False
            End If

            ' The timeout is only checked for numeric form, so a negative value is accepted.
            If Not IsNumeric(Me.txtSendTimeout.Text) Then
                If Not gbAutoTesting Then MsgBox(TL("Timeout needs to be a numeric value."), MsgBoxStyle.Exclamation, TL("Invalid Timeout"))
                Return False
            End If

        End If

        Return True

    End Function

    Protected Overrides Sub TranslateForm()

        Me.cmdOK.Text = TL("&OK")
        Me.cmdCancel.Text = TL("&Cancel")

        Me.fraConnection.Text = TL("Trade Processor Connection Settings")
        Me.lblURI.Text = TL("Address:")
        Me.lblPort.Text = TL("Port:")
        Me.lblSendTimeout.Text = TL("Timeout:")
        Me.lblSeconds.Text = TL("seconds.")
        ' DisplayForm sets this caption again with the broker name filled in.
        Me.fraAccounts.Text = TL("Account Selection: ")

        'Set the Tooltips
        Me.ToolTip1.SetToolTip(Me.txtIPAddress, TL("Enter the IP address of the Trade Processor."))
        Me.ToolTip1.SetToolTip(Me.txtPort, TL("Enter the port of the Trade Processor."))
        Me.ToolTip1.SetToolTip(Me.txtSendTimeout, TL("Enter the maximum allowed delay for transmission of trades to the Trade Processor."))

        Me.ToolTip1.SetToolTip(Me.tdbSendTrades, TL("Select the accounts to send trades to the Trade Processor."))

        Me.ToolTip1.SetToolTip(Me.cmdOK, TL("Accept the changes."))
        Me.ToolTip1.SetToolTip(Me.cmdCancel, TL("Cancel the changes."))

    End Sub

End Class
