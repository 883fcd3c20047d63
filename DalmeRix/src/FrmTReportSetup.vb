''' <summary>
''' Advanced setup of a report in FrmTelerikReportViewer: per section (the report's own sections,
''' by name) whether it shows, whether a group header or footer prints on every page, how many
''' font points are added to its text boxes and whether they turn bold; plus the number of empty
''' padding rows. Save writes the table "sections" (idname, visible, printoneverypage, fontsize,
''' fontbold; 1/0 flags, printoneverypage empty for other sections) to the report's ".trxml" file,
''' then reloads the viewer from its standard format so the settings apply once.
''' </summary>
Public Class FrmTReportSetup
    Inherits System.Windows.Forms.Form

    Private Rep As Telerik.Reporting.Report
    Private Viewer As FrmTelerikReportViewer
    Private SectionsTbl As DataTable
    Friend WithEvents GridSections As New DataGridView
    Friend WithEvents TxtEmptyRows As New NumericUpDown
    Friend WithEvents BtnSave As New Button
    Friend WithEvents BtnCancel As New Button

    Public Sub New(ByVal _Rep As Telerik.Reporting.Report, ByVal _Viewer As FrmTelerikReportViewer, ByVal _EmptyRows As Integer)
        Rep = _Rep
        Viewer = _Viewer

        SectionsTbl = New DataTable("sections")
        With SectionsTbl.Columns
            .Add("idname", GetType(String)).ReadOnly = True
            .Add("visible", GetType(Boolean))
            .Add("printoneverypage", GetType(Boolean))
            .Add("fontsize", GetType(Integer))
            .Add("fontbold", GetType(Boolean))
        End With

        ' Saved settings of the sections, by name, when this report has a file already.
        Dim Saved As DataTable = Nothing
        If IO.File.Exists(GetFileName) Then
            Dim ds As New DataSet
            ds.ReadXml(GetFileName)
            Saved = ds.Tables("sections")
        End If

        For Each itm As Object In Rep.Items
            If TypeOf itm Is Telerik.Reporting.ReportSectionBase Then
                Dim Section As Telerik.Reporting.ReportSectionBase = itm
                Dim rw As DataRow = SectionsTbl.NewRow
                rw("idname") = Section.Name
                rw("visible") = Section.Visible
                If TypeOf itm Is Telerik.Reporting.GroupHeaderSection Then
                    rw("printoneverypage") = CType(itm, Telerik.Reporting.GroupHeaderSection).PrintOnEveryPage
                ElseIf TypeOf itm Is Telerik.Reporting.GroupFooterSection Then
                    rw("printoneverypage") = CType(itm, Telerik.Reporting.GroupFooterSection).PrintOnEveryPage
                End If
                rw("fontsize") = 0
                rw("fontbold") = False
                If Not IsNothing(Saved) Then
                    For Each SavedRow As DataRow In Saved.Select("idname='" & Section.Name.Replace("'", "''") & "'")
                        rw("visible") = (SavedRow("visible") = 1)
                        If Not IsDBNull(rw("printoneverypage")) AndAlso Not IsDBNull(SavedRow("printoneverypage")) Then rw("printoneverypage") = (SavedRow("printoneverypage") = 1)
                        rw("fontsize") = SavedRow("fontsize")
                        rw("fontbold") = (SavedRow("fontbold") = 1)
                    Next
                End If
                SectionsTbl.Rows.Add(rw)
            End If
        Next
        SectionsTbl.AcceptChanges()

        Dim Arabic As Boolean = (Zallevex_Library_Variables_and_Routines.Lang = Languages.Arabic)
        Dim LblRows As New Label
        With GridSections
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .Location = New Point(12, 12)
            .Size = New Size(560, 260)
            .DataSource = SectionsTbl
        End With
        With TxtEmptyRows
            .Maximum = 1000
            .Value = _EmptyRows
            .Location = New Point(200, 285)
            .Size = New Size(70, 20)
        End With
        LblRows.Location = New Point(12, 288)
        LblRows.Size = New Size(185, 20)
        BtnSave.Location = New Point(380, 283)
        BtnCancel.Location = New Point(480, 283)
        If Arabic Then
            Me.Text = "إعدادات متقدمة لشكل التقرير"
            Me.RightToLeft = Windows.Forms.RightToLeft.Yes
            LblRows.Text = "عدد السطور الفارغة"
            BtnSave.Text = "حفظ"
            BtnCancel.Text = "إلغاء"
        Else
            Me.Text = "Advanced Report Setup"
            LblRows.Text = "Empty rows at the end"
            BtnSave.Text = "Save"
            BtnCancel.Text = "Cancel"
        End If
        Me.Controls.Add(GridSections)
        Me.Controls.Add(LblRows)
        Me.Controls.Add(TxtEmptyRows)
        Me.Controls.Add(BtnSave)
        Me.Controls.Add(BtnCancel)
        Me.CancelButton = BtnCancel
        Me.ClientSize = New Size(584, 320)
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
    End Sub

    Private Function GetFileName() As String
        Return TelerikReportingSupportCode.GetReportAdvancedFormattingFileName(Rep, Viewer.Report_UID)
    End Function

    ''' <summary>
    ''' Only rows with printoneverypage set can edit it.
    ''' </summary>
    Private Sub GridSections_DataBindingComplete(ByVal sender As Object, ByVal e As DataGridViewBindingCompleteEventArgs) Handles GridSections.DataBindingComplete
        For Each gr As DataGridViewRow In GridSections.Rows
            If IsDBNull(CType(gr.DataBoundItem, DataRowView)("printoneverypage")) Then gr.Cells("printoneverypage").ReadOnly = True
        Next
    End Sub

    Private Sub BtnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnSave.Click
        GridSections.EndEdit()
        Dim tbl As New DataTable("sections")
        With tbl.Columns
            .Add("idname", GetType(String))
            .Add("visible", GetType(Integer))
            .Add("printoneverypage", GetType(Integer))
            .Add("fontsize", GetType(Integer))
            .Add("fontbold", GetType(Integer))
        End With
        For Each rw As DataRow In SectionsTbl.Rows
            Dim SavedRow As DataRow = tbl.NewRow
            SavedRow("idname") = rw("idname")
            SavedRow("visible") = IIf(rw("visible"), 1, 0)
            If Not IsDBNull(rw("printoneverypage")) Then SavedRow("printoneverypage") = IIf(rw("printoneverypage"), 1, 0)
            SavedRow("fontsize") = IIf(IsDBNull(rw("fontsize")), 0, rw("fontsize"))
            SavedRow("fontbold") = IIf(rw("fontbold"), 1, 0)
            tbl.Rows.Add(SavedRow)
        Next
        Dim ds As New DataSet("advancedformatting")
        ds.Tables.Add(tbl)
        ValidateTempFolderExistance("reports")
        ' With the schema the empty printoneverypage cells and the integer types read back as such.
        ds.WriteXml(GetFileName, XmlWriteMode.WriteSchema)

        ' Reloading the standard format first keeps font size steps from adding up on every save.
        Viewer.RefreshReport(True, CInt(TxtEmptyRows.Value))
        ' The reload skips its own refresh when a show/hide prefix is set, so the view is refreshed here.
        Viewer.RepViewer1.RefreshReport()
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class
