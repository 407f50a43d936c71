Imports System.Security.Cryptography
Imports BradaTia.modAppUtils

''' <summary>
''' What the data feed's connections share: the commands and modes of the OmniData protocol and the
''' values a login sends.
''' </summary>
Public Module modCommDataFeed

    Public Const OMNIDATA_PROTOCOL_VERSION As Integer = 1

    ''' <summary>
    ''' Key and vector of the TripleDES that login names and passwords travel in.
    ''' </summary>
    Private ReadOnly mabKey() As Byte = System.Text.Encoding.ASCII.GetBytes("OmniData-Login-Key-2009!")
    Private ReadOnly mabIV() As Byte = System.Text.Encoding.ASCII.GetBytes("OmniData")

    Public Enum enuEODDataMode As Byte
        enuSymbol = 0
    End Enum

    Public Enum enuDataCommand As Byte
        enuLogin = 1
        enuLogout = 2
        enuKeepAlive = 3
        enuNotification = 4
        enuErrorResp = 5
        enuHistoryReq = 6
        enuQuoteReq = 7
        enuDataUpdate = 8
        enuSubscriptionsUpdate = 9
    End Enum

    Public Function EncryptTripleDES(ByVal sText As String) As Byte()
        Using oDES As New TripleDESCryptoServiceProvider()
            Dim abText() As Byte = System.Text.Encoding.UTF8.GetBytes(sText)
            Return oDES.CreateEncryptor(mabKey, mabIV).TransformFinalBlock(abText, 0, abText.Length)
        End Using
    End Function

    Public Function GetEXEVersion() As String
        Dim oEntry As Reflection.Assembly = Reflection.Assembly.GetEntryAssembly()
        Return If(oEntry Is Nothing, GetAssemblyVersion(), oEntry.GetName().Version.ToString())
    End Function

    Public Function GetAssemblyVersion() As String
        Return GetType(modCommDataFeed).Assembly.GetName().Version.ToString()
    End Function

    ''' <summary>
    ''' The name of a symbol type's list, as the download log shows it.
    ''' </summary>
    Public Function SymbolTypeToListEx(ByVal nType As enuSymbolType) As String
        Return nType.ToString()
    End Function

    ''' <summary>
    ''' Sets the paths the feed reads its settings from (the program's folder, its Database folder and
    ''' the feed's INI file there), and with bOpenTranslation opens the vendor symbol table. Paths
    ''' already set stay unless bReset is True.
    ''' </summary>
    Public Sub InitializeGlobals(ByVal bReset As Boolean, ByVal bOpenTranslation As Boolean)
        If bReset OrElse String.IsNullOrEmpty(gsRootPath) Then
            gsRootPath = AppPath()
            gsPath = gsRootPath & "\Database"
            gsNirvanaINI = gsPath & "\Nirvana.ini"
        End If
        If bOpenTranslation AndAlso moTranslation Is Nothing Then
            moTranslation = OTVendorUtils2009.CVendorsUtils.GetInstance()
            moTranslation.InitDatabase(gsRootPath & VENDORSDATABASE)
        End If
    End Sub

End Module
