' Declares entry points in two native DLLs, loaded by the relative "Dlls\" paths given. The first
' pair converts between Single and a byte buffer in the format the aliases handle. The second pair
' moves bar data between a blob and separate date, price, volume and open-interest arrays, all
' passed as Object.
Option Strict On
Option Explicit On

Friend Module modDLL

       '--------------------------------------------------------------------------------
       ' Declarations

       Friend Const VOTING_ENG_NAMESPACE As String = "OTVotingEngine2009"

       '--------------------------------------------------------------------------------
       ' Nirvana Functions

       Public Declare Function ConvertMSBin2Float Lib "Dlls\OTMain2009.dll" Alias "CVSByteArray" (ByRef nData As Byte) As Single

       ''' <summary>
       ''' Passing a Byte ByRef hands over the address of that byte, so callers pass the first
       ''' element of a byte array and the native code reads or writes from there.
       ''' </summary>
       Public Declare Sub ConvertFloat2MSBin Lib "Dlls\OTMain2009.dll" Alias "MKSByteArray" (ByVal fX As Single, ByRef abData As Byte)

       '--------------------------------------------------------------------------------
       ' BLOB Array Functions

       Public Declare Function ConvertBlobToArray Lib "Dlls\OTUtil2009.dll" (
       ByRef vatBlob As Object,
       ByRef adDate As Object,
       ByRef afOpen As Object,
       ByRef afHigh As Object,
       ByRef afLow As Object,
       ByRef afClose As Object,
       ByRef afVolume As Object,
       ByRef afOpenInt As Object) As Integer

       ''' <summary>
       ''' Unlike ConvertBlobToArray, the record count goes in by value, so the arrays passed must
       ''' hold at least that many entries.
       ''' </summary>
       Public Declare Function ConvertArrayToBlob Lib "Dlls\OTUtil2009.dll" (
       ByRef vatBlob As Object,
       ByVal lNumRec As Integer,
       ByRef adDate As Object,
       ByRef afOpen As Object,
       ByRef afHigh As Object,
       ByRef afLow As Object,
       ByRef afClose As Object,
       ByRef afVolume As Object,
       ByRef afOpenInt As Object) As Integer

End Module
