' Builds and runs user scripts. Build settings are read from an INI store. Script files are
' wrapped into modules, copied into a temp folder and compiled into a temporary DLL whose methods
' are invoked later. A ReaderWriterLock guards the compiler: Compile takes the writer lock, while
' Invoke, MethodExists and Compiled take reader locks, so no call into the assembly overlaps a
' rebuild. ParseFiles builds a table per file that maps generated line numbers back to the
' script's own lines, and Compile passes it to the compiler with the sources. OTStarted and
' OTClosing attach and detach five notification subscriptions whose handles are kept in fields
' between the two calls.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Reflection
Imports System.Threading

Imports ObroVia
Imports OTOmniPilotLanguage2009
Imports BradaTia

Imports OTVBA2009
Imports OTEditor2009

Partial Friend Class CIDEOuterloop
	Implements IDisposable

	Friend Const VBA_DIRECTORY As String = "\VBA\OmniPilot"
	''' <summary>
	''' Appended to modAppUtils.AppPath. ParseFiles writes into the same folder through a literal
	''' path, so both must change together.
	''' </summary>
	Friend Const VBA_TEMPDIRECTORY As String = VBA_DIRECTORY & "\Temp"
	''' <summary>
	''' GetModuleName puts this in front of the cleaned script name, so each generated module name
	''' starts with it.
	''' </summary>
	Private Const MODULEPREFIX As String = "_mod"

	' Compile options
	Private mbDebug As Boolean = False
	''' <summary>
	''' LoadBuildSettings overwrites these defaults in the constructor, before anything is compiled.
	''' </summary>
	Private mbOptionStrict As Boolean = False
	Private mbPrettyFormat As Boolean = True
	''' <summary>
	''' Comma-separated lists that Compile appends after its built-in imports and references, so an
	''' empty value adds nothing.
	''' </summary>
	Private msImports As String = ""
	Private msReferences As String = ""

	Private mfrmIDE As frmMain
	Private moNotifyControl As CNotify
	Private moNotifyOTEvents As CNotify

	''' <summary>
	''' Handles for active notification subscriptions. An empty or Nothing value means there is
	''' nothing to unsubscribe, which OTStarted checks before subscribing again.
	''' </summary>
	Private msHandleAnalyze As String = ""
	Private msHandleAlerts As String = ""
	Private msHandleOrders As String = ""
	Private msHandleBroker As String = ""
	Private msHandlePositions As String = ""

	Private moUserControl As System.Windows.Forms.UserControl

	''' <summary>
	''' Milliseconds to wait for the lock. ReaderWriterLock throws an ApplicationException if the
	''' wait runs out.
	''' </summary>
	Private Const TIMEOUT As Integer = 10000
	Private moLock As New ReaderWriterLock
	Private moVBCompiler As CVBCompiler
	Private moBroker As CBroker

	''' <summary>
	''' Settings are loaded first so later steps see the saved options. The temp folder is emptied
	''' if it exists, or created if not, so each session starts without older generated files.
	''' </summary>
	Friend Sub New(ByVal oFrm As frmMain, ByVal oUserControl As System.Windows.Forms.UserControl, ByVal oScriptQueueControl As CScriptQueue, ByVal oScriptQueueOTEvents As CScriptQueue)
		MyBase.New()
		LoadBuildSettings()
		moUserControl = oUserControl
		moNotifyControl = New CNotify(oScriptQueueControl)
		moNotifyOTEvents = New CNotify(oScriptQueueOTEvents)
		mfrmIDE = oFrm

		moVBCompiler = New CVBCompiler(modAppUtils.AppName, enuVBACompileProject.enuOmniPilot)
		moBroker = New CBroker
		AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf CVBCompiler.ResolveReferences

		'Create Temp direcory
		If Directory.Exists(modAppUtils.AppPath & VBA_TEMPDIRECTORY) Then
			CIDE.DeleteAllVBAFiles(modAppUtils.AppPath & VBA_TEMPDIRECTORY, True)
		Else
			Directory.CreateDirectory(modAppUtils.AppPath & VBA_TEMPDIRECTORY)
		End If

		InitializeVBA()
	End Sub

	''' <summary>
	''' Only drops the compiler and form references. No other cleanup happens here.
	''' </summary>
	Friend Sub Dispose() Implements IDisposable.Dispose
		moVBCompiler = Nothing
		mfrmIDE = Nothing
	End Sub

	''' <summary>
	''' Read under the reader lock, so it waits while a Compile holds the writer lock.
	''' </summary>
	Friend ReadOnly Property Compiled() As Boolean
		Get
			moLock.AcquireReaderLock(TIMEOUT)
			Try

				Return moVBCompiler.Compiled()

			Finally
				moLock.ReleaseReaderLock()
			End Try
		End Get
	End Property

	Friend ReadOnly Property PrettyFormat() As Boolean
		Get
			Return mbPrettyFormat
		End Get
	End Property

	''' <summary>
	''' Uses the saved Debug and OptionStrict settings and reports the build under the name "All".
	''' </summary>
	Friend Sub CompileAll()
		Dim asFiles() As String

		asFiles = CIDE.GetScriptFiles(enumVBAScriptType.OmniPilot)
		Compile(mbDebug, mbOptionStrict, asFiles, "All")
	End Sub

	''' <summary>
	''' Wraps one path in a one-element array. The display name is the bare file name, so
	''' "C:\x\Trend.ops" is reported as "Trend".
	''' </summary>
	Friend Sub Compile(ByVal bDebug As Boolean, ByVal sFile As String)
		Dim asFiles(0) As String
		asFiles(0) = sFile
		Compile(bDebug, mbOptionStrict, asFiles, IO.Path.GetFileNameWithoutExtension(sFile))
	End Sub

	''' <summary>
	''' Order matters. The UI is reset, sources are rewritten by ParseFiles, reference and import
	''' lists are built, and only the compile step itself runs under the writer lock.
	''' </summary>
	Friend Sub Compile(ByVal bDebug As Boolean, ByVal bStrict As Boolean, ByVal asPaths() As String, ByVal sProjectDisplayName As String)
		Dim sMsg As String, sDLL As String, sCode As String
		Dim sTempOut As String
		Dim bSucceeded As Boolean = False
		Dim oHashLineTable As New System.Collections.Generic.Dictionary(Of String, System.Collections.Generic.SortedList(Of Integer, Integer))(StringComparer.CurrentCultureIgnoreCase)
		Dim asScripts() As String


		mfrmIDE.SwitchToTab(frmMain.enuSwitchToTab.enuBuild)
		mfrmIDE.ShowBuildMessage("", False)
		mfrmIDE.ShowRuntimeMessage("", False)

		'Check for data
		If asPaths.Length <= 0 Then
			' An empty array returns here, before any temp file is created or written.
			mfrmIDE.ShowBuildMessage(TL("Build (%1): No script files to compile", sProjectDisplayName) & vbNewLine, True)
			Exit Sub
		End If

		'Get DLL name
		sDLL = CIDE.VBATempFileName(modAppUtils.AppPath & VBA_TEMPDIRECTORY, "tmpVBA", ".dll", sTempOut)
		' Rewrites every path into the temp folder and fills oHashLineTable, which the compiler
		' later uses to map errors back to script lines.
		asScripts = ParseFiles(asPaths, oHashLineTable)

		' copy the values to a local string
		Dim sRef As String = "Microsoft.VisualBasic.dll," & _
					  "System.dll," & _
					  "System.Data.dll," & _
					  "System.Drawing.dll," & _
					  "System.Windows.Forms.dll," & _
					  "System.XML.dll," & _
					  "ObroVia.dll," & _
						 "OTLanguage2009.dll," & _
						 "OTOmniPilotLanguage2009.dll"
		' User references go after the defaults, joined with a comma.
		If msReferences.Length > 0 Then
			sRef &= "," & msReferences
		End If

		Dim sImp As String = "Microsoft.VisualBasic," & _
							"System," & _
							"System.Collections," & _
							"System.Data," & _
							"System.Diagnostics," & _
							"System.Drawing," & _
							"System.Windows.Forms," & _
							"ObroVia," & _
							"OTLanguage2009," & _
							"OTOmniPilotLanguage2009" & _
							", OTOmniPilotLanguage2009._CMisc"
		If msImports.Length > 0 Then
			sImp &= "," & msImports
		End If

		' Waits until every reader, such as a running Invoke, has released the lock, then blocks
		' new readers until compiling ends.
		moLock.AcquireWriterLock(TIMEOUT)
		Try

			' The DLLs and SDK folders under the application path are passed as extra search paths
			' for references.
			bSucceeded = moVBCompiler.Compile(True, asScripts, bDebug, bStrict, sRef, sImp, _
												New String() {AppPath() & "\DLLs", AppPath() & "\SDK"}, _
												sDLL, sCode, sMsg, oHashLineTable)

		Finally
			moLock.ReleaseWriterLock()
		End Try
		'Display final build message
		If bSucceeded Then
			mfrmIDE.ShowBuildMessage(TL("Build (%1): succeeded.", sProjectDisplayName) & vbNewLine, True)
			CUtil.LogActionOP(TL("Build OK"), _CMisc.enuLogImportance.High)
		Else
			' On failure the compiler's own message is shown in place of the success line.
			mfrmIDE.ShowBuildMessage(sMsg, True)
			CUtil.LogActionOP(TL("Build Failed"), _CMisc.enuLogImportance.High)
		End If
	End Sub

	''' <summary>
	''' Returns False instead of calling anything when nothing is compiled. The reader lock is held
	''' until the invoked method returns, so a rebuild waits for it.
	''' </summary>
	Friend Function Invoke(ByVal sModule As String, ByVal sMethod As String, ByVal aoArguments() As Object) As Boolean
		moLock.AcquireReaderLock(TIMEOUT)
		Try
			If moVBCompiler.Compiled Then
				moVBCompiler.InvokeIntoAssembly(sModule, sMethod, False, aoArguments, Nothing)
				Return True
			Else
				Return False
			End If
		Finally
			moLock.ReleaseReaderLock()
		End Try
	End Function

	''' <summary>
	''' Same guard as the module overload, but the caller supplies the delegate, which runs only
	''' while a compiled assembly exists.
	''' </summary>
	Friend Function Invoke(ByVal delCallback As [Delegate], ByVal aoArguments() As Object) As Boolean
		moLock.AcquireReaderLock(TIMEOUT)
		Try
			If moVBCompiler.Compiled Then
				delCallback.DynamicInvoke(aoArguments)
				Return True
			Else
				Return False
			End If
		Finally
			moLock.ReleaseReaderLock()
		End Try
	End Function

	Friend Function MethodExists(ByVal sModule As String, ByVal sMethodName As String, ByVal atParamType() As System.Type) As Boolean
		moLock.AcquireReaderLock(TIMEOUT)
		Try
			Return moVBCompiler.MethodExistsInAssembly(sModule, sMethodName, atParamType)
		Finally
			moLock.ReleaseReaderLock()
		End Try
	End Function


	Friend Sub SwitchToTab(ByVal nTab As frmMain.enuSwitchToTab)
		If mfrmIDE Is Nothing Then Exit Sub
	End Sub

	''' <summary>
	''' Replaces the AppDomain private path with the folders of the configured references, as found
	''' by GetReferencePaths.
	''' </summary>
	Friend Sub SetPrivatePath()
		Dim asPaths() As String
		Dim nIndex As Integer
		'Build up private directory list from references
		' Change private path to our references
		System.AppDomain.CurrentDomain.ClearPrivatePath()
		asPaths = GetReferencePaths(msReferences)
		For nIndex = 0 To asPaths.Length - 1
			System.AppDomain.CurrentDomain.AppendPrivatePath(asPaths(nIndex))
		Next
	End Sub

	''' <summary>
	''' The defaults passed to LoadData apply when a key is missing: no debug, no strict, pretty
	''' formatting on, and empty lists.
	''' </summary>
	Friend Sub LoadBuildSettings()
		Dim oIni As New CIni(modAppUtils.AppPath & "\" & INI_DB, INI_TABLE)

		mbDebug = oIni.LoadData("BuildSettings", "Debug", False)
		mbOptionStrict = oIni.LoadData("BuildSettings", "OptionStrict", False)
		mbPrettyFormat = oIni.LoadData("BuildSettings", "PrettyFormat:Case", True)
		msImports = oIni.LoadData("BuildSettings", "Imports", "")
		msReferences = oIni.LoadData("BuildSettings", "References", "")
		oIni.Dispose()
	End Sub

	Friend Sub SaveBuildSettings()
		Dim oIni As New CIni(modAppUtils.AppPath & "\" & INI_DB, INI_TABLE)
		oIni.SaveData("BuildSettings", "Debug", mbDebug)
		oIni.SaveData("BuildSettings", "OptionStrict", mbOptionStrict)
		oIni.SaveData("BuildSettings", "PrettyFormat:Case", mbPrettyFormat)
		oIni.SaveData("BuildSettings", "Imports", msImports)
		oIni.SaveData("BuildSettings", "References", msReferences)
		oIni.Dispose()
	End Sub

	Friend Sub ShowBuildSettings()
		Dim oFrm As New frmBuildSettings
		oFrm.Initialize(mbDebug, mbOptionStrict, mbPrettyFormat, _
						"Microsoft.VisualBasic.dll,System.dll,System.Data.dll,System.Drawing.dll,System.Windows.Forms.dll,System.XML.dll,ObroVia.dll,OTLanguage2009.dll,OTOmniPilotLanguage2009.dll", _
						msReferences, _
						"Microsoft.VisualBasic,System,System.Collections,System.Data,System.Diagnostics,System.Drawing,System.Windows.Forms,ObroVia,OTLanguage2009,OTOmniPilotLanguage2009, OTOmniPilotLanguage2009._CMisc", _
						msImports)
		' Settings are saved and a full rebuild starts only when the dialog returns OK.
		If oFrm.ShowDialog = DialogResult.OK Then
			oFrm.GetValues(mbDebug, mbOptionStrict, mbPrettyFormat, msReferences, msImports)
			SaveBuildSettings()
			'Recompile
			goIDE.CompileAll()
		End If
	End Sub


	Friend Sub StartScript()
		' Swaps in a new compiler instance, so Compiled reflects the new, not yet built, instance.
		moVBCompiler = New CVBCompiler(modAppUtils.AppName, enuVBACompileProject.enuOmniPilot)
	End Sub

	Friend Sub StopScript()
		moNotifyControl.UnsubscribeEvents()
		moNotifyOTEvents.UnsubscribeEvents()
	End Sub

	Friend Sub TerminateVBA()
		OTOmniPilotLanguage2009._modOTInteraction._TerminateOmniPilotLanguage()
		OTOmniPilotLanguage2009.Broker._TerminateBrokerage()
		OTOmniPilotLanguage2009.OmniPilot._TerminateOTSubscribe()
		OTOmniPilotLanguage2009._CMisc._TerminateNSData()
	End Sub

	''' <summary>
	''' Returns the temp-folder paths in input order. Files ending in ".vb" keep their code apart
	''' from the directive. Any other file is wrapped in a prefix and "End Module", which shifts its
	''' lines.
	''' </summary>
	Private Function ParseFiles(ByVal asPaths() As String, ByVal oHashLineTable As System.Collections.Generic.Dictionary(Of String, System.Collections.Generic.SortedList(Of Integer, Integer))) As String()
		Dim anResult(asPaths.Length - 1) As String
		Dim sCode As String, nLine As Integer, nFile As Integer
		Dim sModuleName As String, sPrefix As String
		Dim nPrefixLineCount As Integer
		Dim aoLines As Collections.Generic.SortedList(Of Integer, Integer)


		For nFile = 0 To asPaths.Length - 1
			'Load file, remove the directive, add module declaration,
			'add end module and save it under the temp directory
			sCode = CFile.Load(asPaths(nFile))

			'Remove the script directive
			sModuleName = IO.Path.GetFileNameWithoutExtension(asPaths(nFile))
			' The directive text is used as a regex pattern and is removed wherever it starts a
			' line, ignoring case.
			sCode = Regex.Replace(sCode, "^\s*" & CIDE.GetScriptDirective(enumVBAScriptType.OmniPilot), "", RegexOptions.IgnoreCase Or RegexOptions.Multiline)

			If StrComp(IO.Path.GetExtension(asPaths(nFile)), ".vb", CompareMethod.Text) = 0 Then
				sPrefix = ""
				nPrefixLineCount = 0
			Else
				'Add prefix code
				sPrefix = "'#NATIVE                 ' This is native .Net code, and will not be parsed." & vbNewLine & _
						  "Option Compare Text      ' String comparison is case-insensitive." & vbNewLine & vbNewLine & _
						  "Public Module " & GetModuleName(sModuleName) & vbNewLine

				' Counts the newline-terminated lines in the prefix. The blank line after "Option
				' Compare Text" makes this 4.
				nPrefixLineCount = Regex.Matches(sPrefix, ".*\n").Count
				sCode = sPrefix & sCode & vbNewLine & "End Module" & vbNewLine
			End If

			anResult(nFile) = modAppUtils.AppPath() & "\VBA\OmniPilot\Temp\" & IO.Path.GetFileName(asPaths(nFile))
			CFile.Save(anResult(nFile), sCode)

			'Track line # changes.
			aoLines = New Collections.Generic.SortedList(Of Integer, Integer)
			For nLine = 1 To Regex.Matches(sCode, ".*\n").Count
				aoLines.Add(nLine, nLine - nPrefixLineCount)
			Next nLine
			' Keys are file names without folders and compare without case, so two paths with the
			' same file name make Add throw an ArgumentException.
			oHashLineTable.Add(IO.Path.GetFileName(asPaths(nFile)), aoLines)
		Next nFile

		Return anResult
	End Function

	''' <summary>
	''' Returns the distinct-order, non-empty folder parts. For "C:\libs\a.dll, b.dll" the result is
	''' {"C:\libs"}, because "b.dll" has no folder. An empty input gives an empty array.
	''' </summary>
	Friend Shared Function GetReferencePaths(ByVal sReferences As String) As String()
		Dim anResult() As String
		Dim nIndex As Integer, nCount As Integer
		Dim anPaths() As String, sPath As String

		anPaths = sReferences.Split(","c)
		ReDim anResult(anPaths.Length - 1)
		For nIndex = 0 To anPaths.Length - 1
			If anPaths(nIndex).Trim.Length > 0 Then
				sPath = IO.Path.GetDirectoryName(anPaths(nIndex).Trim)
				If sPath.Length > 0 Then
					anResult(nCount) = sPath
					nCount += 1
				End If
			End If
		Next nIndex
		ReDim Preserve anResult(nCount - 1)

		Return anResult
	End Function

	''' <summary>
	''' For "Trend.ops" the result is MODULEPREFIX followed by CIDE.ScriptNameFix("Trend").
	''' </summary>
	Friend Shared Function GetModuleName(ByVal sFileName As String) As String
		Return MODULEPREFIX & CIDE.ScriptNameFix(IO.Path.GetFileNameWithoutExtension(sFileName))
	End Function

	''' <summary>
	''' Hands the new objects to both script queues and the broker. For each of the five
	''' notification kinds, any existing handle is unsubscribed before resubscribing, so repeated
	''' starts do not stack subscriptions.
	''' </summary>
	Private Sub OTStarted(ByVal oSignalWatch As IOTSignalWatch, ByVal oWalkForward As IOTWalkForward, ByVal oBrokerage As INSBrokerage)
		goScriptQueueControl.SetOTObjects(oSignalWatch, oWalkForward)
		goScriptQueueOTEvents.SetOTObjects(oSignalWatch, oWalkForward)
		moBroker.SetOTObjects(oSignalWatch, oWalkForward, oBrokerage)

		If Not msHandleAnalyze Is Nothing AndAlso msHandleAnalyze.Length > 0 Then
			oSignalWatch.UnSubscribeAnalyzeNotification(msHandleAnalyze)
			msHandleAnalyze = ""
		End If
		oSignalWatch.SubscribeAnalyzeNotification(moNotifyOTEvents, msHandleAnalyze)
		If Not msHandleAlerts Is Nothing AndAlso msHandleAlerts.Length > 0 Then
			oSignalWatch.UnSubscribeAlertNotification(msHandleAlerts)
			msHandleAlerts = ""
		End If
		oSignalWatch.SubscribeAlertNotification(moNotifyOTEvents, msHandleAlerts)
		If Not msHandleOrders Is Nothing AndAlso msHandleOrders.Length > 0 Then
			oSignalWatch.UnSubscribeOrderNotification(msHandleOrders)
			msHandleOrders = ""
		End If
		oSignalWatch.SubscribeOrderNotification(moNotifyOTEvents, msHandleOrders)
		If Not msHandleBroker Is Nothing AndAlso msHandleBroker.Length > 0 Then
			oSignalWatch.UnSubscribeBrokerNotification(msHandleBroker)
			msHandleBroker = ""
		End If
		oSignalWatch.SubscribeBrokerNotification(moNotifyOTEvents, msHandleBroker)
		If Not msHandlePositions Is Nothing AndAlso msHandlePositions.Length > 0 Then
			oSignalWatch.UnSubscribePositionNotification(msHandlePositions)
			msHandlePositions = ""
		End If
		oSignalWatch.SubscribePositionNotification(moNotifyOTEvents, msHandlePositions)
	End Sub

	''' <summary>
	''' Unsubscribes all five handles only when oSW is present. Queue objects are cleared and
	''' shutdown detection is turned off only when bCloseOT asks for the close.
	''' </summary>
	Private Sub OTClosing(ByVal oSW As IOTSignalWatch, ByVal oWalkforward As IOTWalkForward, ByVal oBrokerage As INSBrokerage, ByVal bCloseOT As Boolean)
		_modOTInteraction._TerminateRemoting()
		If Not oSW Is Nothing Then
			oSW.UnSubscribeAnalyzeNotification(msHandleAnalyze)
			msHandleAnalyze = ""
			oSW.UnSubscribeAlertNotification(msHandleAlerts)
			msHandleAlerts = ""
			oSW.UnSubscribeOrderNotification(msHandleOrders)
			msHandleOrders = ""
			oSW.UnSubscribeBrokerNotification(msHandleBroker)
			msHandleBroker = ""
			oSW.UnSubscribePositionNotification(msHandlePositions)
			msHandlePositions = ""
		End If
		moNotifyOTEvents.UnsubscribeSignalEvents()
		moBroker.SetOTObjects(Nothing, Nothing, Nothing)
		If bCloseOT Then
			goScriptQueueControl.SetOTObjects(Nothing, Nothing)
			goScriptQueueOTEvents.SetOTObjects(Nothing, Nothing)
			If Not oWalkforward Is Nothing Then
				goShutdownDetection.Enabled = False
				oWalkforward.CloseOT(enumShutdownMethod.enuShutdownByUser)
			End If
		End If
	End Sub

	''' <summary>
	''' Clears the broker and queue objects and ends with _CMisc._CollectGarbage. The handle fields
	''' here are left unchanged.
	''' </summary>
	Friend Sub ReleaseOT()
		_modOTInteraction._UnsubscribeNotifications()
		moBroker.SetOTObjects(Nothing, Nothing, Nothing)
		goScriptQueueControl.SetOTObjects(Nothing, Nothing)
		goScriptQueueOTEvents.SetOTObjects(Nothing, Nothing)
		_CMisc._CollectGarbage()
	End Sub

End Class
