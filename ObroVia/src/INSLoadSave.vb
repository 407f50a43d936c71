Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices

''' <summary>
''' A store of price bars. LoadData fills the arrays and returns the number of bars; SaveData
''' writes the last nNumBarsToSave of nNumRec bars. A ReadOnly store is never saved to.
''' </summary>
<Guid(INSLoadSaveGUID)> _
Public Interface INSLoadSave

    ReadOnly Property [ReadOnly]() As Boolean

    Function LoadData(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, _
                      ByVal sDataPath As String, ByVal nProfileMode As enuProfileMode, ByVal nNumRecsToLoad As Integer, ByVal dMakeDate As Date, _
                      ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef adDate() As Date, ByRef afOpen() As Single, _
                      ByRef afHigh() As Single, ByRef afLow() As Single, ByRef afClose() As Single, ByRef afVolume() As Single, _
                      ByRef afOpenInt() As Single, ByRef dLastUpdated As Date) As Integer

    Sub SaveData(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, _
                 ByVal sFileName As String, ByVal sDataPath As String, ByVal nProfileMode As enuProfileMode, ByVal nPeriodicity As enuPeriodicity, _
                 ByVal nCompression As Short, ByVal bAppend As Boolean, ByVal nNumRec As Integer, ByVal adDate() As Date, ByVal afOpen() As Single, _
                 ByVal afHigh() As Single, ByVal afLow() As Single, ByVal afClose() As Single, ByVal afVolume() As Single, _
                 ByVal afOpenInt() As Single, ByVal nNumBarsToSave As Integer)

End Interface
