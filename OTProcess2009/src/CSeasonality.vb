Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

''' <summary>
''' The symbols' seasonal figures, kept in Database\season32.otd: for each symbol and calendar month,
''' the average change in percent of that month over the years of the symbol's bars.
''' </summary>
<ComClass(CSeasonalityClassID, CSeasonalityInterfaceID)> _
Public Class CSeasonality

    Private Const CREATE_TABLE As String = "CREATE TABLE Seasonality (Symbol TEXT(20), Exchange TEXT(20), SeasonMonth SHORT, PctChange SINGLE, NumYears SHORT)"

    Private mdbSeason As DAO.Database

    ''' <summary>
    ''' Opens the seasonality database (the program's Database\season32.otd when no file is given),
    ''' creating it on first use.
    ''' </summary>
    Public Function Initialize(Optional ByVal sDBFileName As String = "") As Boolean
        Dim sOTError As String = String.Empty
        Try
            If sDBFileName = "" Then sDBFileName = AppPath() & SEASONALITYDATABASE
            mdbSeason = OpenDatabaseEx(sDBFileName, CREATE_TABLE)
            Return True

        Catch oExc As Exception When FilterNativeException(Marshal.GetExceptionPointers, sOTError)
            LogError(oExc, Err.Number, Err.Description, oExc.StackTrace & vbCrLf & vbCrLf & _
                     "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOTError, False)
        End Try
    End Function

    ''' <summary>
    ''' Works out the seasonal figures from the series' bars and stores them in place of the symbol's
    ''' old ones. A month's change runs from the last close of the month before to its own last close.
    ''' </summary>
    Public Sub Update(ByVal oDP As CNSDPBase)
        Dim sOTError As String = String.Empty
        Try
            Dim afSum(12) As Single
            Dim anYears(12) As Short
            Dim nRec As Integer
            Dim nMonth As Integer
            Dim adDate() As Date = oDP.ArrDate()
            Dim afClose() As Single = oDP.ArrClose()

            ' A bar followed by one of another month ends its month; the last month, still open, is left out,
            ' and so is a month whose month before has no bars.
            Dim nPrevEnd As Integer = -1
            For nRec = 0 To oDP.NumRec - 2
                If adDate(nRec + 1).Month <> adDate(nRec).Month Then
                    If nPrevEnd >= 0 AndAlso afClose(nPrevEnd) <> 0 AndAlso DateDiff(DateInterval.Month, adDate(nPrevEnd), adDate(nRec)) = 1 Then
                        nMonth = adDate(nRec).Month
                        afSum(nMonth) += (afClose(nRec) - afClose(nPrevEnd)) / afClose(nPrevEnd) * 100
                        anYears(nMonth) += 1S
                    End If
                    nPrevEnd = nRec
                End If
            Next

            NewQuery(mdbSeason, "PARAMETERS [p0] Text, [p1] Text; DELETE FROM Seasonality WHERE Symbol = [p0] AND Exchange = [p1]", oDP.Symbol, oDP.Exchange).Execute()
            For nMonth = 1 To 12
                If anYears(nMonth) > 0 Then
                    NewQuery(mdbSeason, "PARAMETERS [p0] Text, [p1] Text, [p2] Short, [p3] Single, [p4] Short; " & _
                             "INSERT INTO Seasonality (Symbol, Exchange, SeasonMonth, PctChange, NumYears) VALUES ([p0], [p1], [p2], [p3], [p4])", _
                             oDP.Symbol, oDP.Exchange, nMonth, afSum(nMonth) / anYears(nMonth), anYears(nMonth)).Execute()
                End If
            Next

        Catch oExc As Exception When FilterNativeException(Marshal.GetExceptionPointers, sOTError)
            LogError(oExc, Err.Number, Err.Description, oExc.StackTrace & vbCrLf & vbCrLf & _
                     "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOTError, False)
        End Try
    End Sub

    ''' <summary>
    ''' The symbol's seasonal figures, or Nothing when the database holds none for it.
    ''' </summary>
    Public Function GetSeasonalityData(ByVal sSymbol As String, ByVal sExchange As String) As CSeasonalityData
        Dim sOTError As String = String.Empty
        Try
            Dim oData As CSeasonalityData = Nothing
            Dim rs As DAO.Recordset = NewQuery(mdbSeason, "PARAMETERS [p0] Text, [p1] Text; SELECT SeasonMonth, PctChange, NumYears FROM Seasonality WHERE Symbol = [p0] AND (Exchange = [p1] OR [p1] = '')", sSymbol, sExchange).OpenRecordset()

            Do While Not rs.EOF
                If oData Is Nothing Then oData = New CSeasonalityData(sSymbol, sExchange)
                oData.SetMonth(CInt(rs.Fields("SeasonMonth").Value), CSng(rs.Fields("PctChange").Value), CShort(rs.Fields("NumYears").Value))
                rs.MoveNext()
            Loop
            rs.Close()
            Return oData

        Catch oExc As Exception When FilterNativeException(Marshal.GetExceptionPointers, sOTError)
            LogError(oExc, Err.Number, Err.Description, oExc.StackTrace & vbCrLf & vbCrLf & _
                     "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOTError, False)
        End Try
    End Function

    Public Sub Terminate()
        If mdbSeason IsNot Nothing Then mdbSeason.Close()
        mdbSeason = Nothing
    End Sub

End Class

''' <summary>
''' One symbol's seasonal figures, handed to its price series.
''' </summary>
<ComClass(CSeasonalityDataClassID, CSeasonalityDataInterfaceID)> _
Public Class CSeasonalityData
    Inherits CSeasonalityBase

    Private ReadOnly msSymbol As String
    Private ReadOnly msExchange As String
    Private ReadOnly mafPctChange(12) As Single
    Private ReadOnly manYears(12) As Short

    Public Sub New()
    End Sub

    Friend Sub New(ByVal sSymbol As String, ByVal sExchange As String)
        msSymbol = sSymbol
        msExchange = sExchange
    End Sub

    Friend Sub SetMonth(ByVal nMonth As Integer, ByVal fPctChange As Single, ByVal nYears As Short)
        mafPctChange(nMonth) = fPctChange
        manYears(nMonth) = nYears
    End Sub

    Public ReadOnly Property Symbol() As String
        Get
            Return msSymbol
        End Get
    End Property

    Public ReadOnly Property Exchange() As String
        Get
            Return msExchange
        End Get
    End Property

    ''' <summary>
    ''' The average change in percent of the month (1 to 12); 0 for a month with no years.
    ''' </summary>
    Public ReadOnly Property MonthlyChange(ByVal nMonth As Integer) As Single
        Get
            Return mafPctChange(nMonth)
        End Get
    End Property

    ''' <summary>
    ''' How many years the month's figure is the average of.
    ''' </summary>
    Public ReadOnly Property NumYears(ByVal nMonth As Integer) As Short
        Get
            Return manYears(nMonth)
        End Get
    End Property

End Class
