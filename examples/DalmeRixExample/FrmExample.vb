' A short example of a calling program of the DalmeRix library: start-up, three dialogs and a report.
Public Class FrmExample
    Inherits Form

    Private ReadOnly lblResult As New Label With {.Dock = DockStyle.Bottom, .Height = 60, .BorderStyle = BorderStyle.FixedSingle}
    Private ReadOnly Employees As New DataTable("Employees")

    Public Shared Sub Main()
        Application.EnableVisualStyles()
        Application.Run(New FrmExample)
    End Sub

    Public Sub New()
        Text = "DalmeRix example"
        ClientSize = New Size(520, 160)

        ' The library's dialogs take "name" (shown) and "serial" (the value) columns.
        Employees.Columns.Add("serial", GetType(Integer))
        Employees.Columns.Add("name", GetType(String))
        Employees.Rows.Add(1, "Ahmad Saleh")
        Employees.Rows.Add(2, "Rania Haddad")
        Employees.Rows.Add(3, "Omar Khalil")
        Employees.Rows.Add(4, "Lina Nasser")

        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .Padding = New Padding(8)}
        buttons.Controls.Add(NewButton("Date range", AddressOf BtnDates_Click))
        buttons.Controls.Add(NewButton("Pick employee", AddressOf BtnPick_Click))
        buttons.Controls.Add(NewButton("Confirm", AddressOf BtnConfirm_Click))
        buttons.Controls.Add(NewButton("Report", AddressOf BtnReport_Click))
        Controls.Add(buttons)
        Controls.Add(lblResult)
    End Sub

    Private Function NewButton(ByVal caption As String, ByVal onClick As EventHandler) As Button
        Dim b As New Button With {.Text = caption, .Size = New Size(115, 40)}
        AddHandler b.Click, onClick
        Return b
    End Function

    Private Sub FrmExample_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' The library writes DalmeRix.log and DbTrace.log beside the program and brings this form
        ' back to the front after each of its dialogs.
        Lang = Languages.English
        StartUp(Me)
    End Sub

    Private Sub BtnDates_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The chosen range comes back in Sdate/Edate (and as day numbers in Startx/Endx).
        If Get2Date() Then
            lblResult.Text = "Dates:" & DateStr & vbCrLf & "Sdate = " & Sdate.ToShortDateString & ", Edate = " & Edate.ToShortDateString
        Else
            lblResult.Text = "Dates: cancelled"
        End If
    End Sub

    Private Sub BtnPick_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' A single pick gives the row's "serial" in Startx and its "name" in UserStr.
        If GetUserSelection(Employees) Then
            lblResult.Text = "Picked: " & UserStr & " (serial " & Startx & ")"
        Else
            lblResult.Text = "Picked: nothing (cancelled)"
        End If
    End Sub

    Private Sub BtnConfirm_Click(ByVal sender As Object, ByVal e As EventArgs)
        lblResult.Text = "Confirm: " & If(Conf("Delete the attendance log?"), "Yes", "No")
    End Sub

    Private Sub BtnReport_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim rep As New Telerik.Reporting.Report With {.DataSource = Employees}

        Dim header As New Telerik.Reporting.PageHeaderSection
        header.Items.Add(New Telerik.Reporting.TextBox With {.Value = "Employees"})
        rep.Items.Add(header)

        Dim detail As New Telerik.Reporting.DetailSection
        detail.Items.Add(New Telerik.Reporting.TextBox With {.Value = "=Fields.serial"})
        detail.Items.Add(New Telerik.Reporting.TextBox With {.Value = "=Fields.name"})
        rep.Items.Add(detail)

        ' Not inside this form: it is no MDI container.
        ShowTelerikReport(rep, "Employees", ShowInsideParent:=False)
        lblResult.Text = "Report: shown in the report viewer"
    End Sub
End Class
