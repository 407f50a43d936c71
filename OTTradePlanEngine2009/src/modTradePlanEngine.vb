' Holds a shared CSecurity reference, INI section and item names for trade plan settings and
' templates, and public wrappers around modOTError. Each wrapper forwards its call to modOTError
' inside a Try block. The Catch filter asks FilterNativeException whether to handle the exception.
' Only when the filter returns True is the exception logged, with any native stack text appended.
' Otherwise the exception passes on to the caller. ReInitSecurity reruns Initialize on the shared
' security object when one has been assigned.
Imports OTEditor2009
Imports ObroVia
Imports OTCore2009
Imports System.Runtime.InteropServices

Public Module modTradePlanEngine

#Region "Global objects"

	''' <summary>
	''' Shared by every caller of this module, and nothing here creates it, so ReInitSecurity has no
	''' effect until some other code assigns it.
	''' </summary>
	Public goSecurity As CSecurity
#End Region
	
#Region "Global constants"

	'Global INI file settings
	Friend Const INI_SECTION_TP_SETTINGS As String = "Trade Plan Settings"
	Friend Const INI_ITEM_DEFAULT_QUANTITY As String = "Default Quantity"
	Friend Const INI_ITEM_ALLOCATION As String = "Quantity Allocation"
	Friend Const INI_ITEM_USE_SIGNAL_PLAN As String = "Use Signal Plan"

	'Templates
	Friend Const INI_SECTION_TEMPLATES As String = "Trade Plan Templates"
	Friend Const INI_ITEM_SHOW_TEMPLATES As String = "Show Templates"
	Friend Const INI_ITEM_TEMPLATE_SHOW As String = "TemplateShow_"

	'Config file settings
	Friend Const SIGNAL_PLAN_PREFIX As String = "Signal:"
#End Region

#Region "Public error handling functions"

    Public Sub InitError(ByVal sPath As String, ByVal sLogFileName As String)

        ' Starts empty and goes to FilterNativeException during filtering. Whatever it holds
        ' afterwards is logged under the native exception heading.
        Dim sEntryStack As String = String.Empty

        Try
            Call modOTError.InitError(sPath, sLogFileName)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sEntryStack)
            ' Visual Basic loads Err from the caught exception on entering Catch, so Err.Number
            ' and Err.Description describe ex.
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEntryStack, False)
        End Try

    End Sub

    Public Function ErrorOccurred() As Boolean

        Dim sEntryStack As String = String.Empty

        Try
            ' If this call throws and the exception is caught and logged, the function returns
            ' False, because its result was never assigned.
            ErrorOccurred = modOTError.ErrorOccurred()
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sEntryStack)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEntryStack, False)
        End Try

    End Function

    Public Sub ResetError()

        Dim sEntryStack As String = String.Empty

        Try
            Call modOTError.ResetError()
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sEntryStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEntryStack, False)
        End Try

    End Sub

    Public Sub AddFilterException(ByVal sExceptionTypeName As String)

        Dim sEntryStack As String = String.Empty

        Try
            Call modOTError.AddFilterException(sExceptionTypeName)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sEntryStack)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEntryStack, False)
        End Try

    End Sub

    ''' <summary>
    ''' Same as the one-argument overload, but an error number is also handed to modOTError.
    ''' </summary>
    Public Sub AddFilterException(ByVal sExceptionTypeName As String,
                                  ByVal nErrorNr As Integer)

        Dim sEntryStack As String = String.Empty

        Try
            Call modOTError.AddFilterException(sExceptionTypeName, nErrorNr)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sEntryStack)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEntryStack, False)
        End Try

	End Sub

	Public Sub ReInitSecurity()

		Dim sEntryStack As String = String.Empty

		Try
			' Without this check, calling before goSecurity is assigned would raise a null
			' reference inside the Try.
			If Not goSecurity Is Nothing Then
				goSecurity.Initialize()
			End If
		Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sEntryStack)
			Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEntryStack, False)
		End Try

    End Sub

#End Region

End Module
