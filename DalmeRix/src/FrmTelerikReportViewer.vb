''' <summary>
''' Hosts a Telerik report or report book in a viewer window and adds sorting, filtering, paper
''' size, section visibility, templates, e-mail, PDF export and chart tools around it. For a single
''' report, the constructor copies the data source into ReportDataSourceTBL, clones the original
''' filters and saves the report's format to file. It then runs
''' Load_and_Run_Report_Advanced_Formatting, which pads the table, puts the order column first in
''' the sort, applies per-section settings from an XML file, binds the table and applies the last
''' template. Later handlers change sorting, filters, page settings or section visibility on the
''' report held by RepViewer1 and then refresh it. Filters are always rebuilt from OriginalFilters
''' plus CurrentFilters, so that pair and the working table are the state shared across calls.
''' </summary>
Public Class FrmTelerikReportViewer
    ''' <summary>
    ''' Working copy of the report data. It is the same table a DataTable source passed in, or a new
    ''' table made from a DataView source. Padding rows and date text columns are added to it, and
    ''' it is bound back to the report on each formatting run.
    ''' </summary>
    Dim ReportDataSourceTBL As DataTable = Nothing
    Dim EmailSubject As String = ""
    Dim EmailsList As New List(Of String)
    Dim EmailBody As String = ""
    Dim ToEmail As String
    Dim ShowHideSectionNameStartsWith As String = ""
    ''' <summary>
    ''' Page settings restored when the "Default Paper Size" item is chosen in
    ''' txtpapersize_SelectedIndexChanged; the size and margins below are converted to centimeters
    ''' there.
    ''' </summary>
    Dim DefaultPaperKind As System.Drawing.Printing.PaperKind = Drawing.Printing.PaperKind.A4 '- Enumerators Keeping Kind of Paper Size
    Dim DefaultPaperSize As Telerik.Reporting.Drawing.SizeU             ' Represents the width and Height of the used Paper Type
    Dim DefaultMargins As Telerik.Reporting.Drawing.MarginsU         ' represents Report Margins
    ''' <summary>
    ''' Backing field for Report_UID, which selects the per-report formatting file, the template
    ''' history and the saved custom page setup.
    ''' </summary>
    Dim StorageVariable_for_Report_Unique_Identifier As String = ""
    ''' <summary>
    ''' Sort choices given by the caller. They also serve as the searchable columns in BtnFind_Click
    ''' and as the column list for the chart form.
    ''' </summary>
    Dim CriteriaList As List(Of DalmeRix.ZallevexCTLS2.ListItem)
    ''' <summary>
    ''' Filters the user has chosen. The filter dialog receives this same object and this form, and
    ''' ApplyFilterStructure turns its rows into report filters.
    ''' </summary>
    Dim CurrentFilters As Shared_Dynamic_Filters_Code_Structure.MainFilterStructure
    ''' <summary>
    ''' Clones of the report's filters taken at construction. ResetReportToOriginalFilters restores
    ''' from these, so user filters never accumulate on top of each other.
    ''' </summary>
    Dim OriginalFilters As List(Of Telerik.Reporting.Data.Filter)
    ''' <summary>
    ''' Negative values keep these modes apart from System.Drawing.Printing.PaperKind values, which
    ''' are zero or above and share the same paper size combo.
    ''' </summary>
    Public Enum EnumCustomPrintingModes
        Default_Size = (-1)
        Custom_Setup = (-2)
        Last_Custom_Setup = (-3)
    End Enum

#Region "Redesign Constructor"
    ''' <summary>
    ''' The order of steps matters. Report_UID is set before the formatting run because the
    ''' formatting file and template history are looked up by it, and the format is saved to file
    ''' before the first run so that a later reload can read it back.
    ''' </summary>
    Public Sub New(ByVal RepObject As Telerik.Reporting.Report, ByVal RepTitle As String, ByVal _EmailsList As List(Of String), Optional ByVal _EmailSubject As String = "", Optional ByVal _EmailBody As String = "", Optional ByVal _toEmail As String = "", Optional ByVal ShowHideSectionOptions As Boolean = False, Optional ByVal _ShowHideSectionNameStartsWith As String = "", Optional ByVal ShowHideDefaultValue As Boolean = False, Optional ByVal SortCriteria As List(Of ZallevexCTLS2.ListItem) = Nothing, Optional ByVal AdditionalEmptyRows As Integer = 0, Optional ByVal _ReportUID As String = "")

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        chkshowdetails.Visible = ShowHideSectionOptions
        ' Non-empty prefix makes Load_and_Run_Report_Advanced_Formatting skip its own refresh,
        ' since the checkbox handler called at the end of this constructor refreshes instead.
        ShowHideSectionNameStartsWith = _ShowHideSectionNameStartsWith
        chkshowdetails.Checked = ShowHideDefaultValue
        '-----------------------  Acquire Email Data 
        BuildEmailList(_EmailsList, RepTitle, (IIf(_EmailSubject.Trim.Length > 0, _EmailSubject, RepTitle)), _EmailBody, _toEmail)
        '----------------- Aquire unique report identifier
        Me.Report_UID = _ReportUID
        '----------------- Aquire Report Data Table
        If Not IsNothing(RepObject.DataSource) Then
            ' Only an exact DataTable or DataView is captured. Any other source leaves
            ' ReportDataSourceTBL Nothing, and the padding and section formatting steps are then
            ' skipped, so advanced setup is hidden as well.
            If RepObject.DataSource.GetType Is GetType(DataTable) Then
                ' Same table object as the report source, so padding rows and added columns change
                ' the caller's table too.
                Me.ReportDataSourceTBL = RepObject.DataSource
            ElseIf RepObject.DataSource.GetType Is GetType(DataView) Then
                ' ToTable makes a new table, so later changes never reach the caller's view; the
                ' report is rebound to this copy.
                ReportDataSourceTBL = CType(RepObject.DataSource, DataView).ToTable
            Else
                Me.MnuBtnAdvancedSetup.Visibility = Telerik.WinControls.ElementVisibility.Collapsed
            End If
        Else
            Me.MnuBtnAdvancedSetup.Visibility = Telerik.WinControls.ElementVisibility.Collapsed
        End If

        '------------------ Generate Filters  Structures
        Me.CurrentFilters = New Shared_Dynamic_Filters_Code_Structure.MainFilterStructure
        Me.OriginalFilters = New List(Of Telerik.Reporting.Data.Filter)
        ' Each filter is cloned so that user filters added later to RepObject.Filters cannot
        ' change the saved originals.
        For Each fil As Telerik.Reporting.Data.Filter In RepObject.Filters
            OriginalFilters.Add(CType(fil.Clone, Telerik.Reporting.Data.Filter))
        Next

        '------------------Generate Search And  Sort  Collections List
        Me.BuildSortCriteria_And_Advanced_Search_Cols(SortCriteria)

        '----------------- convert pagesize from points to centimeters
        Me.UnifyPaperSizetoCm(RepObject)

        '------------------ Generate Paper Size Combo
        Me.AddPaperSizeOptions()

        Me.Text = RepTitle

        '-------------------- Supply Report with Sorting and  GroupIng In Terms of  Advanced Formatting File
        Using Serializer As New TelerikReportingSupportCode.TelerikReportSerializer(RepObject)
            ' Writes the report's current sorting, grouping and format to file; the formatting run
            ' with ReloadStandardFile True reads it back through FormatReportFromFile.
            Serializer.SaveReportFormatToFile()
        End Using

        ' False skips the reload from file on this first run, since the report already has the
        ' format just saved.
        Me.Load_and_Run_Report_Advanced_Formatting(RepObject, False, AdditionalEmptyRows)
        ' Applies the initial show or hide state of prefixed sections. The prefix check in the
        ' handler makes this a no-op when no prefix was given.
        chkshowdetails_CheckedChanged(ShowHideDefaultValue, New EventArgs)

    End Sub

    ''' <summary>
    ''' Report book variant: there is no working table, filter set or sort list, so the sort,
    ''' search, feature and paper size panels are hidden and the book is shown as is. An empty
    ''' subject falls back to the title inside BuildEmailList.
    ''' </summary>
    Public Sub New(ByVal ReportBookOject As Telerik.Reporting.ReportBook, ByVal RepTitle As String, ByVal _EmailsList As List(Of String), Optional ByVal _EmailSubject As String = "", Optional ByVal _EmailBody As String = "", Optional ByVal _toEmail As String = "", Optional ByVal _ReportUID As String = "")
        'This call is required by the designer
        InitializeComponent()
        BuildEmailList(_EmailsList, RepTitle, _EmailSubject, _EmailBody, _toEmail)
        ' Each report in the book has its page size converted, so the page settings of all of them
        ' are handled the same way.
        For Each RepObj As Telerik.Reporting.Report In ReportBookOject.Reports
            UnifyPaperSizetoCm(RepObj)
        Next
        AddPaperSizeOptions()
        Me.Report_UID = _ReportUID
        Me.PanelAdvancedSearch.Hide()
        Me.PanelSort.Hide()
        Me.PanelFeaturesBtn.Hide()
        Me.PanelPaperSize.Hide()

        Me.Text = RepTitle
        Me.RepViewer1.Report = ReportBookOject
        Me.RepViewer1.RefreshReport()
        Me.RepViewer1.Refresh()
        Me.Activate()
    End Sub

#End Region

    ''' <summary>
    ''' Applies permission flags, hides the template menu items when the template files are missing,
    ''' switches captions to Arabic with right to left layout when Lang is False, and starts at page
    ''' width zoom.
    ''' </summary>
    Private Sub FrmTelerikReportViewer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The print, export and e-mail permissions apply only when IsReportsControlled is set;
        ' otherwise the viewer keeps its own button settings.
        If IsReportsControlled Then
            With Me.RepViewer1
                .ShowPrintButton = Zallevex_Library_Variables_and_Routines.AllowReportPrint
                .ShowExportButton = Zallevex_Library_Variables_and_Routines.AllowReportExport
                Me.MnuBtnEmailReport.Enabled = Zallevex_Library_Variables_and_Routines.AllowReportEmail
            End With
            Me.RepViewer1.BringToFront()
        End If
      
        ' Either template file missing is enough to hide both apply and cancel; the apply handler
        ' checks again and shows an error if a file disappears later.
        If System.IO.File.Exists(DynamicReport_ContentTable_FiltePath) = False OrElse System.IO.File.Exists(DynamicReport_TemplatesDefinitionTable_FilePath) = False Then
            Me.MnuBtnApplyTemplate.Visibility = Telerik.WinControls.ElementVisibility.Collapsed
            Me.MnuBtnCancelTemplate.Visibility = Telerik.WinControls.ElementVisibility.Collapsed
        End If

        If Zallevex_Library_Variables_and_Routines.Lang = False Then
            Me.BtmPanel.RightToLeft = Windows.Forms.RightToLeft.Yes
            lblsortby.Text = "ترتيب التقرير"
            lblpapersize.Text = "مقاس الورق"
            Me.MnuBtnApplyTemplate.Text = "رأس و ذيل التقرير"
            Me.BtnFeaturesMenu.Text = "وظائف إضافية"
            Me.MnuBtnAdvancedSetup.Text = "إعدادات متقدمة لشكل التقرير"
            Me.MnuBtnClose.Text = "إغلاق التقرير"
            Me.MnuBtnEmailReport.Text = "إرسال التقرير بالبريد الاليكترونى"
            MnuBtnCancelTemplate.Text = "إلغاء رأس و ذيل الصفحة"
            BtnFind.Text = "  بحث متقدم و تصفية"
            Me.ToolTip1.SetToolTip(Me.BtnGraphGenerator, "بناء رسوم بيانية")
        Else
            Me.RepViewer1.RightToLeft = Windows.Forms.RightToLeft.No
        End If
      

        Me.RepViewer1.ZoomMode = Telerik.ReportViewer.WinForms.ZoomMode.PageWidth
    End Sub

    Public Property Report_UID() As String
        Get
            Return StorageVariable_for_Report_Unique_Identifier
        End Get
        Set(ByVal value As String)
            StorageVariable_for_Report_Unique_Identifier = value
        End Set
    End Property
    ''' <summary>
    ''' Rebuilds the report around the working table. It removes old padding rows, adds
    ''' AdditionalEmptyRowsToAdd new ones, makes the order column the first sort key, optionally
    ''' reloads the saved format, then applies section visibility, print on every page and font
    ''' changes from the formatting file. After that it binds the table, applies the last template
    ''' and refreshes. Errors in the formatting part are logged and shown, but binding and display
    ''' still run.
    ''' </summary>
    Private Sub Load_and_Run_Report_Advanced_Formatting(ByVal ReportObj As Telerik.Reporting.Report, ByVal ReloadStandardFile As Boolean, ByVal AdditionalEmptyRowsToAdd As Integer)
        '---------------------------- Generate Grouping and Sort Expressions
        Try
            Dim DsAdvancedFormatting As DataSet
            ' With no working table every formatting step is skipped and the report is bound and
            ' shown as it is.
            If Not IsNothing(ReportDataSourceTBL) Then
                With ReportDataSourceTBL
                    ' DataColumnCollection returns Nothing for an unknown name, so the order
                    ' column is added on the first run. Rows already in the table keep DBNull in
                    ' it.
                    If IsNothing(.Columns(TelerikReportingSupportCode.UniquePrimaryOrderColumnName)) Then
                        .Columns.Add(TelerikReportingSupportCode.UniquePrimaryOrderColumnName, GetType(Integer))
                    Else
                        ' Loops backward so RemoveAt does not shift rows that are still to be
                        ' checked. Rows whose order column equals 1 are padding from an earlier
                        ' run and are removed, so repeated runs do not pile up rows. For example,
                        ' 3 padding rows followed by a call with 2 leaves 2.
                        For rows As Integer = .Rows.Count - 1 To 0 Step -1
                            If Not IsDBNull(.Rows(rows).Item(TelerikReportingSupportCode.UniquePrimaryOrderColumnName)) Then
                                If .Rows(rows).Item(TelerikReportingSupportCode.UniquePrimaryOrderColumnName) = 1 Then
                                    .Rows.RemoveAt(rows)
                                End If
                            End If

                        Next
                        ' Commits the removals so the table holds no deleted rows when the new
                        ' padding is added.
                        .AcceptChanges()
                    End If

                    '------------------------ Generate Empty Rows as Requested by the Templates
                    If AdditionalEmptyRowsToAdd > 0 Then
                        ' Each padding row is empty except for the order column, set to 1. That
                        ' value marks it for removal on the next run and lets
                        ' MnuBtnAdvancedSetup_Click count padding by selecting rows where it
                        ' equals 1.
                        For i As Integer = 1 To AdditionalEmptyRowsToAdd
                            Dim newrow As DataRow = .NewRow
                            newrow.Item(TelerikReportingSupportCode.UniquePrimaryOrderColumnName) = 1
                            .Rows.Add(newrow)
                        Next
                        .AcceptChanges()
                    End If

                End With

                '---------------------------- Generate Grouping and Sort Expressions

                With ReportObj
                    ' The order column is put first in the sort unless it already is, so padding
                    ' rows (value 1) and data rows are ordered apart from each other before any
                    ' user sort applies. Repeated runs do not insert it twice.
                    If .Sorting.Count > 0 Then
                        If .Sorting.Item(0).Expression <> TelerikReportingSupportCode.UniquePrimaryOrderColumnName Then
                            .Report.Sorting.Insert(0, New Telerik.Reporting.Data.Sorting(TelerikReportingSupportCode.UniquePrimaryOrderColumnName, Telerik.Reporting.Data.SortDirection.Asc))
                        End If
                    Else
                        .Report.Sorting.Add(New Telerik.Reporting.Data.Sorting(TelerikReportingSupportCode.UniquePrimaryOrderColumnName, Telerik.Reporting.Data.SortDirection.Asc))
                    End If
                End With

                '------------------------------- Auto Formatting - Sorting - Grouping - Etc
                If ReloadStandardFile Then
                    Using Serializer As New TelerikReportingSupportCode.TelerikReportSerializer(ReportObj)
                        Serializer.FormatReportFromFile()
                    End Using
                End If

                '------------------------------ Auto Section visibility
                If IO.File.Exists(TelerikReportingSupportCode.GetReportAdvancedFormattingFileName(ReportObj, Me.Report_UID)) Then
                    DsAdvancedFormatting = New DataSet
                    DsAdvancedFormatting.ReadXml(TelerikReportingSupportCode.GetReportAdvancedFormattingFileName(ReportObj, Me.Report_UID))
                    If Not IsNothing(DsAdvancedFormatting.Tables("sections")) Then
                        For Each row As DataRow In DsAdvancedFormatting.Tables("sections").Rows
                            ' Find with False searches only the report's own items, not nested
                            ' ones. A name with no match is skipped and the rest of the rows are
                            ' still applied.
                            If ReportObj.Items.Find(row("idname"), False).Length > 0 Then
                                Dim section As Telerik.Reporting.ReportItemBase = ReportObj.Items.Find(row("idname"), False)(0)
                                '----------------------------------- Handling section visbility
                                If row("visible") = 1 Then
                                    section.Visible = True
                                Else
                                    section.Visible = False
                                End If
                                '----------------------------------- Handling sections print on every page
                                If Not IsDBNull(row("printoneverypage")) Then
                                    ' Only group headers and footers have PrintOnEveryPage, so
                                    ' other item types ignore that column even when it is set.
                                    Select Case ReportObj.Items.Find(row("idname"), False)(0).GetType.ToString
                                        Case GetType(Telerik.Reporting.GroupHeaderSection).ToString
                                            If row("printoneverypage") = 1 Then ' True
                                                CType(ReportObj.Items.Find(row("idname"), False)(0), Telerik.Reporting.GroupHeaderSection).PrintOnEveryPage = True
                                            Else
                                                CType(ReportObj.Items.Find(row("idname"), False)(0), Telerik.Reporting.GroupHeaderSection).PrintOnEveryPage = False
                                            End If
                                        Case GetType(Telerik.Reporting.GroupFooterSection).ToString
                                            If row("printoneverypage") = 1 Then ' True
                                                CType(ReportObj.Items.Find(row("idname"), False)(0), Telerik.Reporting.GroupFooterSection).PrintOnEveryPage = True
                                            Else
                                                CType(ReportObj.Items.Find(row("idname"), False)(0), Telerik.Reporting.GroupFooterSection).PrintOnEveryPage = False
                                            End If
                                    End Select
                                End If
                                ' A fontsize of 0 means no size change, and fontbold 1 means bold.
                                ' When neither applies the text boxes are left as they are.
                                If row("fontbold") = 1 Or row("fontsize") <> 0 Then
                                    Try
                                        Dim txt As Object
                                        ' True makes the search recursive, so every text box in
                                        ' the section is changed, including those inside nested
                                        ' containers.
                                        For Each txt In section.Items.Find(GetType(Telerik.Reporting.TextBox), True)
                                            With CType(txt, Telerik.Reporting.TextBox)
                                                If row("fontsize") <> 0 Then
                                                    ' The stored value is a size offset in the font's
                                                    ' own unit: a 10 point font with fontsize 2 becomes
                                                    ' 12 points, and -1 makes it 9.
                                                    .Style.Font.Size = .Style.Font.Size.Add(New Telerik.Reporting.Drawing.Unit(row("fontsize"), .Style.Font.Size.Type))
                                                End If
                                                If row("fontbold") = 1 Then
                                                    .Style.Font.Bold = True
                                                End If
                                            End With
                                        Next
                                    Catch ex As Exception
                                        ' Font errors are logged here so the remaining sections
                                        ' are still processed.
                                        LogError(ex.ToString & " :: @ FrmTelerikReportViewer.Load_and_Run_Report_Advanced_Formatting  -- Font Processing (Size and Bold) --")
                                    End Try
                                End If
                            End If
                        Next
                    End If
                End If
            End If

        Catch ex As Exception
            LogError(ex.ToString & " :: @dalmerix.FrmTelerikReportViewer.Run_Report_Advanced_Formatting")
            Connerror("")
        End Try

        '------------------------------  View List in Telerik Report View
        If Not IsNothing(ReportDataSourceTBL) Then ReportObj.DataSource = ReportDataSourceTBL
        ' The report is bound to the working table, so a DataView source is replaced by the copy
        ' taken in the constructor. That copy includes the added order column and the padding
        ' rows. Any other source stays as the report has it.
        RepViewer1.Report = ReportObj

        '---------------------------- automatic adjustment of the report  format by templates
        If Not IsNothing(RepViewer1.Report) Then
            ' Reapplies the template last chosen for this report and Report_UID. The cancel item
            ' is enabled only when one was actually applied.
            Me.Cursor = Cursors.WaitCursor
            Using btemplate As New DynamicReportTemplate
                If btemplate.BuildReportBasedOnLastSelectedTemplate(CType(Me.RepViewer1.Report, Telerik.Reporting.Report), Me.Report_UID, Nothing) Then
                    MnuBtnCancelTemplate.Enabled = True
                End If
            End Using
            Me.Cursor = Cursors.Arrow
        End If
        '---------------------------- end of Report Template Application with Report Header and Footer 

        If Me.ShowHideSectionNameStartsWith.Trim.Length = 0 Then
            ' Refreshes here only when no section prefix is set.
            RepViewer1.RefreshReport()
        End If

        '-----------------------------------done.
        Me.Activate()
        Me.BringToFront()
    End Sub
    ''' <summary>
    ''' Fills the paper size combo. The first item is the default size at -1, followed by fixed
    ''' PaperKind values, then the custom (-2) and last custom (-3) modes.
    ''' txtpapersize_SelectedIndexChanged tells these apart by number.
    ''' </summary>
    Private Sub AddPaperSizeOptions()
        With Me.txtpapersize
            .Items.Clear()
            .Items.Add(New ZallevexCTLS2.ListItem(IIf(Zallevex_Library_Variables_and_Routines.Lang = False, "الحجم الافتراضى", "Default Paper Size"), CInt(EnumCustomPrintingModes.Default_Size)))
            .SelectedIndex = 0
            .Items.Add(New ZallevexCTLS2.ListItem("A4", Drawing.Printing.PaperKind.A4))
            .Items.Add(New ZallevexCTLS2.ListItem("A4 Rotated", Drawing.Printing.PaperKind.A4Rotated))
            .Items.Add(New ZallevexCTLS2.ListItem("A5", Drawing.Printing.PaperKind.A5))
            .Items.Add(New ZallevexCTLS2.ListItem("A5 Rotated", Drawing.Printing.PaperKind.A5Rotated))
            .Items.Add(New ZallevexCTLS2.ListItem("A3", Drawing.Printing.PaperKind.A3))
            .Items.Add(New ZallevexCTLS2.ListItem("A3 Rotated", Drawing.Printing.PaperKind.A3Rotated))
            .Items.Add(New ZallevexCTLS2.ListItem("Letter", Drawing.Printing.PaperKind.Letter))
            .Items.Add(New ZallevexCTLS2.ListItem("Letter Rotated", Drawing.Printing.PaperKind.LetterRotated))
            .Items.Add(New ZallevexCTLS2.ListItem("Custom Size", CInt(EnumCustomPrintingModes.Custom_Setup)))
            .Items.Add(New ZallevexCTLS2.ListItem("Last Custom Size", CInt(EnumCustomPrintingModes.Last_Custom_Setup)))
        End With

    End Sub
    '------------------------------------------- send email to configure
    Private Sub BuildEmailList(ByVal _EmailsList As List(Of String), Optional ByVal Reptitle As String = "", Optional ByVal _EmailSubject As String = "", Optional ByVal _EmailBody As String = "", Optional ByVal _toEmail As String = "")
        ' The caller's list object is kept, not copied.
        EmailsList = _EmailsList
        If _EmailSubject.Length = 0 Then
            EmailSubject = Reptitle
        Else
            EmailSubject = _EmailSubject
        End If

        EmailBody = _EmailBody
        ToEmail = _toEmail

    End Sub

#Region "Dynamic Grouping View Modification"
    ''' <summary>
    ''' With no sort criteria the sort combo is left unfilled and the sort panel is not shown.
    ''' Otherwise the combo starts with a "Default Sort" entry whose value is an empty string, and
    ''' selecting it clears all sorting.
    ''' </summary>
    Private Sub BuildSortCriteria_And_Advanced_Search_Cols(Optional ByVal _SortCriteria As List(Of ZallevexCTLS2.ListItem) = Nothing)

        If Not IsNothing(_SortCriteria) Then
            CriteriaList = _SortCriteria
            With Me.txtsortby
                .Items.Clear()
                .Items.Add(New ZallevexCTLS2.ListItem(IIf(Zallevex_Library_Variables_and_Routines.Lang = False, "الترتيب الافتراضى", "Default Sort"), ""))
                .SelectedIndex = 0
                For Each itm As ZallevexCTLS2.ListItem In _SortCriteria
                    .Items.Add(New ZallevexCTLS2.ListItem(itm.MyText, itm.MyValue))
                Next
            End With
            PanelSort.Show()
        End If
    End Sub
    ''' <summary>
    ''' The advanced search and graph panels follow the sort panel's visibility, since both depend
    ''' on the same criteria list.
    ''' </summary>
    Private Sub PanelSort_VisibleChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PanelSort.VisibleChanged
        Me.PanelAdvancedSearch.Visible = PanelSort.Visible
        Me.PanelGraphBtn.Visible = PanelSort.Visible
        Me.PanelGraphBtn.BringToFront()
    End Sub
#End Region

    Public Function GetInternalTelerikReportObject() As Telerik.Reporting.Report
        ' TryCast gives Nothing when the viewer holds a report book rather than a single report.
        Return TryCast(Me.RepViewer1.Report, Telerik.Reporting.Report)
    End Function

    ''' <summary>
    ''' Reruns the full formatting pass on the report already in the viewer. Pass ReloadStandardFile
    ''' True to restore the format saved at construction, and the wanted padding row count, since
    ''' existing padding is removed first.
    ''' </summary>
    Public Sub RefreshReport(Optional ByVal ReloadStandardFile As Boolean = False, Optional ByVal Additional_EmptyRows As Integer = 0)
        Me.Load_and_Run_Report_Advanced_Formatting(CType(Me.RepViewer1.Report, Telerik.Reporting.Report), ReloadStandardFile, Additional_EmptyRows)
    End Sub

   
    ''' <summary>
    ''' Rebuilds the report filters as the originals plus one or two filters for each row of
    ''' CurrentFilters, then refreshes the report and the filter banner. Between adds a lower and an
    ''' upper bound. GreaterThan and LessThan are applied inclusively, and Contains and StartsWith
    ''' become Like patterns, for example "ab" becomes "%ab%" or "ab%".
    ''' </summary>
    Public Sub ApplyFilterStructure()
        Dim Repobj As Telerik.Reporting.Report = GetInternalTelerikReportObject()
        '---------------------------------------- removing old filters
        ResetReportToOriginalFilters(False)

        '--------------------------------------- adding current filters
        For Each fil As Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.FilterDetailsRow In CurrentFilters.Filters
            Select Case fil.OperatorType
                Case Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators.Between
                    Repobj.Filters.Add(fil.ColName, Telerik.Reporting.Data.FilterOperator.GreaterOrEqual, fil.Value1)
                    Repobj.Filters.Add(fil.ColName, Telerik.Reporting.Data.FilterOperator.LessOrEqual, fil.Value2)
                Case Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators.Contains
                    Repobj.Filters.Add(fil.ColName, Telerik.Reporting.Data.FilterOperator.Like, "%" & fil.Value1 & "%")
                Case Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators.Equal
                    Repobj.Filters.Add(fil.ColName, Telerik.Reporting.Data.FilterOperator.Equal, fil.Value1)
                Case Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators.GreaterThan
                    Repobj.Filters.Add(fil.ColName, Telerik.Reporting.Data.FilterOperator.GreaterOrEqual, fil.Value1)
                Case Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators.LessThan
                    Repobj.Filters.Add(fil.ColName, Telerik.Reporting.Data.FilterOperator.LessOrEqual, fil.Value1)
                Case Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators.Not_Equal
                    Repobj.Filters.Add(fil.ColName, Telerik.Reporting.Data.FilterOperator.NotEqual, fil.Value1)
                Case Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators.StartsWith
                    Repobj.Filters.Add(fil.ColName, Telerik.Reporting.Data.FilterOperator.Like, fil.Value1 & "%")
            End Select
        Next
        
        '------------------------------------ Refresh Report With New Filters:
        RepViewer1.RefreshReport()
        RefreshAppliedFiltersBanner_GUI()
        Repobj = Nothing
    End Sub

    ''' <summary>
    ''' Clears the report filters and adds fresh clones of OriginalFilters, so the saved originals
    ''' are never placed in the report and can be restored any number of times. Pass False when more
    ''' filters are about to be added and refreshed by the caller.
    ''' </summary>
    Public Sub ResetReportToOriginalFilters(ByVal _RefreshReport As Boolean)
        Dim RepFilters As Telerik.Reporting.Data.FilterCollection = GetInternalTelerikReportObject.Filters
        RepFilters.Clear()
        For Each fil As Telerik.Reporting.Data.Filter In OriginalFilters
            RepFilters.Add(CType(fil.Clone, Telerik.Reporting.Data.Filter))
        Next
        If _RefreshReport Then
            RepViewer1.RefreshReport()
            RefreshAppliedFiltersBanner_GUI()
        End If
        RepFilters = Nothing
    End Sub
    ''' <summary>
    ''' Builds the search column list from CriteriaList. For a Date column it adds a string column
    ''' holding each row's short date text and offers that column for search. For example
    ''' "=OrderDate" becomes "OrderDate", and the search uses "OrderDate" followed by the suffix
    ''' from GetDateColumnAutoEndPrefix. Other columns are passed unchanged.
    ''' </summary>
    Private Sub BtnFind_Click(sender As Object, e As EventArgs) Handles BtnFind.Click
        Dim NewSearchCols As New List(Of ZallevexCTLS2.ListItem)
        For Each itm As ZallevexCTLS2.ListItem In Me.CriteriaList
            '------------------------- For Date Columns , add extra Search Field ------------------
            Dim TargetColName As String = itm.MyValue.Replace("=", ""), DateTextColName As String = ""
            If Not IsNothing(ReportDataSourceTBL) AndAlso Not IsNothing(ReportDataSourceTBL.Columns(TargetColName)) Then
                If ReportDataSourceTBL.Columns(TargetColName).DataType Is GetType(Date) Then
                    '------------------------ add extra  traget column for before
                    DateTextColName = TargetColName & GetDateColumnAutoEndPrefix
                    NewSearchCols.Add(New ZallevexCTLS2.ListItem(itm.MyText, DateTextColName))
                    ' The text column is filled only when it is first created. Rows added to the
                    ' table later get no date text unless the column is removed first.
                    If IsNothing(ReportDataSourceTBL.Columns(DateTextColName)) Then
                        ReportDataSourceTBL.Columns.Add(DateTextColName, GetType(String))
                        '---------------------- Assigning Up Value
                        For Each row As DataRow In ReportDataSourceTBL.Rows
                            ' A deleted row cannot be read or written, so it is skipped.
                            If row.RowState <> DataRowState.Deleted Then
                                If IsDBNull(row(TargetColName)) Then
                                    row(DateTextColName) = ""
                                Else
                                    row(DateTextColName) = CType(row(TargetColName), Date).ToShortDateString
                                End If
                            End If

                        Next
                        ' Commits the new column values so the filter dialog and the report see a
                        ' table with no pending changes.
                        ReportDataSourceTBL.AcceptChanges()
                    End If
                Else
                    NewSearchCols.Add(New ZallevexCTLS2.ListItem(itm.MyText, itm.MyValue))
                End If
            Else
                NewSearchCols.Add(New ZallevexCTLS2.ListItem(itm.MyText, itm.MyValue))
            End If

        Next

        '-----------------------------------------
        If Not IsNothing(ReportDataSourceTBL) AndAlso Not IsNothing(RepViewer1.Report) AndAlso Not IsNothing(CriteriaList) Then
            Using filterfrm As New FrmDynamicFilterDataSource(Me.Text, NewSearchCols, Me.CurrentFilters, Me, ReportDataSourceTBL)
                filterfrm.ShowDialog()
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Shows the applied filters as one line of text, the intro followed by each row's description
    ''' joined by " + ". For example, filters described "A" and "B" give the intro then "A + B". The
    ''' banner is hidden when there are no filters.
    ''' </summary>
    Public Sub RefreshAppliedFiltersBanner_GUI()
        If Not IsNothing(CurrentFilters) AndAlso CurrentFilters.Filters.Count > 0 Then
            Dim str As New Text.StringBuilder
            With str
                Select Case Zallevex_Library_Variables_and_Routines.Lang
                    Case Languages.Arabic
                        .Append("تم تطبيق التصفيات التالية على التقرير : ")
                    Case Languages.English
                        .Append("The following filters have been applied on the report : ")
                End Select
                Dim IsFirstFilter As Boolean = True
                For Each fil As Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.FilterDetailsRow In CurrentFilters.Filters

                    If IsFirstFilter = True Then
                        IsFirstFilter = False
                    Else
                        .Append(" + ")
                    End If
                    .Append(fil.Description)
                Next
                Me.TxtAppliedFilters.Text = .ToString()
                Me.TxtAppliedFilters.Visible = True
                Me.RepViewer1.BringToFront()
            End With
        Else
            Me.TxtAppliedFilters.Visible = False
        End If
    End Sub

    Private Sub MnuBtnAdvancedSetup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuBtnAdvancedSetup.Click
        If Not IsNothing(RepViewer1.Report) Then
            ' Counts the padding rows, marked by order column value 1, so the setup form starts
            ' from the current padding count.
            Dim EmptyRowsCount As Integer = Me.ReportDataSourceTBL.Select(TelerikReportingSupportCode.UniquePrimaryOrderColumnName + "=1").Length
            Using frm As New FrmTReportSetup(RepViewer1.Report, Me, EmptyRowsCount)
                frm.ShowDialog()
            End Using

        End If
    End Sub
    Private Sub MnuBtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuBtnClose.Click
        Me.Close()
    End Sub
    Private Sub txtzoom_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoomTrackBar.ValueChanged
        ' ZoomPercent takes effect only in Percent mode, so the page width mode set on load is
        ' switched off at the first slider move.
        If Me.RepViewer1.ZoomMode = Telerik.ReportViewer.WinForms.ZoomMode.PageWidth Then
            Me.RepViewer1.ZoomMode = Telerik.ReportViewer.WinForms.ZoomMode.Percent
        End If
        Me.RepViewer1.ZoomPercent = Me.ZoomTrackBar.Value
        Me.txtzoom.Text = CStr(Me.ZoomTrackBar.Value) & "%"
    End Sub
    Private Sub txtzoom_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtzoom.DoubleClick
        ' Setting the slider raises ValueChanged, which applies 100% zoom and updates the label.
        Me.ZoomTrackBar.Value = 100
    End Sub

    '----------------------------------------------------------------------- Apply Templating to the report 
    Private Sub BtnMenuApplyTemplate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuBtnApplyTemplate.Click
        ' The apply handler checks both template files again, since they may be missing even when
        ' the menu item is shown.
        If System.IO.File.Exists(DynamicReport_ContentTable_FiltePath) AndAlso System.IO.File.Exists(DynamicReport_TemplatesDefinitionTable_FilePath) Then
            Me.Cursor = Cursors.WaitCursor
            Try
                Dim TemplatesDefine As New Data.DataSet, TemplateContent As Data.DataSet
                TemplatesDefine.ReadXml(DynamicReport_TemplatesDefinitionTable_FilePath, Data.XmlReadMode.Auto)

                TemplateContent = New DataSet
                TemplateContent.ReadXml(DynamicReport_ContentTable_FiltePath, XmlReadMode.Auto)
                Using TemplateObj As New DynamicReportTemplate()
                    ' The current template is cleared before the new one is built, so header and
                    ' footer items do not stack up.
                    TemplateObj.ClearTemplate(Me.RepViewer1.Report)
                    TemplateObj.GetRequired_ReportTemplate(RepViewer1.Report, TemplateContent.Tables(0), TemplatesDefine.Tables(0), Me.Report_UID)
                End Using

                RepViewer1.RefreshReport()
                RepViewer1.Refresh()
                Me.Activate()
                MnuBtnCancelTemplate.Enabled = True
            Catch ex As Exception
                LogError(ex.ToString & " :: Dalmerix.FrmTelrikReportViewer.BtnMenuApplyTemplate_Click")
                Connerror("")
            Finally
                Me.Cursor = Cursors.Arrow
            End Try
        Else
            Select Case Zallevex_Library_Variables_and_Routines.Lang
                Case Languages.Arabic
                    Connerror("لا يمكن تحميل ملفات رأس و ذيل التقرير ، رجاء إعادة تحميل النظام من البداية . . . ")
                Case Languages.English
                    Connerror("Unable to Load Report Templates Cache, please restart the Software . . . ")
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Removes the template from the report and deletes its history for this Report_UID, so the
    ''' next formatting run does not apply it again.
    ''' </summary>
    Private Sub MnuBtnCancelTemplate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuBtnCancelTemplate.Click
        Me.Cursor = Cursors.WaitCursor
        Try
            Using TemplateObj As New DynamicReportTemplate()
                TemplateObj.ClearTemplate(Me.RepViewer1.Report)
                TemplateObj.DeleteReportLastTemplateHistory(CType(Me.RepViewer1.Report, Telerik.Reporting.Report), Me.Report_UID)
            End Using
            RepViewer1.RefreshReport()
            RepViewer1.Refresh()
            Me.Activate()
            MnuBtnCancelTemplate.Enabled = False
        Catch ex As Exception
            LogError(ex.ToString & " :: @Dalmerix.FrmTelerikReportViewer.MnuBtnCancelTemplate_Click")
        Finally
            Me.Cursor = Cursors.Arrow
        End Try
    End Sub

    Public ReadOnly Property GetRerpotTitle() As String
        Get
            If IsNothing(RepViewer1.Report) Then
                Return ""
            Else
                Return RepViewer1.Report.DocumentName
            End If
        End Get
    End Property
    ''' <summary>
    ''' Suffix appended to a date column's name to form its text column in BtnFind_Click.
    ''' </summary>
    Public Shared ReadOnly Property GetDateColumnAutoEndPrefix() As String
        Get
            Return "_DateStrColumn_1"
        End Get
    End Property

    ''' <summary>
    ''' Ctrl+1 to Ctrl+5 trigger e-mail, apply template, cancel template, advanced setup and close.
    ''' Ctrl+F opens the search. Each acts only when its item is enabled and visible, so the
    ''' shortcuts keep the same permissions as the menu.
    ''' </summary>
    Private Sub FrmTelerikReportViewer_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.Control Then
            Select Case e.KeyCode
                Case Keys.D1
                    If Me.MnuBtnEmailReport.Enabled AndAlso Me.MnuBtnEmailReport.Visibility = Telerik.WinControls.ElementVisibility.Visible Then
                        Me.MnuBtnEmailReport.PerformClick()
                    End If
                Case Keys.D2
                    If Me.MnuBtnApplyTemplate.Enabled AndAlso Me.MnuBtnApplyTemplate.Visibility = Telerik.WinControls.ElementVisibility.Visible Then
                        Me.MnuBtnApplyTemplate.PerformClick()
                    End If
                Case Keys.D3
                    If Me.MnuBtnCancelTemplate.Enabled AndAlso Me.MnuBtnCancelTemplate.Visibility = Telerik.WinControls.ElementVisibility.Visible Then
                        Me.MnuBtnCancelTemplate.PerformClick()
                    End If
                Case Keys.D4
                    If Me.MnuBtnAdvancedSetup.Enabled AndAlso Me.MnuBtnAdvancedSetup.Visibility = Telerik.WinControls.ElementVisibility.Visible Then
                        Me.MnuBtnAdvancedSetup.PerformClick()
                    End If
                Case Keys.D5
                    If Me.MnuBtnClose.Enabled AndAlso Me.MnuBtnClose.Visibility = Telerik.WinControls.ElementVisibility.Visible Then
                        Me.MnuBtnClose.PerformClick()
                    End If
                Case Keys.F
                    If PanelAdvancedSearch.Visible = True Then
                        Me.BtnFind.PerformClick()
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' When the flag for embedding fonts is False, the viewer's own PDF export is cancelled and
    ''' replaced by a save dialog and ExportTelerikReportToPDF. Other formats export as usual. A
    ''' False return from the export is turned into an exception so it is logged and reported like
    ''' any other failure.
    ''' </summary>
    Private Sub RepViewer1_Export(ByVal sender As Object, ByVal args As Telerik.ReportViewer.WinForms.ExportEventArgs) Handles RepViewer1.Export
        If Zallevex_Library_Variables_and_Routines.EmbedFontsInReport = False Then
            Select Case args.RenderingExtension.ExtensionType.Name.ToLower()
                Case "pdfreport"
                    Me.Cursor = Cursors.WaitCursor
                    args.Cancel = True

                    Using PdfSaveDialog As New SaveFileDialog
                        Try
                            With PdfSaveDialog
                                .Filter = "PDF Files | *.pdf"
                                .FileName = CType(sender, Telerik.ReportViewer.WinForms.ReportViewer).Report.DocumentName
                                ' Cancelling the dialog or leaving the file name empty skips the
                                ' export without any message.
                                If .ShowDialog <> DialogResult.Cancel And .FileName.Length > 0 Then
                                    If TelerikReportingSupportCode.ExportTelerikReportToPDF(.FileName, CType(CType(sender, Telerik.ReportViewer.WinForms.ReportViewer).Report, Telerik.Reporting.Report)) = False Then
                                        Throw New Exception("Exception Happened in TelerikCode.ExportTelerikReportToPDF : Function Returned False")
                                    End If
                                End If
                            End With
                        Catch ex As Exception
                            LogError(ex.ToString)
                            Connerror("")
                        Finally
                            Me.Cursor = Cursors.Arrow
                        End Try
                    End Using
            End Select
        End If

    End Sub
    ''' <summary>
    ''' Sections whose names start with the prefix are shown when the box is checked, and sections
    ''' starting with "inverse_" plus the prefix get the opposite state. With prefix "det", "det1"
    ''' is shown and "inverse_det1" hidden when checked. Detail, group header and group footer
    ''' sections are all searched recursively.
    ''' </summary>
    Private Sub chkshowdetails_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkshowdetails.CheckedChanged
        If Not IsNothing(Me.RepViewer1.Report) And Me.ShowHideSectionNameStartsWith.Length > 0 Then
            Me.Cursor = Cursors.WaitCursor
            Try
                Dim OpponentSectionNameStart As String = "inverse_" & ShowHideSectionNameStartsWith
                With CType(Me.RepViewer1.Report, Telerik.Reporting.Report)
                    For Each DetailSectionItem As Telerik.Reporting.ReportSection In .Items.Find(GetType(Telerik.Reporting.DetailSection), True)
                        If DetailSectionItem.Name.StartsWith(ShowHideSectionNameStartsWith) Then
                            DetailSectionItem.Visible = Me.chkshowdetails.Checked
                        ElseIf DetailSectionItem.Name.StartsWith(OpponentSectionNameStart) Then
                            DetailSectionItem.Visible = Not Me.chkshowdetails.Checked
                        End If

                    Next
                    For Each SectionItem As Telerik.Reporting.ReportSection In .Items.Find(GetType(Telerik.Reporting.GroupHeaderSection), True)
                        If SectionItem.Name.StartsWith(ShowHideSectionNameStartsWith) Then
                            SectionItem.Visible = Me.chkshowdetails.Checked
                        ElseIf SectionItem.Name.StartsWith(OpponentSectionNameStart) Then
                            SectionItem.Visible = Not Me.chkshowdetails.Checked
                        End If
                    Next
                    For Each SectionItem As Telerik.Reporting.ReportSection In .Items.Find(GetType(Telerik.Reporting.GroupFooterSection), True)
                        If SectionItem.Name.StartsWith(ShowHideSectionNameStartsWith) Then
                            SectionItem.Visible = Me.chkshowdetails.Checked
                        ElseIf SectionItem.Name.StartsWith(OpponentSectionNameStart) Then
                            SectionItem.Visible = Not Me.chkshowdetails.Checked
                        End If
                    Next
                End With

                RepViewer1.RefreshReport()
            Catch ex As Exception
                LogError(ex.ToString)
            Finally
                Me.Cursor = Cursors.Arrow
            End Try

        End If
    End Sub
    Private Sub txtsortby_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtsortby.SelectedIndexChanged
        Try
            Me.Cursor = Cursors.WaitCursor
            If Not IsNothing(Me.RepViewer1.Report) Then
                With CType(Me.RepViewer1.Report, Telerik.Reporting.Report)
                    ' Clearing also removes the order column sort key added by the formatting run,
                    ' until that run happens again.
                    .Report.Sorting.Clear()
                    ' An empty value, the "Default Sort" entry, leaves sorting cleared. A comma
                    ' list adds one ascending sort per field in order, so "A,B" sorts by A and
                    ' then by B.
                    If CType(txtsortby.SelectedItem, DalmeRix.ZallevexCTLS2.ListItem).MyValue.Length > 0 Then
                        Dim sortstr As String = CType(txtsortby.SelectedItem, DalmeRix.ZallevexCTLS2.ListItem).MyValue
                        If sortstr.Contains(",") Then
                            For Each so As String In sortstr.Split(",")
                                .Report.Sorting.Add(so, Telerik.Reporting.Data.SortDirection.Asc)
                            Next
                        Else
                            .Report.Sorting.Add(sortstr, Telerik.Reporting.Data.SortDirection.Asc)
                        End If
                    End If
                End With
                RepViewer1.RefreshReport()
            End If
        Catch ex As Exception

            LogError(ex.ToString & " :: Sorting Event in Telerik Report Viewer")
        Finally
            Me.Cursor = Cursors.Arrow
        End Try
    End Sub
    Private Sub MnuBtnEmailReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuBtnEmailReport.Click
        If Not IsNothing(Me.RepViewer1.Report) Then
            Me.Cursor = Cursors.WaitCursor
            ' The e-mail form is shown without waiting, so it works on the report instance still
            ' held by the viewer.
            Dim FrmMail As New FrmEmailTelerikReport(CType(Me.RepViewer1.Report, Telerik.Reporting.Report), EmailSubject, EmailsList, ToEmail, EmailBody)
            If EmailsList.Count <> 0 Then FrmMail.LoadEmailsList(EmailsList)
            Me.Cursor = Cursors.Arrow
            FrmMail.Show()
        End If
    End Sub
    Private Sub txtpapersize_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtpapersize.SelectedIndexChanged
        Try
            Me.Cursor = Cursors.WaitCursor

            If Not IsNothing(Me.RepViewer1.Report) Then
                With CType(Me.RepViewer1.Report, Telerik.Reporting.Report)
                    .UnitOfMeasure = Telerik.Reporting.Drawing.UnitType.Cm
                    ' Val reads the item value as a number. -1, -2 and -3 select the modes in
                    ' EnumCustomPrintingModes, and any other value is taken as a PaperKind.
                    Select Case CInt(Val(CType(txtpapersize.SelectedItem, DalmeRix.ZallevexCTLS2.ListItem).MyValue))
                        Case CInt(EnumCustomPrintingModes.Default_Size)
                            With .PageSettings
                                .PaperKind = Me.DefaultPaperKind
                                ' UnitOfMeasure was just set to centimeters, so the stored default
                                ' size and margins are converted to centimeters before being
                                ' assigned.
                                .PaperSize = New Telerik.Reporting.Drawing.SizeU(TelerikReportingSupportCode.ConvertUnitToCentimeters(Me.DefaultPaperSize.Width), TelerikReportingSupportCode.ConvertUnitToCentimeters(Me.DefaultPaperSize.Height))
                                .Margins.Left = TelerikReportingSupportCode.ConvertUnitToCentimeters(Me.DefaultMargins.Left)
                                .Margins.Right = TelerikReportingSupportCode.ConvertUnitToCentimeters(Me.DefaultMargins.Right)
                                .Margins.Top = TelerikReportingSupportCode.ConvertUnitToCentimeters(Me.DefaultMargins.Top)
                                .Margins.Bottom = TelerikReportingSupportCode.ConvertUnitToCentimeters(Me.DefaultMargins.Bottom)
                            End With
                        Case CInt(EnumCustomPrintingModes.Custom_Setup)
                            Using Cust As New FrmCustomPrintSetup(CType(Me.RepViewer1.Report, Telerik.Reporting.Report))
                                ' Cancelling the dialog throws ZallevexException. It is swallowed
                                ' below, so the refresh is skipped and nothing is logged.
                                If Cust.ShowDialog <> DialogResult.OK Then Throw New ZallevexException("")
                            End Using
                        Case CInt(EnumCustomPrintingModes.Last_Custom_Setup)
                            With CType(Me.RepViewer1.Report, Telerik.Reporting.Report).PageSettings
                                ' Values come from the last custom setup saved for this report
                                ' under the keys w, h, left, right, top and bottom, all read as
                                ' centimeters.
                                .PaperSize = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(CDbl(PrintSettings.GetKeyValue(CType(Me.RepViewer1.Report, Telerik.Reporting.Report), "w")), Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(CDbl(PrintSettings.GetKeyValue(CType(Me.RepViewer1.Report, Telerik.Reporting.Report), "h")), Telerik.Reporting.Drawing.UnitType.Cm))
                                With .Margins
                                    .Left = New Telerik.Reporting.Drawing.Unit(CDbl(PrintSettings.GetKeyValue(CType(Me.RepViewer1.Report, Telerik.Reporting.Report), "left")), Telerik.Reporting.Drawing.UnitType.Cm)
                                    .Right = New Telerik.Reporting.Drawing.Unit(CDbl(PrintSettings.GetKeyValue(CType(Me.RepViewer1.Report, Telerik.Reporting.Report), "right")), Telerik.Reporting.Drawing.UnitType.Cm)
                                    .Top = New Telerik.Reporting.Drawing.Unit(CDbl(PrintSettings.GetKeyValue(CType(Me.RepViewer1.Report, Telerik.Reporting.Report), "top")), Telerik.Reporting.Drawing.UnitType.Cm)
                                    .Bottom = New Telerik.Reporting.Drawing.Unit(CDbl(PrintSettings.GetKeyValue(CType(Me.RepViewer1.Report, Telerik.Reporting.Report), "bottom")), Telerik.Reporting.Drawing.UnitType.Cm)
                                End With
                            End With
                        Case Else
                            ' A fixed PaperKind sets only the paper kind, and the current margins
                            ' are kept.
                            CType(Me.RepViewer1.Report, Telerik.Reporting.Report).PageSettings.PaperKind = CType(Val(CType(txtpapersize.SelectedItem, DalmeRix.ZallevexCTLS2.ListItem).MyValue), System.Drawing.Printing.PaperKind)
                    End Select
                End With
                RepViewer1.RefreshReport()
            End If

        Catch ex As ZallevexException

        Catch ex As Exception
            LogError(ex.ToString & " :: Changing Paper Size Event in Telerik Report Viewer @ dalmerix")
        Finally
            Me.Cursor = Cursors.Arrow
        End Try
    End Sub

    Private Sub BtnGraphGenerator_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnGraphGenerator.Click
        Me.Cursor = Cursors.WaitCursor
        Try
            ' The chart form gets the default view of the working table, including padding rows
            ' and any date text columns added for search.
            Dim ChartFrm As New FrmTelerikDynamicChart(Me.GetRerpotTitle, ReportDataSourceTBL.DefaultView, CriteriaList)
            If Not IsNothing(Me.MdiParent) Then
                ChartFrm.MdiParent = Me.MdiParent
            End If
            ChartFrm.WindowState = FormWindowState.Maximized
            ChartFrm.Show()

        Catch ex As Exception
            LogError(ex.ToString)
        Finally
            Me.Cursor = Cursors.Arrow
        End Try
    End Sub
   
End Class
