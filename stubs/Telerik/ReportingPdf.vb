' Stand-in for Telerik Reporting (not served here): only what this project's files call. PDF writer of the plain report layout, through iTextSharp.
Imports PdfText = iTextSharp.text
Imports iTextSharp.text.pdf

Namespace Telerik.Reporting.Processing

    Friend Module PlainPdfRenderer

        Private Const UnicodeFontFile As String = "/usr/share/fonts/truetype/dejavu/DejaVuSans.ttf"
        Private Const UnicodeBoldFontFile As String = "/usr/share/fonts/truetype/dejavu/DejaVuSans-Bold.ttf"

        ''' <summary>Helvetica (not embedded) for Latin text; an embedded Unicode font where the text needs it and embedding is allowed.</summary>
        Friend Function Render(ByVal reports As List(Of PlainReport), ByVal embedFonts As Boolean) As Byte()
            Dim needsUnicode As Boolean = reports.Any(Function(pr) pr.Lines.Any(Function(l) l.Any(Function(c) c.Text.Any(Function(ch) AscW(ch) > 255))))
            Dim regular, bold As BaseFont
            If needsUnicode AndAlso embedFonts AndAlso File.Exists(UnicodeFontFile) Then
                regular = BaseFont.CreateFont(UnicodeFontFile, BaseFont.IDENTITY_H, BaseFont.EMBEDDED)
                bold = If(File.Exists(UnicodeBoldFontFile), BaseFont.CreateFont(UnicodeBoldFontFile, BaseFont.IDENTITY_H, BaseFont.EMBEDDED), regular)
            Else
                regular = BaseFont.CreateFont(BaseFont.HELVETICA, BaseFont.CP1252, BaseFont.NOT_EMBEDDED)
                bold = BaseFont.CreateFont(BaseFont.HELVETICA_BOLD, BaseFont.CP1252, BaseFont.NOT_EMBEDDED)
            End If

            Using ms As New MemoryStream
                Dim first As PlainReport = If(reports.FirstOrDefault, New PlainReport With {.PageWidthPt = 595, .PageHeightPt = 842})
                Dim doc As New PdfText.Document(New PdfText.Rectangle(first.PageWidthPt, first.PageHeightPt), first.MarginLeftPt, first.MarginRightPt, first.MarginTopPt, first.MarginBottomPt)
                Dim writer As PdfWriter = PdfWriter.GetInstance(doc, ms)
                writer.CloseStream = False
                If first.Title.Length > 0 Then doc.AddTitle(first.Title)
                doc.Open()
                Dim isFirst As Boolean = True
                For Each pr As PlainReport In reports
                    If Not isFirst Then
                        doc.SetPageSize(New PdfText.Rectangle(pr.PageWidthPt, pr.PageHeightPt))
                        doc.SetMargins(pr.MarginLeftPt, pr.MarginRightPt, pr.MarginTopPt, pr.MarginBottomPt)
                        doc.NewPage()
                    End If
                    isFirst = False
                    ' Each line becomes one flowing paragraph with its cells joined by three
                    ' spaces, so item positions and sizes are lost. Telerik places every item at
                    ' its layout position.
                    For Each line As PlainCell() In pr.Lines
                        Dim p As New PdfText.Paragraph()
                        Dim firstCell As Boolean = True
                        For Each c As PlainCell In line
                            Dim f As New PdfText.Font(If(c.Bold, bold, regular), c.SizePt)
                            p.Add(New PdfText.Chunk(If(firstCell, "", "   ") & c.Text, f))
                            firstCell = False
                        Next
                        If line.Length = 0 Then p.Add(New PdfText.Chunk(" "))
                        doc.Add(p)
                    Next
                Next
                ' A document needs some content to have a page.
                If reports.All(Function(pr) pr.Lines.Count = 0) Then doc.Add(New PdfText.Paragraph(" "))
                doc.Close()
                Return ms.ToArray
            End Using
        End Function
    End Module

End Namespace
