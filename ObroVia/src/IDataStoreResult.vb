' Declares a result record identified by symbol, periodicity, compression and an Id, which it can
' write out and read back in binary form.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices

<Guid("DD13216B-404D-4731-BE51-3398A9562475")> _
Public Interface IDataStoreResult

#Region "Properties"

    ReadOnly Property Symbol As String
    ReadOnly Property Country As String
    ReadOnly Property Exchange As String
    ReadOnly Property SymbolType As enuSymbolType
    ReadOnly Property Periodicity As enuPeriodicity
    ReadOnly Property Compression As Integer
    ReadOnly Property Id As String

#End Region

#Region "Methods"

    ''' <summary>
    ''' BinaryReader reads fields only in the order BinaryWriter wrote them, so FromBinary must read
    ''' in exactly the order ToBinary writes.
    ''' </summary>
    Sub ToBinary(ByVal oWriter As System.IO.BinaryWriter)

    Sub FromBinary(ByVal oBin As System.IO.BinaryReader)

#End Region

End Interface
