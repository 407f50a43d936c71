''' <summary>
''' Searches the parameter space exhaustively, odometer-style. Each parameter takes the values fMin
''' + fIncrement × nMultiplier, for nMultiplier from 0 up to NumSteps. Initialize puts every
''' parameter at fMin and applies it. Each SelectNewParameters call then advances by one
''' combination, applies it, and returns False once every combination has been produced. Only the
''' multipliers are saved and loaded; values are rebuilt from them. Fitness is ignored, because the
''' order of the search never depends on results.
''' </summary>
Public Class COptimizerExhaustive
	Inherits COptimizerBase

	Public Overrides Sub Initialize(ByVal aoParam() As CParam, ByVal oStrategyMgr As OTVotingEngine2009.CStrategyManager)
		Dim sNativeInfo As String = String.Empty

		Try
			' Parameters...
			Dim i As Integer
			For i = 0 To aoParam.Length - 1
				' Multiplier 0 is the first grid point, which matches fValue = fMin.
				aoParam(i).nMultiplier = 0
				aoParam(i).fValue = aoParam(i).fMin
			Next

			ApplyParameters(aoParam, oStrategyMgr)

		Catch ex As Exception When ObroVia.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Sub

	Public Overrides Function SelectNewParameters(ByVal aoParam() As CParam, ByVal oStrategyMgr As OTVotingEngine2009.CStrategyManager, ByVal nIteration As Integer, ByVal dblPermutations As Double) As Boolean
		Dim sNativeInfo As String = String.Empty

		Try
			' The parameters advance before they are applied. The first call therefore moves past
			' the starting combination that Initialize already applied.
			Dim bReturn As Boolean = IncrementParam(aoParam, 0)

			ApplyParameters(aoParam, oStrategyMgr)

			SelectNewParameters = bReturn
		Catch ex As Exception When ObroVia.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Function

	Public Overrides Sub SetFitness(ByVal aoParam() As CParam, ByVal nIteration As Integer, ByVal oStatistics As CStatistics)
		Dim sNativeInfo As String = String.Empty

		' Fitness has no effect here, since the next combination depends only on the current
		' multipliers.
		Try

		Catch ex As Exception When ObroVia.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Sub

	Public Overrides Sub LoadSettings(ByVal oIni As BradaTia.CIni, ByVal aoParam() As CParam, ByVal nIteration As Integer)
		Dim sNativeInfo As String = String.Empty

		Try
			Dim i As Integer

			For i = 0 To aoParam.Length - 1
				aoParam(i).nMultiplier = oIni.LoadData("StrategyWizard", "Param " & i & " Multiplier", 0)
				' The value is recomputed from the saved step count, so a restored run follows the
				' current fMin and fIncrement.
				aoParam(i).fValue = aoParam(i).fMin + aoParam(i).fIncrement * aoParam(i).nMultiplier
			Next

		Catch ex As Exception When ObroVia.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Sub

	Public Overrides Sub SaveSettings(ByVal oIni As BradaTia.CIni, ByVal aoParam() As CParam, ByVal nIteration As Integer)
		Dim sNativeInfo As String = String.Empty

		Try
			Dim i As Integer

			For i = 0 To aoParam.Length - 1
				' Only the step index per parameter position is stored. The order of parameters
				' must stay the same between saving and loading.
				oIni.SaveData("StrategyWizard", "Param " & i & " Multiplier", aoParam(i).nMultiplier)
			Next

		Catch ex As Exception When ObroVia.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Sub

	Public Overrides Function EditSettings() As Boolean
		Dim sNativeInfo As String = String.Empty

		Try
			' Always reports False, with no interaction.
			EditSettings = False
		Catch ex As Exception When ObroVia.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			ObroVia.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Function

	Private Function IncrementParam(ByVal aoParam() As CParam, ByVal nIndex As Integer) As Boolean
		' With no parameters there is nothing to iterate, so the search counts as finished at
		' once.
		If aoParam.Length <= 0 Then Return False

		' Worked example: two parameters with NumSteps 2 go through (0,0), (1,0), (2,0), (0,1) …
		' (2,2). On the next call the first overflows and resets, the second overflows at the last
		' index, and False is returned. That gives 9 combinations in total.
		aoParam(nIndex).nMultiplier += 1
		aoParam(nIndex).fValue = aoParam(nIndex).fMin + (aoParam(nIndex).fIncrement * aoParam(nIndex).nMultiplier)

		' Overflow happens only past NumSteps, so the final value fMin + NumSteps × fIncrement is
		' still visited.
		If aoParam(nIndex).nMultiplier > aoParam(nIndex).NumSteps() Then
			If nIndex + 1 < aoParam.Length Then
				aoParam(nIndex).nMultiplier = 0
				aoParam(nIndex).fValue = aoParam(nIndex).fMin + (aoParam(nIndex).fIncrement * aoParam(nIndex).nMultiplier)
				' Carry: this parameter wraps back to fMin and the next one advances. The result
				' of the higher position decides whether the search continues.
				Return IncrementParam(aoParam, nIndex + 1)
			Else
				' The last parameter overflowed, so every combination has been covered.
				Return False
			End If
		End If

		Return True
	End Function

End Class
