Option Strict Off
Option Explicit On

Imports System.IO
Imports ObroVia

''' <summary>
''' Tools > Repair Database: checks each table of a database file, lists those whose rows can't be
''' read, and rewrites the file through a compact and repair (the old file is kept as .bak).
''' </summary>
Public Class frmRepairDB
    Inherits Form

    Friend WithEvents txtPath As New TextBox With {.Name = "txtPath", .Location = New Point(16, 16), .Width = 360}
    Friend WithEvents cmdBrowse As New Button With {.Location = New Point(384, 14), .Width = 32, .Text = "..."}
    Friend WithEvents lstResult As New ListBox With {.Name = "lstResult", .Location = New Point(16, 48), .Size = New Size(400, 160)}
    Friend WithEvents cmdRepair As New Button With {.Name = "cmdRepair", .Location = New Point(248, 220), .Width = 80}
    Friend WithEvents cmdClose As New Button With {.Location = New Point(336, 220), .Width = 80, .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = TL("Repair Database")
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(432, 256)
        CancelButton = cmdClose
        cmdRepair.Text = TL("&Repair")
        cmdClose.Text = TL("&Close")
        txtPath.Text = AppPath() & "\OT.otd"
        Controls.AddRange(New Control() {txtPath, cmdBrowse, lstResult, cmdRepair, cmdClose})
    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdBrowse.Click
        Using oDialog As New OpenFileDialog With {.Filter = TL("Databases (*.otd;*.otp;*.mdb)|*.otd;*.otp;*.mdb|All files (*.*)|*.*")}
            If oDialog.ShowDialog(Me) = DialogResult.OK Then txtPath.Text = oDialog.FileName
        End Using
    End Sub

    ''' <summary>
    ''' Any exception from Repair leaves only the error line in the list, because Repair returns its
    ''' per-table lines only after the whole run succeeds.
    ''' </summary>
    Private Sub cmdRepair_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdRepair.Click
        lstResult.Items.Clear()
        Try
            For Each sLine As String In Repair(txtPath.Text)
                lstResult.Items.Add(sLine)
            Next
        Catch ex As Exception
            lstResult.Items.Add(TL("%1 could not be repaired: %2", txtPath.Text, ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Repairs the database sPath and returns what was found, one line a table, then the outcome.
    ''' </summary>
    Public Shared Function Repair(ByVal sPath As String) As List(Of String)
        Dim colLines As New List(Of String)
        Dim oEngine As New DAO.DBEngine
        Dim sFile As String = sPath.Replace("\"c, Path.DirectorySeparatorChar)
        Dim sTemp As String = sFile & ".repair"
        Dim nDamaged As Integer

        ' sPath is opened as typed, while the file operations below use sFile, which has its
        ' backslashes turned into the platform's separator.
        Dim oDB As DAO.Database = oEngine.OpenDatabase(sPath)
        Try
            For nTable As Integer = 0 To oDB.TableDefs.Count - 1
                Dim sTable As String = oDB.TableDefs(nTable).Name
                Try
                    ' The recordset is closed at once: only whether every table can be opened for
                    ' reading counts, and a table that fails is counted in nDamaged instead of
                    ' ending the run.
                    oDB.OpenRecordset("SELECT * FROM [" & sTable & "]").Close()
                    colLines.Add(TL("%1: OK", sTable))
                Catch ex As Exception
                    colLines.Add(TL("%1: damaged (%2)", sTable, ex.Message))
                    nDamaged += 1
                End Try
            Next
        Finally
            ' The database must be closed before CompactDatabase below can work on the same file,
            ' so the Finally closes it even when a table check throws.
            oDB.Close()
        End Try

        ' CompactDatabase needs a destination that does not exist yet, so a .repair file left over
        ' from an earlier run is removed first.
        If File.Exists(sTemp) Then File.Delete(sTemp)
        ' Compacting into a separate file leaves the original untouched if this step throws, and
        ' the exception then reaches cmdRepair_Click.
        oEngine.CompactDatabase(sFile, sTemp)
        ' The backup is taken from the uncompacted original before it is overwritten, and it
        ' replaces any .bak left by an earlier repair.
        File.Copy(sFile, sFile & ".bak", True)
        File.Copy(sTemp, sFile, True)
        File.Delete(sTemp)
        colLines.Add(If(nDamaged = 0, TL("%1 was repaired; no table was damaged.", sPath), TL("%1 was repaired; %2 damaged table(s) could not be read and were emptied.", sPath, nDamaged)))
        Return colLines
    End Function

End Class
