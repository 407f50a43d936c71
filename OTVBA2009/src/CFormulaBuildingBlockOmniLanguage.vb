Option Strict Off
Option Explicit On

Imports System.Reflection

''' <summary>
''' A building block of the formula toolbox: a function of the script language (from its assembly,
''' through the editor's COTLanguageFunctions and CProperty attributes) or a statement of the
''' language. AddOmniLanguage fills a toolbox with them.
''' </summary>
Public Class CFormulaBuildingBlockOmniLanguage

    ''' <summary>
    ''' Statement blocks get OmniLanguage. A function with a CProperty attribute gets that
    ''' attribute's Group, or Functions when the Group is empty. A function without the attribute
    ''' gets Plotting when its name starts with "Plot" in any case, and Functions otherwise.
    ''' </summary>
    Public Const CATEGORY_OMNILANGUAGE As String = "OmniLanguage"
    Public Const CATEGORY_PLOTTING As String = "Plotting"
    Public Const CATEGORY_FUNCTIONS As String = "Functions"

    Public Category As String
    Public LongName As String
    ''' <summary>
    ''' These fields start as empty strings. Statement blocks never set ShortName or Parameters, and
    ''' function blocks never set Code.
    ''' </summary>
    Public ShortName As String = ""
    Public Parameters As String = ""
    Public Code As String = ""
    Public Description As String = ""
    ''' <summary>
    ''' Holds the parameter count of the overload kept for this name, which LanguageFunctions
    ''' compares so that the overload with the fewest parameters wins.
    ''' </summary>
    Private mnParameters As Integer

    ' The language's statements: name, code inserted, description.
    Private Shared ReadOnly masStatements(,) As String = { _
        {"If...Then", "If  Then" & vbCrLf & vbCrLf & "End If", "Runs lines when a condition is true."}, _
        {"If...Then...Else", "If  Then" & vbCrLf & vbCrLf & "Else" & vbCrLf & vbCrLf & "End If", "Runs one of two blocks of lines."}, _
        {"For...Next", "For i As Integer = 0 To " & vbCrLf & vbCrLf & "Next", "Repeats lines for each value of a counter."}, _
        {"Do While...Loop", "Do While " & vbCrLf & vbCrLf & "Loop", "Repeats lines while a condition is true."}, _
        {"Select Case", "Select Case " & vbCrLf & "    Case " & vbCrLf & vbCrLf & "End Select", "Runs the lines of the case that matches."}, _
        {"Dim", "Dim  As Single", "Declares a variable."}, _
        {"Return", "Return ", "Ends the script with its value."}, _
        {"And", " And ", "True when both conditions are."}, _
        {"Or", " Or ", "True when either condition is."}, _
        {"Not", "Not ", "Reverses a condition."}}

    ''' <summary>
    ''' Adds the language's functions and statements to a toolbox, as its category switches allow.
    ''' </summary>
    Public Shared Sub AddOmniLanguage(ByVal oToolbox As ctlFormulaBuildingBlocks)
        ' Function blocks are added before any statement block, so the toolbox receives them in
        ' that order.
        For Each oBlock As CFormulaBuildingBlockOmniLanguage In LanguageFunctions()
            oToolbox.AddBlock(oBlock)
        Next
        ' GetUpperBound(0) is the last row index of the table. Each row becomes one block: column
        ' 0 is the name, column 1 is the inserted code, and column 2 is the description.
        For nIndex As Integer = 0 To masStatements.GetUpperBound(0)
            Dim oBlock As New CFormulaBuildingBlockOmniLanguage
            oBlock.Category = CATEGORY_OMNILANGUAGE
            oBlock.LongName = masStatements(nIndex, 0)
            oBlock.Code = masStatements(nIndex, 1)
            oBlock.Description = masStatements(nIndex, 2)
            oToolbox.AddBlock(oBlock)
        Next
    End Sub

    ''' <summary>
    ''' The functions of the script language's assembly, one block a name (its overload with the
    ''' fewest parameters); none when the assembly isn't there.
    ''' </summary>
    Public Shared Function LanguageFunctions() As List(Of CFormulaBuildingBlockOmniLanguage)
        ' Keys are compared case-insensitively, so overloads, and same-named methods in different
        ' types such as "Avg" and "avg", share one entry.
        Dim oBlocks As New Dictionary(Of String, CFormulaBuildingBlockOmniLanguage)(StringComparer.OrdinalIgnoreCase)
        Dim oLanguage As [Assembly] = CIDE.LanguageAssembly()
        Dim aoTypes() As Type
        Dim oBlock As CFormulaBuildingBlockOmniLanguage = Nothing
        Dim oProperty As Editor.CProperty

        ' When the language assembly is missing, the function returns an empty list rather than
        ' Nothing, so callers can always enumerate the result.
        If oLanguage Is Nothing Then Return New List(Of CFormulaBuildingBlockOmniLanguage)
        Try
            aoTypes = oLanguage.GetTypes()
        Catch ex As ReflectionTypeLoadException
            ' When some types fail to load, ex.Types still holds the types that did load, with
            ' Nothing in place of each failure; the loop skips those Nothing entries.
            aoTypes = ex.Types
        End Try
        For Each oType As Type In aoTypes
            If oType Is Nothing Then Continue For
            ' This includes inherited public methods, but only methods that carry
            ' COTLanguageFunctionsAttribute directly become blocks.
            For Each oMethod As MethodInfo In oType.GetMethods(BindingFlags.Public Or BindingFlags.Static Or BindingFlags.Instance)
                If Not oMethod.IsDefined(GetType(Editor.COTLanguageFunctionsAttribute), False) Then Continue For
                Dim asParams() As String = oMethod.GetParameters().Select(Function(p) p.Name).ToArray()
                ' A method is skipped when its name already has a kept overload with the same
                ' number of parameters or fewer. For example, after Avg(x, n) is kept (2), Avg(x)
                ' (1) replaces it, while a later Avg(a, b) (2) is skipped; on a tie, the overload
                ' met first stays.
                If oBlocks.TryGetValue(oMethod.Name, oBlock) AndAlso oBlock.mnParameters <= asParams.Length Then Continue For
                oBlock = New CFormulaBuildingBlockOmniLanguage
                oBlock.LongName = oMethod.Name
                oBlock.Parameters = String.Join(", ", asParams)
                oBlock.mnParameters = asParams.Length
                oProperty = CType(Attribute.GetCustomAttribute(oMethod, GetType(Editor.CProperty)), Editor.CProperty)
                If oProperty IsNot Nothing Then
                    oBlock.ShortName = oProperty.Name
                    oBlock.Description = oProperty.Description
                    oBlock.Category = If(String.IsNullOrEmpty(oProperty.Group), CATEGORY_FUNCTIONS, oProperty.Group)
                ElseIf oMethod.Name.StartsWith("Plot", StringComparison.OrdinalIgnoreCase) Then
                    oBlock.Category = CATEGORY_PLOTTING
                Else
                    oBlock.Category = CATEGORY_FUNCTIONS
                End If
                ' Overwrites any entry kept earlier for the same name.
                oBlocks(oMethod.Name) = oBlock
            Next
        Next
        ' A new list is built on each call, and the reflection scan is repeated every time.
        Return oBlocks.Values.ToList()
    End Function

End Class
