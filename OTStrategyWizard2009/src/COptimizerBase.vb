''' <summary>
''' Builds a tree of case-insensitive sorted lists from the optimizer's parameters and passes it to
''' the strategy manager, and declares the steps each optimizer implements: initializing, choosing
''' new parameters, taking fitness, and loading, saving and editing settings. ApplyParameters feeds
''' every CParam into one shared root list, and AddParameterValue walks that parameter's asParam
''' path one segment at a time, creating or reusing a branch list per segment and storing fValue
''' under the final segment. Exceptions that pass FilterNativeException are logged, together with
''' any native info, and are not rethrown.
''' </summary>
Public MustInherit Class COptimizerBase

	Public Shared Sub ApplyParameters(ByVal aoParam() As CParam, ByVal oStrategyMgr As OTVotingEngine2009.CStrategyManager)
		Dim sNativeInfo As String = String.Empty

		Try
			' Parameters...
			Dim colList As SortedList = New SortedList(New CaseInsensitiveComparer)
			Dim i As Integer
			' All parameters are merged into the same root list, so parameters whose paths share
			' leading segments share the same branch lists.
			For i = 0 To aoParam.Length - 1
				With aoParam(i)
					AddParameterValue(colList, aoParam(i), 0)
				End With
			Next i
			' The manager receives the whole tree at once, after every parameter has been added.
			oStrategyMgr.SetParameters(colList)

		Catch ex As Exception When ObroVia.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Sub

	Public Shared Sub AddParameterValue(ByVal colList As SortedList, ByVal tParam As CParam, ByVal nStart As Integer)
		Dim sNativeInfo As String = String.Empty

		Try
			' Leaf case: the last path segment maps directly to the value. For example, asParam
			' {"A","B"} with fValue 3 ends up as root("A")("B") = 3. If two parameters share a
			' full path, the first one added keeps its value.
			If nStart = tParam.asParam.Length - 1 Then
				If Not colList.Contains(tParam.asParam(tParam.asParam.Length - 1)) Then colList.Add(tParam.asParam(tParam.asParam.Length - 1), tParam.fValue)
			Else
				Dim oList As SortedList
				' An existing branch is reused, so siblings under the same segment end up in one
				' list.
				If colList.ContainsKey(tParam.asParam(nStart)) Then
					oList = DirectCast(colList(tParam.asParam(nStart)), SortedList)
				Else
					oList = New SortedList(New CaseInsensitiveComparer)
					colList.Add(tParam.asParam(nStart), oList)
				End If
				' The recursion goes one segment deeper in the child list until it reaches the
				' leaf case above.
				If nStart < tParam.asParam.Length - 1 Then AddParameterValue(oList, tParam, nStart + 1)
			End If

		Catch ex As Exception When ObroVia.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Sub

	Public MustOverride Sub Initialize(ByVal aoParam() As CParam, ByVal oStrategyMgr As OTVotingEngine2009.CStrategyManager)
	Public MustOverride Function SelectNewParameters(ByVal aoParam() As CParam, ByVal oStrategyMgr As OTVotingEngine2009.CStrategyManager, ByVal nIteration As Integer, ByVal dblPermutations As Double) As Boolean
	Public MustOverride Sub SetFitness(ByVal aoParam() As CParam, ByVal nIteration As Integer, ByVal oStatistics As CStatistics)
	Public MustOverride Sub LoadSettings(ByVal oIni As BradaTia.CIni, ByVal aoParam() As CParam, ByVal nIteration As Integer)
	Public MustOverride Sub SaveSettings(ByVal oIni As BradaTia.CIni, ByVal aoParam() As CParam, ByVal nIteration As Integer)
	Public MustOverride Function EditSettings() As Boolean

End Class
