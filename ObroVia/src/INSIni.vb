''' <summary>
''' Settings store contract that is initialized with a DAO database and a path, then saves and loads
''' typed values by section and item, with each Load call taking a default of its own result type.
''' Further members read and write strings and booleans in a file named by a path, and copy a table
''' from an external database. The Obsolete attribute makes any Visual Basic .NET reference to this
''' interface raise a compiler warning with its message.
''' </summary>
<System.Runtime.InteropServices.Guid("5D2D25D1-460A-4399-8C51-50A9A4D8338E"), Obsolete("Please use CINI directly. INSINI is only meant to be used in VB60!")> _
Public Interface INSINI

    ''' <summary>
    ''' The Save and Load members that follow take no database or path, so Initialize must supply
    ''' both before they are called.
    ''' </summary>
    Sub Initialize(ByVal oDB As DAO.Database, ByVal sPath As String)
    Sub DeleteSection(ByVal sSection As String)
    Sub DeleteItem(ByVal sSection As String, ByVal sItem As String)
    ''' <summary>
    ''' Dispose is declared here as an ordinary member instead of through Inherits IDisposable, so a
    ''' Using block cannot accept a variable typed INSINI.
    ''' </summary>
    Sub Dispose()
    Sub SaveDate(ByVal sSection As String, ByVal sItem As String, ByVal dData As Date)
    Function LoadDate(ByVal sSection As String, ByVal sItem As String, ByVal dDefaultData As Date) As Date
    Sub SaveString(ByVal sSection As String, ByVal sItem As String, ByVal sData As String)
    Function LoadString(ByVal sSection As String, ByVal sItem As String, ByVal sDefaultData As String) As String
    Sub SaveBoolean(ByVal sSection As String, ByVal sItem As String, ByVal bData As Boolean)
    Function LoadBoolean(ByVal sSection As String, ByVal sItem As String, ByVal bDefaultData As Boolean) As Boolean
    Sub SaveLong(ByVal sSection As String, ByVal sItem As String, ByVal nData As Integer)
    Function LoadLong(ByVal sSection As String, ByVal sItem As String, ByVal nDefaultData As Integer) As Integer
    Sub SaveSingle(ByVal sSection As String, ByVal sItem As String, ByVal fData As Single)
    Function LoadSingle(ByVal sSection As String, ByVal sItem As String, ByVal fDefaultData As Single) As Single
    Sub SaveBlob(ByVal sSection As String, ByVal sItem As String, ByVal oBlob As Object)
    ''' <summary>
    ''' Unlike the other Load calls, which take a default of their own type, LoadBlob takes a plain
    ''' Object next to its section and item.
    ''' </summary>
    Function LoadBlob(ByVal sSection As String, ByVal sItem As String, ByVal oBlob As Object) As Object

    Sub SaveStringToIniVB6(ByVal sPath As String, ByVal sSection As String, ByVal sItem As String, ByVal sValue As String)
    Function LoadStringFromIniVB6(ByVal sPath As String, ByVal sSection As String, ByVal sItem As String, ByVal sDefault As String) As String
    Function LoadStringBooleanFromIni(ByVal sPath As String, ByVal sSection As String, ByVal sItem As String, ByVal bDefault As Boolean) As Boolean
    Sub SaveStringBooleanToIni(ByVal sPath As String, ByVal sSection As String, ByVal sItem As String, ByVal bNewValue As Boolean)
    Function CopyTableDataFromExternalDB(ByVal dbDest As DAO.Database, ByVal sTable As String, ByVal sSourceName As String, ByVal sSection As String) As Boolean

End Interface
