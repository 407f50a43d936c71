' Keeps one shared, in-memory library of criteria rules that is loaded from a database table and
' kept in step with the named formula manager. GetInstance must run first. It creates the shared
' instance and then loads the table, and that load is also where moNamedFormulaMgr gets attached.
' Each change to an ordinary rule is written to the table through the symbol list manager first.
' Only after that write succeeds are the in-memory rule, the saved criteria rules and the named
' formulas updated, and a failed write restores the earlier in-memory state. Technical rules are
' never written to the table; they are rebuilt from technical named formulas, and the shared
' handlers at the end mirror the manager's add, delete, edit and rename events onto the library.
' While ShowCriteriaLibrary's dialog is open, the form's button events open rule editors or raise
' InsertRule.
#Region " Imports "
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports System
Imports System.Runtime.InteropServices
Imports System.Xml
Imports ObroVia
Imports OTVBA2009
Imports BradaTia
Imports Editor
Imports System.Text.RegularExpressions
#End Region

Public Class CCriteriaRuleLibrary
    Inherits CCriteriaRuleCollection

    ''' <summary>
    ''' Holds the library form only while ShowCriteriaLibrary's dialog is open. Because it is
    ''' declared WithEvents, the form's AddFundamentalClick, InsertButtonClick and
    ''' EditFundamentalClick events reach the handlers below only while this field refers to it.
    ''' </summary>
    Private WithEvents mfrmCriteriaLibrary As OTVBA2009.frmCriteriaLibrary

#Region " Member Variables "
    ''' <summary>
    ''' Assigned once, inside LoadCriteriaLibrary. Its events drive the shared handlers in the Named
    ''' Formula Handlers region. AddSavedRule, UpdateScript, RenameRule and DeleteRule call it
    ''' without a Nothing check, so they rely on a load having already run.
    ''' </summary>
    Private Shared WithEvents moNamedFormulaMgr As CNamedFormulaMgr
    ''' <summary>
    ''' The single shared instance. GetInstance creates it, and the shared handlers and most
    ''' instance methods iterate or change this object rather than Me.
    ''' </summary>
    Private Shared moCriteriaLibrary As CCriteriaRuleLibrary
    Private Shared mcolTechnicalBlocks As SortedList
    ''' <summary>
    ''' Created on first use by the DBCriteriaLibrary property and then reused for every later load.
    ''' </summary>
    Private Shared moDBCriteriaLibrary As CADOConnection
    ''' <summary>
    ''' Name of the table that every INSERT, UPDATE, DELETE and SELECT in this class targets, and
    ''' that LoadCriteriaLibrary checks for before reading.
    ''' </summary>
    Private Shared msSQLCriteriaLibraryTable As String = "CriteriaLibrary"
#End Region

#Region " Protected Methods "
    ''' <summary>
    ''' Protected, so outside code cannot call New directly and goes through GetInstance, which also
    ''' loads the table.
    ''' </summary>
    Protected Sub New()

    End Sub

#End Region

#Region " Dispose "

    ''' <summary>
    ''' Only drops the shared reference, so the next GetInstance call builds a new library and
    ''' reloads the table. The connection in moDBCriteriaLibrary and the named formula manager are
    ''' left as they are and are reused by that reload.
    ''' </summary>
    Public Sub Dispose()
        Dim sNativeStack As String = String.Empty
        Try
            moCriteriaLibrary = Nothing
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
            ' The When filter runs before the stack unwinds, so Marshal.GetExceptionPointers still
            ' refers to this exception. Only exceptions the filter accepts are logged here, and
            ' the method then ends. Any others propagate to the caller.
            modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sNativeStack, False)
            Exit Sub
        End Try
    End Sub
#End Region

#Region " Properties "

#Region " DBCriteriaLibrary "
    ''' <summary>
    ''' Opens the connection lazily on first read. The data source is the US stock symbols database
    ''' file named by goDBCD, so the criteria table shares that file with the named formulas.
    ''' </summary>
    Private Shared ReadOnly Property DBCriteriaLibrary() As CADOConnection
        Get
            If moDBCriteriaLibrary Is Nothing Then
                Dim sDBName As String = goDBCD.GetSymbolsDatabaseName("US", enuSymbolType.enuStock)
                ' Uses the Jet 4.0 OLE DB provider with Mode=Share Deny None, so other connections
                ' can still open the same file while this one is in use.
                moDBCriteriaLibrary = New CADOConnection("Provider=" & Chr(34) & "Microsoft.Jet.OLEDB.4.0" & Chr(34) & _
                ";Jet OLEDB:Engine Type=5" & ";Jet OLEDB:Compact Without Replica Repair=False" & _
                ";Jet OLEDB:Create System Database=False" & ";Jet OLEDB:Database Locking Mode=1" & _
                ";Jet OLEDB:Don't Copy Locale on Compact=False" & ";Jet OLEDB:Encrypt Database=False" & _
                ";Jet OLEDB:Global Bulk Transactions=1" & ";Jet OLEDB:Global Partial Bulk Ops=2" & _
                ";Jet OLEDB:Registry Path=" & ";Jet OLEDB:SFP=False" & ";Jet OLEDB:System database=" & _
                ";Extended Properties=" & ";Mode=Share Deny None" & ";Persist Security Info=False" & _
                ";Data Source=" & sDBName)
            End If
            Return moDBCriteriaLibrary
        End Get
    End Property
#End Region

#End Region

#Region " Methods "

#Region " GetInstance "

    Public Shared Function GetInstance() As CCriteriaRuleLibrary
        Dim sNativeStack As String = String.Empty
        Try
            ' The instance must be assigned before loading, because LoadCriteriaLibrary clears and
            ' fills moCriteriaLibrary itself.
            If moCriteriaLibrary Is Nothing Then
                moCriteriaLibrary = New CCriteriaRuleLibrary
                ' The Boolean result is ignored. If the table is missing, an empty library is
                ' still cached and returned, and later calls never retry the load because
                ' moCriteriaLibrary is no longer Nothing.
                LoadCriteriaLibrary(DBCriteriaLibrary)
            End If
            Return moCriteriaLibrary
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sNativeStack, False)
            Exit Function
        End Try
    End Function

#End Region

#Region " AddRule "

    ''' <summary>
    ''' Add a new permanent rule to the rule library.
    ''' </summary>
    Public Function AddSavedRule(ByVal sRuleName As String, ByVal oCriteriaRule As CCriteriaRule) As Boolean
        Dim sNativeStack As String = String.Empty
        Try
            ' Delegates to the three-argument overload and uses the rule's own RuleText as the
            ' text of its named formula.
            Return AddSavedRule(sRuleName, oCriteriaRule, oCriteriaRule.RuleText)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sNativeStack, False)
            Exit Function
        End Try
    End Function

    ''' <summary>
    ''' Add a new permanent rule to the rule library.
    ''' </summary>
    Public Function AddSavedRule(ByVal sRuleName As String, ByVal oCriteriaRule As CCriteriaRule, ByVal sFormulaText As String) As Boolean
        Dim sNativeStack As String = String.Empty
        Try
            Dim sSQLStatement As String = ""
            Dim oNamedFormula As CNamedFormula
            Dim bSuccess As Boolean

            oCriteriaRule.Name = sRuleName

            ' We only update the DB when this is an actual rule.  it doesn't make sense for techical formula to be updates ( in there own table )
            ' They are not created here.
            If oCriteriaRule.IsTechnicalRule = False Then
                ' String.Format writes the three Boolean flags as their True/False text.
                ' SymbolCount goes into TotalCount, and LastEdited is the current time in US
                ' format inside Jet's # date delimiters. Both text values pass through SQLFixup
                ' before being placed in quotes.
                sSQLStatement = String.Format("INSERT INTO [{0}] ([RuleName],[Script],[IsEditable],[IsViewable],[IsDeletable],[TotalCount],[LastEdited]) VALUES ('{1}','{2}',{3},{4},{5},{6},#{7}#)", _
                                                                msSQLCriteriaLibraryTable, _
                                                                modDBUtils.SQLFixup(oCriteriaRule.Name), _
                                                                modDBUtils.SQLFixup(oCriteriaRule.Script), _
                                                                oCriteriaRule.IsEditable, _
                                                                oCriteriaRule.IsViewable, _
                                                                oCriteriaRule.IsDeletable, _
                                                                oCriteriaRule.SymbolCount, _
                                                                modDBUtils.DateFormatToUS(Now))
                ' UpdateDBWithListInfo runs the statement and reports success. On failure nothing
                ' below runs, so neither the collection nor the named formulas change.
                bSuccess = goSymbolListManager.UpdateDBWithListInfo(sSQLStatement, enuListType.enuSystemList)
                If bSuccess = False Then
                    ' Clears the name so the caller's rule is not left carrying a name that has no
                    ' row in the table.
                    oCriteriaRule.Name = ""
                    Return False
                End If
            End If

            With oCriteriaRule
                ' Built from sFormulaText, which can differ from the rule's RuleText. CloneRule
                ' passes the original rule's text here while the clone's RuleText calls the new
                ' name.
                oNamedFormula = New CNamedFormula(.Name, sFormulaText, .Description, .IsEditable, .IsDeletable, .IsClonable, .IsTechnicalRule)
            End With

            ' If a named formula with this name already exists, it is kept unchanged rather than
            ' replaced.
            If moNamedFormulaMgr.NameExists(oCriteriaRule.Name) = False Then
                moNamedFormulaMgr.AddNamedFormula(oNamedFormula)
            End If

            ' The rule joins the collection only after the table row and named formula exist, so
            ' an early Return False leaves the collection untouched.
            Add(oCriteriaRule)
            Return True
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sNativeStack, False)
            Exit Function
        End Try
    End Function

#End Region

#Region " UpdateScript "

    ''' <summary>
    ''' Update a rules script in the db.
    ''' </summary>
    Public Function UpdateScript(ByVal sRuleName As String, ByVal sDescription As String) As Boolean
        Dim sNativeStack As String = String.Empty
        Try
            Dim oCriteriaRule As CCriteriaRule
            Dim sSQLStatement As String = ""
            Dim bSuccess As Boolean

            ' The caller must pass the name of an existing rule. FindRuleByName matches the name
            ' exactly with VB's = comparison.
            oCriteriaRule = FindRuleByName(sRuleName)

            ' The description changes in memory before the table write and is not restored if that
            ' write fails.
            oCriteriaRule.Description = sDescription

            ' We only update the DB when this is an actual rule.  it doesn't make sense for techical formula to be updates ( in there own table )
            ' They are not created here.
            If oCriteriaRule.IsTechnicalRule = False Then
                ' Only Script and LastEdited are written, matched on the exact rule name. The
                ' statement has no description column.
                sSQLStatement = String.Format("UPDATE [{0}] " _
                        & "SET [Script]='{1}',[LastEdited]=#{2}# " _
                        & "WHERE [RuleName]='{3}'" _
                    , msSQLCriteriaLibraryTable _
                    , modDBUtils.SQLFixup(oCriteriaRule.Script) _
                    , modDBUtils.DateFormatToUS(Now) _
                    , modDBUtils.SQLFixup(sRuleName))
                bSuccess = goSymbolListManager.UpdateDBWithListInfo(sSQLStatement, enuListType.enuSystemList)
                If bSuccess = False Then
                    Return False
                End If
            End If

            ' Runs for both ordinary and technical rules. NamedFormulaDescChange calls this method
            ' when the manager reports a description change.
            goSymbolListManager.UpdateSavedCriteriaRuleDescription(sRuleName, sDescription)
            moNamedFormulaMgr.EditNamedFormula(sRuleName, oCriteriaRule.RuleText, oCriteriaRule.Description)

            Return True

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sNativeStack, False)
            Exit Function
        End Try
    End Function

#End Region

#Region " UpdateRule "

    ''' <summary>
    ''' Update a rule with another rule.  Normally, the sOldName and Object.name should be the same
    ''' unless it's a fundamental.
    ''' </summary>
    Public Function UpdateRule(ByVal sOldName As String, ByVal oNewCriteriaRule As CCriteriaRule) As Boolean
        Dim sNativeStack As String = String.Empty
        Try
            Dim oCriteriaRule As CCriteriaRule
            Dim sSQLStatement As String = ""
            Dim bSuccess As Boolean

            ' The caller must pass an existing name. For a fundamental rule, sOldName can differ
            ' from oNewCriteriaRule.Name, and the UPDATE below then renames the row.
            oCriteriaRule = FindRuleByName(sOldName)

            ' Kept so the existing rule can be restored if the table update fails.
            Dim oSavedCriteriaRule As New CCriteriaRule("")
            oCriteriaRule.CopyTo(oSavedCriteriaRule, True)

            ' The new values are copied onto the existing object instead of swapping objects. The
            ' collection keeps the same instance, and any other holder of that reference sees the
            ' change.
            oNewCriteriaRule.CopyTo(oCriteriaRule, True)

            ' We only update the DB when this is an actual rule.  it doesn't make sense for techical formula to be updates ( in there own table )
            ' They are not created here.
            If oNewCriteriaRule.IsTechnicalRule = False Then
                ' Unlike AddSavedRule, the flags are written explicitly as -1 and 0. RuleName is
                ' set from the copied rule while WHERE matches sOldName. For example, updating
                ' 'Alpha' with a rule named 'Beta' rewrites the 'Alpha' row as 'Beta'.
                sSQLStatement = String.Format("UPDATE [{0}] " _
                        & "SET [RuleName]='{1}',[Script]='{2}',[IsEditable]={3},[IsViewable]={4},[IsDeletable]={5},[TotalCount]={6},[LastEdited]=#{7}# " _
                        & "WHERE [RuleName]='{8}'" _
                    , msSQLCriteriaLibraryTable _
                    , modDBUtils.SQLFixup(oCriteriaRule.Name) _
                    , modDBUtils.SQLFixup(oCriteriaRule.Script) _
                    , IIf(oCriteriaRule.IsEditable, -1, 0) _
                    , IIf(oCriteriaRule.IsViewable, -1, 0) _
                    , IIf(oCriteriaRule.IsDeletable, -1, 0) _
                    , oCriteriaRule.SymbolCount _
                    , modDBUtils.DateFormatToUS(Now) _
                    , modDBUtils.SQLFixup(sOldName))
                bSuccess = goSymbolListManager.UpdateDBWithListInfo(sSQLStatement, enuListType.enuSystemList)
                If bSuccess = False Then
                    ' Restores every copied property from the snapshot, so a failed write leaves
                    ' the in-memory rule exactly as it was before this call.
                    oSavedCriteriaRule.CopyTo(oCriteriaRule, True)
                    Return False
                End If
            End If

            ' The busy cursor is shown only around the saved-rule update, which runs after the
            ' table write has succeeded.
            goMouse.Busy()

            goSymbolListManager.UpdateSavedCriteriaRule(sOldName, oCriteriaRule)

            goMouse.Done()

            ' The named formula is not edited for technical rules. NamedFormulaEdited calls this
            ' method for them in response to the manager's own edit event.
            If oCriteriaRule.IsTechnicalRule = False Then
                moNamedFormulaMgr.EditNamedFormula(sOldName, oCriteriaRule.RuleText, oCriteriaRule.Description)
            End If

            ' Lets listeners reload their list now that both the table and the in-memory rule hold
            ' the new values.
            RaiseEvent RefreshCurrentList()

            Return True

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sNativeStack, False)
            Exit Function
        End Try
    End Function
#End Region

#Region " CloneRule "

    ''' <summary>
    ''' Clone a saved rule.
    ''' </summary>
    Public Function CloneRule(ByRef sNewName As String, ByVal oOrigCriteriaRule As CCriteriaRule) As Boolean
        Dim sNativeStack As String = String.Empty
        Try
            Dim oCloneCriteriaRule As New CCriteriaRule("")

            ' FindNewRuleName appends a counter starting at 2. For example, if 'Trend' and
            ' 'Trend2' exist, the clone is named 'Trend3'. Because sNewName is ByRef, the caller
            ' receives this name even when the add below fails.
            sNewName = FindNewRuleName(oOrigCriteriaRule.Name)
            oOrigCriteriaRule.CopyTo(oCloneCriteriaRule, True)

            If oCloneCriteriaRule.IsTechnicalRule = True Then
                ' A technical clone's text becomes a call to its own new name, for example
                ' 'Trend3()'.
                oCloneCriteriaRule.RuleText = sNewName + "()"
            End If

            ' AddSavedRule renames the clone and inserts it. Its named formula gets the original's
            ' RuleText, not the call text set above.
            If AddSavedRule(sNewName, oCloneCriteriaRule, oOrigCriteriaRule.RuleText) = True Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sNativeStack, False)
            Exit Function
        End Try
    End Function

#End Region

#Region " RenameRule "

    Public Function RenameRule(ByVal sOldName As String, ByVal sNewName As String) As Boolean
        Dim sNativeStack As String = String.Empty
        Try
            Dim oCriteriaRule As CCriteriaRule
            Dim sSQLStatement As String
            Dim bSuccess As Boolean = False

            oCriteriaRule = FindRuleByName(sOldName)

            goSymbolListManager.RenameSavedCriteriaRule(sOldName, sNewName)

            If oCriteriaRule.IsTechnicalRule = True Then
                ' For a technical rule, the saved rule now under the new name receives the call
                ' text, for example 'Beta()' when renaming to 'Beta'.
                goSymbolListManager.UpdateSavedCriteriaRuleDescription(sNewName, sNewName + "()")
            End If

            oCriteriaRule.Name = sNewName

            ' We only update the DB when this is an actual rule.  it doesn't make sense for techical formula to be updates ( in there own table )
            ' They are not created here.
            If oCriteriaRule.IsTechnicalRule = False Then
                ' Besides the name and time, the current Script is rewritten. WHERE matches the
                ' old name, so only that row changes.
                sSQLStatement = String.Format("UPDATE [{0}] " _
                & "SET [RuleName]='{1}', [Script]='{2}', [LastEdited]=#{3}#" _
                & " WHERE [RuleName]='{4}'" _
                , msSQLCriteriaLibraryTable _
                , modDBUtils.SQLFixup(sNewName) _
                , modDBUtils.SQLFixup(oCriteriaRule.Script) _
                , modDBUtils.DateFormatToUS(Now) _
                , modDBUtils.SQLFixup(sOldName))

                bSuccess = goSymbolListManager.UpdateDBWithListInfo(sSQLStatement, enuListType.enuSystemList)
                If bSuccess = False Then
                    ' Undoes both earlier steps, renaming the saved rules back and restoring the
                    ' in-memory name, so memory and the table still agree.
                    goSymbolListManager.RenameSavedCriteriaRule(sNewName, sOldName)
                    oCriteriaRule.Name = sOldName
                    Return False
                End If
            End If

            ' Runs for ordinary and technical rules alike, and only after any table write has
            ' succeeded.
            moNamedFormulaMgr.RenameNamedFormula(sOldName, sNewName)

            RaiseEvent RefreshCurrentList()

            Return True

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sNativeStack, False)
            Exit Function
        End Try
    End Function

#End Region

#Region " DeleteRule "

    Public Function DeleteRule(ByVal sRuleName As String) As Boolean
        Dim sNativeStack As String = String.Empty
        Try
            ' Technical formula are forever deleted.
            Return DeleteRule(sRuleName, "")
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sNativeStack, False)
            Exit Function
        End Try
    End Function

    Public Function DeleteRule(ByVal sRuleName As String, ByVal sRuleText As String) As Boolean
        Dim sNativeStack As String = String.Empty
        Try
            Dim oCriteriaRule As CCriteriaRule
            Dim sSQLStatement As String
            Dim bSuccess As Boolean = False

            ' For an unknown name, the table, saved-rule and collection steps are skipped. The
            ' named formula is still deleted, the list is refreshed, and True is returned.
            oCriteriaRule = FindRuleByName(sRuleName)

            If oCriteriaRule Is Nothing = False Then
                If oCriteriaRule.IsTechnicalRule = True Then
                    ' technical formula are forever deleted.
                    If sRuleText.Length > 0 Then
                        ' NamedFormulaDeleted passes the formula text here, so saved rules that
                        ' used the technical formula are given its text.
                        goSymbolListManager.UpdateSavedCriteriaRuleFormula(sRuleName, sRuleText)
                    End If
                End If

                ' We only update the DB when this is an actual rule.  it doesn't make sense for techical formula to be updates ( in there own table )
                ' They are not created here.
                If oCriteriaRule.IsTechnicalRule = False Then
                    ' Matched on the exact rule name after SQLFixup. If the delete fails, Return
                    ' False leaves the rule in memory and in the saved rules.
                    sSQLStatement = String.Format("DELETE FROM [{0}] WHERE [RuleName]='{1}'", msSQLCriteriaLibraryTable, modDBUtils.SQLFixup(sRuleName))
                    bSuccess = goSymbolListManager.UpdateDBWithListInfo(sSQLStatement, enuListType.enuSystemList)
                    If bSuccess = False Then
                        Return False
                    End If
                End If

                ' Called with an empty new name, and only after any table delete has succeeded.
                goSymbolListManager.RenameSavedCriteriaRule(sRuleName, "")


                ' Removed from the shared instance before the named formula is deleted. If the
                ' manager then raises NamedFormulaDeleted, that handler's FindRuleByName finds
                ' nothing and does not call back into this method.
                moCriteriaLibrary.Remove(oCriteriaRule)
            End If

            moNamedFormulaMgr.DeleteNamedFormula(sRuleName)

            'Refresh List to get rid of the extra CNamedFormula object.
            RaiseEvent RefreshCurrentList()

            Return True

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sNativeStack, False)
            Exit Function
        End Try
    End Function


#End Region

#Region " LoadCriteriaLibrary "

    ''' <summary>
    ''' Rebuilds the whole library. It reinitializes the named formula manager, clears the shared
    ''' instance, and then for each table row parses the Script XML into a rule, sets its flags,
    ''' fixes its name and adds a named formula. Any named formula still without a rule then becomes
    ''' a technical rule. It depends on moCriteriaLibrary already being assigned, as GetInstance
    ''' does. It returns False only when the table is missing, and in that case nothing is cleared.
    ''' </summary>
    Public Shared Function LoadCriteriaLibrary(ByRef oDBCriteriaLibrary As CADOConnection) As Boolean
        Dim sNewName As String
        Dim sNativeStack As String = String.Empty
        Try
            Dim oDBReader As System.Data.Common.DbDataReader
            Dim oCriteriaRule As CCriteriaRule
            Dim oNamedFormula As CNamedFormula
            Dim iCount As Integer
            Dim sScript As String
            Dim sSQLStatement As String
            Dim oXML As New XmlDocument

            ' Criteria library and named formula are in the same DB where as the Technical Block are not.
            If oDBCriteriaLibrary.TableExists(msSQLCriteriaLibraryTable) = False Then
                ' Logs the missing table and returns without touching the named formula manager or
                ' the current rules.
                modOTError.Log("LoadCriterialibrary", "{0}: Table does not exists. Upgrade to OmniScan with dbu files.", msSQLCriteriaLibraryTable)
                Return False
            End If

            If moNamedFormulaMgr Is Nothing Then
                ' This is the only place the WithEvents manager is attached, so the shared
                ' handlers start receiving its events here.
                moNamedFormulaMgr = CNamedFormulaMgr.GetInstance()
            End If

            'Clear out old named formula from memory and get a list of the new ones.
            moNamedFormulaMgr.Initialize()

            ' Must come after Initialize, so that both the rules and the named formulas are
            ' rebuilt from scratch.
            moCriteriaLibrary.Clear()

            ' use sql to get all records.
            sSQLStatement = String.Format("SELECT * FROM {0}", msSQLCriteriaLibraryTable)
            oDBReader = oDBCriteriaLibrary.GetDataReader(sSQLStatement)

            ' load criteria library symbols and rules
            ' each time through create a criteria rule from the xml script in the current row.
            Do While oDBReader.Read
                ' Convert.ToString turns a DBNull Script into an empty string, so rows with no
                ' script are skipped by the length test below.
                sScript = Convert.ToString(oDBReader.Item("Script"))

                ' Make sure we got something from the datareader.
                If sScript.Length > 0 Then
                    ' Any failure for one row, such as malformed XML or a flag column that cannot
                    ' convert, drops only that row and the loop continues.
                    Try
                        ' Load the xmldocument with the current rule script
                        oXML.LoadXml(sScript)

                        ' Create a criteriarule for the current xml document
                        oCriteriaRule = goSymbolListManager.CreateCriteriaRuleFromXML(oXML.DocumentElement, False)

                        ' Technical rules are not taken from the table even if a row holds one.
                        ' They are rebuilt from the named formulas in the loop after this one.
                        If (oCriteriaRule Is Nothing = False) AndAlso (oCriteriaRule.IsTechnicalRule = False) Then
                            ' Fill in properties.
                            oCriteriaRule.IsEditable = Convert.ToBoolean(oDBReader.Item("IsEditable"))
                            oCriteriaRule.IsDeletable = Convert.ToBoolean(oDBReader.Item("IsDeletable"))
                            oCriteriaRule.IsViewable = Convert.ToBoolean(oDBReader.Item("IsViewable"))

                            ' add it to the criteria library.
                            moCriteriaLibrary.Add(oCriteriaRule)

                            ' fix dups from the old library.
                            If moCriteriaLibrary.NameFixupNeeded(oCriteriaRule.Name, sNewName) = True Then
                                moCriteriaLibrary.RenameRule(oCriteriaRule.Name, sNewName)
                                oCriteriaRule.Name = sNewName
                            End If

                            ' create a NamedFormula for the current rule.
                            With oCriteriaRule
                                ' Built after any name fix, so the named formula carries the
                                ' corrected name.
                                oNamedFormula = New CNamedFormula(.Name, .RuleText, .Description, .IsEditable, .IsDeletable, .IsClonable, .IsTechnicalRule)
                            End With

                            ' Add created named formula to namedformula list.
                            If moNamedFormulaMgr.NameExists(oCriteriaRule.Name) = False Then
                                moNamedFormulaMgr.AddNamedFormula(oNamedFormula)
                            End If
                        End If

                    Catch
                        ' Okay just don't add it.
                    End Try
                End If
            Loop

            ' Now look for technical formula in the NamedFormula list that is not in the technical formula table (very first time systems)
            For iCount = 0 To moNamedFormulaMgr.NamedFormulaCollection.Count - 1
                ' Any named formula, technical or not, whose name matches no loaded rule is turned
                ' into a technical rule. RuleNameExists compares names case-insensitively, so a
                ' formula that differs from a loaded rule only by case is skipped.
                oNamedFormula = moNamedFormulaMgr.NamedFormulaCollection.GetByIndex(iCount)
                If moCriteriaLibrary.RuleNameExists(oNamedFormula.FormulaName) = False Then
                    oCriteriaRule = moCriteriaLibrary.AddRule_TechnicalFormula(oNamedFormula.FormulaText)
                    ' AddRule_TechnicalFormula returns the rule it added, which then takes the
                    ' formula's name, description and editable and deletable flags.
                    oCriteriaRule.Name = oNamedFormula.FormulaName
                    oCriteriaRule.Description = oNamedFormula.Description
                    oCriteriaRule.IsDeletable = oNamedFormula.IsDeletable
                    oCriteriaRule.IsEditable = oNamedFormula.IsEditable
                End If
            Next

            ' The reader stays open until both loops finish.
            oDBReader.Close()

            Return True

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sNativeStack, False)
            Exit Function
        End Try
    End Function

#End Region

#Region " GetTechnicalBlocks "

    ''' <summary>
    ''' Builds a new list on every call from the technical rules only, keyed by rule name. The first
    ''' rule with a given key wins and later ones are skipped. Each block uses the rule name as both
    ''' its names and RuleText as both its texts, under the category 'Criteria Library'.
    ''' </summary>
    Public Function GetTechnicalBlocks() As SortedList
        Dim sNativeStack As String = String.Empty
        Try
            Dim oCriteriaRule As CCriteriaRule
            Dim oFormulaBuildingBlock As CFormulaBuildingBlock
            Dim colTechnicalBlocks As New SortedList

            For Each oCriteriaRule In moCriteriaLibrary
                If oCriteriaRule.IsTechnicalRule = True Then
                    oFormulaBuildingBlock = New CFormulaBuildingBlock("Criteria Library", oCriteriaRule.Name, oCriteriaRule.Name, oCriteriaRule.RuleText, oCriteriaRule.RuleText, Editor.CProperty.enuLongsShorts.NotApplipcable, "", "", False, "", Reflection.MemberTypes.Method)

                    If colTechnicalBlocks.Contains(oCriteriaRule.Name) = False Then
                        colTechnicalBlocks.Add(oCriteriaRule.Name, oFormulaBuildingBlock)
                    End If
                End If
            Next
            Return colTechnicalBlocks
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sNativeStack, False)
            Exit Function
        End Try
    End Function

#End Region

#Region " GetRuleByName "

    ''' <summary>
    ''' Search the default criteria rule with the name passed in.  If a
    ''' user created copy with the same name was created... they will return
    ''' a rule with the defult name if that name is passed in.  Namely, all
    ''' permanently saved rule names should be unique.
    ''' Unlike FindRuleByName which returns the first rule with that name.
    ''' </summary>
    Public Function GetRuleByName(ByVal sNewName As String) As CCriteriaRule
        Dim sNativeStack As String = String.Empty
        Try
            Dim oCriteriaRule As CCriteriaRule
            Dim sSqlNewName As String

            ' Fixed up once outside the loop, so each comparison only needs to fix up the stored
            ' name.
            sSqlNewName = modDBUtils.SQLFixup(sNewName)

            For Each oCriteriaRule In moCriteriaLibrary
                ' A name matches if it equals the search name ignoring case, or if both SQLFixup
                ' forms are equal ignoring case. The first match is returned, and Nothing is
                ' returned when no rule matches.
                If (String.Compare(oCriteriaRule.Name, sNewName, True) = 0) OrElse (String.Compare(modDBUtils.SQLFixup(oCriteriaRule.Name), sSqlNewName, True) = 0) Then
                    Return oCriteriaRule
                End If
            Next

            Return Nothing
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sNativeStack, False)
            Exit Function
        End Try
    End Function

#End Region

#Region " ShowCriteriaLibrary "

    Public Sub ShowCriteriaLibrary()
        Dim sNativeStack As String = String.Empty
        Try
            ' A new form is created for each call. While this field holds it, the WithEvents
            ' handlers in the CriteriaLibrary events region are attached to it.
            mfrmCriteriaLibrary = New OTVBA2009.frmCriteriaLibrary

            mfrmCriteriaLibrary.Initialize(True)

            ' ShowDialog is modal, so the next line runs only after the user closes the library.
            mfrmCriteriaLibrary.ShowDialog()

            ' Clearing the field detaches the form's event handlers until the next call.
            mfrmCriteriaLibrary = Nothing

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sNativeStack, False)
            Exit Sub
        End Try
    End Sub

#End Region


#Region " Find New Rule Name "

#Region " FindCriteriaRuleByName "
    ''' <summary>
    ''' Find a Criteria Rule by name.
    ''' </summary>
    Public Function FindRuleByName(ByVal sRuleName As String) As CCriteriaRule
        Dim sNativeStack As String = String.Empty
        Try

            For Each oCriteriaRule As CCriteriaRule In moCriteriaLibrary
                ' Uses VB's = string comparison, unlike GetRuleByName and RuleNameExists, which
                ' ignore case. A name differing only in case can therefore be missed here. Returns
                ' the first match, or Nothing.
                If oCriteriaRule.Name = sRuleName Then
                    Return oCriteriaRule
                End If
            Next
            Return Nothing

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sNativeStack, False)
            Exit Function
        End Try
    End Function
#End Region

#Region " FindNewRuleName "
    ''' <summary>
    ''' Find out if the name exists and if it does then create a unique one from the base name.
    ''' </summary>
    Public Function FindNewRuleName(ByVal sDefaultName As String, Optional ByVal bForCopy As Boolean = False) As String
        Dim sNativeStack As String = String.Empty
        Try
            ' The first candidate is the base name itself, and the counter is raised before being
            ' appended, so suffixes start at 2.
            Dim iCounter As Integer = 1
            Dim sNewName As String
            Dim sFormatString As String = "{0}{1}"

            sNewName = sDefaultName

            ' RuleNameExists ignores case, so an existing 'momentum2' also blocks 'Momentum2' and
            ' pushes the candidate on to 'Momentum3'.
            While Me.RuleNameExists(sNewName) = True
                iCounter += 1
                sNewName = String.Format(sFormatString, sDefaultName, iCounter)
            End While

            Return sNewName

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sNativeStack, False)
            Exit Function
        End Try
    End Function
#End Region

#Region " RuleNameExists "

    Public Function RuleNameExists(ByVal sNewName As String) As Boolean
        Dim sNativeStack As String = String.Empty
        Try
            Dim oCriteriaRule As CCriteriaRule

            For Each oCriteriaRule In moCriteriaLibrary
                ' Returns True if the names match ignoring case, or if their SQLFixup forms match
                ' ignoring case. An empty library gives False.
                If (String.Compare(oCriteriaRule.Name, sNewName, True) = 0) OrElse (String.Compare(modDBUtils.SQLFixup(oCriteriaRule.Name), modDBUtils.SQLFixup(sNewName), True) = 0) Then
                    Return True
                End If
            Next

            Return False
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sNativeStack, False)
            Exit Function
        End Try
    End Function
#End Region

#End Region

#Region " Rule Test "

    Private Function NameFixupNeeded(ByVal sCurrentName As String, ByRef sNewName As String) As Boolean

        ' A valid name needs no change and leaves sNewName untouched. When True is returned,
        ' sNewName holds the name with every character outside A-Z, a-z and 0-9 removed, or a new
        ' unique name when the stripped name is still not valid.
        If moNamedFormulaMgr.IsValidName(sCurrentName) Then
            Return False
        End If

        ' remove all bad characters
        sNewName = System.Text.RegularExpressions.Regex.Replace(sCurrentName, "[^A-Za-z0-9]", "")

        ' see if it's now valid.
        If moNamedFormulaMgr.IsValidName(sNewName) = False Then
            ' FindNewRuleName only checks loaded rules, so the result is 'NewCriteria', or
            ' 'NewCriteria2' and so on if that name is already taken.
            sNewName = FindNewRuleName("NewCriteria")
            Return True
        End If

        Return True

    End Function

#End Region

#Region " Create criteria rule from a named formula. "

    ''' <summary>
    ''' Returns Nothing for a non-technical named formula. Both callers check for Nothing before
    ''' using the result.
    ''' </summary>
    Private Shared Function CreateRuleFromNamedFormula(ByVal oNamedFormula As CNamedFormula) As CCriteriaRule
        Dim oCriteriaRule As CCriteriaRule = Nothing

        With oNamedFormula
            If oNamedFormula.IsTechnical = True Then
                ' The constructor receives the call text, so a formula named X gives a rule built
                ' on 'X()'. Its type is then set to technical, and it takes the formula's name,
                ' description and flags.
                oCriteriaRule = New CCriteriaRule(.FormulaName + "()")
                oCriteriaRule.CriteriaRuleType = enuCriteriaRuleType.enuTechnicalFormula
                oCriteriaRule.Name = .FormulaName
                oCriteriaRule.Description = .Description
                oCriteriaRule.IsDeletable = .IsDeletable
                oCriteriaRule.IsEditable = .IsEditable
            End If
        End With

        Return oCriteriaRule
    End Function

#End Region

#Region " CriteriaLibrary events "

    Private Sub AddFundamentalClick(ByVal sender As Object, ByVal e As EventArgs) Handles mfrmCriteriaLibrary.AddFundamentalClick
        Dim sNativeStack As String = String.Empty
        Try

            ' The editor is started on a new, empty rule, so it creates a rule rather than
            ' changing one.
            Dim ofrmFundamentalRuleEditor As New frmFundamentalRuleEditor
            Dim oCriteriaRule As CCriteriaRule = New CCriteriaRule("")

            If (oCriteriaRule Is Nothing = False) Then
                ofrmFundamentalRuleEditor.Initialize(oCriteriaRule, True)
            End If

            ofrmFundamentalRuleEditor.ShowDialog()

            ' Runs after the modal editor closes and passes the library form the name of the rule
            ' the editor ended with.
            mfrmCriteriaLibrary.UpdateFundamentalFormulas(ofrmFundamentalRuleEditor.CurrentCriteriaRule.Name)

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sNativeStack, True)
        End Try
    End Sub


    ''' <summary>
    ''' Raised when the library form's insert button names a rule that GetRuleByName can find.
    ''' Listeners receive the library's own rule object, not a copy.
    ''' </summary>
    Public Event InsertRule(ByVal oCriteriaRule As CCriteriaRule)

    Private Sub InsertLibraryRuleClick(ByVal sender As Object, ByVal e As NamedFormulaEventArgs) Handles mfrmCriteriaLibrary.InsertButtonClick
        Dim sNativeStack As String = String.Empty
        Try

            Dim oCriteriaRule As CCriteriaRule

            ' Looks the rule up case-insensitively. A formula name with no matching rule raises
            ' nothing.
            oCriteriaRule = GetRuleByName(e.NamedFormula.FormulaName)

            If (oCriteriaRule Is Nothing = False) Then
                RaiseEvent InsertRule(oCriteriaRule)
            End If

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sNativeStack, True)
        End Try
    End Sub

    Private Sub EditFundamentalClick(ByVal sRuleName As String) Handles mfrmCriteriaLibrary.EditFundamentalClick
        Dim sNativeStack As String = String.Empty
        Try
            Dim ofrmFundamentalRuleEditor As New frmFundamentalRuleEditor
            ' If no rule has this name, the editor is still shown but without Initialize being
            ' called.
            Dim oCriteriaRule As CCriteriaRule = moCriteriaLibrary.GetRuleByName(sRuleName)

            If (oCriteriaRule Is Nothing = False) Then
                ofrmFundamentalRuleEditor.Initialize(oCriteriaRule, True)
            End If

            ofrmFundamentalRuleEditor.ShowDialog()

            ' The library form is refreshed with the name that was requested, even if no rule had
            ' that name.
            mfrmCriteriaLibrary.UpdateFundamentalFormulas(sRuleName)

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sNativeStack, True)
        End Try
    End Sub

#End Region

#Region " Named Formula Handlers "

    ''' <summary>
    ''' Only a technical formula whose name matches no existing rule gains a rule. Ordinary
    ''' formulas, and names already present, are ignored.
    ''' </summary>
    Private Shared Sub NamedFormulaAdded(ByVal sender As Object, ByVal e As NamedFormulaEventArgs) Handles moNamedFormulaMgr.NamedFormulaAdded
        Dim sNativeStack As String = String.Empty
        Try
            If (e.NamedFormula.IsTechnical = True) AndAlso (moCriteriaLibrary.RuleNameExists(e.NamedFormula.FormulaName) = False) Then
                Dim oCriteriaRule As CCriteriaRule = CreateRuleFromNamedFormula(e.NamedFormula)

                If (oCriteriaRule Is Nothing = False) Then
                    moCriteriaLibrary.Add(oCriteriaRule)
                End If
            End If

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Passes the formula text along so DeleteRule can give it to the saved rules before the rule
    ''' is removed.
    ''' </summary>
    Private Shared Sub NamedFormulaDeleted(ByVal sender As Object, ByVal e As NamedFormulaEventArgs) Handles moNamedFormulaMgr.NamedFormulaDeleted
        Dim sNativeStack As String = String.Empty
        Try
            If (moCriteriaLibrary.FindRuleByName(e.NamedFormula.FormulaName) Is Nothing = False) Then
                moCriteriaLibrary.DeleteRule(e.NamedFormula.FormulaName, e.NamedFormula.FormulaText)
            End If
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' A description change is routed through UpdateScript, which also updates the table row for
    ''' ordinary rules.
    ''' </summary>
    Private Shared Sub NamedFormulaDescChange(ByVal sender As Object, ByVal e As NamedFormulaEventArgs) Handles moNamedFormulaMgr.NamedFormulaDescChange
        Dim sNativeStack As String = String.Empty
        Try
            If (moCriteriaLibrary.FindRuleByName(e.NamedFormula.FormulaName) Is Nothing = False) Then
                moCriteriaLibrary.UpdateScript(e.NamedFormula.FormulaName, e.NamedFormula.Description)
            End If
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Only technical formulas are mirrored. A new technical rule is built from the formula and
    ''' copied onto the existing rule by UpdateRule under the same name.
    ''' </summary>
    Private Shared Sub NamedFormulaEdited(ByVal sender As Object, ByVal e As NamedFormulaEventArgs) Handles moNamedFormulaMgr.NamedFormulaEdited
        Dim sNativeStack As String = String.Empty
        Try
            If (moCriteriaLibrary.FindRuleByName(e.NamedFormula.FormulaName) Is Nothing = False) AndAlso e.NamedFormula.IsTechnical Then
                Dim oCriteriaRule As CCriteriaRule = CreateRuleFromNamedFormula(e.NamedFormula)

                If (oCriteriaRule Is Nothing = False) Then
                    moCriteriaLibrary.UpdateRule(e.NamedFormula.FormulaName, oCriteriaRule)
                End If
            End If

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sNativeStack, True)
        End Try
    End Sub

    ''' <summary>
    ''' Matched on the old name. RenameRule then renames the rule and any saved rules to the
    ''' formula's new name.
    ''' </summary>
    Private Shared Sub NamedFormulaRenamed(ByVal sender As Object, ByVal e As NamedFormulaEventArgs) Handles moNamedFormulaMgr.NamedFormulaRenamed
        Dim sNativeStack As String = String.Empty
        Try
            If (moCriteriaLibrary.FindRuleByName(e.OldName) Is Nothing = False) Then
                moCriteriaLibrary.RenameRule(e.OldName, e.NamedFormula.FormulaName)
            End If

        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers, sNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, _
                ex.StackTrace + ControlChars.CrLf + ControlChars.CrLf + "NATIVE EXCEPTION INFO/STACK:" + ControlChars.CrLf + sNativeStack, True)
        End Try

    End Sub
#End Region

#End Region

#Region " Events "

    ''' <summary>
    ''' Raised by UpdateRule, RenameRule and DeleteRule after a successful change, so listeners can
    ''' reload the current list.
    ''' </summary>
    Public Event RefreshCurrentList()
#End Region

End Class
