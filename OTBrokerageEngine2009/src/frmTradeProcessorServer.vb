Option Strict On
Option Explicit On

Imports ObroVia.modLocalize
Imports BradaTia.modUtilityMain

''' <summary>
''' The trade copier server's window: the users whose orders it copies (added, edited and removed
''' through frmTradeProcessorAddUser) and the trade copier's log.
''' </summary>
Partial Friend Class frmTradeProcessorServer
    Inherits ObroVia.frmBase

    Private Shared ReadOnly Property Server() As CTradeProcessorServer
        Get
            ' DirectCast needs goBrokerManager to be a CBrokerManager, and every use of Server
            ' here needs the trade copier's server started, since TradeProcessor is Nothing
            ' otherwise.
            Return DirectCast(goBrokerManager, CBrokerManager).TradeProcessor
        End Get
    End Property

    Protected Overrides Sub InitializeNSComponents()
        LoadUsers()
        ' The log is read once, when the window initializes; if the file is missing, the log box
        ' stays empty.
        Dim sLog As String = BradaTia.modAppUtils.AppPath & "\TradeProcessorClient.txt"
        If System.IO.File.Exists(sLog) Then Me.txtLog.Text = System.IO.File.ReadAllText(sLog)
    End Sub

    Private Sub LoadUsers()
        ' The list is rebuilt from the server's users each time, after every add, edit and remove,
        ' so it mirrors that collection.
        Me.lvwUsers.Items.Clear()
        For Each oUser As CTradeProcessorUser In Server.mcolUsers.Values
            Me.lvwUsers.Items.Add(New ListViewItem(New String() {oUser.mnCustNum.ToString, oUser.msName, _
                oUser.mdClientAccountSize.ToString, oUser.mfPercAllocation.ToString, _
                If(oUser.mbAuthorizedStocks, TL("Yes"), TL("No")), If(oUser.mbAuthorizedFutures, TL("Yes"), TL("No"))}))
        Next
    End Sub

    Private Function SelectedCustNum() As Integer
        ' A result of 0 means nothing is selected, and both callers treat 0 or less as nothing to
        ' act on; the first column holds the customer number, read back with CInt.
        If Me.lvwUsers.SelectedItems.Count = 0 Then Return 0
        Return CInt(Me.lvwUsers.SelectedItems(0).Text)
    End Function

    Private Sub cmdAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAdd.Click
        Dim frm As New frmTradeProcessorAddUser
        ' Customer number 0 asks the add-user form for a new user; editing passes the selected
        ' number.
        frm.ShowForm(0)
        LoadUsers()
    End Sub

    Private Sub cmdEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEdit.Click, lvwUsers.DoubleClick
        If SelectedCustNum() <= 0 Then Return
        Dim frm As New frmTradeProcessorAddUser
        frm.ShowForm(SelectedCustNum())
        LoadUsers()
    End Sub

    Private Sub cmdRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdRemove.Click
        If SelectedCustNum() <= 0 Then Return
        ' Removes the user by the selected customer number, then saves the whole user list so the
        ' removal persists.
        Server.mcolUsers.Remove(SelectedCustNum())
        Server.SaveAllUsers()
        LoadUsers()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Protected Overrides Sub TranslateForm()
        Me.Text = TL("Trade Processor Server")
        Me.fraUsers.Text = TL("Users")
        Me.fraLog.Text = TL("Log")
        Me.colCustNum.Text = TL("Customer #")
        Me.colName.Text = TL("Name")
        Me.colAccountSize.Text = TL("Account Value")
        Me.colAllocation.Text = TL("Allocation %")
        Me.colStocks.Text = TL("Stocks")
        Me.colFutures.Text = TL("Futures")
        Me.cmdAdd.Text = TL("&Add...")
        Me.cmdEdit.Text = TL("&Edit...")
        Me.cmdRemove.Text = TL("&Remove")
        Me.cmdClose.Text = TL("&Close")
    End Sub

End Class
