Imports System.Reflection
Imports R = Telerik.Reporting
Imports Telerik.Reporting.Drawing
Imports DalmeRix
Imports DalmeRix.ZallevexCTLS2

' The library's report jobs: export, format save/restore, header/footer templates, the report
' viewer, dynamic filters and the chart builder, each through the library's own entries and forms.
' A report type of its own (top level: its name keys settings files and XML elements).
Public Class ReportTestsSales
    Inherits R.Report
End Class

''' <summary>
''' xUnit creates a new instance for each test, so the constructor and Dispose bracket every test:
''' the constructor switches the library's shared language to English, and Dispose puts back each
''' global that a test may change.
''' </summary>
Public Class ReportTests
    Implements IDisposable

    ''' <summary>
    ''' Records the forms already open before the test runs, so Dispose closes only the viewers and
    ''' dialogs that this test opened.
    ''' </summary>
    Private ReadOnly OpenBefore As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form)())
    ''' <summary>
    ''' Keeps the shared language value so Dispose can restore it after the constructor forces
    ''' English.
    ''' </summary>
    Private ReadOnly OldLang As Byte = Lang
    ''' <summary>
    ''' The "N" format gives 32 hex digits with no hyphens, and the first 8 are kept. Tests pass
    ''' this as the report UID, so template history and viewer setup remembered under it belong to
    ''' this test alone.
    ''' </summary>
    Private ReadOnly Uid As String = Guid.NewGuid.ToString("N").Substring(0, 8)

    Public Sub New()
        ' The asserted texts, such as filter descriptions, banner wording and combo entries, are
        ' English, so the language is set before any form is built.
        Lang = Languages.English
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' ToList copies the matching forms first, because closing a form removes it from
        ' Application.OpenForms and would otherwise change the collection during the loop.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) Not OpenBefore.Contains(x)).ToList
            f.Close()
        Next
        Lang = OldLang
        ' These settings are changed by tests through shared globals, so they are reset to their
        ' defaults for the next test.
        EmbedFontsInReport = False
        IsReportsControlled = False
        DynamicReport_ContentTable_FiltePath = ""
        DynamicReport_TemplatesDefinitionTable_FilePath = ""
    End Sub

#Region "Helpers"
    ' The support module is internal to the library (its forms call it), so it is reached by name.
    Private Shared ReadOnly Support As Type = GetType(FrmTelerikReportViewer).Assembly.GetType("DalmeRix.TelerikReportingSupportCode")

    Private Shared Function Fn(name As String, ParamArray args() As Object) As Object
        ' Invokes a shared member by name with a Nothing target. Reflection's GetMethod(name)
        ' throws if the name is overloaded and returns Nothing if it is absent, so each name used
        ' must match exactly one public member.
        Return Support.GetMethod(name).Invoke(Nothing, args)
    End Function

    Private Shared Function Member(Of T)(o As Object, name As String) As T
        ' Reads a non-public instance property. The viewer's menu buttons are reached this way
        ' because they are not exposed publicly.
        Return CType(o.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(o), T)
    End Function

    Private Shared Function Ctl(Of T As Control)(f As Control, name As String) As T
        ' First throws InvalidOperationException when no control of type T under f has that name,
        ' so a renamed control fails the test here.
        Return FindAll(Of T)(f).First(Function(c) c.Name = name)
    End Function

    Private Shared Function Data() As DataTable
        Dim t As New DataTable("d")
        ' The three columns are name (String), qty (Integer) and serial (Integer).
        t.Columns.Add("name", GetType(String)) : t.Columns.Add("qty", GetType(Integer)) : t.Columns.Add("serial", GetType(Integer))
        ' The rows are deliberately not in alphabetical order (Beta, Alpha, Gamma), so sorting by
        ' name visibly reorders them to Alpha, Beta, Gamma. The qty values are 5, 3 and 8.
        t.Rows.Add("Beta", 5, 1) : t.Rows.Add("Alpha", 3, 2) : t.Rows.Add("Gamma", 8, 3)
        Return t
    End Function

    ''' <summary>A header text box and a detail section bound to Data().</summary>
    Private Shared Function NewReport(Optional detailName As String = "detail1") As ReportTestsSales
        ' DocumentName "Sales" matches the text the viewer's PDF save dialog shows, which one test
        ' looks up to replace it with a full path.
        Dim rep As New ReportTestsSales With {.DocumentName = "Sales"}
        Dim ph As New R.PageHeaderSection With {.Name = "pageHeader"}
        ph.Items.Add(New R.TextBox With {.Name = "title", .Value = "Sales Report"})
        ' The viewer tests pass "det_rows" so that a show/hide prefix of "det" matches this
        ' section and no other.
        Dim det As New R.DetailSection With {.Name = detailName}
        det.Items.Add(New R.TextBox With {.Name = "txtName", .Value = "=Fields.name"})
        det.Items.Add(New R.TextBox With {.Name = "txtQty", .Value = "=Fields.qty"})
        rep.Items.Add(ph) : rep.Items.Add(det)
        ' Each call gets a fresh table from Data(), so adding rows to one report's source never
        ' changes another report's source.
        rep.DataSource = Data()
        Return rep
    End Function

    Private Shared Function Lines(f As Form) As String
        ' Joins the viewer's text into one line. For example, "Beta" tab "5" followed by CrLf
        ' becomes "Beta 5|", so a whole page compares as a single string such as "Sales
        ' Report|Beta 5|Alpha 3|Gamma 8|".
        Return FindAll(Of Telerik.ReportViewer.WinForms.ReportViewer)(f).First.DisplayedText.Replace(vbCrLf, "|").Replace(vbTab, " ")
    End Function

    Private Shared Function Viewer() As FrmTelerikReportViewer
        ' Last picks the most recently opened viewer, so after a second ShowTelerikReport call the
        ' helpers address the new window.
        Return Application.OpenForms.OfType(Of FrmTelerikReportViewer)().Last
    End Function

    Private Shared Sub Pick(cb As ComboBox, text As String)
        ' FindIndex returns -1 when no item's text matches, and setting SelectedIndex to -1 clears
        ' the selection instead of throwing.
        cb.SelectedIndex = cb.Items.Cast(Of Object).ToList.FindIndex(Function(i) i.ToString = text)
    End Sub

    Private Shared Function Sorts() As List(Of ListItem)
        ' Each ListItem pairs a display text with a column name. The display text ("Name", "Qty")
        ' appears in combos and filter descriptions, and the value ("name", "qty") is what
        ' AddFilter matches on.
        Return New List(Of ListItem) From {New ListItem("Name", "name"), New ListItem("Qty", "qty")}
    End Function

    ''' <summary>Template 1 (active): HTML page header and footer texts and a report-header image; template 2 inactive.</summary>
    Private Shared Sub WriteTemplates()
        ' Writes a definitions table and a contents table as XML files, then points the library's
        ' two global path settings at them.
        Dim dir = NewFolder("reptpl")
        Dim defs As New DataTable("defs")
        defs.Columns.Add("serial", GetType(Integer)) : defs.Columns.Add("name", GetType(String)) : defs.Columns.Add("status", GetType(Integer))
        ' Serial 1 is named "Company" with status 1, and serial 2 is named "Old" with status 0.
        defs.Rows.Add(1, "Company", 1) : defs.Rows.Add(2, "Old", 0)
        Dim c As New DataTable("contents")
        c.Columns.Add("template", GetType(Integer)) : c.Columns.Add("ReportSection", GetType(Integer)) : c.Columns.Add("ContentType", GetType(Integer))
        c.Columns.Add("Height", GetType(Decimal)) : c.Columns.Add("Text", GetType(String)) : c.Columns.Add("Image", GetType(Byte()))
        Dim png As Byte()
        ' A blank 4×4 bitmap encoded as PNG provides valid image bytes for the image content row.
        Using bmp As New System.Drawing.Bitmap(4, 4), ms As New MemoryStream
            bmp.Save(ms, System.Drawing.Imaging.ImageFormat.Png) : png = ms.ToArray
        End Using
        ' The HTML here has an unquoted attribute value, the form that GetHtml is shown to quote
        ' later in this class.
        c.Rows.Add(1, DynamicReportTemplate.ReportSections.PageHeader, DynamicReportTemplate.ContentTypes.Text, 40D, "<P align=center>ACME Company Ltd</P>", DBNull.Value)
        c.Rows.Add(1, DynamicReportTemplate.ReportSections.PageFooter, DynamicReportTemplate.ContentTypes.Text, 30D, "<P align=right>Page footer note</P>", DBNull.Value)
        c.Rows.Add(1, DynamicReportTemplate.ReportSections.ReportHeader, DynamicReportTemplate.ContentTypes.Image, 50D, "", png)
        c.Rows.Add(2, DynamicReportTemplate.ReportSections.PageHeader, DynamicReportTemplate.ContentTypes.Text, 40D, "<P>Old one</P>", DBNull.Value)
        ' WriteSchema stores the column types with the data. Without it, ReadXml would bring back
        ' every column as String, and the Byte() image column would not round-trip.
        Dim ds1 As New DataSet("T") : ds1.Tables.Add(defs) : ds1.WriteXml(Path.Combine(dir, "defs.xml"), XmlWriteMode.WriteSchema)
        Dim ds2 As New DataSet("C") : ds2.Tables.Add(c) : ds2.WriteXml(Path.Combine(dir, "contents.xml"), XmlWriteMode.WriteSchema)
        DynamicReport_TemplatesDefinitionTable_FilePath = Path.Combine(dir, "defs.xml")
        DynamicReport_ContentTable_FiltePath = Path.Combine(dir, "contents.xml")
    End Sub

    Private Shared Sub PickFirstTemplate(f As Form)
        ' Selects the first entry in the template picker's list, then confirms the dialog with OK.
        FindAll(Of Telerik.WinControls.UI.RadListControl)(f).First.SelectedIndex = 0
        Click(f, "OK")
    End Sub

    Private Shared Function Rendered(rep As R.Report) As String
        ' Renders to XLS in memory and decodes the bytes as UTF-8. This only lets the plain text
        ' runs be searched with Contains; it is not a faithful reading of the file.
        Return Text.Encoding.UTF8.GetString(New R.Processing.ReportProcessor().RenderReport("XLS", rep, Nothing).DocumentBytes)
    End Function

    Private Shared Sub AddFilter(dlg As Form, col As String, op As Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators, value As String, Optional value2 As String = "")
        ' Finds the column entry by its value (the column name), not by its display text.
        Dim c = Ctl(Of ComboX2)(dlg, "TxtColumn")
        c.SelectedIndex = c.Items.Cast(Of ListItem).ToList.FindIndex(Function(i) i.MyValue = col)
        Ctl(Of ComboX2)(dlg, "txtOperator").LockOnKey(op)
        Ctl(Of ComboBox)(dlg, "txtvalue1").Text = value
        If value2.Length > 0 Then Ctl(Of ComboBox)(dlg, "txtvalue2").Text = value2
        Ctl(Of Button)(dlg, "BtnAdd").PerformClick()
    End Sub

    Private Shared Function PdfIsPrintOnly(file As String) As Boolean
        Using rd As New iTextSharp.text.pdf.PdfReader(file)
            ' True only if the file is encrypted and its permission bits allow printing but not
            ' copying.
            Return rd.IsEncrypted() AndAlso (rd.Permissions And iTextSharp.text.pdf.PdfWriter.ALLOW_PRINTING) <> 0 AndAlso (rd.Permissions And iTextSharp.text.pdf.PdfWriter.ALLOW_COPY) = 0
        End Using
    End Function
#End Region

    <Fact>
    Public Sub ExportsWriteTheRows_PdfMadePrintOnly()
        ' One base path serves all four exports, and each export adds its own extension (.pdf,
        ' .xls, .doc, .tif).
        Dim p = Path.Combine(NewFolder("rept"), "sales")
        For Each entry As String In {"ExportTelerikReportToPDF", "ExportTelerikReportToExcel", "ExportTelerikReportToWord", "ExportTelerikReportToImage"}
            Assert.True(CBool(Fn(entry, p, NewReport())), entry)
        Next
        Assert.True(PdfIsPrintOnly(p & ".pdf"))
        ' After the PDF is secured, no file with the "_" suffix is left beside it.
        Assert.False(File.Exists(p & "_.pdf"))
        Using doc = UglyToad.PdfPig.PdfDocument.Open(p & ".pdf")
            ' Joins the text of every page, so the assertions hold no matter which page a row
            ' lands on.
            Dim txt = String.Join(" ", doc.GetPages().Select(Function(pg) pg.Text))
            Assert.Contains("Sales Report", txt) : Assert.Contains("Gamma", txt)
        End Using
        Assert.Contains("Gamma", File.ReadAllText(p & ".xls"))
        Assert.Contains("Alpha", File.ReadAllText(p & ".doc"))
        Assert.True(New FileInfo(p & ".tif").Length > 0)
    End Sub

    <Fact>
    Public Sub UnitsConvertToCentimeters()
        ' Worked values: 2 inches × 2.54 = 5.08 cm, 15 mm = 1.5 cm, 6 picas = 1 inch, 96 pixels =
        ' 1 inch at 96 dpi, and 72 points = 1 inch. Each comparison is to 3 decimal places.
        Dim cm = Function(v As Double, t As UnitType) CType(Fn("ConvertUnitToCentimeters", New Unit(v, t)), Unit)
        Assert.Equal(5.08, cm(2, UnitType.Inch).Value, 3)
        Assert.Equal(1.5, cm(15, UnitType.Mm).Value, 3)
        Assert.Equal(2.54, cm(6, UnitType.Pica).Value, 3)
        Assert.Equal(2.54, cm(96, UnitType.Pixel).Value, 3)
        Assert.Equal(2.54, cm(72, UnitType.Point).Value, 3)
        ' A value that is already in centimetres comes back with its type still Cm.
        Assert.Equal(UnitType.Cm, cm(3, UnitType.Cm).Type)
    End Sub

    <Fact>
    Public Sub ReportFormatSavedAndRestored()
        ' The serializer is a nested type of the support module. Its constructor takes the report,
        ' and its save and load methods take no path.
        Dim st = Support.GetNestedType("TelerikReportSerializer")
        Dim rep = NewReport()
        rep.Items.Add(New R.GroupHeaderSection With {.Name = "grpHead", .PrintOnEveryPage = True})
        Dim title = CType(rep.Items.Find("title", True)(0), R.TextBox)
        title.Style.Font.Bold = True : title.Style.Font.Size = New Unit(14, UnitType.Point)
        rep.Items.Find("txtQty", True)(0).Visible = False
        rep.Items.Find("pageHeader", True)(0).Visible = False
        ' Saves the bold 14-point title, the hidden txtQty, the hidden page header and the group
        ' header's PrintOnEveryPage flag.
        st.GetMethod("SaveReportFormatToFile").Invoke(Activator.CreateInstance(st, rep), Nothing)

        Dim fresh = NewReport()
        ' The fresh group header leaves PrintOnEveryPage unset, so a True value at the end can
        ' only come from the saved file.
        fresh.Items.Add(New R.GroupHeaderSection With {.Name = "grpHead"})
        ' The fresh report has the same type as the saved one, which is how the load finds what
        ' the save wrote.
        st.GetMethod("FormatReportFromFile").Invoke(Activator.CreateInstance(st, fresh), Nothing)
        Dim t2 = CType(fresh.Items.Find("title", True)(0), R.TextBox)
        Assert.True(t2.Style.Font.Bold)
        Assert.Equal(New Unit(14, UnitType.Point), t2.Style.Font.Size)
        Assert.False(fresh.Items.Find("txtQty", True)(0).Visible)
        Assert.False(fresh.Items.Find("pageHeader", True)(0).Visible)
        Assert.True(CType(fresh.Items.Find("grpHead", True)(0), R.GroupHeaderSection).PrintOnEveryPage)
    End Sub

    <Fact>
    Public Sub TemplatePutOnSections_RememberedPerUid_Cleared()
        WriteTemplates()
        ' The two files are read back through their stored schemas, giving tables with the
        ' original column types.
        Dim defs As New DataSet : defs.ReadXml(DynamicReport_TemplatesDefinitionTable_FilePath)
        Dim contents As New DataSet : contents.ReadXml(DynamicReport_ContentTable_FiltePath)
        Dim rep = NewReport(), ok As Boolean
        Using tp As New DynamicReportTemplate
            ' Answering runs the template request, and the second argument handles the picker
            ' dialog it opens. The result is captured in ok by the lambda.
            Answering(Sub() ok = tp.GetRequired_ReportTemplate(rep, contents.Tables(0), defs.Tables(0), Uid), AddressOf PickFirstTemplate)
        End Using
        Assert.True(ok)
        Dim txt = Rendered(rep)
        Assert.Contains("ACME Company Ltd", txt) : Assert.Contains("Page footer note", txt) : Assert.Contains("Sales Report", txt)
        ' Only content of the chosen template reaches the output; template 2's page header text is
        ' absent.
        Assert.DoesNotContain("Old one", txt)
        Assert.NotEmpty(rep.Items.Find(GetType(R.PictureBox), True))

        Dim again = NewReport()
        Using tp As New DynamicReportTemplate
            ' The same UID rebuilds the last chosen template with no picker. The UID with "x"
            ' added has no history, so that call returns False.
            Assert.True(tp.BuildReportBasedOnLastSelectedTemplate(again, Uid, Nothing))
            Assert.False(tp.BuildReportBasedOnLastSelectedTemplate(NewReport(), Uid & "x", Nothing))
            Assert.Contains("ACME", Rendered(again))
            tp.ClearTemplate(again)
            Assert.DoesNotContain("ACME", Rendered(again))
            Assert.Contains("Sales Report", Rendered(again))
            ' After ClearTemplate the page header height is 0 cm, and only the original two
            ' sections remain, so the report header that the template added is gone.
            Assert.Equal(New Unit(0, UnitType.Cm), CType(again.Items.Find("pageHeader", False)(0), R.PageHeaderSection).Height)
            Assert.Equal(2, again.Items.Count)
            ' Once the history is deleted, the same UID no longer rebuilds anything.
            tp.DeleteReportLastTemplateHistory(again, Uid)
            Assert.False(tp.BuildReportBasedOnLastSelectedTemplate(NewReport(), Uid, Nothing))
        End Using
    End Sub

    <Fact>
    Public Sub Viewer_OpensWithRows_Sorts_ShowsHides_Zooms_AndShowsBooks()
        ' Show/hide is offered for sections whose names start with "det" and starts as shown.
        ' Sorting is offered on the two Sorts columns.
        ShowTelerikReport(NewReport("det_rows"), "Sales", ShowHideDetailsOption:=True, ShowHideSectionNameStartsWith:="det", ShowHideDefaultValue:=True, SortCriteria:=Sorts(), _ReportUID:=Uid)
        Dim f = Viewer()
        Assert.Equal("Sales", f.Text)
        Assert.Equal("Sales Report|Beta 5|Alpha 3|Gamma 8|", Lines(f))
        Pick(Ctl(Of ComboBox)(f, "txtsortby"), "Name")
        Assert.Equal("Sales Report|Alpha 3|Beta 5|Gamma 8|", Lines(f))
        ' Unchecking hides the det_rows section, so only the page header title remains.
        Ctl(Of CheckBox)(f, "chkshowdetails").Checked = False
        Assert.Equal("Sales Report|", Lines(f))
        Ctl(Of CheckBox)(f, "chkshowdetails").Checked = True
        Assert.Contains("Gamma", Lines(f))
        ' Setting the track bar to 150 is expected to switch the viewer to percentage zoom at 150.
        Ctl(Of TrackBar)(f, "ZoomTrackBar").Value = 150
        Dim rv = FindAll(Of Telerik.ReportViewer.WinForms.ReportViewer)(f).First
        Assert.Equal(Telerik.ReportViewer.WinForms.ZoomMode.Percent, rv.ZoomMode)
        Assert.Equal(150, rv.ZoomPercent)

        Dim book As New R.ReportBook
        ' Only the second report gets the extra Delta row.
        Dim second = NewReport() : CType(second.DataSource, DataTable).Rows.Add("Delta", 1, 4)
        book.Reports.Add(NewReport()) : book.Reports.Add(second)
        ShowTelerikReportBook(book, "Book")
        Dim shown = Lines(Viewer())
        ' Splitting on "Gamma" gives one more part than the number of matches. Length − 2 = 1
        ' therefore means Gamma appears exactly twice, once from each report in the book.
        Assert.Equal(1, shown.Split({"Gamma"}, StringSplitOptions.None).Length - 2)
        Assert.Contains("Delta 1", shown)
    End Sub

    <Fact>
    Public Sub Viewer_PaperSizes_IncludingCustomAndLastCustom()
        Dim rep = NewReport()
        ShowTelerikReport(rep, "Sales", _ReportUID:=Uid)
        Dim ps = Ctl(Of ComboBox)(Viewer(), "txtpapersize")
        ' A4 rotated is 29.7 cm wide, the long side of A4.
        Pick(ps, "A4 Rotated")
        Assert.Equal(Drawing.Printing.PaperKind.A4Rotated, rep.PageSettings.PaperKind)
        Assert.Equal(New Unit(29.7, UnitType.Cm), rep.PageSettings.PaperSize.Width)
        Answering(Sub() Pick(ps, "Custom Size"), Sub(dlg)
                                                     Dim boxes = FindAll(Of NumericUpDown)(dlg)
                                                     ' The asserts below show the order of the boxes:
                                                     ' width 10 cm, height 15 cm, then left margin 0.5
                                                     ' cm.
                                                     boxes(0).Value = 10 : boxes(1).Value = 15 : boxes(2).Value = 0.5D
                                                     Click(dlg, "Save")
                                                 End Sub)
        Assert.Equal(Drawing.Printing.PaperKind.Custom, rep.PageSettings.PaperKind)
        Assert.Equal(New Unit(15, UnitType.Cm), rep.PageSettings.PaperSize.Height)
        Assert.Equal(New Unit(0.5, UnitType.Cm), rep.PageSettings.Margins.Left)
        Pick(ps, "Default Paper Size")
        ' The default size is 21 cm wide with a 1-inch left margin.
        Assert.Equal(New Unit(21, UnitType.Cm), rep.PageSettings.PaperSize.Width)
        Assert.Equal(New Unit(1, UnitType.Inch), rep.PageSettings.Margins.Left)

        ' The last custom size is kept per report type, so another viewer of it finds it.
        Dim other = NewReport()
        ' No UID is passed here, so finding the last custom size rests only on the report type
        ' being the same.
        ShowTelerikReport(other, "Other")
        Pick(Ctl(Of ComboBox)(Viewer(), "txtpapersize"), "Last Custom Size")
        Assert.Equal(New Unit(10, UnitType.Cm), other.PageSettings.PaperSize.Width)
        Assert.Equal(New Unit(15, UnitType.Cm), other.PageSettings.PaperSize.Height)
    End Sub

    <Fact>
    Public Sub Viewer_AdvancedSetup_AppliedOnRefreshAndNextOpen()
        ShowTelerikReport(NewReport("det_rows"), "Sales", ShowHideDetailsOption:=True, ShowHideSectionNameStartsWith:="det", ShowHideDefaultValue:=True, _ReportUID:=Uid)
        Dim f = Viewer()
        Dim sections As String = ""
        Answering(Sub() Member(Of Telerik.WinControls.RadItem)(f, "MnuBtnAdvancedSetup").PerformClick(),
                  Sub(dlg)
                      Dim tbl = CType(FindAll(Of DataGridView)(dlg).First.DataSource, DataTable)
                      ' Collects the section names that the setup grid lists in its idname column.
                      sections = String.Join(",", tbl.Rows.Cast(Of DataRow).Select(Function(x) x("idname")))
                      tbl.Select("idname='pageHeader'")(0)("visible") = False
                      tbl.Select("idname='det_rows'")(0)("fontsize") = 2
                      FindAll(Of NumericUpDown)(dlg).First.Value = 2
                      Click(dlg, "Save")
                  End Sub)
        Assert.Equal("pageHeader,det_rows", sections)
        ' With the page header hidden, the title line is gone, and the setup changes leave two
        ' blank lines after the rows.
        Assert.Equal("Beta 5|Alpha 3|Gamma 8| | |", Lines(f))
        Dim rep = f.GetInternalTelerikReportObject
        ' The text box is expected at 12 points after the setup grid's fontsize for det_rows is
        ' set to 2.
        Assert.Equal(New Unit(12, UnitType.Point), CType(rep.Items.Find("txtName", True)(0), R.TextBox).Style.Font.Size)

        ShowTelerikReport(NewReport("det_rows"), "Sales", _ReportUID:=Uid)
        ' Reopening with the same UID and without the show/hide option still omits the title, so
        ' the hidden page header was remembered for that UID.
        Assert.Equal("Beta 5|Alpha 3|Gamma 8|", Lines(Viewer()))
    End Sub

    <Fact>
    Public Sub Viewer_PdfExport_Template_Email_Chart_AndControlledButtons()
        WriteTemplates()
        ShowTelerikReport(NewReport(), "Sales", SortCriteria:=Sorts(), _ReportUID:=Uid)
        Dim f = Viewer()
        EmbedFontsInReport = False
        Dim pdf = Path.Combine(NewFolder("reptv"), "viewer.pdf")
        Answering(Sub() FindAll(Of Telerik.ReportViewer.WinForms.ReportViewer)(f).First.ExportReport("PDF"),
                  Sub(dlg)
                      ' The save dialog's combo initially shows the document name "Sales", and
                      ' that text is replaced with the full target path.
                      FindAll(Of ComboBox)(dlg).First(Function(x) x.Text = "Sales").Text = pdf
                      Click(dlg, "Save")
                  End Sub)
        ' An export started from the viewer is also expected to be secured as print-only.
        Assert.True(PdfIsPrintOnly(pdf))

        Member(Of Telerik.WinControls.RadItem)(f, "MnuBtnEmailReport").PerformClick()
        Ctl(Of Button)(f, "BtnGraphGenerator").PerformClick()
        ' Both the email form and the chart form opened from the viewer's buttons are still open,
        ' one of each.
        Assert.Single(Application.OpenForms.OfType(Of FrmEmailTelerikReport)())
        Assert.Single(Application.OpenForms.OfType(Of FrmTelerikDynamicChart)())

        ' (Under Mono the hidden template picker leaves the viewer disabled, so the buttons go first.)
        Answering(Sub() Member(Of Telerik.WinControls.RadItem)(f, "MnuBtnApplyTemplate").PerformClick(), AddressOf PickFirstTemplate)
        ' The template's page header text shares a line with the report title, and its footer text
        ' follows the rows.
        Assert.Equal("ACME Company Ltd Sales Report|Beta 5|Alpha 3|Gamma 8|Page footer note|", Lines(f))
        Member(Of Telerik.WinControls.RadItem)(f, "MnuBtnCancelTemplate").PerformClick()
        ' Cancelling the template brings back the plain report text.
        Assert.Equal("Sales Report|Beta 5|Alpha 3|Gamma 8|", Lines(f))


        ' Turns on the controlled mode with export and email denied and print allowed. Dispose
        ' resets IsReportsControlled.
        IsReportsControlled = True : AllowReportExport = False : AllowReportEmail = False : AllowReportPrint = True
        ShowTelerikReport(NewReport(), "Controlled")
        Dim rv = FindAll(Of Telerik.ReportViewer.WinForms.ReportViewer)(Viewer()).First
        Assert.False(rv.ShowExportButton)
        Assert.True(rv.ShowPrintButton)
        ' The email menu item is disabled rather than hidden.
        Assert.False(Member(Of Telerik.WinControls.RadItem)(Viewer(), "MnuBtnEmailReport").Enabled)
    End Sub

    <Fact>
    Public Sub DynamicFilter_FromListX2_FiltersAndResets()
        Dim t = Data()
        Dim host As New Form, lst As New ListX2
        host.Controls.Add(lst) : host.Show()
        lst.LoadData(t.DefaultView)
        lst.ActivateAdvancedSearchDataSourceOnControl(t, Sorts(), "name", "serial")
        Dim filtered = "", reset = "", desc = ""
        ' OnKeyUp is protected, so it is invoked by reflection with F10 to open the filter dialog
        ' as a key press would.
        Answering(Sub() GetType(Control).GetMethod("OnKeyUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(lst, {New KeyEventArgs(Keys.F10)}),
                  Sub(dlg)
                      AddFilter(dlg, "qty", Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators.GreaterThan, "5")
                      ' The list items and the description are read while the dialog is still
                      ' open, before the reset.
                      filtered = String.Join(",", lst.Items.Cast(Of Object)) : desc = lst.GetActiveFilters_UserDescription()
                      Ctl(Of Button)(dlg, "btnreset").PerformClick()
                      reset = String.Join(",", lst.Items.Cast(Of Object))
                      Ctl(Of Button)(dlg, "BtnClose").PerformClick()
                  End Sub)
        Assert.Equal("Beta,Gamma", filtered)
        ' The description names the operator "Greater than or Equal", and the list keeps Beta (qty
        ' 5) and Gamma (qty 8).
        Assert.Equal("Qty Greater than or Equal 5", desc)
        Assert.Equal("Beta,Alpha,Gamma", reset)
    End Sub

    <Fact>
    Public Sub DynamicFilter_FromViewer_FiltersReport_FillsBanner_Resets()
        ShowTelerikReport(NewReport(), "Sales", SortCriteria:=Sorts(), _ReportUID:=Uid)
        Dim f = Viewer()
        Dim banner = Ctl(Of System.Windows.Forms.TextBox)(f, "TxtAppliedFilters")
        ' bannerShown starts True, so the False assertion below proves the reset hid the banner.
        Dim one = "", two = "", bannerText = "", afterReset = "", bannerShown = True
        Answering(Sub() Ctl(Of Button)(f, "BtnFind").PerformClick(),
                  Sub(dlg)
                      AddFilter(dlg, "name", Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators.StartsWith, "g")
                      one = Lines(f)
                      AddFilter(dlg, "qty", Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators.Not_Equal, "8")
                      ' The second filter is added on top of the first: names starting with g and
                      ' qty not 8 leave no rows.
                      two = Lines(f) : bannerText = banner.Text
                      Ctl(Of Button)(dlg, "btnreset").PerformClick()
                      afterReset = Lines(f) : bannerShown = banner.Visible
                      Ctl(Of Button)(dlg, "BtnClose").PerformClick()
                  End Sub)
        Assert.Equal("Sales Report|Gamma 8|", one)
        Assert.Equal("Sales Report|", two)
        ' Applied filters are joined with " + ", each as display column, operator text and value.
        Assert.Equal("The following filters have been applied on the report : Name Starts With g + Qty Not Equal 8", bannerText)
        Assert.Equal("Sales Report|Beta 5|Alpha 3|Gamma 8|", afterReset)
        Assert.False(bannerShown)
    End Sub

    ''' <summary>Each operator gives the same rows on a list (RowFilter) as on a report through the viewer's filter dialog.</summary>
    <Fact>
    Public Sub FilterOperators_SameRowsOnListAndReport()
        ' Each tuple holds the column, the operator as an integer code, the first value, the
        ' second value, the column type and the expected rows, written as "name qty" in source
        ' order and joined with "|".
        Dim cases As New List(Of Tuple(Of String, Integer, String, String, Type, String)) From {
            Tuple.Create("qty", 4, "3", "5", GetType(Integer), "Beta 5|Alpha 3"),
            Tuple.Create("qty", 2, "5", "", GetType(Integer), "Beta 5|Gamma 8"),
            Tuple.Create("qty", 3, "5", "", GetType(Integer), "Beta 5|Alpha 3"),
            Tuple.Create("name", 0, "Alpha", "", GetType(String), "Alpha 3"),
            Tuple.Create("name", 1, "Alpha", "", GetType(String), "Beta 5|Gamma 8"),
            Tuple.Create("name", 5, "mm", "", GetType(String), "Gamma 8"),
            Tuple.Create("name", 6, "B", "", GetType(String), "Beta 5")}
        Dim onList As New List(Of String), onReport As New List(Of String)
        For Each c In cases
            Dim t = Data()
            Dim fs As New Shared_Dynamic_Filters_Code_Structure.MainFilterStructure
            fs.AddFilter(c.Item1, c.Item1, CType(c.Item2, Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators), c.Item3, c.Item4, c.Item5)
            ' The list side applies the generated RowFilter string directly to a fresh table for
            ' each case.
            t.DefaultView.RowFilter = fs.GetRowFilterStr
            onList.Add(String.Join("|", t.DefaultView.Cast(Of DataRowView).Select(Function(x) x("name") & " " & x("qty"))))
        Next
        ShowTelerikReport(NewReport(), "F", SortCriteria:=Sorts(), _ReportUID:=Uid)
        Dim f = Viewer()
        Answering(Sub() Ctl(Of Button)(f, "BtnFind").PerformClick(),
                  Sub(dlg)
                      For Each c In cases
                          AddFilter(dlg, c.Item1, CType(c.Item2, Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators), c.Item3, c.Item4)
                          ' Strips the title and the trailing "|" to match the list format. For
                          ' example, "Sales Report|Beta 5|Alpha 3|" becomes "Beta 5|Alpha 3".
                          onReport.Add(Lines(f).Replace("Sales Report|", "").TrimEnd("|"c))
                          ' Resets after each case, so each filter applies on its own and not on
                          ' top of the previous one.
                          Ctl(Of Button)(dlg, "btnreset").PerformClick()
                      Next
                      Ctl(Of Button)(dlg, "BtnClose").PerformClick()
                  End Sub)
        Assert.Equal(cases.Select(Function(c) c.Item6), onList)
        Assert.Equal(cases.Select(Function(c) c.Item6), onReport)
    End Sub

    ''' <summary>Dates typed in the user's culture (here day/month) filter a Date column.</summary>
    <Fact>
    Public Sub DateFilter_ReadsTheUsersDates()
        Dim old = Threading.Thread.CurrentThread.CurrentCulture
        ' Under en-GB, "01/03/2025" reads as 1 March, day first.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
        Try
            Dim t As New DataTable
            t.Columns.Add("received", GetType(Date))
            t.Rows.Add(#2/15/2025#) : t.Rows.Add(#3/1/2025#) : t.Rows.Add(#3/10/2025#)
            Dim fs As New Shared_Dynamic_Filters_Code_Structure.MainFilterStructure
            fs.AddFilter("received", "Received", Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators.GreaterThan, "01/03/2025", "", GetType(Date))
            t.DefaultView.RowFilter = fs.GetRowFilterStr
            ' Both 1 March and 10 March are kept, so the row equal to the typed date passes this
            ' filter.
            Assert.Equal(2, t.DefaultView.Count)
            fs.ClearAll()
            fs.AddFilter("received", "Received", Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators.Between, "15/02/2025", "01/03/2025", GetType(Date))
            t.DefaultView.RowFilter = fs.GetRowFilterStr
            ' Between keeps both end dates, 15 February and 1 March, and excludes 10 March.
            Assert.Equal({#2/15/2025#, #3/1/2025#}, t.DefaultView.Cast(Of DataRowView).Select(Function(r) CDate(r("received"))))
        Finally
            ' The thread's culture is restored even when an assertion fails, so later tests parse
            ' dates normally.
            Threading.Thread.CurrentThread.CurrentCulture = old
        End Try
    End Sub

    ''' <summary>A name with an apostrophe filters as typed, by equality and by contains.</summary>
    <Fact>
    Public Sub TextFilter_KeepsApostrophes()
        Dim t As New DataTable
        t.Columns.Add("name", GetType(String))
        t.Rows.Add("O'Neil") : t.Rows.Add("Neil")
        For Each op In {Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators.Equal, Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators.Contains}
            Dim fs As New Shared_Dynamic_Filters_Code_Structure.MainFilterStructure
            fs.AddFilter("name", "Name", op, "O'Neil", "", GetType(String))
            t.DefaultView.RowFilter = fs.GetRowFilterStr
            ' Single throws unless exactly one row matches, so both operators must keep O'Neil and
            ' drop Neil.
            Assert.Equal("O'Neil", t.DefaultView.Cast(Of DataRowView).Single()("name"))
        Next
    End Sub

    <Fact>
    Public Sub ChartBuilder_BarLinePie_OfTheRows()
        Using f As New FrmTelerikDynamicChart("Sales", Data().DefaultView, Sorts())
            f.Show()
            Dim values = Ctl(Of Telerik.WinControls.UI.RadListControl)(f, "LstColumns")
            ' Of the two Sorts entries, the test expects one offered as the category field and one
            ' as a value column.
            Assert.Equal(1, Ctl(Of ComboX2)(f, "txtmainfield").Items.Count)
            Assert.Equal(1, values.Items.Count)
            values.Items(0).Selected = True
            Ctl(Of Button)(f, "BtnGenerate").PerformClick()
            Dim chart = Ctl(Of Telerik.WinControls.UI.RadChartView)(f, "Chart1")
            Assert.IsType(Of Telerik.WinControls.UI.BarSeries)(chart.Series.Single)
            Assert.Equal("name", chart.Series(0).CategoryMember)
            Dim tbl = CType(chart.DataSource, DataSet).Tables(chart.Series(0).DataMember)
            ' The chart's table holds one category=value pair per source row, in source order.
            Assert.Equal("Beta=5;Alpha=3;Gamma=8", String.Join(";", tbl.Rows.Cast(Of DataRow).Select(Function(x) x(0) & "=" & x(1))))
            Ctl(Of RadioButton)(f, "chklinechart").Checked = True
            ' Choosing the line option replaces the series without clicking Generate again.
            Assert.IsType(Of Telerik.WinControls.UI.LineSeries)(chart.Series.Single)
            Ctl(Of RadioButton)(f, "chkpiechart").Checked = True
            Ctl(Of Button)(f, "BtnGenerate").PerformClick()
            Assert.IsType(Of Telerik.WinControls.UI.PieSeries)(chart.Series.Single)
            ' The pie chart is produced only after Generate is clicked, and the area type changes
            ' to Pie.
            Assert.Equal(Telerik.WinControls.UI.ChartAreaType.Pie, chart.AreaType)
        End Using
    End Sub

    ''' <summary>A report over a DataSet (neither a table nor a view) keeps its rows; search leaves it be and advanced setup is hidden.</summary>
    <Fact>
    Public Sub Viewer_ShowsADataSetSource_SearchAndSetupLeaveIt()
        Dim ds As New DataSet : ds.Tables.Add(Data())
        Dim rep = NewReport()
        rep.DataSource = ds
        ShowTelerikReport(rep, "Sales", SortCriteria:=Sorts(), _ReportUID:=Uid)
        Dim f = Viewer()
        ' The viewer keeps the DataSet object itself as the report source.
        Assert.Same(ds, f.GetInternalTelerikReportObject.DataSource)
        Assert.Equal("Sales Report|Beta 5|Alpha 3|Gamma 8|", Lines(f))
        Ctl(Of Button)(f, "BtnFind").PerformClick()
        ' For a DataSet source, the advanced setup menu item is collapsed.
        Assert.Equal(Telerik.WinControls.ElementVisibility.Collapsed, Member(Of Telerik.WinControls.RadItem)(f, "MnuBtnAdvancedSetup").Visibility)
    End Sub

    <Fact>
    Public Sub TemplateHtml_QuotesEachAttribute_LeavesTheTextAlone()
        ' Unquoted attribute values are wrapped in double quotes, while the text "Total = 5" keeps
        ' its equals sign untouched.
        Assert.Equal("<P align=""center"">Total = 5</P>", DynamicReportTemplate.GetHtml("<P align=center>Total = 5</P>"))
        Assert.Equal("<FONT face=""Arial"" size=""4"">Hi</FONT>", DynamicReportTemplate.GetHtml("<FONT face=Arial size=4>Hi</FONT>"))
        ' An attribute that is already quoted stays as it is, and only align=right gets quotes.
        Assert.Equal("<P style=""color: red"" align=""right"">Hi</P>", DynamicReportTemplate.GetHtml("<P style=""color: red"" align=right>Hi</P>"))
    End Sub

    <Fact>
    Public Sub Template_ImageRowWithNoText_IsPutOnTheReport()
        Dim c As New DataTable("contents")
        c.Columns.Add("template", GetType(Integer)) : c.Columns.Add("ReportSection", GetType(Integer)) : c.Columns.Add("ContentType", GetType(Integer))
        c.Columns.Add("Height", GetType(Decimal)) : c.Columns.Add("Text", GetType(String)) : c.Columns.Add("Image", GetType(Byte()))
        Dim png As Byte()
        Using bmp As New System.Drawing.Bitmap(4, 4), ms As New MemoryStream
            bmp.Save(ms, System.Drawing.Imaging.ImageFormat.Png) : png = ms.ToArray
        End Using
        ' The Text cell is DBNull instead of an empty string, and the image row is still expected
        ' to add one picture.
        c.Rows.Add(1, DynamicReportTemplate.ReportSections.ReportHeader, DynamicReportTemplate.ContentTypes.Image, 50D, DBNull.Value, png)
        Dim rep = NewReport()
        Using tp As New DynamicReportTemplate
            ' Template 1 is applied directly by its serial, so no picker dialog appears.
            tp.BuildReport_Using_Template(rep, 1, c, Uid)
        End Using
        Assert.Single(rep.Items.Find(GetType(R.PictureBox), True))
    End Sub

    <Fact>
    Public Sub SecuringAPdfThatCannotBeEncrypted_KeepsTheFile()
        Dim p = Path.Combine(NewFolder("rept"), "again")
        Assert.True(CBool(Fn("ExportTelerikReportToPDF", p, NewReport())))
        Dim secured = File.ReadAllBytes(p & ".pdf")
        ' Already print-only, so it cannot be encrypted a second time.
        SecureExported_PDF_File_Without_ExceptionHandling(p & ".pdf")
        ' The file's bytes are identical after the call, and no "_"-suffixed file is left behind.
        Assert.Equal(secured, File.ReadAllBytes(p & ".pdf"))
        Assert.False(File.Exists(p & "_.pdf"))
    End Sub
End Class
