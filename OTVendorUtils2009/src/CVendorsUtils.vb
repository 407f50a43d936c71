' Translates symbols between OT symbols and vendor symbols, and parses forex symbols, by
' delegating to a CVendorDB that is opened on first need. Callers get the shared object from
' GetInstance or GetInstanceVB60, call InitError and InitDatabase with a path, then call the
' lookup members. Each lookup first calls InitDBInternal, which reopens the database from the
' remembered path when it is not open. A vendor may be given by numeric ID or by name: a negative
' ID is resolved from the name, and a missing name is filled in from the ID. Most symbol lookups
' return the symbol passed in when the database or the vendor cannot be resolved.
Imports ObroVia
Imports System.Runtime.InteropServices
Imports BradaTia

'----------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
''' <summary>
''' Single shared COM object over CVendorDB. Each public member catches an exception only when
''' FilterNativeException accepts it, and any other exception reaches the caller. A caught exception
''' leaves the type default as the result: Nothing for strings, False, or 0.
''' </summary>
<ComClass("AB30E2E3-7741-4332-A778-38759C61BA46", "D3477EE1-8741-41e9-B799-51B160EBA45C")> Public Class CVendorsUtils
    ''' <summary>
    ''' The one shared object handed out by GetInstance and GetInstanceVB60; Dispose clears it, so
    ''' the next GetInstance call creates a new one.
    ''' </summary>
    Private Shared moInstance As CVendorsUtils
    ''' <summary>
    ''' Created and opened by InitDatabase, which also disposes a leftover one before replacing it;
    ''' Dispose releases it.
    ''' </summary>
    Private moVendorDB As CVendorDB
    ''' <summary>
    ''' Shared counter behind ID. It goes up each time a new shared object is created and down in
    ''' Dispose while it is positive. For example, the first GetInstance takes it from 0 to 1,
    ''' Dispose takes it back to 0, and the next GetInstance takes it to 1 again.
    ''' </summary>
    Private Shared mnid As Integer
    ''' <summary>
    ''' Set only after Open succeeds. While it is set, InitDatabase ignores any new path until
    ''' Dispose resets it.
    ''' </summary>
    Private mbDBInitialized As Boolean
    ''' <summary>
    ''' The path from the last successful InitDatabase. While it is empty, InitDBInternal reports
    ''' failure instead of trying to open anything.
    ''' </summary>
    Private msPath As String = ""
    '----------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    Public ReadOnly Property ID() As Integer
        Get
            Dim sErrorString As String = String.Empty

            Try
                ' Reads the shared counter, so every object of this class reports the same value.
                ID = mnid
            Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErrorString)
                Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorString, False)
            End Try

        End Get
    End Property
    '----------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub InitDatabase(ByVal sDatabasePath As String)
        Dim sErrorString As String = String.Empty

        Try
            ' Once the database is open, later calls do nothing whatever path they pass; call
            ' Dispose first to switch to another database.
            If mbDBInitialized Then
                Exit Sub
            End If

            ' Releases a database object left by an earlier attempt that never reached the
            ' initialized state, for example one whose Open threw.
            If Not (moVendorDB Is Nothing) Then
                moVendorDB.Dispose()
                moVendorDB = Nothing
            End If

            moVendorDB = New CVendorDB(sDatabasePath)

            If moVendorDB Is Nothing Then
                Call modOTError.Log("Failed creating vendors db")
                Exit Sub
            End If

            moVendorDB.Open()

            ' The path is stored only after Open succeeds, so a path that failed is not the one
            ' InitDBInternal retries later.
            msPath = sDatabasePath

            ' The flag is set last, so an exception from the constructor or from Open leaves it
            ' False, and later lookups try again through InitDBInternal.
            mbDBInitialized = True
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErrorString)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorString, False)
        End Try
    End Sub
    '----------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub InitError(ByVal sPath As String, ByVal sLogFileName As String)
        Dim sErrorString As String = String.Empty

        Try
            ' Configures modOTError with the log directory and file name; this class keeps no copy
            ' of them.
            Call modOTError.InitError(sPath, sLogFileName)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErrorString)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorString, False)
        End Try
    End Sub
    '----------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub Dispose()
        Dim sErrorString As String = String.Empty

        Try
            ' Clearing the initialized flag while keeping msPath means the next lookup reopens the
            ' same path through InitDBInternal.
            If Not (moVendorDB Is Nothing) Then
                moVendorDB.Dispose()
                moVendorDB = Nothing
                mbDBInitialized = False
            End If

            ' Dispose on any object clears the shared reference.
            If Not (moInstance Is Nothing) Then
                moInstance = Nothing
                ' Lowers the counter only while it is positive, so repeated Dispose calls cannot
                ' push ID below zero.
                If mnid > 0 Then
                    mnid -= 1
                End If
            End If
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErrorString)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorString, False)
        End Try
    End Sub
    '----------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    Public Function VendorSymbol(ByVal nVendorID As Integer, ByVal sVendorID As String, ByVal sOTsymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nType As ObroVia.enuSymbolType) As String
        Dim sErrorString As String = String.Empty

        Try
            Dim sSymbol As String = ""
            Dim sBaseSymbol As String = ""

            ' If the database cannot be opened, the OT symbol passes through unchanged.
            If InitDBInternal() = False Then
                VendorSymbol = sOTsymbol
                Exit Function
            End If
            ' Delegates to VendorSymbolEx and drops the base symbol it returns.
            sSymbol = VendorSymbolEx(nVendorID, sVendorID, sOTsymbol, sCountry, sExchange, nType, sBaseSymbol)

            VendorSymbol = sSymbol
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErrorString)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorString, False)
        End Try

    End Function
    '----------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    Public Function VendorSymbolEx(ByVal nVendorID As Integer, ByVal sVendorID As String, ByVal sOTsymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nType As ObroVia.enuSymbolType, ByRef sVendorBaseSymbol As String) As String
        Dim sErrorString As String = String.Empty

        Try
            Dim sSymbol As String = ""

            ' Both outputs start as the input, so every early exit returns the OT symbol as both
            ' the vendor symbol and the base symbol.
            sSymbol = sOTsymbol
            sVendorBaseSymbol = sOTsymbol

            If InitDBInternal() = False Then
                VendorSymbolEx = sSymbol
                Exit Function
            End If

            ' A negative ID means only the name was given, so the ID is looked up from it with
            ' bGetName False. For example, ID -1 with a non-empty name has nVendorID filled by the
            ' database. With neither ID nor name there is nothing to map, and the input comes
            ' back.
            If nVendorID < 0 Then
                If sVendorID.Length = 0 Then
                    Call ObroVia.modOTError.Log(" no vendor id/name infor")
                    VendorSymbolEx = sSymbol
                    Exit Function
                End If
                moVendorDB.GetVendorIDAndName(False, sVendorID, nVendorID)
            End If
            If moVendorDB Is Nothing Then
                Call ObroVia.modOTError.Log("Vendor Db is nothing")
                VendorSymbolEx = sSymbol
                Exit Function
            End If
            ' If this is a country specific symbology we can't just use vendor ID, we need
            ' to map it to base symbol first.
            If moVendorDB.CountrySpecificSymbols(nVendorID, sOTsymbol, sCountry, nType, sSymbol) Then
                ' Fills the name from the ID only when it is missing, because the database mapping
                ' below takes both.
                If sVendorID.Length = 0 Then
                    moVendorDB.GetVendorIDAndName(True, sVendorID, nVendorID)
                End If
                ' On a failed mapping, both outputs go back to the OT symbol, so the caller never
                ' gets a half-mapped pair.
                If moVendorDB.VendorSymbol(nVendorID, sVendorID, sOTsymbol, sCountry, sExchange, nType, sVendorBaseSymbol, sSymbol) = False Then
                    sSymbol = sOTsymbol
                    sVendorBaseSymbol = sOTsymbol
                End If
            End If

            ' When CountrySpecificSymbols returned False, no vendor mapping runs, and the result
            ' is whatever sSymbol holds after that call; it started as the OT symbol.
            VendorSymbolEx = sSymbol
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErrorString)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorString, False)
        End Try

    End Function
    '----------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    Public Function GalvevanSymbol(ByVal nVendorID As Integer, ByVal sVendorID As String, ByVal sVendorSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nType As ObroVia.enuSymbolType) As String
        Dim sErrorString As String = String.Empty

        Try
            Dim sSymbol As String = ""

            ' Maps in the other direction from VendorSymbolEx, from a vendor symbol back to a
            ' Galvevan symbol; an unopened database returns the vendor symbol as given.
            If InitDBInternal() = False Then
                GalvevanSymbol = sVendorSymbol
                Exit Function
            End If

            ' Same ID resolution as VendorSymbolEx, but through this class's GetVendorIDAndName,
            ' which checks InitDBInternal again. A missing ID and name return without logging.
            If nVendorID < 0 Then
                If sVendorID.Length = 0 Then
                    GalvevanSymbol = sVendorSymbol
                    Exit Function
                End If
                GetVendorIDAndName(False, sVendorID, nVendorID)
            End If

            ' The name is always made available before the database call, unlike VendorSymbolEx,
            ' where that happens only for country-specific symbols.
            If sVendorID.Length = 0 Then
                GetVendorIDAndName(True, sVendorID, nVendorID)
            End If

            ' If the database finds no mapping, the vendor symbol is returned unchanged.
            If moVendorDB.GalvevanSymbol(nVendorID, sVendorID, sVendorSymbol, sCountry, sExchange, nType, sSymbol) = False Then
                sSymbol = sVendorSymbol
            End If

            GalvevanSymbol = sSymbol
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErrorString)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorString, False)
        End Try

    End Function
    '----------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    Public Function ParseForexSymbol(ByVal sOTsymbol As String, ByRef sFirstCurrency As String, ByRef sSecondCurrency As String, ByRef sContributor As String, ByRef sSpot As String) As Boolean
        Dim sErrorString As String = String.Empty

        Try
            ' The outputs are cleared first, so when the database is unavailable the caller gets
            ' empty strings instead of its old values.
            sFirstCurrency = ""
            sSecondCurrency = ""
            sContributor = ""
            sSpot = ""

            If InitDBInternal() = False Then
                ParseForexSymbol = False
                Exit Function
            End If

            ' Returns True only when the database parse succeeds; the four parts come back through
            ' the ByRef arguments.
            If moVendorDB.ParseOTForexSymbol(sOTsymbol, sFirstCurrency, sSecondCurrency, sContributor, sSpot) = False Then
                ParseForexSymbol = False
                Exit Function
            End If

            ParseForexSymbol = True
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErrorString)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorString, False)
        End Try

    End Function
    '----------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    Public Function GalvevanSymbol_Forex(ByVal nVendorID As Integer, ByVal sVendorID As String, ByVal sSymbol As String, ByVal sDefaultContributor As String, ByVal sDefaultContract As String) As String
        Dim sErrorString As String = String.Empty

        Try
            ' Starts as the input, so the early exits return the symbol unchanged.
            Dim sGalvevanSymbol As String = sSymbol

            If InitDBInternal() = False Then
                GalvevanSymbol_Forex = sGalvevanSymbol
                Exit Function
            End If

            If nVendorID < 0 Then
                If sVendorID.Length = 0 Then
                    GalvevanSymbol_Forex = sGalvevanSymbol
                    Exit Function
                End If
                GetVendorIDAndName(False, sVendorID, nVendorID)
            End If

            If sVendorID.Length = 0 Then
                GetVendorIDAndName(True, sVendorID, nVendorID)
            End If

            ' Unlike GalvevanSymbol, the database result is returned as it is, with no fallback to
            ' the input symbol.
            sGalvevanSymbol = moVendorDB.GalvevanSymbol_Forex(nVendorID, sVendorID, sSymbol, sDefaultContributor, sDefaultContract)

            GalvevanSymbol_Forex = sGalvevanSymbol
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErrorString)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorString, False)
        End Try

    End Function
    '----------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    Public Function GetForexContributors(ByRef asCode As String(), ByRef asDescription As String()) As Integer
        Dim sErrorString As String = String.Empty

        Try
            Dim nCount As Integer = 0

            ' If the database cannot be opened, the arrays are left as the caller passed them and
            ' the count is 0.
            If InitDBInternal() = False Then
                GetForexContributors = 0
                Exit Function
            End If

            ' The database fills both arrays through ByRef and reports how many entries it wrote
            ' in nCount, which becomes the return value.
            moVendorDB.GetForexContributors(asCode, asDescription, nCount)

            GetForexContributors = nCount
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErrorString)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorString, False)
        End Try

    End Function
    '----------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    Public Function GetForexSpotForwardRateCodes(ByRef asCode As String(), ByRef asDescription As String()) As Integer
        Dim sErrorString As String = String.Empty

        Try
            Dim nCount As Integer = 0

            ' If the database cannot be opened, the arrays are left untouched and the count is 0.
            If InitDBInternal() = False Then
                GetForexSpotForwardRateCodes = 0
                Exit Function
            End If

            ' Same pattern as GetForexContributors: the arrays are filled by reference and nCount
            ' is returned.
            moVendorDB.GetForexSpotForwardRateCodes(asCode, asDescription, nCount)

            GetForexSpotForwardRateCodes = nCount
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErrorString)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorString, False)
        End Try

    End Function
    '----------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    Public Shared Function GetInstance() As CVendorsUtils
        Dim sErrorString As String = String.Empty

        Try
            ' Creates the shared object on the first call and raises mnid; later calls return the
            ' same object until Dispose clears it.
            If moInstance Is Nothing Then
                moInstance = New CVendorsUtils()
                mnid += 1
            End If
            GetInstance = moInstance
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErrorString)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorString, False)
        End Try

    End Function
    '----------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    Public Function GetInstanceVB60() As CVendorsUtils
        Dim sErrorString As String = String.Empty

        Try
            ' Does the same as GetInstance as an instance member, because COM exposes only
            ' instance members, so COM clients reach the same shared object.
            If moInstance Is Nothing Then
                moInstance = New CVendorsUtils()
                mnid += 1
            End If
            GetInstanceVB60 = moInstance
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErrorString)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorString, False)
        End Try

    End Function
    '----------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub GetVendorIDAndName(ByVal bGetName As Boolean, ByRef sVendorID As String, ByRef nVendorID As Integer)
        Dim sErrorString As String = String.Empty

        Try
            ' If the database is unavailable, this returns quietly and leaves both ByRef arguments
            ' as passed.
            If InitDBInternal() = False Then Exit Sub
            ' As its callers use it, bGetName True fills the name from the ID, and False fills the
            ' ID from the name.
            moVendorDB.GetVendorIDAndName(bGetName, sVendorID, nVendorID)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErrorString)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorString, False)
        End Try
    End Sub
    '----------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    Public Function IsVendorDBEmpty() As Boolean
        Dim sErrorString As String = String.Empty

        Try
            ' Checks only whether a database object exists, not its contents. It is True before
            ' InitDatabase has ever run and after Dispose.
            If moVendorDB Is Nothing Then
                IsVendorDBEmpty = True
                Exit Function
            End If
            IsVendorDBEmpty = False
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sErrorString)
            Call modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sErrorString, False)
        End Try

    End Function
    '----------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    Private Function InitDBInternal() As Boolean
        ' Fast path once InitDatabase has opened the database.
        If mbDBInitialized Then
            InitDBInternal = True
            Exit Function
        End If

        ' With no remembered path there is nothing to open, so lookups fail until InitDatabase has
        ' succeeded once.
        If msPath.Length = 0 Then
            InitDBInternal = False
            Exit Function
        End If

        ' Retries with the remembered path, for example after Dispose closed the database.
        InitDatabase(msPath)

        ' InitDatabase logs filtered exceptions instead of raising them, so a failed retry shows
        ' up only through this flag.
        InitDBInternal = mbDBInitialized

    End Function
    '----------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------

End Class
