Option Strict On
Option Explicit On

Imports System.IO
Imports ObroVia

''' <summary>
''' Base of the binary settings of a line-shaped drawing: a header (version and graph type) and the
''' line's two points, colour, style, width and extensions, followed by the derived class's fields.
''' A record's length depends on its version: mnStructLen for the current one, or the length a
''' derived class registers for an older version in mcolVersionAndLength. Older records are read in
''' their own layout and then brought to the current one by ConvertSettings.
''' </summary>
Friend MustInherit Class CDrawSettingsLineBase

    ''' <summary>
    ''' Version and graph type, two Int16 values.
    ''' </summary>
    Private Const HEADER_LENGTH As Integer = 4
    ''' <summary>
    ''' The line's fields: two OLE dates (8 bytes each), two Single values, an Integer colour and
    ''' four Int16 values. Derived classes count these bytes after MyBase.FromBinary.
    ''' </summary>
    Private Const LINE_LENGTH As Integer = 36

    Protected mnVersion As Short
    Protected mnStructLen As Short
    Protected mnGraphType As enuGraphType
    ''' <summary>
    ''' Record length of each older version whose length differs from the current one.
    ''' </summary>
    Protected mcolVersionAndLength As New Dictionary(Of Short, Integer)
    ''' <summary>
    ''' Bytes consumed so far by FromBinary, compared with mnStructLen to tell which fields the
    ''' record holds.
    ''' </summary>
    Protected nLenRead As Integer

    Friend dStartDate As Date
    Friend fStartValue As Single
    Friend dEndDate As Date
    Friend fEndValue As Single
    Friend lColor As Integer
    Friend nLineStyle As Short
    Friend nLineWidth As Short
    Friend bExtendLeft As Boolean
    Friend bExtendRight As Boolean

    Protected Sub New()
        mnStructLen = CShort(HEADER_LENGTH + LINE_LENGTH)
        nLineWidth = 1
    End Sub

    Friend ReadOnly Property Version() As Short
        Get
            Return mnVersion
        End Get
    End Property

    Friend ReadOnly Property GraphType() As enuGraphType
        Get
            Return mnGraphType
        End Get
    End Property

    ''' <summary>
    ''' The settings as a record of the current version.
    ''' </summary>
    Friend Function ToBytes() As Byte()
        Using oStream As New MemoryStream, oWriter As New BinaryWriter(oStream)
            ToBinary(oWriter)
            oWriter.Flush()
            Return oStream.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' Reads a record of any known version and converts it to the current one. Returns False when
    ''' the record is of a graph type these settings do not hold.
    ''' </summary>
    Friend Function FromBytes(ByVal abData() As Byte) As Boolean
        Dim nCurrentLen As Short = mnStructLen
        Using oReader As New BinaryReader(New MemoryStream(abData))
            FromBinary(oReader)
        End Using
        ConvertSettings()
        mnStructLen = nCurrentLen
        Return CheckGraphType()
    End Function

    Protected Overridable Sub FromBinary(ByVal oReader As BinaryReader)
        mnVersion = oReader.ReadInt16()
        mnGraphType = CType(oReader.ReadInt16(), enuGraphType)
        If mcolVersionAndLength.ContainsKey(mnVersion) Then mnStructLen = CShort(mcolVersionAndLength(mnVersion))
        nLenRead = HEADER_LENGTH

        dStartDate = Date.FromOADate(oReader.ReadDouble())
        fStartValue = oReader.ReadSingle()
        dEndDate = Date.FromOADate(oReader.ReadDouble())
        fEndValue = oReader.ReadSingle()
        lColor = oReader.ReadInt32()
        nLineStyle = oReader.ReadInt16()
        nLineWidth = oReader.ReadInt16()
        bExtendLeft = CBool(oReader.ReadInt16())
        bExtendRight = CBool(oReader.ReadInt16())
    End Sub

    Protected Overridable Sub ToBinary(ByVal oWriter As BinaryWriter)
        oWriter.Write(mnVersion)
        oWriter.Write(CShort(mnGraphType))

        oWriter.Write(dStartDate.ToOADate())
        oWriter.Write(fStartValue)
        oWriter.Write(dEndDate.ToOADate())
        oWriter.Write(fEndValue)
        oWriter.Write(lColor)
        oWriter.Write(nLineStyle)
        oWriter.Write(nLineWidth)
        oWriter.Write(CShort(bExtendLeft))
        oWriter.Write(CShort(bExtendRight))
    End Sub

    ''' <summary>
    ''' Brings fields read from an older version to the current layout and sets mnVersion to it.
    ''' </summary>
    Protected MustOverride Sub ConvertSettings()

    Protected MustOverride Function CheckGraphType() As Boolean

End Class
