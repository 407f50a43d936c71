Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Text.RegularExpressions
Imports ObroVia
Imports BradaTia

''' <summary>
''' The owner of the script IDE and of compiling. Scripts live under AppPath\VBA: each script type
''' has its folder (GetScriptDirectory), whose scripts are global, and every other folder is a
''' user's project. A project compiles, with the global scripts, into AppPath\VBA\Temp\name.dll.
''' A script that starts with its type's directive (#Indicator...) is the body of a function named
''' after its file; other scripts (.vb files, OmniPilot and dynamic ones) are module code.
''' </summary>
Public Class CIDE

    ''' <summary>
    ''' One compile error, as GetFailedFileVBAErrorMsg reads it from a compile message.
    ''' </summary>
    Public Structure VBAErrorMsg
        Public sFileName As String
        Public nLine As Integer
        Public nColumn As Integer
        Public sErrorNumber As String
        Public sErrorText As String
    End Structure

    Private Const GLOBAL_PROJECT As String = "Global"
    Private Const TEMP_DIRECTORY As String = "\VBA\Temp"
    Private Const MODULEPREFIX As String = "_mod"

    Private Shared moInstance As CIDE
    Private Shared masLanguageNames As HashSet(Of String)
    Private Shared masNirvanaNames As HashSet(Of String)

    Private WithEvents mfrmIDE As frmIDE
    Private moCompilers As New Dictionary(Of String, CVBCompiler)(StringComparer.OrdinalIgnoreCase)

    Public Shared Function GetInstance() As CIDE
        If moInstance Is Nothing Then
            moInstance = New CIDE
            goIDE = moInstance
            If ObroVia.modMain.goMouse Is Nothing Then ObroVia.modMain.goMouse = New CBusy
            AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf CVBCompiler.ResolveReferences
        End If
        Return moInstance
    End Function

    ''' <summary>
    ''' The IDE's form, Nothing until ShowIDE.
    ''' </summary>
    Friend ReadOnly Property IDEForm() As frmIDE
        Get
            Return mfrmIDE
        End Get
    End Property

    ''' <summary>
    ''' The compiler of a project's last build (Nothing before one).
    ''' </summary>
    Public Function GetCompiler(ByVal sProject As String) As CVBCompiler
        Dim oCompiler As CVBCompiler = Nothing
        moCompilers.TryGetValue(sProject, oCompiler)
        Return oCompiler
    End Function

#Region "IDE"

    ''' <summary>
    ''' Opens the IDE on AppPath\VBA. bAuthorizedPro also lists the indicator, system and stop folders.
    ''' </summary>
    Public Sub ShowIDE(ByVal bAuthorizedPro As Boolean)
        Directory.CreateDirectory(modAppUtils.AppPath & "\VBA")
        If mfrmIDE Is Nothing OrElse mfrmIDE.IsDisposed Then mfrmIDE = New frmIDE
        mfrmIDE.Initialize(bAuthorizedPro)
        mfrmIDE.SetFiles(GetAllScriptFiles(), bAuthorizedPro)
        mfrmIDE.Show()
        mfrmIDE.Activate()
    End Sub

    Private Sub mfrmIDE_Compile(ByVal sender As Object, ByVal nCompileType As enuVBACompileProject, ByVal sProject As String, ByVal bForce As Boolean) Handles mfrmIDE.Compile
        Dim sMsg As String = ""
        ' Unforced builds skip the projects whose assembly is newer than all their scripts.
        Compile(nCompileType, sProject, False, bForce, Not bForce, gbDebug, Date.MinValue, sMsg)
    End Sub

    Private Sub mfrmIDE_Delete(ByVal sFileName As String) Handles mfrmIDE.Delete
        If File.Exists(sFileName) Then File.Delete(sFileName)
    End Sub

#End Region

#Region "Compiling"

    ''' <summary>
    ''' Compiles every project: the global scripts and each user's project.
    ''' </summary>
    Public Function CompileAll(ByVal bForce As Boolean) As Boolean
        Dim sMsg As String = ""
        Return Compile(enuVBACompileProject.enuCompileAll, "", False, bForce, Not bForce, gbDebug, Date.MinValue, sMsg)
    End Function

    ''' <summary>
    ''' Compiles the projects nType and sProject name. With bCheckDate (and not bForce) a project
    ''' whose assembly is newer than its scripts and than dSettingsDate is left as it is. sMsg gets
    ''' the errors, one "FileName: x; Line: n; Column: c; Error BCnnnnn: text" line each; the IDE's
    ''' Build tab gets each project's outcome, and bShowIDE opens the IDE when there are errors.
    ''' True when a project was compiled.
    ''' </summary>
    Public Function Compile(ByVal nType As enuVBACompileProject, ByVal sProject As String, ByVal bShowIDE As Boolean, ByVal bForce As Boolean, _
                            ByVal bCheckDate As Boolean, ByVal bDebug As Boolean, ByVal dSettingsDate As Date, ByRef sMsg As String) As Boolean
        Dim oProjects As New Dictionary(Of String, List(Of String))(StringComparer.OrdinalIgnoreCase)
        Dim asGlobal As List(Of String) = GetGlobalScriptFiles()
        Dim oBuild As New StringBuilder
        Dim sProjectMsg As String = ""
        Dim bCompiled As Boolean

        sMsg = ""
        Select Case nType
            Case enuVBACompileProject.enuCompileUserDefined
                oProjects(sProject) = Concat(asGlobal, GetFiles(modAppUtils.AppPath & "\VBA\" & sProject))
            Case enuVBACompileProject.enuCompileStrategies
                oProjects(sProject) = Concat(asGlobal, GetFiles(ScriptPath(enumVBAScriptType.enuSTStrategy, sProject)), _
                                             GetFiles(ScriptPath(enumVBAScriptType.enuTradePlans, sProject)))
            Case enuVBACompileProject.enuCompileTradePlans
                oProjects(sProject) = Concat(asGlobal, GetFiles(ScriptPath(enumVBAScriptType.enuTradePlans, sProject)))
            Case enuVBACompileProject.enuCompileLists
                oProjects(sProject) = Concat(asGlobal, GetFiles(ScriptPath(enumVBAScriptType.enuList, sProject)))
            Case enuVBACompileProject.enuCompileColorCharts
                oProjects(sProject) = Concat(asGlobal, GetFiles(ScriptPath(enumVBAScriptType.enuColorChartsFunc, sProject)))
            Case enuVBACompileProject.enuCompileOuterloop
                oProjects("OmniPilot") = GetFiles(ScriptPath(enumVBAScriptType.enuOmniPilot, ""))
            Case enuVBACompileProject.enuCompileGlobal
                oProjects(GLOBAL_PROJECT) = asGlobal
            Case Else
                ' All projects, and the IDE's build of what changed.
                oProjects(GLOBAL_PROJECT) = asGlobal
                For Each sDir As String In GetUserProjects()
                    oProjects(Path.GetFileName(sDir)) = Concat(asGlobal, GetFiles(sDir))
                Next
        End Select

        For Each oProject As KeyValuePair(Of String, List(Of String)) In oProjects
            If oProject.Value.Count = 0 Then Continue For
            If CompileProject(nType, oProject.Key, oProject.Value.ToArray(), bDebug, bForce, bCheckDate, dSettingsDate, sProjectMsg) Then
                bCompiled = True
                If sProjectMsg.Length = 0 Then
                    oBuild.Append(TL("Build (%1): succeeded.", oProject.Key) & vbCrLf)
                Else
                    oBuild.Append(TL("Build (%1): failed.", oProject.Key) & vbCrLf & sProjectMsg)
                    sMsg &= sProjectMsg
                End If
            End If
        Next
        If oBuild.Length = 0 Then oBuild.Append(TL("Build: nothing to compile.") & vbCrLf)

        If bShowIDE AndAlso sMsg.Length > 0 Then ShowIDE(False)
        If mfrmIDE IsNot Nothing AndAlso Not mfrmIDE.IsDisposed Then
            mfrmIDE.SwitchToTab(frmIDE.enuSwitchToTab.enuBuild)
            mfrmIDE.ShowBuildMessage(oBuild.ToString(), False)
        End If
        Return bCompiled
    End Function

    ''' <summary>
    ''' Compiles one project's scripts into AppPath\VBA\Temp\project.dll; False when it was left as
    ''' it is. sMsg gets its errors.
    ''' </summary>
    Private Function CompileProject(ByVal nType As enuVBACompileProject, ByVal sProject As String, ByVal asFiles() As String, ByVal bDebug As Boolean, _
                                    ByVal bForce As Boolean, ByVal bCheckDate As Boolean, ByVal dSettingsDate As Date, ByRef sMsg As String) As Boolean
        Dim sName As String = ScriptNameFix(sProject)
        Dim sTempDir As String = modAppUtils.AppPath & TEMP_DIRECTORY & "\" & sName
        Dim sDLL As String = modAppUtils.AppPath & TEMP_DIRECTORY & "\" & sName & ".dll"
        Dim oLines As New Dictionary(Of String, SortedList(Of Integer, Integer))(StringComparer.CurrentCultureIgnoreCase)
        Dim asScripts(asFiles.Length - 1) As String
        Dim oCompiler As New CVBCompiler(modAppUtils.AppName, nType)
        Dim sCode As String = "", sReferences As String = "", sImports As String = ""
        Dim dNewest As Date = dSettingsDate

        sMsg = ""
        If bCheckDate AndAlso Not bForce AndAlso File.Exists(sDLL) AndAlso moCompilers.ContainsKey(sProject) Then
            For Each sFile As String In asFiles
                If File.GetLastWriteTime(sFile) > dNewest Then dNewest = File.GetLastWriteTime(sFile)
            Next
            If File.GetLastWriteTime(sDLL) > dNewest Then Return False
        End If

        If Directory.Exists(sTempDir) Then DeleteAllVBAFiles(sTempDir, True) Else Directory.CreateDirectory(sTempDir)
        For nFile As Integer = 0 To asFiles.Length - 1
            asScripts(nFile) = sTempDir & "\" & Path.GetFileName(asFiles(nFile))
            File.WriteAllText(asScripts(nFile), WrapScript(asFiles(nFile), oLines))
        Next
        GetReferences(sReferences, sImports)
        oCompiler.Compile(True, asScripts, bDebug, False, sReferences, sImports, LibraryPaths(), sDLL, sCode, sMsg, oLines)
        moCompilers(sProject) = oCompiler
        Return True
    End Function

    ''' <summary>
    ''' A script as it is compiled: its directive taken out, a function body wrapped in its function
    ''' and module. oLines gets the file's compiled line -> script line.
    ''' </summary>
    Private Function WrapScript(ByVal sPath As String, ByVal oLines As Dictionary(Of String, SortedList(Of Integer, Integer))) As String
        Dim sCode As String = File.ReadAllText(sPath)
        Dim nType As enumVBAScriptType = DetermineScriptType(sPath)
        Dim sName As String = ScriptNameFix(Path.GetFileNameWithoutExtension(sPath))
        Dim sDirective As String = GetScriptDirective(nType)
        Dim sPrefix As String = "", sSuffix As String = ""
        Dim aoLines As New SortedList(Of Integer, Integer)
        Dim nPrefix As Integer

        If StrComp(Path.GetExtension(sPath), ".vb", CompareMethod.Text) <> 0 Then
            If sDirective.Length > 0 Then sCode = Regex.Replace(sCode, "^\s*" & Regex.Escape(sDirective) & "\b", "", RegexOptions.IgnoreCase Or RegexOptions.Multiline)
            sPrefix = "Option Compare Text" & vbCrLf & "Public Module " & MODULEPREFIX & sName & vbCrLf
            sSuffix = vbCrLf & "End Module" & vbCrLf
            If IsFunctionBody(nType) Then
                sPrefix &= "Public Function " & sName & "() As Object" & vbCrLf
                sSuffix = vbCrLf & "End Function" & sSuffix
            End If
        End If
        nPrefix = Regex.Matches(sPrefix, "\n").Count
        sCode = sPrefix & sCode & sSuffix
        For nLine As Integer = nPrefix + 1 To Regex.Matches(sCode, "\n").Count + 1
            aoLines(nLine) = nLine - nPrefix
        Next
        oLines(Path.GetFileName(sPath)) = aoLines
        Return sCode
    End Function

    Private Shared Function IsFunctionBody(ByVal nType As enumVBAScriptType) As Boolean
        Select Case nType
            Case enumVBAScriptType.enuInvalid, enumVBAScriptType.enuAny, enumVBAScriptType.enuOmniPilot, enumVBAScriptType.enuDynamic
                Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' The assemblies and namespaces scripts are compiled against; the script language's only when
    ''' its assembly is there.
    ''' </summary>
    Private Shared Sub GetReferences(ByRef sReferences As String, ByRef sImports As String)
        sReferences = "System.dll,System.Data.dll,System.Drawing.dll,System.Windows.Forms.dll,System.Xml.dll," & _
                      GetType(enumVBAScriptType).Assembly.Location
        sImports = "Microsoft.VisualBasic,System,System.Collections,System.Data,System.Diagnostics,System.Drawing,System.Windows.Forms,ObroVia"
        Dim oLanguage As [Assembly] = LanguageAssembly()
        If oLanguage IsNot Nothing Then
            sReferences &= "," & oLanguage.Location
            sImports &= ",OTLanguage2009,OTLanguage2009._modIndicators"
        End If
    End Sub

    Private Shared Function LibraryPaths() As String()
        Return New String() {modAppUtils.AppPath & "\Dlls", modAppUtils.AppPath, Path.GetDirectoryName(GetType(enumVBAScriptType).Assembly.Location)}
    End Function

    ''' <summary>
    ''' The script language's assembly (AppPath\Dlls, else beside the program), or Nothing.
    ''' </summary>
    Friend Shared Function LanguageAssembly() As [Assembly]
        Dim sName As String = Path.GetFileName(msLanguageDll(0).Replace("\"c, Path.DirectorySeparatorChar))
        For Each oLoaded As [Assembly] In AppDomain.CurrentDomain.GetAssemblies()
            If String.Compare(oLoaded.GetName().Name, Path.GetFileNameWithoutExtension(sName), True) = 0 AndAlso oLoaded.Location.Length > 0 Then Return oLoaded
        Next
        For Each sFile As String In New String() {modAppUtils.AppPath & msLanguageDll(0), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, sName)}
            If File.Exists(sFile) Then Return [Assembly].LoadFrom(sFile)
        Next
        Return Nothing
    End Function

#End Region

#Region "Compile errors"

    ''' <summary>
    ''' The errors of a compile message that name a file.
    ''' </summary>
    Public Shared Function GetFailedFileVBAErrorMsg(ByVal sMsg As String) As VBAErrorMsg()
        Dim oRegex As New Regex("^\s*FileName:\s*(?<file>[^;]*);\s*Line:\s*(?<line>\d+);\s*Column:\s*(?<col>\d+);\s*Error\s*(?<num>\w*):\s*(?<text>.*)$", RegexOptions.Multiline)
        Dim aoErrors As New List(Of VBAErrorMsg)
        Dim oError As VBAErrorMsg

        If sMsg Is Nothing Then Return aoErrors.ToArray()
        For Each oMatch As Match In oRegex.Matches(sMsg.Replace(vbCr, ""))
            oError = New VBAErrorMsg
            oError.sFileName = oMatch.Groups("file").Value.Trim()
            oError.nLine = CInt(oMatch.Groups("line").Value)
            oError.nColumn = CInt(oMatch.Groups("col").Value)
            oError.sErrorNumber = oMatch.Groups("num").Value
            oError.sErrorText = oMatch.Groups("text").Value.Trim()
            aoErrors.Add(oError)
        Next
        Return aoErrors.ToArray()
    End Function

    ''' <summary>
    ''' Deletes the scripts of nScriptType and sKey that have errors.
    ''' </summary>
    Public Shared Sub DeleteFailedScripts(ByVal aoErrors() As VBAErrorMsg, ByVal nScriptType As enumVBAScriptType, ByVal sKey As String)
        Dim sFile As String
        If aoErrors Is Nothing Then Exit Sub
        For Each oError As VBAErrorMsg In aoErrors
            sFile = ScriptPath(nScriptType, sKey) & "\" & oError.sFileName
            If File.Exists(sFile) Then File.Delete(sFile)
        Next
    End Sub

    ''' <summary>
    ''' The errors as text for the user, under sTitle: one line each, with the file name and line
    ''' number when asked.
    ''' </summary>
    Public Shared Function ConvertErrorMsgIntoString(ByVal aoErrors() As VBAErrorMsg, ByVal bShowFileName As Boolean, ByVal bShowLine As Boolean, ByVal sTitle As String) As String
        Dim oText As New StringBuilder
        If aoErrors Is Nothing OrElse aoErrors.Length = 0 Then Return ""
        oText.Append(TL("%1: compile errors", sTitle) & vbCrLf)
        For Each oError As VBAErrorMsg In aoErrors
            If bShowFileName Then oText.Append(Path.GetFileNameWithoutExtension(oError.sFileName) & ": ")
            If bShowLine Then oText.Append(TL("Line %1: ", oError.nLine))
            oText.Append(oError.sErrorText & vbCrLf)
        Next
        Return oText.ToString()
    End Function

#End Region

#Region "Script files"

    ''' <summary>
    ''' The folder of a script type below AppPath\VBA, with a leading "\" ("\Indicators"), and
    ''' sSubDirectory below it when given.
    ''' </summary>
    Public Shared Function GetScriptDirectory(ByVal nType As enumVBAScriptType, ByVal sSubDirectory As String) As String
        Dim sDir As String
        Select Case nType
            Case enumVBAScriptType.enuIndicator : sDir = "\Indicators"
            Case enumVBAScriptType.enuSystem : sDir = "\Systems"
            Case enumVBAScriptType.enuStop : sDir = "\Stops"
            Case enumVBAScriptType.enuFloatFunc : sDir = "\Functions"
            Case enumVBAScriptType.enuBoolFunc : sDir = "\BoolFunctions"
            Case enumVBAScriptType.enuTechFormula : sDir = "\TechFormulas"
            Case enumVBAScriptType.enuColorChartsFunc : sDir = "\ColorCharts"
            Case enumVBAScriptType.enuNamedFormulas : sDir = "\NamedFormulas"
            Case enumVBAScriptType.enuOmniPilot : sDir = "\OmniPilot"
            Case enumVBAScriptType.enuFilter : sDir = "\Filters"
            Case enumVBAScriptType.enuTradePlans : sDir = "\TradePlans"
            Case enumVBAScriptType.enuMeasurement : sDir = "\Measurements"
            Case enumVBAScriptType.enuList : sDir = "\Lists"
            Case enumVBAScriptType.enuAlert : sDir = "\Alerts"
            Case enumVBAScriptType.enuIditionStrategy : sDir = "\Strategies"
            Case enumVBAScriptType.enuSTStrategy : sDir = "\StrategyScripts"
            Case enumVBAScriptType.enuDynamic : sDir = "\Dynamic"
            Case Else : Return ""
        End Select
        If Not String.IsNullOrEmpty(sSubDirectory) Then sDir &= "\" & sSubDirectory
        Return sDir
    End Function

    ''' <summary>
    ''' The line a script of nType starts with ("#Indicator"); none for other scripts.
    ''' </summary>
    Public Shared Function GetScriptDirective(ByVal nType As enumVBAScriptType) As String
        Dim sDir As String = GetScriptDirectory(nType, "")
        If sDir.Length = 0 Then Return ""
        ' The folder's name in the singular: "\Indicators" gives "#Indicator".
        Return "#" & Regex.Replace(sDir.Substring(1), "s$", "")
    End Function

    ''' <summary>
    ''' A script's type: from its directive, else from its folder; enuInvalid when neither tells.
    ''' </summary>
    Public Shared Function DetermineScriptType(ByVal sPath As String) As enumVBAScriptType
        Dim sFirst As String = ""
        If File.Exists(sPath) Then
            For Each sLine As String In File.ReadLines(sPath)
                If sLine.Trim().Length > 0 Then
                    sFirst = sLine.Trim().Split(" "c, vbTab(0), "'"c)(0)
                    Exit For
                End If
            Next
        End If
        For nType As enumVBAScriptType = enumVBAScriptType.enuStartEnum To enumVBAScriptType.enuDynamic
            If sFirst.Length > 0 AndAlso StrComp(sFirst, GetScriptDirective(nType), CompareMethod.Text) = 0 Then Return nType
        Next
        For nType As enumVBAScriptType = enumVBAScriptType.enuStartEnum To enumVBAScriptType.enuDynamic
            If GetScriptDirectory(nType, "").Length > 0 AndAlso _
               (modAppUtils.AppPath & "\VBA" & GetScriptDirectory(nType, "") & "\").Replace("/"c, "\"c).ToLowerInvariant() = _
               (Path.GetDirectoryName(sPath) & "\").Replace("/"c, "\"c).ToLowerInvariant() Then Return nType
        Next
        Return enumVBAScriptType.enuInvalid
    End Function

    ''' <summary>
    ''' True for the folder of a script type whose scripts every project shares (indicators,
    ''' systems, stops, functions, formulas, filters, measurements).
    ''' </summary>
    Public Shared Function IsGlobalDirectory(ByVal sPath As String) As Boolean
        Dim sName As String = Path.GetFileName(sPath.Replace("\"c, Path.DirectorySeparatorChar).TrimEnd(Path.DirectorySeparatorChar))
        For Each nType As enumVBAScriptType In GlobalTypes()
            If StrComp(sName, GetScriptDirectory(nType, "").Substring(1), CompareMethod.Text) = 0 Then Return True
        Next
        Return False
    End Function

    Private Shared Function GlobalTypes() As enumVBAScriptType()
        Return New enumVBAScriptType() {enumVBAScriptType.enuIndicator, enumVBAScriptType.enuSystem, enumVBAScriptType.enuStop, _
            enumVBAScriptType.enuFloatFunc, enumVBAScriptType.enuBoolFunc, enumVBAScriptType.enuTechFormula, enumVBAScriptType.enuColorChartsFunc, _
            enumVBAScriptType.enuNamedFormulas, enumVBAScriptType.enuFilter, enumVBAScriptType.enuMeasurement}
    End Function

    ''' <summary>
    ''' The script files of nType (its folder and those below it).
    ''' </summary>
    Public Shared Function GetScriptFiles(ByVal nType As enumVBAScriptType) As String()
        Return GetFiles(ScriptPath(nType, "")).ToArray()
    End Function

    ''' <summary>
    ''' The script files (.txt, .vb) below sDir, leaving out Temp folders.
    ''' </summary>
    Private Shared Function GetFiles(ByVal sDir As String) As List(Of String)
        Dim asFiles As New List(Of String)
        If Not Directory.Exists(sDir) Then Return asFiles
        For Each sFile As String In Directory.GetFiles(sDir)
            If StrComp(Path.GetExtension(sFile), ".txt", CompareMethod.Text) = 0 OrElse StrComp(Path.GetExtension(sFile), ".vb", CompareMethod.Text) = 0 Then asFiles.Add(sFile)
        Next
        For Each sSub As String In Directory.GetDirectories(sDir)
            If StrComp(Path.GetFileName(sSub), "Temp", CompareMethod.Text) <> 0 Then asFiles.AddRange(GetFiles(sSub))
        Next
        Return asFiles
    End Function

    Private Shared Function GetGlobalScriptFiles() As List(Of String)
        Dim asFiles As New List(Of String)
        For Each nType As enumVBAScriptType In GlobalTypes()
            asFiles.AddRange(GetScriptFiles(nType))
        Next
        Return asFiles
    End Function

    ''' <summary>
    ''' The folders under AppPath\VBA that are users' projects: not a script type's, not Temp.
    ''' </summary>
    Private Shared Function GetUserProjects() As String()
        Dim asDirs As New List(Of String)
        If Not Directory.Exists(modAppUtils.AppPath & "\VBA") Then Return asDirs.ToArray()
        For Each sDir As String In Directory.GetDirectories(modAppUtils.AppPath & "\VBA")
            Dim bStandard As Boolean = StrComp(Path.GetFileName(sDir), "Temp", CompareMethod.Text) = 0
            For nType As enumVBAScriptType = enumVBAScriptType.enuStartEnum To enumVBAScriptType.enuDynamic
                bStandard = bStandard OrElse (GetScriptDirectory(nType, "").Length > 0 AndAlso StrComp(Path.GetFileName(sDir), GetScriptDirectory(nType, "").Substring(1), CompareMethod.Text) = 0)
            Next
            If Not bStandard Then asDirs.Add(sDir)
        Next
        Return asDirs.ToArray()
    End Function

    Private Shared Function GetAllScriptFiles() As String()
        Return GetFiles(modAppUtils.AppPath & "\VBA").ToArray()
    End Function

    Private Shared Function ScriptPath(ByVal nType As enumVBAScriptType, ByVal sKey As String) As String
        Return modAppUtils.AppPath & "\VBA" & GetScriptDirectory(nType, sKey)
    End Function

    Private Shared Function Concat(ByVal ParamArray aoLists() As List(Of String)) As List(Of String)
        Dim asFiles As New List(Of String)
        For Each asList As List(Of String) In aoLists
            asFiles.AddRange(asList)
        Next
        Return asFiles
    End Function

    ''' <summary>
    ''' Deletes the files in sPath, and with bSubDirectories those of the folders below it too.
    ''' </summary>
    Public Shared Sub DeleteAllVBAFiles(ByVal sPath As String, ByVal bSubDirectories As Boolean)
        If Not Directory.Exists(sPath) Then Exit Sub
        For Each sFile As String In Directory.GetFiles(sPath, "*", If(bSubDirectories, SearchOption.AllDirectories, SearchOption.TopDirectoryOnly))
            File.Delete(sFile)
        Next
    End Sub

    ''' <summary>
    ''' Writes sScript, under its type's directive, as the script sFunction of nType and sKey. False
    ''' when the script is there and bOverwrite is False.
    ''' </summary>
    Public Shared Function SaveScript(ByVal nType As enumVBAScriptType, ByVal sKey As String, ByVal sFunction As String, ByVal sScript As String, ByVal bOverwrite As Boolean) As Boolean
        Dim sFile As String = ScriptPath(nType, sKey) & "\" & sFunction & ".txt"
        If File.Exists(sFile) AndAlso Not bOverwrite Then Return False
        Directory.CreateDirectory(ScriptPath(nType, sKey))
        File.WriteAllText(sFile, GetScriptDirective(nType) & vbCrLf & sScript & vbCrLf)
        Return True
    End Function

    ''' <summary>
    ''' sName made a Visual Basic name: each character other than a letter, digit or "_" becomes "_".
    ''' </summary>
    Public Shared Function ScriptNameFix(ByVal sName As String) As String
        Return Regex.Replace(sName, "[^\p{L}\p{Nd}_]", "_")
    End Function

    ''' <summary>
    ''' A file name in sDir not yet taken: sPrefix, a number, sExtension. Returns its path; sFileName
    ''' gets the bare name.
    ''' </summary>
    Public Shared Function VBATempFileName(ByVal sDir As String, ByVal sPrefix As String, ByVal sExtension As String, ByRef sFileName As String) As String
        Dim nIndex As Integer = 0
        Directory.CreateDirectory(sDir)
        Do
            nIndex += 1
            sFileName = sPrefix & nIndex & sExtension
        Loop While File.Exists(sDir & "\" & sFileName)
        Return sDir & "\" & sFileName
    End Function

#End Region

#Region "Reserved names"

    ''' <summary>
    ''' True when sKey names a .NET type or Visual Basic function or constant that scripts see
    ''' unqualified; oType gets its type (the module, for a member).
    ''' </summary>
    Public Function IsNETConstant(ByVal sKey As String, ByRef oType As Type) As Boolean
        Dim aoAssemblies() As [Assembly] = {GetType(Object).Assembly, GetType(Uri).Assembly, GetType(DataSet).Assembly, _
                                            GetType(Color).Assembly, GetType(Form).Assembly, GetType(Constants).Assembly}
        Dim asNamespaces() As String = {"System", "System.Collections", "System.Data", "System.Diagnostics", "System.Drawing", "System.Windows.Forms", "Microsoft.VisualBasic"}

        For Each oAssembly As [Assembly] In aoAssemblies
            For Each sNamespace As String In asNamespaces
                oType = oAssembly.GetType(sNamespace & "." & sKey, False, True)
                If oType IsNot Nothing AndAlso oType.IsPublic Then Return True
            Next
        Next
        For Each oModule As Type In GetType(Constants).Assembly.GetExportedTypes()
            If oModule.Namespace = "Microsoft.VisualBasic" AndAlso oModule.IsDefined(GetType(CompilerServices.StandardModuleAttribute), False) _
               AndAlso oModule.GetMember(sKey, BindingFlags.Public Or BindingFlags.Static Or BindingFlags.IgnoreCase).Length > 0 Then
                oType = oModule
                Return True
            End If
        Next
        oType = Nothing
        Return False
    End Function

    ''' <summary>
    ''' True when sKey is a function of the script language (its long or short name).
    ''' </summary>
    Public Function IsOmniLanguageKeyword(ByVal sKey As String) As Boolean
        If masLanguageNames Is Nothing Then
            masLanguageNames = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For Each oBlock As CFormulaBuildingBlockOmniLanguage In CFormulaBuildingBlockOmniLanguage.LanguageFunctions()
                masLanguageNames.Add(oBlock.LongName)
                If oBlock.ShortName.Length > 0 Then masLanguageNames.Add(oBlock.ShortName)
            Next
        End If
        Return masLanguageNames.Contains(sKey)
    End Function

    ''' <summary>
    ''' True when sKey names a type, or a member of a module, of the program's base library
    ''' (ObroVia), which scripts import.
    ''' </summary>
    Public Shared Function IsNirvanaKeyword(ByVal sKey As String) As Boolean
        If masNirvanaNames Is Nothing Then
            masNirvanaNames = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For Each oType As Type In GetType(enumVBAScriptType).Assembly.GetExportedTypes()
                masNirvanaNames.Add(oType.Name)
                If oType.IsDefined(GetType(CompilerServices.StandardModuleAttribute), False) Then
                    For Each oMember As MemberInfo In oType.GetMembers(BindingFlags.Public Or BindingFlags.Static)
                        masNirvanaNames.Add(oMember.Name)
                    Next
                End If
            Next
        End If
        Return masNirvanaNames.Contains(sKey)
    End Function

#End Region

End Class
