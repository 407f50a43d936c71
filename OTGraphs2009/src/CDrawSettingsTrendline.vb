' Holds settings for trendline-type drawings and converts them to and from a binary record that
' follows the base line settings. The constructor adds this class's bytes to the record length,
' and FromBinary and ToBinary use the same field order. ConvertSettings then brings older versions
' up to the current one.
Option Strict On
Option Explicit On

Imports ObroVia

Friend Class CDrawSettingsTrendline
    Inherits CDrawSettingsLineBase

    Private Const VERSION_1 As Short = 1
    Private Const VERSION_2 As Short = 2
    Private Const CURRENT_VERSION As Short = 3

    Friend nRealLine As Byte
    Friend nChartZone As Byte
    Friend lTag As Integer
    Friend bAlert As Boolean
    Friend nPeriod As Byte
    Friend bEnabled As Boolean
    Friend nCompression As Short
    Friend sTemplate As String


    Public Sub New()
        MyBase.New()
        ' The 17 bytes are 1+1+2 padding+4+2+2+2+2 for the fixed fields, plus the one-byte length
        ' prefix that BinaryWriter writes for an empty template string.
        mnStructLen = CShort(mnStructLen + LENGTH2)
        mnGraphType = enuGraphType.eTrendLine
        bAlert = False
        lTag = -1
        mnVersion = CURRENT_VERSION
        sTemplate = ""

        ' A version-2 record has the same layout minus that template byte.
        mcolVersionAndLength.Add(VERSION_2, mnStructLen - 1)
    End Sub

    Private Const LENGTH2 As Integer = 17

    '----------------------------------------- From Binary -----------------------------------------
    Protected Overrides Sub FromBinary(ByVal oReader As System.IO.BinaryReader)
        MyBase.FromBinary(oReader)
        nLenRead += 36

        nRealLine = oReader.ReadByte()
        nChartZone = oReader.ReadByte()
        oReader.ReadInt16() 'empty
        lTag = oReader.ReadInt32()
        ' Flags are stored as Int16, so any nonzero value reads as True; ToBinary writes True as
        ' -1.
        bAlert = CBool(oReader.ReadInt16())
        nPeriod = CByte(oReader.ReadInt16())
        bEnabled = CBool(oReader.ReadInt16())
        nCompression = oReader.ReadInt16()
        nLenRead += 16

        ' A record that ends before the template carries no string, so sTemplate keeps its empty
        ' default.
        If nLenRead < mnStructLen Then
            sTemplate = oReader.ReadString()
        End If
    End Sub

    '----------------------------------------- ToBinary -----------------------------------------
    Protected Overrides Sub ToBinary(ByVal oWriter As System.IO.BinaryWriter)
        MyBase.ToBinary(oWriter)

        oWriter.Write(nRealLine)
        oWriter.Write(nChartZone)
        oWriter.Write(CShort(0)) 'empty - this is precisely for padding
        oWriter.Write(lTag)
        oWriter.Write(CShort(bAlert))
        oWriter.Write(CShort(nPeriod))
        oWriter.Write(CShort(bEnabled))
        oWriter.Write(nCompression)
        oWriter.Write(sTemplate)
    End Sub

    '----------------------------------------- ConvertSettings -----------------------------------------
    Protected Overrides Sub ConvertSettings()
        'Version 1
        If mnVersion = VERSION_1 Then
            ' Version-1 records had no compression value.
            nCompression = 0
        End If

        'Version 2
        If mnVersion = VERSION_2 Then
            sTemplate = ""
        End If

        mnVersion = CURRENT_VERSION
    End Sub

    '----------------------------------------- CheckGraphType -----------------------------------------
    Protected Overrides Function CheckGraphType() As Boolean
        Return (mnGraphType = enuGraphType.eTrendLine) Or (mnGraphType = enuGraphType.eBollingerBands) Or _
        (mnGraphType = enuGraphType.eEnvelope) Or (mnGraphType = enuGraphType.ePraboleBands)
    End Function

    '----------------------------------------- UpdateStructLen -----------------------------------------
    Friend Sub UpdateStructLen()
        ' Uses the real serialized size, which grows with the template's length.
        mnStructLen = CShort(ToBytes().Length)
    End Sub
End Class
