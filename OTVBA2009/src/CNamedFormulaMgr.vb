Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' A named formula: a rule of the criteria library (its text, what may be done with it), or a
''' technical formula script of the IDE (TechFormulas folder).
''' </summary>
Public Class CNamedFormula

    Public Property FormulaName() As String
    Public Property FormulaText() As String
    Public Property Description() As String
    Public Property IsEditable() As Boolean
    Public Property IsDeletable() As Boolean
    Public Property IsClonable() As Boolean
    Public Property IsTechnical() As Boolean

    Public Sub New(ByVal sName As String, ByVal sText As String, ByVal sDescription As String, ByVal bIsEditable As Boolean, ByVal bIsDeletable As Boolean, ByVal bIsClonable As Boolean, ByVal bIsTechnical As Boolean)
        FormulaName = sName
        FormulaText = sText
        Description = sDescription
        IsEditable = bIsEditable
        IsDeletable = bIsDeletable
        IsClonable = bIsClonable
        IsTechnical = bIsTechnical
    End Sub

End Class

''' <summary>
''' The named formula an event is about, and its name before a rename.
''' </summary>
Public Class NamedFormulaEventArgs
    Inherits EventArgs

    Public Property NamedFormula() As CNamedFormula
    Public Property OldName() As String

    Public Sub New(ByVal oNamedFormula As CNamedFormula, Optional ByVal sOldName As String = "")
        NamedFormula = oNamedFormula
        OldName = sOldName
    End Sub

End Class

''' <summary>
''' The program's named formulas by name (without regard to case), announcing each change.
''' </summary>
Public Class CNamedFormulaMgr

    Private Shared moInstance As CNamedFormulaMgr
    Private ReadOnly mcolFormulas As New SortedList(StringComparer.OrdinalIgnoreCase)

    Public Event NamedFormulaAdded(ByVal sender As Object, ByVal e As NamedFormulaEventArgs)
    Public Event NamedFormulaDeleted(ByVal sender As Object, ByVal e As NamedFormulaEventArgs)
    Public Event NamedFormulaDescChange(ByVal sender As Object, ByVal e As NamedFormulaEventArgs)
    Public Event NamedFormulaEdited(ByVal sender As Object, ByVal e As NamedFormulaEventArgs)
    Public Event NamedFormulaRenamed(ByVal sender As Object, ByVal e As NamedFormulaEventArgs)

    Public Shared Function GetInstance() As CNamedFormulaMgr
        If moInstance Is Nothing Then moInstance = New CNamedFormulaMgr
        Return moInstance
    End Function

    ''' <summary>
    ''' Starts over with the technical formulas of the IDE's TechFormulas folder, each named by its
    ''' file; the library adds its rules afterwards.
    ''' </summary>
    Public Sub Initialize()
        mcolFormulas.Clear()
        For Each sFile As String In CIDE.GetScriptFiles(ObroVia.enumVBAScriptType.enuTechFormula)
            Dim sName As String = Path.GetFileNameWithoutExtension(sFile)
            If Not NameExists(sName) Then mcolFormulas.Add(sName, New CNamedFormula(sName, File.ReadAllText(sFile), "", True, True, True, True))
        Next
    End Sub

    Public ReadOnly Property NamedFormulaCollection() As SortedList
        Get
            Return mcolFormulas
        End Get
    End Property

    Public Function NameExists(ByVal sName As String) As Boolean
        Return mcolFormulas.ContainsKey(sName)
    End Function

    ''' <summary>
    ''' A name is a letter followed by letters, digits or underscores.
    ''' </summary>
    Public Function IsValidName(ByVal sName As String) As Boolean
        Return Regex.IsMatch(sName, "^[A-Za-z][A-Za-z0-9_]*$")
    End Function

    Public Sub AddNamedFormula(ByVal oNamedFormula As CNamedFormula)
        mcolFormulas.Add(oNamedFormula.FormulaName, oNamedFormula)
        RaiseEvent NamedFormulaAdded(Me, New NamedFormulaEventArgs(oNamedFormula))
    End Sub

    ''' <summary>
    ''' A new text is announced as an edit, a new description as a description change.
    ''' </summary>
    Public Sub EditNamedFormula(ByVal sName As String, ByVal sText As String, ByVal sDescription As String)
        If Not NameExists(sName) Then Exit Sub
        Dim oFormula As CNamedFormula = DirectCast(mcolFormulas(sName), CNamedFormula)
        If oFormula.FormulaText <> sText Then
            oFormula.FormulaText = sText
            RaiseEvent NamedFormulaEdited(Me, New NamedFormulaEventArgs(oFormula))
        End If
        If oFormula.Description <> sDescription Then
            oFormula.Description = sDescription
            RaiseEvent NamedFormulaDescChange(Me, New NamedFormulaEventArgs(oFormula))
        End If
    End Sub

    Public Sub RenameNamedFormula(ByVal sOldName As String, ByVal sNewName As String)
        If Not NameExists(sOldName) Then Exit Sub
        Dim oFormula As CNamedFormula = DirectCast(mcolFormulas(sOldName), CNamedFormula)
        mcolFormulas.Remove(sOldName)
        oFormula.FormulaName = sNewName
        mcolFormulas(sNewName) = oFormula
        RaiseEvent NamedFormulaRenamed(Me, New NamedFormulaEventArgs(oFormula, sOldName))
    End Sub

    Public Sub DeleteNamedFormula(ByVal sName As String)
        If Not NameExists(sName) Then Exit Sub
        Dim oFormula As CNamedFormula = DirectCast(mcolFormulas(sName), CNamedFormula)
        mcolFormulas.Remove(sName)
        RaiseEvent NamedFormulaDeleted(Me, New NamedFormulaEventArgs(oFormula))
    End Sub

End Class
