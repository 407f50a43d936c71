Option Strict Off
Option Explicit On

' Stand-in for the DAO (Data Access Objects) library of the Access/Jet database engine,
' which can't be had here. It keeps its data in SQLite files.

''' <summary>
''' An open database.
''' </summary>
Public Class Database

End Class
