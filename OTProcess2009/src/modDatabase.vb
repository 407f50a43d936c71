Option Strict Off
Option Explicit On

''' <summary>
''' The process library's own database files (the symbol list, cot32.otd, season32.otd).
''' </summary>
Friend Module modDatabase

    ''' <summary>
    ''' Opens the database file; on first use the file is created with its table (sCreateTable).
    ''' </summary>
    Friend Function OpenDatabaseEx(ByVal sFileName As String, ByVal sCreateTable As String) As DAO.Database
        Dim oEngine As New DAO.DBEngine
        Dim oDB As DAO.Database
        Dim sFile As String = sFileName.Replace("\"c, IO.Path.DirectorySeparatorChar)

        If IO.File.Exists(sFile) Then Return oEngine.OpenDatabase(sFileName)
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sFile))
        oDB = oEngine.CreateDatabase(sFileName, DAO.LanguageConstants.dbLangGeneral)
        oDB.Execute(sCreateTable)
        Return oDB
    End Function

    ''' <summary>
    ''' A query whose parameters [p0], [p1]... (declared in its PARAMETERS clause) take avValues in order.
    ''' </summary>
    Friend Function NewQuery(ByVal oDB As DAO.Database, ByVal sSQL As String, ByVal ParamArray avValues() As Object) As DAO.QueryDef
        Dim oQuery As DAO.QueryDef = oDB.CreateQueryDef("", sSQL)
        For nIndex As Integer = 0 To avValues.Length - 1
            oQuery.Parameters("p" & nIndex).Value = avValues(nIndex)
        Next
        Return oQuery
    End Function

End Module
