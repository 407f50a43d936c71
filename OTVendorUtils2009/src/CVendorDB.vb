Imports DAO

''' <summary>
''' The vendor symbol table (Dlls\Vendors.otd): the vendors, each one's translations between the
''' program's symbols and its own, and the forex contributors and spot/forward rate codes. A forex
''' symbol reads FIRST/SECOND[-CONTRIBUTOR][.RATE], as in EUR/USD-ABC.SPOT.
''' </summary>
Public Class CVendorDB
    Implements IDisposable

    Private ReadOnly msPath As String
    Private moDB As Database

    Public Sub New(ByVal sPath As String)
        msPath = sPath
    End Sub

    Public Sub Open()
        moDB = New DBEngine().OpenDatabase(msPath, False, True)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If moDB IsNot Nothing Then moDB.Close()
        moDB = Nothing
    End Sub

    ''' <summary>
    ''' The first row of a query whose parameters [p0], [p1]... take the values in order, or Nothing
    ''' when it finds none.
    ''' </summary>
    Private Function FindRow(ByVal sSQL As String, ByVal ParamArray avValues() As Object) As Fields
        Dim oQuery As QueryDef = moDB.CreateQueryDef("", sSQL)
        For nIndex As Integer = 0 To avValues.Length - 1
            oQuery.Parameters("p" & nIndex).Value = avValues(nIndex)
        Next
        Dim oRS As Recordset = oQuery.OpenRecordset()
        Return If(oRS.EOF, Nothing, oRS.Fields)
    End Function

    ''' <summary>
    ''' Fills in the vendor's name from its ID (bGetName) or its ID from its name.
    ''' </summary>
    Public Sub GetVendorIDAndName(ByVal bGetName As Boolean, ByRef sVendorID As String, ByRef nVendorID As Integer)
        Dim oRow As Fields
        If bGetName Then
            oRow = FindRow("PARAMETERS [p0] Long; SELECT VendorName FROM Vendors WHERE VendorID = [p0]", nVendorID)
            If oRow IsNot Nothing Then sVendorID = CStr(oRow("VendorName").Value)
        Else
            oRow = FindRow("PARAMETERS [p0] Text; SELECT VendorID FROM Vendors WHERE VendorName = [p0]", sVendorID)
            If oRow IsNot Nothing Then nVendorID = CInt(oRow("VendorID").Value)
        End If
    End Sub

    ''' <summary>
    ''' True when the vendor names symbols in its own country-specific way, so that they need the table;
    ''' sSymbol starts as the program's symbol.
    ''' </summary>
    Public Function CountrySpecificSymbols(ByVal nVendorID As Integer, ByVal sOTsymbol As String, ByVal sCountry As String, ByVal nType As ObroVia.enuSymbolType, ByRef sSymbol As String) As Boolean
        sSymbol = sOTsymbol
        Dim oRow As Fields = FindRow("PARAMETERS [p0] Long; SELECT CountrySpecific FROM Vendors WHERE VendorID = [p0]", nVendorID)
        Return oRow IsNot Nothing AndAlso CBool(oRow("CountrySpecific").Value)
    End Function

    ''' <summary>
    ''' The vendor's symbol and base symbol for a symbol of the program; False when the table has none.
    ''' </summary>
    Public Function VendorSymbol(ByVal nVendorID As Integer, ByVal sVendorID As String, ByVal sOTsymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nType As ObroVia.enuSymbolType, ByRef sVendorBaseSymbol As String, ByRef sSymbol As String) As Boolean
        Dim oRow As Fields = FindRow("PARAMETERS [p0] Long, [p1] Text, [p2] Text, [p3] Long; SELECT VendorSymbol, VendorBaseSymbol FROM Translations WHERE VendorID = [p0] AND Symbol = [p1] AND Country = [p2] AND SymbolType = [p3]", nVendorID, sOTsymbol, sCountry, CInt(nType))
        If oRow Is Nothing Then Return False
        sSymbol = CStr(oRow("VendorSymbol").Value)
        sVendorBaseSymbol = CStr(oRow("VendorBaseSymbol").Value)
        Return True
    End Function

    ''' <summary>
    ''' The program's symbol for a vendor's symbol; False when the table has none.
    ''' </summary>
    Public Function GalvevanSymbol(ByVal nVendorID As Integer, ByVal sVendorID As String, ByVal sVendorSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nType As ObroVia.enuSymbolType, ByRef sSymbol As String) As Boolean
        Dim oRow As Fields = FindRow("PARAMETERS [p0] Long, [p1] Text, [p2] Text, [p3] Long; SELECT Symbol FROM Translations WHERE VendorID = [p0] AND VendorSymbol = [p1] AND Country = [p2] AND SymbolType = [p3]", nVendorID, sVendorSymbol, sCountry, CInt(nType))
        If oRow Is Nothing Then Return False
        sSymbol = CStr(oRow("Symbol").Value)
        Return True
    End Function

    ''' <summary>
    ''' Splits a forex symbol into its currencies, contributor and rate; False when it is not one.
    ''' </summary>
    Public Function ParseOTForexSymbol(ByVal sOTsymbol As String, ByRef sFirstCurrency As String, ByRef sSecondCurrency As String, ByRef sContributor As String, ByRef sSpot As String) As Boolean
        Dim nState As enuForexSymbolState = enuForexSymbolState.enuFirstCurrency
        Dim asParts() As String = {"", "", "", ""}
        For Each chChar As Char In sOTsymbol.Trim().ToUpper()
            Select Case chChar
                Case "/"c : If nState <> enuForexSymbolState.enuFirstCurrency Then Return False
                    nState = enuForexSymbolState.enuSecondCurrency
                Case "-"c : If nState <> enuForexSymbolState.enuSecondCurrency Then Return False
                    nState = enuForexSymbolState.enuContributor
                Case "."c : If nState <> enuForexSymbolState.enuSecondCurrency AndAlso nState <> enuForexSymbolState.enuContributor Then Return False
                    nState = enuForexSymbolState.enuForwardRate
                Case Else : asParts((nState - 1) \ 2) &= chChar
            End Select
        Next
        If asParts(0).Length <> 3 OrElse asParts(1).Length <> 3 Then Return False
        sFirstCurrency = asParts(0)
        sSecondCurrency = asParts(1)
        sContributor = asParts(2)
        sSpot = asParts(3)
        Return True
    End Function

    ''' <summary>
    ''' A forex symbol with the default contributor and contract where it names none.
    ''' </summary>
    Public Function GalvevanSymbol_Forex(ByVal nVendorID As Integer, ByVal sVendorID As String, ByVal sSymbol As String, ByVal sDefaultContributor As String, ByVal sDefaultContract As String) As String
        Dim sFirst As String = "", sSecond As String = "", sContributor As String = "", sSpot As String = ""
        If Not ParseOTForexSymbol(sSymbol, sFirst, sSecond, sContributor, sSpot) Then Return sSymbol
        If sContributor.Length = 0 Then sContributor = sDefaultContributor
        If sSpot.Length = 0 Then sSpot = sDefaultContract
        Return sFirst & "/" & sSecond & If(sContributor.Length > 0, "-" & sContributor, "") & If(sSpot.Length > 0, "." & sSpot, "")
    End Function

    Public Sub GetForexContributors(ByRef asCode() As String, ByRef asDescription() As String, ByRef nCount As Integer)
        ReadCodes("ForexContributors", asCode, asDescription, nCount)
    End Sub

    Public Sub GetForexSpotForwardRateCodes(ByRef asCode() As String, ByRef asDescription() As String, ByRef nCount As Integer)
        ReadCodes("ForexRateCodes", asCode, asDescription, nCount)
    End Sub

    Private Sub ReadCodes(ByVal sTable As String, ByRef asCode() As String, ByRef asDescription() As String, ByRef nCount As Integer)
        Dim oRS As Recordset = moDB.OpenRecordset("SELECT Code, Description FROM " & sTable & " ORDER BY Code")
        Dim colCodes As New List(Of String), colDescriptions As New List(Of String)
        Do While Not oRS.EOF
            colCodes.Add(CStr(oRS.Fields("Code").Value))
            colDescriptions.Add(CStr(oRS.Fields("Description").Value))
            oRS.MoveNext()
        Loop
        asCode = colCodes.ToArray()
        asDescription = colDescriptions.ToArray()
        nCount = colCodes.Count
    End Sub

End Class
