Option Strict Off
Option Explicit On

''' <summary>
''' The library's settings: the program's CIni, with a typed LoadData for each kind of default
''' that this library reads under Option Strict On.
''' </summary>
<ComClass(CIniClassId, CIniInterfaceId)> _
Public Class CIni
  Inherits BradaTia.CIni

  Public Sub New(ByVal sDatabasePath As String, ByVal sTable As String)
    MyBase.New(sDatabasePath, sTable)
  End Sub

  Public Overloads Function LoadData(ByVal sSection As String, ByVal sKey As String, ByVal nDefault As Integer) As Integer
    Return MyBase.LoadData(sSection, sKey, nDefault)
  End Function

  Public Overloads Function LoadData(ByVal sSection As String, ByVal sKey As String, ByVal fDefault As Single) As Single
    Return MyBase.LoadData(sSection, sKey, fDefault)
  End Function

  Public Overloads Function LoadData(ByVal sSection As String, ByVal sKey As String, ByVal bDefault As Boolean) As Boolean
    Return MyBase.LoadData(sSection, sKey, bDefault)
  End Function

  Public Overloads Function LoadData(ByVal sSection As String, ByVal sKey As String, ByVal sDefault As String) As String
    Return MyBase.LoadData(sSection, sKey, sDefault)
  End Function

End Class
