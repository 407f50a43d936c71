Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports ObroVia

''' <summary>
''' Compiles script files into a DLL with the Visual Basic compiler of the .NET SDK (vbc.dll, run by
''' dotnet as its own process), loads the DLL and calls into it. The environment variables
''' OT2009_VBC (vbc.dll, or a vbc executable) and OT2009_DOTNET (the dotnet host) override the search.
''' </summary>
Public Class CVBCompiler

    ''' <summary>
    ''' One compiler error. sFileName is the bare file name; nLine is the script's own line.
    ''' </summary>
    Public Structure CompilerError
        Public sFileName As String
        Public nLine As Integer
        Public nColumn As Integer
        Public sNumber As String
        Public sText As String
    End Structure

    ' Folders given to any compile, searched again when the runtime misses an assembly.
    Private Shared masLibPaths As New List(Of String)

    Private msAppName As String
    Private mnProject As enuVBACompileProject
    Private moAssembly As [Assembly]
    Private moErrors As New List(Of CompilerError)

    Public Sub New(ByVal sAppName As String, ByVal nProject As enuVBACompileProject)
        msAppName = sAppName
        mnProject = nProject
    End Sub

    ''' <summary>
    ''' True once the last Compile succeeded and its assembly is loaded.
    ''' </summary>
    Public ReadOnly Property Compiled() As Boolean
        Get
            Return moAssembly IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' The errors of the last Compile.
    ''' </summary>
    Public ReadOnly Property Errors() As CompilerError()
        Get
            Return moErrors.ToArray()
        End Get
    End Property

    ''' <summary>
    ''' Compiles asScripts (file paths when bFromFiles, else source texts) into sDLL and loads it.
    ''' sReferences and sImports are comma lists; a bare reference name is looked up in the program's
    ''' folder, asLibPaths and the framework's folder. sMsg gets one line per error,
    ''' "FileName: x; Line: n; Column: c; Error BCnnnnn: text", its line turned back into the script's
    ''' own through oHashLineTable (file name -> compiled line -> script line). sCode gets the
    ''' compiler's own output.
    ''' </summary>
    Public Function Compile(ByVal bFromFiles As Boolean, ByVal asScripts() As String, ByVal bDebug As Boolean, ByVal bStrict As Boolean, _
                            ByVal sReferences As String, ByVal sImports As String, ByVal asLibPaths() As String, ByVal sDLL As String, _
                            ByRef sCode As String, ByRef sMsg As String, _
                            ByVal oHashLineTable As Dictionary(Of String, SortedList(Of Integer, Integer))) As Boolean
        Dim asDirs As New List(Of String)
        Dim oRsp As New StringBuilder
        Dim sDir As String, sItem As String, sRsp As String, sPdb As String
        Dim nIndex As Integer

        moAssembly = Nothing
        moErrors.Clear()
        sMsg = ""
        sCode = ""
        sDLL = FixPath(sDLL)
        sDir = RuntimeEnvironment.GetRuntimeDirectory()

        ' References are looked for in the program's folder, the callers' folders, then the framework's.
        asDirs.Add(AppDomain.CurrentDomain.BaseDirectory)
        If asLibPaths IsNot Nothing Then
            For Each sItem In asLibPaths
                If Not String.IsNullOrEmpty(sItem) AndAlso Directory.Exists(FixPath(sItem)) Then
                    asDirs.Add(FixPath(sItem))
                    SyncLock masLibPaths
                        If Not masLibPaths.Contains(FixPath(sItem)) Then masLibPaths.Add(FixPath(sItem))
                    End SyncLock
                End If
            Next
        End If
        asDirs.Add(sDir)
        asDirs.Add(Path.Combine(sDir, "Facades"))

        oRsp.AppendLine("/nologo")
        oRsp.AppendLine("/utf8output")
        oRsp.AppendLine("/target:library")
        oRsp.AppendLine("/out:" & Quote(sDLL))
        ' The framework of the running program: mscorlib, System and the Visual Basic runtime come from there.
        oRsp.AppendLine("/sdkpath:" & Quote(sDir.TrimEnd(Path.DirectorySeparatorChar)))
        oRsp.AppendLine("/vbruntime:" & Quote(GetType(Microsoft.VisualBasic.Constants).Assembly.Location))
        oRsp.AppendLine(If(bStrict, "/optionstrict+", "/optionstrict-"))
        oRsp.AppendLine(If(bDebug, "/debug:portable", "/optimize+"))
        If Not String.IsNullOrEmpty(sImports) Then
            oRsp.AppendLine("/imports:" & String.Join(",", sImports.Split(","c).Select(Function(s) s.Trim()).Where(Function(s) s.Length > 0)))
        End If
        If Not String.IsNullOrEmpty(sReferences) Then
            For Each sItem In sReferences.Split(","c)
                sItem = sItem.Trim()
                ' The Visual Basic runtime is already given by /vbruntime.
                If sItem.Length > 0 AndAlso String.Compare(Path.GetFileName(sItem), "Microsoft.VisualBasic.dll", True) <> 0 Then
                    oRsp.AppendLine("/reference:" & Quote(FindReference(sItem, asDirs)))
                End If
            Next
        End If
        For nIndex = 0 To asScripts.Length - 1
            If bFromFiles Then
                sItem = FixPath(asScripts(nIndex))
            Else
                sItem = Path.Combine(Path.GetDirectoryName(sDLL), Path.GetFileNameWithoutExtension(sDLL) & "_" & nIndex & ".vb")
                File.WriteAllText(sItem, asScripts(nIndex))
            End If
            oRsp.AppendLine(Quote(sItem))
        Next nIndex

        ' An older DLL under the same name must not pass for this build's.
        If File.Exists(sDLL) Then File.Delete(sDLL)
        sRsp = Path.Combine(Path.GetDirectoryName(sDLL), msAppName & "_" & mnProject.ToString() & ".rsp")
        File.WriteAllText(sRsp, oRsp.ToString())

        If Not RunCompiler(sRsp, sCode, sMsg) Then Return False
        ParseOutput(sCode, oHashLineTable)
        For Each oError As CompilerError In moErrors
            If oError.sFileName.Length > 0 Then
                sMsg &= String.Format("FileName: {0}; Line: {1}; Column: {2}; Error {3}: {4}", oError.sFileName, oError.nLine, oError.nColumn, oError.sNumber, oError.sText) & vbCrLf
            Else
                sMsg &= String.Format("Error {0}: {1}", oError.sNumber, oError.sText) & vbCrLf
            End If
        Next
        If moErrors.Count > 0 Then Return False
        If Not File.Exists(sDLL) Then
            ' The compiler stopped without an error line of its own.
            sMsg = sCode & vbCrLf
            Return False
        End If

        ' Loaded from bytes, so the DLL stays free to be deleted or rebuilt.
        sPdb = Path.ChangeExtension(sDLL, ".pdb")
        If bDebug AndAlso File.Exists(sPdb) Then
            moAssembly = [Assembly].Load(File.ReadAllBytes(sDLL), File.ReadAllBytes(sPdb))
        Else
            moAssembly = [Assembly].Load(File.ReadAllBytes(sDLL))
        End If
        Return True
    End Function

    ''' <summary>
    ''' Calls the Public Shared method sMethod of module sModule in the compiled assembly, and returns
    ''' False when there is no such module or method. An exception of the script's own passes to the
    ''' caller as thrown.
    ''' </summary>
    Public Function InvokeIntoAssembly(ByVal sModule As String, ByVal sMethod As String, ByVal bIgnoreCase As Boolean, ByVal aoArguments() As Object, ByRef oResult As Object) As Boolean
        Dim oType As Type = FindModule(sModule, bIgnoreCase)
        Dim nFlags As BindingFlags = BindingFlags.Public Or BindingFlags.Static Or BindingFlags.InvokeMethod

        If oType Is Nothing Then Return False
        If bIgnoreCase Then nFlags = nFlags Or BindingFlags.IgnoreCase
        Try
            oResult = oType.InvokeMember(sMethod, nFlags, Nothing, Nothing, aoArguments)
        Catch ex As MissingMethodException
            Return False
        Catch ex As TargetInvocationException
            System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
        End Try
        Return True
    End Function

    ''' <summary>
    ''' True when module sModule of the compiled assembly has a Public Shared sMethodName taking
    ''' atParamType (any parameters when Nothing).
    ''' </summary>
    Public Function MethodExistsInAssembly(ByVal sModule As String, ByVal sMethodName As String, ByVal atParamType() As Type) As Boolean
        Dim oType As Type = FindModule(sModule, False)

        If oType Is Nothing Then Return False
        If atParamType Is Nothing Then
            Return oType.GetMethods(BindingFlags.Public Or BindingFlags.Static).Any(Function(m) m.Name = sMethodName)
        End If
        Return oType.GetMethod(sMethodName, BindingFlags.Public Or BindingFlags.Static, Nothing, atParamType, Nothing) IsNot Nothing
    End Function

    ''' <summary>
    ''' AssemblyResolve handler: finds an assembly the runtime missed among those loaded (compiled
    ''' scripts are loaded from bytes) or in the folders given to Compile and the program's folder.
    ''' </summary>
    Public Shared Function ResolveReferences(ByVal sender As Object, ByVal args As ResolveEventArgs) As [Assembly]
        Dim sName As String = New AssemblyName(args.Name).Name
        Dim asDirs As New List(Of String)
        Dim sFile As String

        For Each oAssembly As [Assembly] In AppDomain.CurrentDomain.GetAssemblies()
            If String.Compare(oAssembly.GetName().Name, sName, True) = 0 Then Return oAssembly
        Next
        asDirs.Add(AppDomain.CurrentDomain.BaseDirectory)
        SyncLock masLibPaths
            asDirs.AddRange(masLibPaths)
        End SyncLock
        For Each sDir As String In asDirs
            For Each sExt As String In New String() {".dll", ".exe"}
                sFile = Path.Combine(sDir, sName & sExt)
                If File.Exists(sFile) Then Return [Assembly].LoadFrom(sFile)
            Next
        Next
        Return Nothing
    End Function

    Private Function FindModule(ByVal sModule As String, ByVal bIgnoreCase As Boolean) As Type
        If moAssembly Is Nothing Then Return Nothing
        For Each oType As Type In moAssembly.GetTypes()
            If String.Compare(oType.Name, sModule, bIgnoreCase) = 0 OrElse String.Compare(oType.FullName, sModule, bIgnoreCase) = 0 Then Return oType
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs vbc on the response file. False, with sMsg saying why, when it cannot be started.
    ''' </summary>
    Private Function RunCompiler(ByVal sRsp As String, ByRef sOutput As String, ByRef sMsg As String) As Boolean
        Dim sVBC As String = "", sHost As String = ""
        Dim oInfo As New ProcessStartInfo

        If Not FindCompiler(sVBC, sHost) Then
            sMsg = "The Visual Basic compiler was not found (set OT2009_VBC to vbc.dll, or install the .NET SDK)." & vbCrLf
            Return False
        End If
        If String.Compare(Path.GetExtension(sVBC), ".dll", True) = 0 Then
            oInfo.FileName = sHost
            oInfo.Arguments = Quote(sVBC) & " /noconfig @" & Quote(sRsp)
        Else
            oInfo.FileName = sVBC
            oInfo.Arguments = "/noconfig @" & Quote(sRsp)
        End If
        oInfo.UseShellExecute = False
        oInfo.CreateNoWindow = True
        oInfo.RedirectStandardOutput = True
        oInfo.RedirectStandardError = True
        oInfo.StandardOutputEncoding = Encoding.UTF8
        Try
            Using oProcess As Process = Process.Start(oInfo)
                Dim oError = oProcess.StandardError.ReadToEndAsync()
                sOutput = oProcess.StandardOutput.ReadToEnd()
                oProcess.WaitForExit()
                sOutput &= oError.Result
            End Using
        Catch ex As ComponentModel.Win32Exception
            sMsg = "The Visual Basic compiler could not be started: " & oInfo.FileName & ": " & ex.Message & vbCrLf
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' vbc.dll of the newest SDK beside dotnet, unless OT2009_VBC / OT2009_DOTNET name them.
    ''' </summary>
    Private Shared Function FindCompiler(ByRef sVBC As String, ByRef sHost As String) As Boolean
        Dim asRoots As New List(Of String)
        Dim sExe As String = If(Path.DirectorySeparatorChar = "\"c, "dotnet.exe", "dotnet")
        Dim oBest As Version = Nothing, oVersion As Version = Nothing
        Dim sFile As String

        sVBC = Environment.GetEnvironmentVariable("OT2009_VBC")
        sHost = Environment.GetEnvironmentVariable("OT2009_DOTNET")
        If Not String.IsNullOrEmpty(sHost) Then asRoots.Add(Path.GetDirectoryName(sHost))
        asRoots.Add(Environment.GetEnvironmentVariable("DOTNET_ROOT"))
        For Each sDir As String In (If(Environment.GetEnvironmentVariable("PATH"), "")).Split(Path.PathSeparator)
            If sDir.Length > 0 AndAlso File.Exists(Path.Combine(sDir, sExe)) Then asRoots.Add(sDir)
        Next
        asRoots.AddRange(New String() {"/usr/share/dotnet", "/usr/lib/dotnet", "/usr/local/share/dotnet", _
                                      Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles), "dotnet"), _
                                      Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".dotnet")})

        ' The first root holding an SDK is the one used, with its newest vbc.dll.
        For Each sRoot As String In asRoots
            If String.IsNullOrEmpty(sRoot) OrElse Not Directory.Exists(Path.Combine(sRoot, "sdk")) Then Continue For
            If String.IsNullOrEmpty(sVBC) Then
                For Each sSdk As String In Directory.GetDirectories(Path.Combine(sRoot, "sdk"))
                    sFile = Path.Combine(sSdk, "Roslyn", "bincore", "vbc.dll")
                    If File.Exists(sFile) AndAlso Version.TryParse(Path.GetFileName(sSdk).Split("-"c)(0), oVersion) _
                       AndAlso (oBest Is Nothing OrElse oVersion > oBest) Then
                        oBest = oVersion
                        sVBC = sFile
                    End If
                Next
            End If
            If Not String.IsNullOrEmpty(sVBC) Then
                If String.IsNullOrEmpty(sHost) AndAlso File.Exists(Path.Combine(sRoot, sExe)) Then sHost = Path.Combine(sRoot, sExe)
                Exit For
            End If
        Next
        If String.IsNullOrEmpty(sHost) Then sHost = sExe
        Return Not String.IsNullOrEmpty(sVBC) AndAlso File.Exists(sVBC)
    End Function

    ''' <summary>
    ''' Reads vbc's "file(line) : error BCnnnnn: text" lines; the "~~~" line under the echoed source
    ''' gives the column. Lines are turned back into the scripts' own through oHashLineTable.
    ''' </summary>
    Private Sub ParseOutput(ByVal sOutput As String, ByVal oHashLineTable As Dictionary(Of String, SortedList(Of Integer, Integer)))
        Dim asLines() As String = sOutput.Replace(vbCr, "").Split(CChar(vbLf))
        Dim oRegex As New Regex("^(?<file>.*?)(\((?<line>\d+)\))? : error (?<num>BC\d+): (?<text>.*)$")
        Dim oMatch As Match
        Dim oError As CompilerError
        Dim aoLines As SortedList(Of Integer, Integer) = Nothing
        Dim nIndex As Integer, nNext As Integer, nScriptLine As Integer

        For nIndex = 0 To asLines.Length - 1
            oMatch = oRegex.Match(asLines(nIndex))
            If Not oMatch.Success Then Continue For
            oError = New CompilerError
            oError.sNumber = oMatch.Groups("num").Value
            oError.sText = oMatch.Groups("text").Value
            oError.sFileName = ""
            If oMatch.Groups("line").Success Then
                oError.sFileName = Path.GetFileName(oMatch.Groups("file").Value)
                oError.nLine = CInt(oMatch.Groups("line").Value)
                For nNext = nIndex + 1 To Math.Min(nIndex + 3, asLines.Length - 1)
                    If asLines(nNext).Contains("~") AndAlso asLines(nNext).Trim(" "c, "~"c).Length = 0 Then
                        oError.nColumn = SourceColumn(oMatch.Groups("file").Value, oError.nLine, asLines(nNext).IndexOf("~"c))
                        Exit For
                    End If
                Next nNext
                If oHashLineTable IsNot Nothing AndAlso oHashLineTable.TryGetValue(oError.sFileName, aoLines) _
                   AndAlso aoLines.TryGetValue(oError.nLine, nScriptLine) Then
                    oError.nLine = nScriptLine
                End If
            End If
            moErrors.Add(oError)
        Next nIndex
    End Sub

    ''' <summary>
    ''' The compiler echoes a tab as four spaces; this turns its offset back into the 1-based column.
    ''' </summary>
    Private Shared Function SourceColumn(ByVal sFile As String, ByVal nLine As Integer, ByVal nEchoOffset As Integer) As Integer
        Dim asSource() As String
        Dim nWidth As Integer = 0

        If Not File.Exists(sFile) Then Return nEchoOffset + 1
        asSource = File.ReadAllLines(sFile)
        If nLine < 1 OrElse nLine > asSource.Length Then Return nEchoOffset + 1
        For nIndex As Integer = 0 To asSource(nLine - 1).Length - 1
            If nWidth >= nEchoOffset Then Return nIndex + 1
            nWidth += If(asSource(nLine - 1)(nIndex) = vbTab, 4, 1)
        Next
        Return asSource(nLine - 1).Length + 1
    End Function

    Private Shared Function FindReference(ByVal sReference As String, ByVal asDirs As List(Of String)) As String
        sReference = FixPath(sReference)
        If Path.IsPathRooted(sReference) Then Return sReference
        ' File names are matched without regard to case ("System.XML.dll" is System.Xml.dll).
        For Each sDir As String In asDirs
            If Not Directory.Exists(sDir) Then Continue For
            For Each sFile As String In Directory.GetFiles(sDir)
                If String.Compare(Path.GetFileName(sFile), sReference, True) = 0 Then Return sFile
            Next
        Next
        Return sReference
    End Function

    ''' <summary>
    ''' The callers write paths with "\"; the compiler, a process of its own, needs the system's separator.
    ''' </summary>
    Private Shared Function FixPath(ByVal sPath As String) As String
        If Path.DirectorySeparatorChar = "\"c Then Return sPath
        Return sPath.Replace("\"c, Path.DirectorySeparatorChar)
    End Function

    Private Shared Function Quote(ByVal sText As String) As String
        Return """" & sText & """"
    End Function

End Class
