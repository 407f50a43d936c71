Imports ObroVia

''' <summary>
''' Asks for the values of one experiment parameter: a fixed value ("Do not test"), or the range to
''' search, from a start to an end by an increment. A True/False setting is either fixed checked or
''' unchecked, or tested both ways.
''' </summary>
Friend Class frmParamValues
    Inherits ObroVia.frmBase

    Friend WithEvents lblParam As New Label
    Friend WithEvents chkDoNotTest As New CheckBox
    Friend WithEvents lblValue As New Label
    Friend WithEvents txtValue As New TextBox
    Friend WithEvents chkValue As New CheckBox
    Friend WithEvents lblMin As New Label
    Friend WithEvents txtMin As New TextBox
    Friend WithEvents lblMax As New Label
    Friend WithEvents txtMax As New TextBox
    Friend WithEvents lblIncrement As New Label
    Friend WithEvents txtIncrement As New TextBox
    Friend WithEvents cmdOK As New Button
    Friend WithEvents cmdCancel As New Button

    Private mbTrueFalse As Boolean

    Public Sub New()
        Dim aoRows() As Control = {lblValue, txtValue, lblMin, txtMin, lblMax, txtMax, lblIncrement, txtIncrement}

        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(330, 215)
        lblParam.SetBounds(10, 10, 310, 20)
        chkDoNotTest.SetBounds(10, 35, 310, 20)
        For i As Integer = 0 To aoRows.Length - 1 Step 2
            aoRows(i).SetBounds(10, 65 + i * 14, 120, 20)
            aoRows(i + 1).SetBounds(140, 62 + i * 14, 180, 20)
        Next
        chkValue.SetBounds(140, 62, 180, 20)
        cmdOK.SetBounds(170, 180, 70, 25)
        cmdCancel.SetBounds(250, 180, 70, 25)
        cmdCancel.DialogResult = DialogResult.Cancel
        Me.AcceptButton = cmdOK
        Me.CancelButton = cmdCancel
        Me.Controls.AddRange(aoRows)
        Me.Controls.AddRange(New Control() {lblParam, chkDoNotTest, chkValue, cmdOK, cmdCancel})
        TranslateForm()
    End Sub

    ''' <summary>
    ''' Shows oParam. With bDisplayValues its stored values fill the fields; bNew starts a new
    ''' parameter on its range, an edited one is fixed when its range is a single value.
    ''' </summary>
    Friend Sub Initialize(ByVal oParam As CParam, ByVal bDisplayValues As Boolean, ByVal bNew As Boolean)
        mbTrueFalse = (oParam.nType = enuFieldType.OTTrueFalse)
        lblParam.Text = oParam.FullName
        If bDisplayValues Then
            txtValue.Text = CStr(If(bNew, oParam.fMin, oParam.fValue))
            chkValue.Checked = (oParam.fMin <> 0)
            txtMin.Text = CStr(oParam.fMin)
            txtMax.Text = CStr(oParam.fMax)
            txtIncrement.Text = CStr(oParam.fIncrement)
        End If
        chkDoNotTest.Checked = Not bNew AndAlso bDisplayValues AndAlso oParam.fMin = oParam.fMax
        UpdateUI()
    End Sub

    Friend Sub GetValues(ByRef bDoNotTest As Boolean, ByRef bChecked As Boolean)
        bDoNotTest = chkDoNotTest.Checked
        bChecked = chkValue.Checked
    End Sub

    Friend Sub GetValues(ByRef bDoNotTest As Boolean, ByRef fValue As Single, ByRef fMin As Single, ByRef fMax As Single, ByRef fIncrement As Single)
        bDoNotTest = chkDoNotTest.Checked
        fValue = CSng(Val(txtValue.Text))
        fMin = CSng(Val(txtMin.Text))
        fMax = CSng(Val(txtMax.Text))
        fIncrement = CSng(Val(txtIncrement.Text))
    End Sub

    Private Sub UpdateUI()
        txtValue.Visible = Not mbTrueFalse
        chkValue.Visible = mbTrueFalse
        txtValue.Enabled = chkDoNotTest.Checked
        chkValue.Enabled = chkDoNotTest.Checked
        For Each oControl As Control In New Control() {lblMin, txtMin, lblMax, txtMax, lblIncrement, txtIncrement}
            oControl.Visible = Not mbTrueFalse
            oControl.Enabled = Not chkDoNotTest.Checked
        Next
    End Sub

    Private Sub chkDoNotTest_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkDoNotTest.CheckedChanged
        UpdateUI()
    End Sub

    ''' <summary>
    ''' The values a search needs: numbers, a start not past the end, and an increment above zero
    ''' when start and end differ. The first failing field is reported and the dialog stays open.
    ''' </summary>
    Friend Function ValidateUI() As Boolean
        Dim sMsg As String = ""

        If mbTrueFalse Then Return True
        If chkDoNotTest.Checked Then
            If Not IsNumeric(txtValue.Text) Then sMsg = TL("The value needs to be a numeric value!")
        ElseIf Not IsNumeric(txtMin.Text) OrElse Not IsNumeric(txtMax.Text) OrElse Not IsNumeric(txtIncrement.Text) Then
            sMsg = TL("Start, end and increment need to be numeric values!")
        ElseIf CDbl(txtMin.Text) > CDbl(txtMax.Text) Then
            sMsg = TL("The start value can't be greater than the end value.")
        ElseIf CDbl(txtMin.Text) < CDbl(txtMax.Text) AndAlso CDbl(txtIncrement.Text) <= 0 Then
            sMsg = TL("The increment needs to be a positive value.")
        End If
        If sMsg.Length = 0 Then Return True
        If Not ObroVia.modMain.gbAutoTesting Then MsgBox(sMsg, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "Strategy Wizard")
        Return False
    End Function

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        If ValidateUI() Then Me.DialogResult = DialogResult.OK
    End Sub

    Protected Overrides Sub TranslateForm()
        Me.Text = TL("Parameter Values")
        chkDoNotTest.Text = TL("Do not test: use a fixed value")
        chkValue.Text = TL("Checked")
        lblValue.Text = TL("Value:")
        lblMin.Text = TL("Start:")
        lblMax.Text = TL("End:")
        lblIncrement.Text = TL("Increment:")
        cmdOK.Text = TL("&OK")
        cmdCancel.Text = TL("&Cancel")
    End Sub

End Class
