''' <summary>
''' A list of the fundamental fields of the symbols database to choose a rule's field from.
''' </summary>
Public Class ctlFundamentalFieldCombo
    Inherits ComboBox

    ''' <summary>
    ''' Initialize fills this from the symbol list manager, and the combo's items are these fields'
    ''' names in the same order. SetSelectedField finds a field's item with Items.IndexOf on its
    ''' name.
    ''' </summary>
    Private mcolFields As New List(Of TypeOmniField)
    ''' <summary>
    ''' While this is True, OnSelectedIndexChanged does not raise FundamentalFieldChanged.
    ''' Initialize and ChangeSelectedIndex set it around their own changes and clear it afterwards.
    ''' </summary>
    Private mbSuspendEvent As Boolean

    Public Event FundamentalFieldChanged(ByVal sender As Object, ByVal e As EventArgs)

    Public Sub Initialize()
        mcolFields = goSymbolListManager.GetFundamentalFields()
        ' Clearing the items can reset the selection, and the flag keeps that reset from being
        ' announced as a change of field.
        mbSuspendEvent = True
        Items.Clear()
        For Each tField As TypeOmniField In mcolFields
            Items.Add(tField.sName)
        Next
        mbSuspendEvent = False
    End Sub

    ''' <summary>
    ''' The chosen field; an empty one when none is chosen.
    ''' </summary>
    Public ReadOnly Property SelectedField() As TypeOmniField
        Get
            ' Fields are matched by display name, so when two fields share a name the first one
            ' wins.
            For Each tField As TypeOmniField In mcolFields
                If tField.sName = CStr(SelectedItem) Then Return tField
            Next
            ' With nothing chosen, callers still get a multiplier of 1 and a precision of 0, so
            ' SelectedFieldMultiplier and SelectedFieldPrecision give usable numbers.
            Return New TypeOmniField With {.sName = "", .sAbbreviation = "", .adPointValues = New Double() {}, .dMultiplier = 1}
        End Get
    End Property

    Public ReadOnly Property SelectedFieldMultiplier() As Double
        Get
            Return SelectedField.dMultiplier
        End Get
    End Property

    Public ReadOnly Property SelectedFieldPrecision() As Integer
        Get
            Return SelectedField.nPrecision
        End Get
    End Property

    ''' <summary>
    ''' Chooses the field of that column name; bFireChangeEvent announces the change.
    ''' </summary>
    Public Sub SetSelectedField(ByVal sAbbreviation As String, ByVal bFireChangeEvent As Boolean)
        ' Find on a list of structures returns an all-default TypeOmniField when nothing matches,
        ' and its sName is Nothing. The next line relies on that to give -1. Column names match
        ' regardless of case.
        Dim tField As TypeOmniField = mcolFields.Find(Function(t) String.Equals(t.sAbbreviation, sAbbreviation, StringComparison.OrdinalIgnoreCase))
        ChangeSelectedIndex(If(tField.sName Is Nothing, -1, Items.IndexOf(tField.sName)), bFireChangeEvent)
    End Sub

    Public Sub ChangeSelectedIndex(ByVal nIndex As Integer, ByVal bFireChangeEvent As Boolean)
        mbSuspendEvent = Not bFireChangeEvent
        ' An index past the end clears the selection: with 3 items, index 5 becomes -1.
        SelectedIndex = If(nIndex < Items.Count, nIndex, -1)
        mbSuspendEvent = False
    End Sub

    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
        ' The base call runs first, so SelectedIndexChanged handlers see the change before
        ' FundamentalFieldChanged does.
        MyBase.OnSelectedIndexChanged(e)
        If Not mbSuspendEvent Then RaiseEvent FundamentalFieldChanged(Me, e)
    End Sub

End Class
