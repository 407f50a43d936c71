Imports Xunit

Public Class ObroViaTests

    <Fact>
    Public Sub TLFillsArgumentsAndLineBreaks()
        Assert.Equal("3 of 10" & vbNewLine, ObroVia.TL("%1 of %2\n", 3, 10))
    End Sub

End Class
