Imports System.IO
Imports Xunit
Imports ObroVia
Imports OTGraphs2009

Public Class GraphsTests

    <Fact>
    Public Sub TrendlineSettingsOfVersion3AreReadBack()
        ' The fields set cover a date, a float, an integer, a flag, a short and a string, so the
        ' round trip checks each kind.
        Dim oSaved As New CDrawSettingsTrendline
        oSaved.dStartDate = New Date(2009, 3, 2)
        oSaved.fEndValue = 12.5F
        oSaved.lTag = 7
        oSaved.bAlert = True
        oSaved.nCompression = 15
        oSaved.sTemplate = "Gold"

        Dim oRead As New CDrawSettingsTrendline
        ' FromBytes returns True when the record is read, and a record written by ToBytes carries
        ' version 3.
        Assert.True(oRead.FromBytes(oSaved.ToBytes()))

        Assert.Equal(3S, oRead.Version)
        Assert.Equal(New Date(2009, 3, 2), oRead.dStartDate)
        Assert.Equal(12.5F, oRead.fEndValue)
        Assert.Equal(7, oRead.lTag)
        Assert.True(oRead.bAlert)
        Assert.Equal(15S, oRead.nCompression)
        Assert.Equal("Gold", oRead.sTemplate)
    End Sub

    <Fact>
    Public Sub TrendlineRecordOfVersion1Converts()
        ' A version-1 record: the current layout with an empty template, but its compression slot
        ' held no compression yet.
        Dim oStream As New MemoryStream
        Dim oWriter As New BinaryWriter(oStream)
        ' The record starts with the version and the graph type as Shorts, then each point as an
        ' OLE Automation date (a Double) and a Single value.
        oWriter.Write(1S)
        oWriter.Write(CShort(enuGraphType.eTrendLine))
        oWriter.Write(New Date(2009, 3, 2).ToOADate()) : oWriter.Write(10.0F)
        oWriter.Write(New Date(2009, 3, 9).ToOADate()) : oWriter.Write(11.0F)
        ' &HFF is an Integer literal, so four bytes are written; every write must match its
        ' field's size, or all later fields are read shifted.
        oWriter.Write(&HFF) : oWriter.Write(0S) : oWriter.Write(1S) : oWriter.Write(0S) : oWriter.Write(0S)
        oWriter.Write(CByte(1)) : oWriter.Write(CByte(0)) : oWriter.Write(0S) : oWriter.Write(5)
        oWriter.Write(0S) : oWriter.Write(0S) : oWriter.Write(-1S) : oWriter.Write(99S)
        ' BinaryWriter writes the empty template as a length prefix of zero.
        oWriter.Write("")

        Dim oRead As New CDrawSettingsTrendline
        ' Reading upgrades the version-1 record: it reports version 3 and compression 0, while tag
        ' 5, the end value 11 and the enabled flag are kept.
        Assert.True(oRead.FromBytes(oStream.ToArray()))

        Assert.Equal(3S, oRead.Version)
        Assert.Equal(0S, oRead.nCompression)
        Assert.Equal(5, oRead.lTag)
        Assert.Equal(11.0F, oRead.fEndValue)
        Assert.True(oRead.bEnabled)
    End Sub

End Class
