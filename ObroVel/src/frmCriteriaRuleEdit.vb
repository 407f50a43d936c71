Imports System.Runtime.InteropServices
Imports ObroVia.modOTError
Imports ObroVia.modOTDeclarations

Public Class frmCriteriaRuleEdit
    Inherits ObroVia.frmBase

   Public ReadOnly Property SelectedEditOption() As enuCriteriaRuleEditOptions
      Get
         '+++ VERSION    +++ 1.00
         '+++ ACCEPTS    +++ Nothing
         '+++ RETURNS    +++ enuCriteriaRuleEditOptions
         '+++ IN         +++ DATABUILD.EXE: frmCriteriaRuleEdit
         '+++ INTERFACE  +++ Public

         Dim strErrorMsg As String = String.Empty

         ' If no case returns, or an error is logged here, the getter ends without a Return and
         ' gives the enum's default value.
         Try
            ' Select Case True returns the first checked option. All three radio buttons sit on
            ' the form itself, so at most one is checked, and optLocalCopy starts checked.
            Select Case True
               Case optLocalCopy.Checked
                  Return enuCriteriaRuleEditOptions.enuEditLocalCopy

               Case optEditGlobal.Checked
                  Return enuCriteriaRuleEditOptions.enuEditGlobalFormula

               Case optReplace.Checked
                  Return enuCriteriaRuleEditOptions.enuReplaceFromLibrary

            End Select

            '+++ FilterNativeException must be the first function called after the error occurs. It allows
            '    LogError to use the current context of error manager for logging
         Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), strErrorMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strErrorMsg, False)
         End Try
      End Get

   End Property
End Class
