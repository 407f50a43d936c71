Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

''' <summary>
''' The Commitments of Traders reports, kept in Database\cot32.otd: one row a commodity and report
''' date, with the long and short positions of commercials, non-commercials and non-reportables.
''' </summary>
<ComClass(CCOTDataClassID, CCOTDataInterfaceID)> _
Public Class CCOTData
    Implements IOTCot

    ''' <summary>
    ''' The table definition is handed to OpenDatabaseEx, which creates the database on first use.
    ''' The long and short columns of each trader group are read back as AddReport's arrays, in the
    ''' order commercials, non-commercials, non-reportables.
    ''' </summary>
    Private Const CREATE_TABLE As String = "CREATE TABLE COT (Commodity TEXT(20), Exchange TEXT(20), Description TEXT(80), ReportDate DATETIME, " & _
        "CommLong SINGLE, CommShort SINGLE, NonCommLong SINGLE, NonCommShort SINGLE, NonRepLong SINGLE, NonRepShort SINGLE)"

    ''' <summary>
    ''' Nothing until Initialize opens the database, and again after Terminate. Initialized reports
    ''' this field, and Update and GetCommodityData both need it open.
    ''' </summary>
    Private mdbCOT As DAO.Database
    Private msDBFileName As String = ""
    ''' <summary>
    ''' Holds the latest ReportDate formatted as "yyyyMMdd", or an empty string while the table
    ''' holds no reports.
    ''' </summary>
    Private msDBStamp As String = ""

    ''' <summary>
    ''' Opens the COT database (the program's Database\cot32.otd when no file is given), creating it
    ''' on first use.
    ''' </summary>
    Public Function Initialize(ByVal sDBFileName As String) As Boolean Implements IOTCot.Initialize
        Dim sOTError As String = String.Empty
        Try
            ' An empty name falls back to COTDATABASE under the program's folder.
            If sDBFileName = "" Then sDBFileName = AppPath() & COTDATABASE
            mdbCOT = OpenDatabaseEx(sDBFileName, CREATE_TABLE)
            msDBFileName = sDBFileName
            ' Runs only after the database is open, so the stamp describes this file. If an
            ' exception passes the filter, it is logged and the function ends without a Return, so
            ' the caller gets False.
            Update()
            Return True

        Catch oExc As Exception When FilterNativeException(Marshal.GetExceptionPointers, sOTError)
            LogError(oExc, Err.Number, Err.Description, oExc.StackTrace & vbCrLf & vbCrLf & _
                     "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOTError, False)
        End Try
    End Function

    ''' <summary>
    ''' Reads the stamp of the reports the database now holds: the date of the latest one.
    ''' </summary>
    Public Sub Update() Implements IOTCot.Update
        ' MAX over an empty table still yields one row, with a Null value, so the next line tests
        ' for DBNull before formatting.
        Dim rs As DAO.Recordset = mdbCOT.OpenRecordset("SELECT MAX(ReportDate) AS LastReport FROM COT")
        msDBStamp = If(IsDBNull(rs.Fields("LastReport").Value), "", Format(CDate(rs.Fields("LastReport").Value), "yyyyMMdd"))
        rs.Close()
    End Sub

    Public Sub Terminate() Implements IOTCot.Terminate
        ' A second call finds mdbCOT already Nothing and does nothing.
        If mdbCOT IsNot Nothing Then mdbCOT.Close()
        mdbCOT = Nothing
    End Sub

    Public ReadOnly Property Initialized() As Boolean Implements IOTCot.Initialized
        Get
            Return mdbCOT IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property DBFileName() As String Implements IOTCot.DBFileName
        Get
            Return msDBFileName
        End Get
    End Property

    Public ReadOnly Property CurrentDBStamp() As String Implements IOTCot.CurrentDBStamp
        Get
            Return msDBStamp
        End Get
    End Property

    ''' <summary>
    ''' The commodity's reports in date order, or Nothing when the database holds none.
    ''' </summary>
    Public Function GetCommodityData(ByVal sCommodity As String, ByVal sExchange As String) As CCOTCommodityData
        Dim sOTError As String = String.Empty
        Try
            ' Commodity and exchange are bound as query parameters rather than joined into the SQL
            ' text. ORDER BY ReportDate gives the date order that CCOTCommodityData keeps, because
            ' AddReport does not sort.
            Dim rs As DAO.Recordset = NewQuery(mdbCOT, "PARAMETERS [p0] Text, [p1] Text; SELECT * FROM COT WHERE Commodity = [p0] AND Exchange = [p1] ORDER BY ReportDate", sCommodity, sExchange).OpenRecordset()
            Dim oData As CCOTCommodityData = Nothing

            Do While Not rs.EOF
                ' The object is created at the first row, which also supplies the description. If
                ' no row matches, oData stays Nothing and the function returns Nothing.
                If oData Is Nothing Then oData = New CCOTCommodityData(sCommodity, sExchange, CStr(rs.Fields("Description").Value))
                ' Each array's index is the trader group (0 commercials, 1 non-commercials, 2
                ' non-reportables). Option Strict Off lets the field values convert to Single
                ' implicitly.
                oData.AddReport(CDate(rs.Fields("ReportDate").Value), _
                                New Single() {rs.Fields("CommLong").Value, rs.Fields("NonCommLong").Value, rs.Fields("NonRepLong").Value}, _
                                New Single() {rs.Fields("CommShort").Value, rs.Fields("NonCommShort").Value, rs.Fields("NonRepShort").Value})
                rs.MoveNext()
            Loop
            rs.Close()
            Return oData

        Catch oExc As Exception When FilterNativeException(Marshal.GetExceptionPointers, sOTError)
            LogError(oExc, Err.Number, Err.Description, oExc.StackTrace & vbCrLf & vbCrLf & _
                     "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOTError, False)
        End Try
    End Function

End Class

''' <summary>
''' One commodity's COT reports, handed to its price series.
''' </summary>
<ComClass(CCOTCommodityDataClassId, CCOTCommodityDataInterfaceId)> _
Public Class CCOTCommodityData
    Inherits CCOTCommodityDataBase

    Private ReadOnly msCommodity As String
    Private ReadOnly msExchange As String
    Private ReadOnly msDescription As String
    ''' <summary>
    ''' Entry n of madDate belongs with entry n of each group's long and short lists. AddReport
    ''' appends to all seven lists together, so they always have the same count.
    ''' </summary>
    Private ReadOnly madDate As New List(Of Date)
    ' Per trader group (0 commercials, 1 non-commercials, 2 non-reportable), one value a report.
    Private ReadOnly macolLong() As List(Of Single) = {New List(Of Single), New List(Of Single), New List(Of Single)}
    Private ReadOnly macolShort() As List(Of Single) = {New List(Of Single), New List(Of Single), New List(Of Single)}

    ''' <summary>
    ''' The public parameterless constructor that COM creation through ComClass needs. It leaves the
    ''' names Nothing and every list empty, so NumRec is 0.
    ''' </summary>
    Public Sub New()
    End Sub

    Friend Sub New(ByVal sCommodity As String, ByVal sExchange As String, ByVal sDescription As String)
        msCommodity = sCommodity
        msExchange = sExchange
        msDescription = sDescription
    End Sub

    ''' <summary>
    ''' Reads indices 0 to 2 of both arrays, so shorter arrays throw. Reports are kept in the order
    ''' they are added.
    ''' </summary>
    Friend Sub AddReport(ByVal dDate As Date, ByVal afLong() As Single, ByVal afShort() As Single)
        madDate.Add(dDate)
        For nGroup As Integer = 0 To 2
            macolLong(nGroup).Add(afLong(nGroup))
            macolShort(nGroup).Add(afShort(nGroup))
        Next
    End Sub

    Public Overrides ReadOnly Property Commodity() As String
        Get
            Return msCommodity
        End Get
    End Property

    Public Overrides ReadOnly Property Exchange() As String
        Get
            Return msExchange
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Return msDescription
        End Get
    End Property

    Public Overrides ReadOnly Property NumRec() As Integer
        Get
            Return madDate.Count
        End Get
    End Property

    ''' <summary>
    ''' ToArray returns a new array, so a caller's changes never reach the stored lists.
    ''' </summary>
    Public Overrides Function ArrDate() As Date()
        Return madDate.ToArray()
    End Function

    ''' <summary>
    ''' nGroup must be 0, 1 or 2; any other value throws when macolLong is indexed.
    ''' </summary>
    Public Overrides Function ArrLong(ByVal nGroup As Integer) As Single()
        Return macolLong(nGroup).ToArray()
    End Function

    Public Overrides Function ArrShort(ByVal nGroup As Integer) As Single()
        Return macolShort(nGroup).ToArray()
    End Function

End Class
