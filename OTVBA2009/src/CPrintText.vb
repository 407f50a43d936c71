Option Strict Off
Option Explicit On

Imports System.Drawing.Printing

''' <summary>
''' Prints a text (a script) on as many pages as it needs, each headed by its title and page number.
''' </summary>
Public Class CPrintText

    ''' <summary>
    ''' Together with mnLine and mnPage, this is reset by each Print and carries state from one
    ''' PrintPage call to the next.
    ''' </summary>
    Private masLines() As String
    ''' <summary>
    ''' The index of the next line to print, so each page picks up where the last one stopped.
    ''' </summary>
    Private mnLine As Integer
    Private mnPage As Integer
    Private msTitle As String
    Private msSubTitle As String
    Private moFont As New Font(FontFamily.GenericMonospace, 9)
    Private moHeaderFont As New Font(FontFamily.GenericSansSerif, 10, FontStyle.Bold)

    ''' <summary>
    ''' Asks for the printer (unless tested automatically) and prints sText under sTitle and sSubTitle.
    ''' False when the user cancels.
    ''' </summary>
    Public Function Print(ByVal sTitle As String, ByVal sSubTitle As String, ByVal sText As String) As Boolean
        Using oDocument As New PrintDocument
            msTitle = sTitle
            msSubTitle = sSubTitle
            ' CRLF is turned into LF before splitting. An empty text still yields one empty line,
            ' so one headed page is printed.
            masLines = sText.Replace(vbCrLf, vbLf).Split(CChar(vbLf))
            mnLine = 0
            mnPage = 0
            oDocument.DocumentName = sTitle
            AddHandler oDocument.PrintPage, AddressOf PrintPage
            If Not ObroVia.modMain.gbAutoTesting Then
                Using oDialog As New PrintDialog
                    oDialog.Document = oDocument
                    oDialog.UseEXDialog = True
                    ' Returning here disposes the document without printing.
                    If oDialog.ShowDialog() <> DialogResult.OK Then Return False
                End Using
            End If
            ' This raises PrintPage again as long as the handler sets HasMorePages.
            oDocument.Print()
        End Using
        Return True
    End Function

    Private Sub PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Dim fY As Single = e.MarginBounds.Top
        Dim fLineHeight As Single = moFont.GetHeight(e.Graphics)
        Dim oFormat As New StringFormat With {.Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}

        mnPage += 1
        e.Graphics.DrawString(msTitle & If(String.IsNullOrEmpty(msSubTitle), "", " - " & msSubTitle), moHeaderFont, Brushes.Black, e.MarginBounds.Left, fY)
        e.Graphics.DrawString(CStr(mnPage), moHeaderFont, Brushes.Black, e.MarginBounds.Right - e.Graphics.MeasureString(CStr(mnPage), moHeaderFont).Width, fY)
        ' The body starts two header-line heights below the top margin.
        fY += moHeaderFont.GetHeight(e.Graphics) * 2
        ' A line is drawn only if it fits completely above the bottom margin.
        Do While mnLine < masLines.Length AndAlso fY + fLineHeight <= e.MarginBounds.Bottom
            ' Tabs become four spaces. NoWrap with ellipsis trimming keeps each source line to one
            ' row.
            e.Graphics.DrawString(masLines(mnLine).Replace(vbTab, "    "), moFont, Brushes.Black, New RectangleF(e.MarginBounds.Left, fY, e.MarginBounds.Width, fLineHeight), oFormat)
            fY += fLineHeight
            mnLine += 1
        Loop
        e.HasMorePages = mnLine < masLines.Length
    End Sub

End Class
