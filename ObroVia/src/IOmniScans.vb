' Builds SQL text for analyzed symbols. Two variants read from a DAO Database passed in, the
' positions variant takes no database, and GetListFilter returns a filter for one list ID while
' reporting ByRef whether the list is static and whether it exists.
Option Strict Off
Option Explicit On

Imports stdole
Imports DAO
Imports System.Runtime.InteropServices
<Guid("083A6D59-E94B-4FF0-803B-317A7F1AB856")> Public Interface IOmniScans

    Function GetStaticListsAnalyzedSQL(ByVal dbProfile As Database) As String

    Function GetScanListsAnalyzedSQL(ByVal dbProfile As Database) As String

    Function GetPositionsAnalyzedSQL() As String

    Function GetListFilter(ByVal sListID As String, ByVal bAnalyzedOnly As Boolean, ByRef bStaticList As Boolean, ByRef bListExists As Boolean) As String

End Interface
