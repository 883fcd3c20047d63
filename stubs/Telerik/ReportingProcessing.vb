' Stand-in for Telerik Reporting (not served here): only what this project's files call. The processor renders a report plainly: its visible text items and its filtered, sorted DataSource rows.
Imports Telerik.Reporting.Drawing

Namespace Telerik.Reporting.Processing

    ''' <summary>
    ''' Carries only the bytes and the extension. Telerik's result also reports the MIME type, the
    ''' document name and any processing errors.
    ''' </summary>
    Public Class RenderingResult
        Public Property DocumentBytes As Byte()
        Public Property Extension As String
    End Class

    ''' <summary>The processing instance of an HtmlTextBox handed to ItemDataBinding handlers.</summary>
    Public Class HtmlTextBox
        Public Property Value As Object

        ''' <summary>
        ''' The definition argument is not kept, so handlers cannot reach the report item from this
        ''' instance. In Telerik the processing item exposes it as ItemDefinition.
        ''' </summary>
        Friend Sub New(ByVal definition As Global.Telerik.Reporting.HtmlTextBox, ByVal value As Object)
            Me.Value = value
        End Sub

        ''' <summary>True when the text parses as XHTML (well-formed markup).</summary>
        Public Function IsValidXhtml(ByVal value As String) As Boolean
            Try
                Dim doc As New System.Xml.XmlDocument
                doc.LoadXml("<root>" & value & "</root>")
                Return True
            Catch ex As System.Xml.XmlException
                Return False
            End Try
        End Function
    End Class

    ''' <summary>RenderReport with "PDF", "XLS" (SpreadsheetML), "RTF" or "IMAGE" (multi-page TIFF).</summary>
    Public Class ReportProcessor
        ''' <summary>
        ''' Device information is read only for the PDF font-embedding key, and every other key is
        ''' ignored for every format. Telerik's renderers take their own settings from it.
        ''' </summary>
        Public Function RenderReport(ByVal format As String, ByVal reportDocument As Global.Telerik.Reporting.IReportDocument, ByVal deviceInfo As Hashtable) As RenderingResult
            Dim reports As List(Of PlainReport) = PlainLayout.Build(reportDocument)
            Dim result As New RenderingResult
            Select Case format.ToUpperInvariant
                Case "PDF"
                    Dim embed As Boolean = deviceInfo Is Nothing OrElse Not String.Equals(Convert.ToString(deviceInfo("FontEmbedding")), "None", StringComparison.OrdinalIgnoreCase)
                    result.DocumentBytes = PlainPdfRenderer.Render(reports, embed)
                    result.Extension = "pdf"
                ' This stub writes SpreadsheetML XML under the xls extension, whereas Telerik's
                ' XLS renderer produces a binary Excel 97-2003 workbook.
                Case "XLS"
                    result.DocumentBytes = PlainRenderers.RenderSpreadsheetML(reports)
                    result.Extension = "xls"
                Case "RTF"
                    result.DocumentBytes = PlainRenderers.RenderRtf(reports)
                    result.Extension = "rtf"
                ' The output here is always a multi-page TIFF, whereas Telerik's IMAGE renderer
                ' can write other image formats chosen through its OutputFormat device-info key.
                Case "IMAGE"
                    result.DocumentBytes = PlainRenderers.RenderTiff(reports)
                    result.Extension = "tif"
                Case Else
                    Throw New ArgumentException("Unknown rendering format: " & format, "format")
            End Select
            Return result
        End Function
    End Class

    Friend Class PlainCell
        Public Value As Object
        Public Bold As Boolean
        Public SizePt As Single = 9

        Public ReadOnly Property Text As String
            Get
                If Value Is Nothing OrElse IsDBNull(Value) Then Return ""
                If TypeOf Value Is Date Then
                    Dim d As Date = CDate(Value)
                    Return If(d.TimeOfDay = TimeSpan.Zero, d.ToShortDateString, d.ToString)
                End If
                Return Convert.ToString(Value)
            End Get
        End Property
    End Class

    Friend Class PlainReport
        Public Title As String = ""
        Public PageWidthPt, PageHeightPt, MarginLeftPt, MarginRightPt, MarginTopPt, MarginBottomPt As Single
        Public Lines As New List(Of PlainCell())

        Public Function LineText(ByVal line As PlainCell()) As String
            Return String.Join(vbTab, line.Select(Function(c) c.Text))
        End Function
    End Class

    ''' <summary>Lays a report out as lines: section by section, detail sections once per data row.</summary>
    Friend Module PlainLayout

        Friend Function Build(ByVal doc As Global.Telerik.Reporting.IReportDocument) As List(Of PlainReport)
            Dim list As New List(Of PlainReport)
            If TypeOf doc Is ReportBook Then
                For Each r As Report In CType(doc, ReportBook).Reports
                    list.Add(BuildReport(r))
                Next
            ElseIf TypeOf doc Is Report Then
                list.Add(BuildReport(CType(doc, Report)))
            End If
            Return list
        End Function

        Friend Function ToText(ByVal doc As Global.Telerik.Reporting.IReportDocument) As String
            Dim sb As New Text.StringBuilder
            For Each pr As PlainReport In Build(doc)
                If sb.Length > 0 Then sb.AppendLine().AppendLine(New String("-"c, 40)).AppendLine()
                For Each line As PlainCell() In pr.Lines
                    sb.AppendLine(pr.LineText(line))
                Next
            Next
            Return sb.ToString
        End Function

        Private Function Rank(ByVal s As ReportSectionBase) As Integer
            If TypeOf s Is ReportHeaderSection Then Return 0
            If TypeOf s Is PageHeaderSection Then Return 1
            If TypeOf s Is GroupHeaderSection Then Return 2
            If TypeOf s Is DetailSection Then Return 3
            If TypeOf s Is GroupFooterSection Then Return 4
            If TypeOf s Is ReportFooterSection Then Return 5
            If TypeOf s Is PageFooterSection Then Return 6
            Return 3
        End Function

        ''' <summary>
        ''' Only the paper size and margins shape the page in this stub. Report.Width, section
        ''' heights, item sizes and Dock are not used, although Telerik lays items out by them.
        ''' </summary>
        Private Function BuildReport(ByVal r As Report) As PlainReport
            Dim pr As New PlainReport
            pr.Title = r.DocumentName
            Dim ps As Global.Telerik.Reporting.PageSettings = r.PageSettings
            pr.PageWidthPt = CSng(ps.PaperSize.Width.Points)
            pr.PageHeightPt = CSng(ps.PaperSize.Height.Points)
            If pr.PageWidthPt <= 0 Then pr.PageWidthPt = 595
            If pr.PageHeightPt <= 0 Then pr.PageHeightPt = 842
            pr.MarginLeftPt = CSng(ps.Margins.Left.Points)
            pr.MarginRightPt = CSng(ps.Margins.Right.Points)
            pr.MarginTopPt = CSng(ps.Margins.Top.Points)
            pr.MarginBottomPt = CSng(ps.Margins.Bottom.Points)

            Dim rows As List(Of DataRow) = Data.ReportDataEngine.GetRows(r.DataSource, r.Filters, r.Sorting)
            Dim firstRow As DataRow = rows.FirstOrDefault

            Dim sections As List(Of ReportSectionBase) = r.Items.OfType(Of ReportSectionBase).Select(Function(s, i) New With {s, i}) _
                .OrderBy(Function(x) Rank(x.s)).ThenBy(Function(x) x.i).Select(Function(x) x.s).ToList
            Dim hasDetail As Boolean = sections.Any(Function(s) TypeOf s Is DetailSection)
            Dim rawDone As Boolean = False

            For Each s As ReportSectionBase In sections
                ' When the report has no detail section, this stub lists every column of every
                ' data row under a bold line of column names. The list goes just before the first
                ' section ranked after detail, or at the end if there is none. Telerik prints no
                ' data rows without a detail section.
                If Not hasDetail AndAlso Not rawDone AndAlso Rank(s) > 3 Then AddRawRows(pr, rows) : rawDone = True
                If Not s.Visible Then Continue For
                Dim items As New List(Of ReportItem)
                CollectTextItems(s, items)
                If TypeOf s Is DetailSection Then
                    ' A detail section with no visible text items also falls back to the raw
                    ' column dump here, where Telerik would not print the raw data.
                    If items.Count = 0 Then
                        AddRawRows(pr, rows)
                    Else
                        For Each row As DataRow In rows
                            pr.Lines.Add(items.Select(Function(i) MakeCell(i, row)).ToArray)
                        Next
                    End If
                ElseIf items.Count > 0 Then
                    pr.Lines.Add(items.Select(Function(i) MakeCell(i, firstRow)).ToArray)
                End If
            Next
            If Not hasDetail AndAlso Not rawDone Then AddRawRows(pr, rows)
            Return pr
        End Function

        ''' <summary>A header line of column names, then one line per row with every column.</summary>
        Private Sub AddRawRows(ByVal pr As PlainReport, ByVal rows As List(Of DataRow))
            If rows.Count = 0 Then Return
            Dim cols As DataColumnCollection = rows(0).Table.Columns
            pr.Lines.Add(cols.Cast(Of DataColumn).Select(Function(c) New PlainCell With {.Value = c.ColumnName, .Bold = True}).ToArray)
            For Each row As DataRow In rows
                pr.Lines.Add(cols.Cast(Of DataColumn).Select(Function(c) New PlainCell With {.Value = row(c)}).ToArray)
            Next
        End Sub

        Private Sub CollectTextItems(ByVal parent As ReportItemBase, ByVal found As List(Of ReportItem))
            For Each i As ReportItemBase In parent.Items
                If Not i.Visible Then Continue For
                If TypeOf i Is Global.Telerik.Reporting.TextBox OrElse TypeOf i Is Global.Telerik.Reporting.HtmlTextBox Then found.Add(CType(i, ReportItem))
                CollectTextItems(i, found)
            Next
        End Sub

        Private Function MakeCell(ByVal item As ReportItem, ByVal row As DataRow) As PlainCell
            Dim cell As New PlainCell With {.Bold = item.Style.Font.Bold, .SizePt = CSng(item.Style.Font.Size.Points)}
            If cell.SizePt <= 0 Then cell.SizePt = 9
            If TypeOf item Is Global.Telerik.Reporting.TextBox Then
                cell.Value = Data.ReportDataEngine.Evaluate(CType(item, Global.Telerik.Reporting.TextBox).Value, row)
            Else
                Dim h As Global.Telerik.Reporting.HtmlTextBox = CType(item, Global.Telerik.Reporting.HtmlTextBox)
                Dim v As Object = Data.ReportDataEngine.Evaluate(h.Value, row)
                Dim pi As New HtmlTextBox(h, If(v Is Nothing OrElse IsDBNull(v), "", Convert.ToString(v)))
                h.RaiseItemDataBinding(pi)
                ' HTML markup is stripped to plain text here, with break, paragraph and div
                ' endings turned into spaces, whereas Telerik renders the formatting.
                cell.Value = StripHtml(Convert.ToString(pi.Value))
            End If
            Return cell
        End Function

        Private Function StripHtml(ByVal html As String) As String
            Dim s As String = Text.RegularExpressions.Regex.Replace(html, "<(br|/p|/div)[^>]*>", " ", Text.RegularExpressions.RegexOptions.IgnoreCase)
            s = Text.RegularExpressions.Regex.Replace(s, "<[^>]*>", "")
            Return System.Net.WebUtility.HtmlDecode(s).Trim
        End Function
    End Module

    ''' <summary>SpreadsheetML, RTF and TIFF writers of the plain layout.</summary>
    Friend Module PlainRenderers

        Friend Function RenderSpreadsheetML(ByVal reports As List(Of PlainReport)) As Byte()
            Const ns As String = "urn:schemas-microsoft-com:office:spreadsheet"
            Using ms As New MemoryStream
                Dim settings As New System.Xml.XmlWriterSettings With {.Indent = True, .Encoding = New Text.UTF8Encoding(False)}
                Using w As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(ms, settings)
                    w.WriteStartDocument()
                    w.WriteProcessingInstruction("mso-application", "progid=""Excel.Sheet""")
                    w.WriteStartElement("", "Workbook", ns)
                    w.WriteAttributeString("xmlns", "ss", Nothing, ns)
                    w.WriteStartElement("", "Styles", ns)
                    w.WriteStartElement("", "Style", ns) : w.WriteAttributeString("ss", "ID", ns, "b")
                    w.WriteStartElement("", "Font", ns) : w.WriteAttributeString("ss", "Bold", ns, "1") : w.WriteEndElement()
                    w.WriteEndElement()
                    w.WriteStartElement("", "Style", ns) : w.WriteAttributeString("ss", "ID", ns, "d")
                    w.WriteStartElement("", "NumberFormat", ns) : w.WriteAttributeString("ss", "Format", ns, "General Date") : w.WriteEndElement()
                    w.WriteEndElement()
                    w.WriteEndElement()
                    Dim names As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                    For Each pr As PlainReport In reports
                        Dim name As String = Text.RegularExpressions.Regex.Replace(If(pr.Title, ""), "[\[\]:\*\?/\\]", " ").Trim
                        If name.Length = 0 Then name = "Report"
                        If name.Length > 28 Then name = name.Substring(0, 28)
                        Dim unique As String = name, n As Integer = 1
                        While Not names.Add(unique)
                            n += 1 : unique = name & " " & n
                        End While
                        w.WriteStartElement("", "Worksheet", ns) : w.WriteAttributeString("ss", "Name", ns, unique)
                        w.WriteStartElement("", "Table", ns)
                        For Each line As PlainCell() In pr.Lines
                            w.WriteStartElement("", "Row", ns)
                            For Each c As PlainCell In line
                                w.WriteStartElement("", "Cell", ns)
                                If c.Bold Then w.WriteAttributeString("ss", "StyleID", ns, "b")
                                Dim v As Object = c.Value
                                If TypeOf v Is Date Then
                                    If Not c.Bold Then w.WriteAttributeString("ss", "StyleID", ns, "d")
                                    w.WriteStartElement("", "Data", ns) : w.WriteAttributeString("ss", "Type", ns, "DateTime")
                                    w.WriteString(CDate(v).ToString("yyyy-MM-ddTHH:mm:ss.fff", Globalization.CultureInfo.InvariantCulture))
                                ElseIf TypeOf v Is Byte OrElse TypeOf v Is Short OrElse TypeOf v Is Integer OrElse TypeOf v Is Long OrElse TypeOf v Is Single OrElse TypeOf v Is Double OrElse TypeOf v Is Decimal Then
                                    w.WriteStartElement("", "Data", ns) : w.WriteAttributeString("ss", "Type", ns, "Number")
                                    w.WriteString(Convert.ToString(v, Globalization.CultureInfo.InvariantCulture))
                                ElseIf TypeOf v Is Boolean Then
                                    w.WriteStartElement("", "Data", ns) : w.WriteAttributeString("ss", "Type", ns, "Boolean")
                                    w.WriteString(If(CBool(v), "1", "0"))
                                Else
                                    w.WriteStartElement("", "Data", ns) : w.WriteAttributeString("ss", "Type", ns, "String")
                                    w.WriteString(c.Text)
                                End If
                                w.WriteEndElement()
                                w.WriteEndElement()
                            Next
                            w.WriteEndElement()
                        Next
                        w.WriteEndElement()
                        w.WriteEndElement()
                    Next
                    w.WriteEndElement()
                    w.WriteEndDocument()
                End Using
                Return ms.ToArray
            End Using
        End Function

        Private Function RtfEscape(ByVal s As String) As String
            Dim sb As New Text.StringBuilder
            For Each ch As Char In s
                Select Case ch
                    Case "\"c, "{"c, "}"c : sb.Append("\"c).Append(ch)
                    Case vbCr : 
                    Case vbLf : sb.Append("\line ")
                    Case Else
                        If AscW(ch) < 128 Then
                            sb.Append(ch)
                        Else
                            sb.Append("\u").Append(CShort(AscW(ch) - If(AscW(ch) > 32767, 65536, 0)).ToString).Append("?")
                        End If
                End Select
            Next
            Return sb.ToString
        End Function

        ''' <summary>
        ''' Each line becomes one RTF paragraph with its cells separated by tabs, with no tables or
        ''' item positions, unlike Telerik, which keeps the report layout.
        ''' </summary>
        Friend Function RenderRtf(ByVal reports As List(Of PlainReport)) As Byte()
            Dim sb As New Text.StringBuilder
            sb.Append("{\rtf1\ansi\ansicpg1252\deff0{\fonttbl{\f0\fswiss Arial;}}").AppendLine()
            Dim first As Boolean = True
            For Each pr As PlainReport In reports
                If Not first Then sb.Append("\sect").AppendLine()
                first = False
                sb.AppendFormat("\sectd\pgwsxn{0}\pghsxn{1}\marglsxn{2}\margrsxn{3}\margtsxn{4}\margbsxn{5}", CInt(pr.PageWidthPt * 20), CInt(pr.PageHeightPt * 20), CInt(pr.MarginLeftPt * 20), CInt(pr.MarginRightPt * 20), CInt(pr.MarginTopPt * 20), CInt(pr.MarginBottomPt * 20)).AppendLine()
                For Each line As PlainCell() In pr.Lines
                    sb.Append("\pard ")
                    Dim firstCell As Boolean = True
                    For Each c As PlainCell In line
                        If Not firstCell Then sb.Append("\tab ")
                        firstCell = False
                        sb.Append("{\f0\fs").Append(CInt(c.SizePt * 2)).Append(If(c.Bold, "\b ", " ")).Append(RtfEscape(c.Text)).Append("}")
                    Next
                    sb.Append("\par").AppendLine()
                Next
            Next
            sb.Append("}")
            Return Text.Encoding.ASCII.GetBytes(sb.ToString)
        End Function

        ''' <summary>One 96-dpi page image per page of lines, saved as a multi-page TIFF.</summary>
        Friend Function RenderTiff(ByVal reports As List(Of PlainReport)) As Byte()
            Dim pages As New List(Of Bitmap)
            Try
                For Each pr As PlainReport In reports
                    Dim k As Single = 96.0F / 72.0F
                    Dim w As Integer = Math.Max(1, CInt(pr.PageWidthPt * k)), h As Integer = Math.Max(1, CInt(pr.PageHeightPt * k))
                    Dim left As Single = pr.MarginLeftPt * k, top As Single = pr.MarginTopPt * k, bottom As Single = h - pr.MarginBottomPt * k
                    Dim page As Bitmap = Nothing, g As Graphics = Nothing, y As Single = top
                    Dim newPage = Sub()
                                      If g IsNot Nothing Then g.Dispose()
                                      page = New Bitmap(w, h)
                                      page.SetResolution(96, 96)
                                      pages.Add(page)
                                      g = Graphics.FromImage(page)
                                      g.Clear(Color.White)
                                      g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit
                                      y = top
                                  End Sub
                    newPage()
                    For Each line As PlainCell() In pr.Lines
                        Dim lineHeight As Single = 0
                        Dim x As Single = left
                        For Each c As PlainCell In line
                            Using f As New Font(FontFamily.GenericSansSerif, Math.Max(1.0F, c.SizePt), If(c.Bold, FontStyle.Bold, FontStyle.Regular), GraphicsUnit.Point)
                                lineHeight = Math.Max(lineHeight, f.GetHeight(g))
                            End Using
                        Next
                        If lineHeight = 0 Then lineHeight = 12
                        If y + lineHeight > bottom AndAlso y > top Then newPage()
                        For Each c As PlainCell In line
                            Using f As New Font(FontFamily.GenericSansSerif, Math.Max(1.0F, c.SizePt), If(c.Bold, FontStyle.Bold, FontStyle.Regular), GraphicsUnit.Point)
                                g.DrawString(c.Text, f, Brushes.Black, x, y)
                                x += g.MeasureString(c.Text, f).Width + 24
                            End Using
                        Next
                        y += lineHeight
                    Next
                    g.Dispose()
                Next
                If pages.Count = 0 Then
                    Dim blank As New Bitmap(794, 1123)
                    Using g As Graphics = Graphics.FromImage(blank)
                        g.Clear(Color.White)
                    End Using
                    pages.Add(blank)
                End If
                Return WriteTiff(pages)
            Finally
                For Each p As Bitmap In pages
                    p.Dispose()
                Next
            End Try
        End Function

        ''' <summary>
        ''' Multi-page TIFF of the pages: 8-bit grey, PackBits, one strip per row (written here
        ''' because GDI+ under Mono cannot add frames to a TIFF).
        ''' </summary>
        Private Function WriteTiff(ByVal pages As List(Of Bitmap)) As Byte()
            Using ms As New MemoryStream, w As New BinaryWriter(ms)
                w.Write(New Byte() {73, 73, 42, 0})
                Dim nextIfdPointer As Long = ms.Position
                w.Write(0UI)
                For pageIndex As Integer = 0 To pages.Count - 1
                    Dim bmp As Bitmap = pages(pageIndex)
                    Dim width As Integer = bmp.Width, height As Integer = bmp.Height
                    Dim data As Imaging.BitmapData = bmp.LockBits(New Rectangle(0, 0, width, height), Imaging.ImageLockMode.ReadOnly, Imaging.PixelFormat.Format32bppArgb)
                    Dim pixels(data.Stride * height - 1) As Byte
                    Runtime.InteropServices.Marshal.Copy(data.Scan0, pixels, 0, pixels.Length)
                    bmp.UnlockBits(data)
                    Dim offsets(height - 1) As UInteger, counts(height - 1) As UInteger
                    Dim row(width - 1) As Byte
                    For y As Integer = 0 To height - 1
                        Dim b As Integer = y * data.Stride
                        For x As Integer = 0 To width - 1
                            row(x) = CByte((CInt(pixels(b + x * 4)) * 114 + CInt(pixels(b + x * 4 + 1)) * 587 + CInt(pixels(b + x * 4 + 2)) * 299) \ 1000)
                        Next
                        Dim packed As Byte() = PackBits(row)
                        offsets(y) = CUInt(ms.Position)
                        counts(y) = CUInt(packed.Length)
                        w.Write(packed)
                    Next
                    If (ms.Position And 1) = 1 Then w.Write(CByte(0))
                    Dim offsetsPos As UInteger = CUInt(ms.Position)
                    For Each o As UInteger In offsets : w.Write(o) : Next
                    Dim countsPos As UInteger = CUInt(ms.Position)
                    For Each c As UInteger In counts : w.Write(c) : Next
                    Dim resPos As UInteger = CUInt(ms.Position)
                    w.Write(96UI) : w.Write(1UI)
                    Dim ifdPos As Long = ms.Position
                    ms.Position = nextIfdPointer : w.Write(CUInt(ifdPos)) : ms.Position = ifdPos
                    ' tag, type (3 short, 4 long, 5 rational), count, value or offset
                    Dim entries As New List(Of UInteger())
                    entries.Add({256UI, 4UI, 1UI, CUInt(width)})
                    entries.Add({257UI, 4UI, 1UI, CUInt(height)})
                    entries.Add({258UI, 3UI, 1UI, 8UI})
                    entries.Add({259UI, 3UI, 1UI, 32773UI})
                    entries.Add({262UI, 3UI, 1UI, 1UI})
                    entries.Add({273UI, 4UI, CUInt(height), If(height = 1, offsets(0), offsetsPos)})
                    entries.Add({277UI, 3UI, 1UI, 1UI})
                    entries.Add({278UI, 4UI, 1UI, 1UI})
                    entries.Add({279UI, 4UI, CUInt(height), If(height = 1, counts(0), countsPos)})
                    entries.Add({282UI, 5UI, 1UI, resPos})
                    entries.Add({283UI, 5UI, 1UI, resPos})
                    entries.Add({296UI, 3UI, 1UI, 2UI})
                    entries.Add({297UI, 3UI, 2UI, CUInt(pageIndex) Or (CUInt(pages.Count) << 16)})
                    w.Write(CUShort(entries.Count))
                    For Each e As UInteger() In entries
                        w.Write(CUShort(e(0))) : w.Write(CUShort(e(1))) : w.Write(e(2))
                        If e(1) = 3UI AndAlso e(2) = 1UI Then
                            w.Write(CUShort(e(3))) : w.Write(CUShort(0))
                        Else
                            w.Write(e(3))
                        End If
                    Next
                    nextIfdPointer = ms.Position
                    w.Write(0UI)
                Next
                w.Flush()
                Return ms.ToArray
            End Using
        End Function

        Private Function PackBits(ByVal row As Byte()) As Byte()
            Dim out As New List(Of Byte)
            Dim i As Integer = 0, n As Integer = row.Length
            While i < n
                Dim run As Integer = 1
                While i + run < n AndAlso run < 128 AndAlso row(i + run) = row(i)
                    run += 1
                End While
                If run >= 2 Then
                    out.Add(CByte(257 - run)) : out.Add(row(i))
                    i += run
                Else
                    Dim start As Integer = i, count As Integer = 0
                    While i < n AndAlso count < 128 AndAlso Not (i + 1 < n AndAlso row(i + 1) = row(i))
                        i += 1 : count += 1
                    End While
                    out.Add(CByte(count - 1))
                    For k As Integer = start To start + count - 1
                        out.Add(row(k))
                    Next
                End If
            End While
            Return out.ToArray
        End Function
    End Module

End Namespace
