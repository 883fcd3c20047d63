' Stand-in for Telerik ReportViewer for WinForms (not served here): only what this project's files call. Shows the plain rendering of its report as text lines.
Imports Telerik.Reporting

Namespace Telerik.ReportViewer.WinForms

    Public Enum ZoomMode
        FullPage
        PageWidth
        Percent
    End Enum

    ''' <summary>An export format; ExtensionType.Name tells it apart ("PdfReport" for PDF).</summary>
    Public Class RenderingExtension
        Public Property Name As String
        Public Property Description As String
        Public Property ExtensionType As Type

        Public Sub New(ByVal name As String, ByVal description As String, ByVal extensionType As Type)
            Me.Name = name
            Me.Description = description
            Me.ExtensionType = extensionType
        End Sub

        Public NotInheritable Class PdfReport
        End Class
        Public NotInheritable Class ExcelReport
        End Class
        Public NotInheritable Class RtfReport
        End Class
        Public NotInheritable Class ImageReport
        End Class

        Friend Shared Function ForFormat(ByVal format As String) As RenderingExtension
            Select Case format.ToUpperInvariant
                Case "PDF" : Return New RenderingExtension("PDF", "Acrobat (PDF) file", GetType(PdfReport))
                Case "XLS" : Return New RenderingExtension("XLS", "Excel 97-2003", GetType(ExcelReport))
                Case "RTF" : Return New RenderingExtension("RTF", "Rich Text Format", GetType(RtfReport))
                Case "IMAGE" : Return New RenderingExtension("IMAGE", "TIFF file", GetType(ImageReport))
            End Select
            Throw New ArgumentException("Unknown export format: " & format, "format")
        End Function
    End Class

    Public Class ExportEventArgs
        Inherits System.ComponentModel.CancelEventArgs

        Public ReadOnly Property RenderingExtension As RenderingExtension

        Public Sub New(ByVal extension As RenderingExtension)
            RenderingExtension = extension
        End Sub
    End Class

    ''' <summary>
    ''' RefreshReport lays the Report (a Report or a ReportBook) out as text lines in a read-only
    ''' text area, at ZoomPercent or fitted to the page width / whole page. The export buttons raise
    ''' Export; unless a handler cancels, the rendered file is saved where the user picks.
    ''' </summary>
    Public Class ReportViewer
        Inherits System.Windows.Forms.UserControl

        Private ReadOnly _tools As New ToolStrip
        Private ReadOnly _page As New System.Windows.Forms.TextBox
        Private _zoomMode As ZoomMode = ZoomMode.Percent
        Private _zoomPercent As Integer = 100
        Private _showExport As Boolean = True
        ''' <summary>
        ''' The print setting is only stored. This stub has no print button, so ShowPrintButton
        ''' changes nothing on screen, unlike Telerik's viewer, where it shows or hides the print
        ''' button.
        ''' </summary>
        Private _showPrint As Boolean = True
        Private ReadOnly _exportButtons As New List(Of ToolStripItem)
        Private _font As Font

        Public Event Export(ByVal sender As Object, ByVal args As ExportEventArgs)

        Public Sub New()
            _page.Multiline = True
            _page.ReadOnly = True
            _page.WordWrap = False
            _page.ScrollBars = ScrollBars.Both
            _page.BackColor = Color.White
            _page.Dock = DockStyle.Fill
            _page.Name = "ReportPage"
            _tools.Dock = DockStyle.Top
            For Each f As String In New String() {"PDF", "XLS", "RTF", "IMAGE"}
                Dim fmt As String = f
                Dim b As New ToolStripButton("Export " & fmt)
                AddHandler b.Click, Sub() ExportReport(fmt)
                _tools.Items.Add(b)
                _exportButtons.Add(b)
            Next
            Controls.Add(_page)
            Controls.Add(_tools)
            ApplyZoom()
        End Sub

        Public Property Report As IReportDocument

        ''' <summary>The text currently shown (one line per report line, cells separated by tabs).</summary>
        Public ReadOnly Property DisplayedText As String
            Get
                Return _page.Text
            End Get
        End Property

        Public Property ShowPrintButton As Boolean
            Get
                Return _showPrint
            End Get
            Set(ByVal value As Boolean)
                _showPrint = value
            End Set
        End Property

        Public Property ShowExportButton As Boolean
            Get
                Return _showExport
            End Get
            Set(ByVal value As Boolean)
                _showExport = value
                For Each b As ToolStripItem In _exportButtons
                    b.Visible = value
                Next
            End Set
        End Property

        Public Property ZoomMode As ZoomMode
            Get
                Return _zoomMode
            End Get
            Set(ByVal value As ZoomMode)
                _zoomMode = value
                ApplyZoom()
            End Set
        End Property

        Public Property ZoomPercent As Integer
            Get
                Return _zoomPercent
            End Get
            Set(ByVal value As Integer)
                _zoomPercent = value
                ApplyZoom()
            End Set
        End Property

        Public Sub RefreshReport()
            ' The report is shown as plain text lines in a read-only text box, not drawn as pages
            ' as in Telerik's viewer. Zoom here only changes the font size, which ApplyZoom
            ' derives.
            _page.Text = If(Report Is Nothing, "", Telerik.Reporting.Processing.PlainLayout.ToText(Report).Replace(vbLf, vbCrLf).Replace(vbCr & vbCrLf, vbCrLf))
            ApplyZoom()
        End Sub

        ''' <summary>Raises Export for the format ("PDF", "XLS", "RTF", "IMAGE"); if not cancelled, saves the rendered report.</summary>
        Public Sub ExportReport(ByVal format As String)
            If Report Is Nothing Then Return
            Dim args As New ExportEventArgs(RenderingExtension.ForFormat(format))
            RaiseEvent Export(Me, args)
            If args.Cancel Then Return
            Dim result As Telerik.Reporting.Processing.RenderingResult = New Telerik.Reporting.Processing.ReportProcessor().RenderReport(format, Report, Nothing)
            Using dlg As New SaveFileDialog
                dlg.FileName = Report.DocumentName & "." & result.Extension
                dlg.Filter = result.Extension.ToUpperInvariant & " files|*." & result.Extension
                If dlg.ShowDialog(Me) = DialogResult.OK Then File.WriteAllBytes(dlg.FileName, result.DocumentBytes)
            End Using
        End Sub

        ''' <summary>The zoom actually applied, in percent.</summary>
        Public ReadOnly Property EffectiveZoomPercent As Integer
            Get
                Dim pageWidthPx As Double = 794, pageHeightPx As Double = 1123
                Dim r As Telerik.Reporting.Report = TryCast(Report, Telerik.Reporting.Report)
                If r Is Nothing AndAlso TypeOf Report Is ReportBook AndAlso CType(Report, ReportBook).Reports.Count > 0 Then r = CType(Report, ReportBook).Reports(0)
                If r IsNot Nothing Then
                    pageWidthPx = r.PageSettings.PaperSize.Width.To(Telerik.Reporting.Drawing.UnitType.Pixel).Value
                    pageHeightPx = r.PageSettings.PaperSize.Height.To(Telerik.Reporting.Drawing.UnitType.Pixel).Value
                End If
                Select Case _zoomMode
                    Case ZoomMode.PageWidth
                        If pageWidthPx > 0 AndAlso _page.ClientSize.Width > 0 Then Return Math.Max(10, CInt(_page.ClientSize.Width / pageWidthPx * 100))
                    Case ZoomMode.FullPage
                        If pageHeightPx > 0 AndAlso _page.ClientSize.Height > 0 Then Return Math.Max(10, CInt(Math.Min(_page.ClientSize.Width / pageWidthPx, _page.ClientSize.Height / pageHeightPx) * 100))
                End Select
                Return Math.Max(10, _zoomPercent)
            End Get
        End Property

        Private Sub ApplyZoom()
            Dim size As Single = CSng(9.0 * EffectiveZoomPercent / 100.0)
            If _font IsNot Nothing AndAlso Math.Abs(_font.Size - Math.Max(1.0F, size)) < 0.01 Then Return
            _font = New Font(FontFamily.GenericSansSerif, Math.Max(1.0F, size))
            _page.Font = _font
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            If _zoomMode <> ZoomMode.Percent AndAlso _page IsNot Nothing Then ApplyZoom()
        End Sub
    End Class

End Namespace
