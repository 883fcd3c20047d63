''' <summary>
''' A borderless dialog for choosing a report date range, or a single end date, that hands its
''' result back through shared fields of Zallevex_Library_Variables_and_Routines (Startx, Endx,
''' Sdate, Edate, DateStr, IfCancel, LastStartx, LastEndx). Load fills the pickers from the last
''' confirmed range or a 30-day default, then ApplySecurity restricts presets and the earliest date
''' for day-limited users. Preset buttons set both pickers and call BtnConfirm.PerformClick, so
''' every path except Cancel and All Data ends in BtnConfirm_Click. The quick month and year lists
''' rewrite the pickers under the IsQuickRun flag, and manual picker edits clear those lists.
''' </summary>
Public Class FrmGetDate
    ''' <summary>
    ''' Defaults to True; only the overloaded constructor changes it.
    ''' </summary>
    Dim EnforceReviseDate_ifApplicable As Boolean = True
    ''' <summary>
    ''' Screen point of the mouse at the previous drag step, written by MouseDown and MouseMove on
    ''' the title label.
    ''' </summary>
    Private lastPosition As Point
    ''' <summary>
    ''' True while a quick month or year handler writes the pickers, so the ValueChanged handler
    ''' does not clear the list the user just picked from.
    ''' </summary>
    Dim IsQuickRun As Boolean = False
    ''' <summary>
    ''' Set by EnableSingleDateSelection and read by ApplySecurity to keep range presets off.
    ''' </summary>
    Dim IsSingleDate As Boolean = False
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Dim i, j As Int32
        ' Layout is suspended while TranslateForm moves controls and the lists are filled, then
        ' resumed once.
        Me.SuspendLayout()

        ' Add any initialization after the InitializeComponent() call.
        TranslateForm()

        With txtquickyear
            .Items.Clear()
            ' Eleven entries, from ten years back up to the current year, each using the year
            ' itself as its code.
            For i = Today.Year - 10 To Today.Year
                .AddItem(i, i)
            Next

        End With

        With txtquickMonth
            .Tag = "underrun"
            .Items.Clear()
            ' Item codes are the month numbers 1 to 12, which the quick month handler passes on as
            ' the month.
            For j = 1 To 12
                .addItem(Zallevex_Library_Variables_and_Routines.GetMonth(j), j)
            Next
        End With
        Me.ResumeLayout()

    End Sub

    Public Sub New(ByVal EnforceReviseDate_ifApplicable_ As Boolean)
        ' Runs the parameterless constructor first, so controls, translation and lists exist
        ' before the flag is set.
        MyClass.New()
        EnforceReviseDate_ifApplicable = EnforceReviseDate_ifApplicable_


    End Sub

    Private Sub FrmGetDate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtfrom.Select()
        Try
            ' The stored last range is reused unless LastStartx plus LastEndx equals this marker
            ' sum; otherwise the pickers default to the last 30 days.
            If Zallevex_Library_Variables_and_Routines.LastStartx + Zallevex_Library_Variables_and_Routines.LastEndx <> -199998 Then
                ' ToShortDateString followed by CDate drops the time of day. Only visible pickers
                ' are filled, so in single-date mode only txtto is set.
                If txtfrom.Visible = True Then txtfrom.Value = CDate(Zallevex_Library_Variables_and_Routines.getdate(Zallevex_Library_Variables_and_Routines.LastStartx).ToShortDateString)
                If txtto.Visible = True Then txtto.Value = CDate(Zallevex_Library_Variables_and_Routines.getdate(Zallevex_Library_Variables_and_Routines.LastEndx).ToShortDateString)
            Else
                If txtto.Visible = True Then txtto.Value = CDate(Now.ToShortDateString)
                If txtfrom.Visible = True Then txtfrom.Value = CDate(Now.AddDays(-30).ToShortDateString)
            End If

        Catch ex As Exception
            If txtto.Visible = True Then txtto.Value = CDate(Now.ToShortDateString)
            If txtfrom.Visible = True Then txtfrom.Value = CDate(Now.AddDays(-30).ToShortDateString)
        End Try
        ' Runs after the values are set, so the MinDate set there clamps a picker value that lies
        ' before the allowed start.
        ApplySecurity()
    End Sub
    Private Sub ApplySecurity()
        ' For day-limited users every preset and the month/year panel are switched off first, then
        ' presets are re-enabled one by one.
        If Zallevex_Library_Variables_and_Routines.IsUserLimited_by_ReportDays Then
            btnallData.Enabled = False
            Me.PanelFilterByMonthYear.Enabled = False
            BtnToday.Enabled = False
            BtnThisMonth.Enabled = False
            BtnTHisYear.Enabled = False
            BtnYesterday.Enabled = False
            BtnLastMonth.Enabled = False
            BtnLastYear.Enabled = False
            ' Presets come back only when today's local date matches the server date taken at
            ' login; otherwise all of them stay off.
            If Zallevex_Library_Variables_and_Routines.getdatex(Now) = Zallevex_Library_Variables_and_Routines.ServerDatex_OnLogin Then
                If Zallevex_Library_Variables_and_Routines.ReportLimitDays >= 0 Then BtnToday.Enabled = True
                If Zallevex_Library_Variables_and_Routines.ReportLimitDays >= 1 Then BtnYesterday.Enabled = True
                ' Each preset needs enough allowed days to cover its whole span. A month can have
                ' 31 days. Last month can reach back 62 days, this year 365 days and last year 730
                ' days. The range presets stay off when a single date is asked for.
                If Zallevex_Library_Variables_and_Routines.ReportLimitDays >= 31 And Not IsSingleDate Then BtnThisMonth.Enabled = True
                If Zallevex_Library_Variables_and_Routines.ReportLimitDays >= 62 And Not IsSingleDate Then BtnLastMonth.Enabled = True
                If Zallevex_Library_Variables_and_Routines.ReportLimitDays >= 365 And Not IsSingleDate Then BtnTHisYear.Enabled = True
                If Zallevex_Library_Variables_and_Routines.ReportLimitDays >= 730 And Not IsSingleDate Then BtnLastYear.Enabled = True
            End If
            ' Both pickers get the same lower bound, so neither end of the range can go before
            ' MinDateAllowedForReports.
            txtfrom.MinDate = Zallevex_Library_Variables_and_Routines.getdate(Zallevex_Library_Variables_and_Routines.MinDateAllowedForReports)
            txtto.MinDate = Zallevex_Library_Variables_and_Routines.getdate(Zallevex_Library_Variables_and_Routines.MinDateAllowedForReports)


        End If

    End Sub
    Private Sub TranslateForm()
        ' Only English changes the layout and labels; any other language keeps the designer text
        ' and positions.
        Select Case Zallevex_Library_Variables_and_Routines.Lang
            Case Languages.English
                btnallData.Text = "All Data"
                BtnConfirm.Text = "OK"
                BtnCancel.Text = "Cancel"
                LblFromDate.Text = "From"
                LblToDate.Text = "To"
                lbltitle.Text = "Please select date/s"
                Me.LblToDate.Left = 13
                Me.LblFromDate.Left = 13
                Me.txtfrom.Left = 73
                Me.txtto.Left = 73
                Me.BtnConfirm.Left = 11
                ' Cancel takes the horizontal position of the Today button.
                Me.BtnCancel.Left = Me.BtnToday.Left
                Me.BtnToday.Text = "Today"
                Me.BtnYesterday.Text = "Yesterday"
                Me.BtnThisMonth.Text = "This Month"
                Me.BtnLastMonth.Text = "Last Month"
                Me.BtnTHisYear.Text = "This Year"
                Me.BtnLastYear.Text = "Last Year"
                ' One resized font is built from the Today button and shared by all six preset
                ' buttons.
                Me.BtnToday.Font = Zallevex_Library_Variables_and_Routines.GetNewFontsize(Me.BtnToday.Font, 9)
                Me.bTNThisMonth.Font = Me.BtnToday.Font
                Me.bTNThisYear.Font = Me.BtnToday.Font
                Me.BTNYesterday.Font = Me.BtnToday.Font
                Me.BtnLastMonth.Font = Me.BtnToday.Font
                Me.btnLastYear.Font = Me.BtnToday.Font
        End Select
    End Sub

    Private Sub lbltitle_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbltitle.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Kept in screen coordinates because the form itself moves during the drag, which
            ' would skew client coordinates.
            lastPosition = PointToScreen(New Point(e.X, e.Y))
        End If
    End Sub

    Private Sub lbltitle_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbltitle.MouseMove
        Try
            If e.Button = Windows.Forms.MouseButtons.Left Then
                Dim New_coordinates As Point, deltaX As Integer, deltaY As Integer
                ' If the mouse moves from screen point (100, 50) to (110, 45), the form shifts by
                ' +10, −5. lastPosition is then updated, so each step adds only the new delta.
                New_coordinates = PointToScreen(New Point(e.X, e.Y))
                deltaX = New_coordinates.X - lastPosition.X
                deltaY = New_coordinates.Y - lastPosition.Y
                Me.Location = New Point(Me.Location.X + deltaX, Me.Location.Y + deltaY)
                lastPosition = New_coordinates
            End If
        Catch ex As Exception
            Zallevex_Library_Variables_and_Routines.LogError(ex.ToString)

        End Try
    End Sub
    ''' <summary>
    ''' ApplySecurity reads IsSingleDate and Load fills only visible pickers, so call this before
    ''' the form is shown.
    ''' </summary>
    Public Sub EnableSingleDateSelection()
        IsSingleDate = True
        btnallData.Enabled = False
        Me.txtfrom.Visible = False
        Me.LblFromDate.Visible = False
        BtnThisMonth.Enabled = False
        BtnLastMonth.Enabled = False
        BtnTHisYear.Enabled = False
        BtnLastYear.Enabled = False
        Me.txtquickMonth.Enabled = False
        Me.txtquickyear.Enabled = False

    End Sub
    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        ' IfCancel = True with an empty DateStr is how the caller learns nothing was chosen.
        Zallevex_Library_Variables_and_Routines.IfCancel = True
        Zallevex_Library_Variables_and_Routines.DateStr = ""
        ' The modal form is closed, not disposed, so the caller can still read it after the call returns.
        Me.Close()
    End Sub

    Private Sub btnallData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnallData.Click
        Zallevex_Library_Variables_and_Routines.IfCancel = False
        ' Startx and Endx get extreme bounds, and Sdate gets a fixed early date, so no date filter
        ' applies.
        Zallevex_Library_Variables_and_Routines.Startx = -9999999
        Zallevex_Library_Variables_and_Routines.Endx = 9999999
        Zallevex_Library_Variables_and_Routines.Sdate = #1/1/1990#
        ' The 40 years are added to whatever Edate already held, not to today.
        Zallevex_Library_Variables_and_Routines.Edate = Zallevex_Library_Variables_and_Routines.Edate.AddYears(40)

        ' DateStr is set only for Arabic and English; any other language leaves the previous text.
        Select Case Zallevex_Library_Variables_and_Routines.Lang
            Case Languages.Arabic
                Zallevex_Library_Variables_and_Routines.DateStr = " كل البيانات "
            Case Languages.English
                Zallevex_Library_Variables_and_Routines.DateStr = " All Data "
        End Select

        Me.Close()
    End Sub

    Private Sub BtnConfirm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnConfirm.Click


        ' getdatex turns each picker value into the form stored in Startx and Endx. txtfrom is
        ' read even when hidden in single-date mode.
        Zallevex_Library_Variables_and_Routines.Startx = Zallevex_Library_Variables_and_Routines.getdatex(Me.txtfrom.Value)
        Zallevex_Library_Variables_and_Routines.Endx = Zallevex_Library_Variables_and_Routines.getdatex(Me.txtto.Value)
        ' Sdate and Edate keep only the date part, with the time of day removed.
        Zallevex_Library_Variables_and_Routines.Sdate = CDate(Me.txtfrom.Value.ToShortDateString)
        Zallevex_Library_Variables_and_Routines.Edate = CDate(Me.txtto.Value.ToShortDateString)

        Zallevex_Library_Variables_and_Routines.IfCancel = False
        Select Case Zallevex_Library_Variables_and_Routines.Lang
            Case Languages.Arabic
                ' Format "d" gives the culture's short date, so the label reads " from " followed
                ' by the start, " - ", and the end.
                Zallevex_Library_Variables_and_Routines.DateStr = " من  " & Format(Zallevex_Library_Variables_and_Routines.Sdate, "d") & " - " & Format(Zallevex_Library_Variables_and_Routines.Edate, "d")
            Case Languages.English
                Zallevex_Library_Variables_and_Routines.DateStr = " from " & Format(Zallevex_Library_Variables_and_Routines.Sdate, "d") & " - " & Format(Zallevex_Library_Variables_and_Routines.Edate, "d")
        End Select
        ' Saves the range for the next opening. In single-date mode only LastEndx changes, so
        ' Load's marker check still sees the earlier LastStartx.
        If Me.txtfrom.Visible And Me.txtto.Visible Then
            Zallevex_Library_Variables_and_Routines.LastStartx = Zallevex_Library_Variables_and_Routines.getdatex(Me.txtfrom.Value)
            Zallevex_Library_Variables_and_Routines.LastEndx = Zallevex_Library_Variables_and_Routines.getdatex(Me.txtto.Value)
        Else
            Zallevex_Library_Variables_and_Routines.LastEndx = Zallevex_Library_Variables_and_Routines.getdatex(Me.txtto.Value)
        End If

        Me.Close()
    End Sub


    Private Sub BtnToday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnToday.Click
        ' Each set raises ValueChanged, which clears the quick lists. PerformClick then runs
        ' BtnConfirm_Click, which stores the result and closes the form.
        txtfrom.Value = CDate(Today.ToShortDateString)
        txtto.Value = CDate(Today.ToShortDateString)
        Me.BtnConfirm.PerformClick()

    End Sub

    Private Sub BtnYesterday_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnYesterday.Click
        txtfrom.Value = CDate(Today.AddDays(-1).ToShortDateString)
        txtto.Value = CDate(Today.AddDays(-1).ToShortDateString)
        Me.BtnConfirm.PerformClick()
    End Sub
    Private Sub BtnThisMonth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnThisMonth.Click
        ' GetFirstDay and GetLastDay take the month as a Byte and the year. Their result goes
        ' through getdate before the time part is dropped.
        txtfrom.Value = CDate(Zallevex_Library_Variables_and_Routines.getdate((Zallevex_Library_Variables_and_Routines.GetFirstDay(CByte(Today.Month), Today.Year))).ToShortDateString)
        txtto.Value = CDate(Zallevex_Library_Variables_and_Routines.getdate((Zallevex_Library_Variables_and_Routines.GetLastDay(CByte(Today.Month), Today.Year))).ToShortDateString)
        Me.BtnConfirm.PerformClick()

    End Sub
    Private Sub BtnLastMonth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLastMonth.Click
        ' if current month is january then
        'set last month last day to be the last day of december else
        If Today.Month = 1 Then
            ' CByte(Today.Month - 1) would give month 0 in January, so January maps to December of
            ' the previous year.
            txtfrom.Value = CDate(Zallevex_Library_Variables_and_Routines.getdate((Zallevex_Library_Variables_and_Routines.GetFirstDay(CByte(12), Today.Year - 1))).ToShortDateString)
            txtto.Value = CDate(Zallevex_Library_Variables_and_Routines.getdate((Zallevex_Library_Variables_and_Routines.GetLastDay(CByte(12), Today.Year - 1))).ToShortDateString)
            Me.BtnConfirm.PerformClick()
        Else

            txtfrom.Value = CDate(Zallevex_Library_Variables_and_Routines.getdate((Zallevex_Library_Variables_and_Routines.GetFirstDay(CByte(Today.Month - 1), Today.Year))).ToShortDateString)
            txtto.Value = CDate(Zallevex_Library_Variables_and_Routines.getdate((Zallevex_Library_Variables_and_Routines.GetLastDay(CByte(Today.Month - 1), Today.Year))).ToShortDateString)
            Me.BtnConfirm.PerformClick()
        End If

    End Sub
    Private Sub BtnTHisYear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnTHisYear.Click
        txtfrom.Value = CDate(Zallevex_Library_Variables_and_Routines.getdate((Zallevex_Library_Variables_and_Routines.GetFirstDay(1, Today.Year))).ToShortDateString)
        txtto.Value = CDate(Zallevex_Library_Variables_and_Routines.getdate((Zallevex_Library_Variables_and_Routines.GetLastDay(CByte(12), Today.Year))).ToShortDateString)
        Me.BtnConfirm.PerformClick()
    End Sub
    Private Sub BtnLastYear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLastYear.Click
        ' The first day of this year moved back one year gives 1 January of last year, and the end
        ' is the last day of December of last year.
        txtfrom.Value = CDate(Zallevex_Library_Variables_and_Routines.getdate((Zallevex_Library_Variables_and_Routines.GetFirstDay(1, Today.Year))).AddYears(-1).ToShortDateString)
        txtto.Value = CDate(Zallevex_Library_Variables_and_Routines.getdate((Zallevex_Library_Variables_and_Routines.GetLastDay(CByte(12), Today.Year - 1))).ToShortDateString)
        Me.BtnConfirm.PerformClick()

    End Sub
    Private Sub txtfrom_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtfrom.ValueChanged, txtto.ValueChanged
        ' Skips the clearing below while a quick list handler is writing the pickers.
        If IsQuickRun Then Exit Sub
        ' In single-date mode the range presets and quick lists are switched off again on every
        ' picker change.
        If txtfrom.Visible = False Then
            BtnThisMonth.Enabled = False
            BtnLastMonth.Enabled = False
            BtnTHisYear.Enabled = False
            BtnLastYear.Enabled = False
            txtquickMonth.Enabled = False
            txtquickyear.Enabled = False
        End If
        ' A manual edit means the pickers no longer match any quick month or year, so both
        ' selections are cleared.
        Me.txtquickMonth.SelectedIndex = -1
        Me.txtquickyear.SelectedIndex = -1
    End Sub

    Private Sub txtquickMonth_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtquickMonth.SelectedIndexChanged
        ' Acts only when GetCodex is positive. The codes added in the constructor are the month
        ' numbers 1 to 12.
        If txtquickMonth.GetCodex > 0 Then
            IsQuickRun = True
            Me.txtquickyear.SelectedIndex = -1

            ' Keeps the year txtfrom already shows. For example, with txtfrom on 15 March and
            ' month 6 chosen, the range becomes the first to the last day of June that year. txtto
            ' reads txtfrom's year after txtfrom is set, so both ends share it.
            txtfrom.Value = CDate(Zallevex_Library_Variables_and_Routines.getdate((Zallevex_Library_Variables_and_Routines.GetFirstDay(CByte(txtquickMonth.GetCodex), txtfrom.Value.Year))).ToShortDateString)
            txtto.Value = CDate(Zallevex_Library_Variables_and_Routines.getdate((Zallevex_Library_Variables_and_Routines.GetLastDay(CByte(txtquickMonth.GetCodex), txtfrom.Value.Year))).ToShortDateString)
            IsQuickRun = False
        End If
    End Sub

    Private Sub txtquickyear_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtquickyear.SelectedIndexChanged
        If txtquickyear.GetCodex > 0 Then
            IsQuickRun = True
            Me.txtquickMonth.SelectedIndex = -1
            ' The range covers 1 January through the last day of December of the chosen year's
            ' code.
            txtfrom.Value = CDate(Zallevex_Library_Variables_and_Routines.getdate((Zallevex_Library_Variables_and_Routines.GetFirstDay(1, txtquickyear.GetCodex))).ToShortDateString)
            txtto.Value = CDate(Zallevex_Library_Variables_and_Routines.getdate((Zallevex_Library_Variables_and_Routines.GetLastDay(12, txtquickyear.GetCodex))).ToShortDateString)
            IsQuickRun = False
        End If
    End Sub


End Class
