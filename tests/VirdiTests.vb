Imports System.Globalization
Imports System.Reflection
Imports System.Threading
Imports Telerik.WinControls.UI
Imports VirdiFingerPrintMachine

' VirdiFingerPrintMachine against the SQL Server stand-in: FrmGrid_Main's load, filter, save and
' clear through its own buttons, and DatabaseUtilities.GetAttendanceLog's rules for dates, times
' and modes. The punches live in tEnter, which this class alone uses.
<Collection("SqlServer")>
Public Class VirdiTests
    Implements IDisposable

    Private ReadOnly Sql As SqlServerFixture
    Private ReadOnly OldCulture As CultureInfo

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this runs before every test. It empties tEnter
    ''' and restores the settings, which one test changes to a wrong password. Pinning the invariant
    ''' culture makes any culture-dependent parsing or formatting give the same results on every
    ''' machine.
    ''' </summary>
    Public Sub New(sql As SqlServerFixture)
        Me.Sql = sql
        OldCulture = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
        sql.Execute("delete from tEnter")
        SetSettings(sql.ServerName, "UNIS", SqlServerFixture.Login, SqlServerFixture.Password)
    End Sub

    ''' <summary>
    ''' Forms left open are closed so that the next test's Application.OpenForms does not still list
    ''' them, and tEnter is emptied again.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Application.OpenForms.OfType(Of FrmGrid_Main)().ToList()
            f.Close()
            f.Dispose()
        Next
        Sql.Execute("delete from tEnter")
        Thread.CurrentThread.CurrentCulture = OldCulture
    End Sub

    ' ---- helpers ----

    ''' <summary>My.Settings is Friend in the program: its values are set through reflection.</summary>
    Private Shared Sub SetSettings(server As String, database As String, login As String, password As String)
        ' Default is the static settings instance that the program reads. The property names must
        ' match the setting names exactly, or GetProperty returns Nothing and the call fails.
        Dim t = GetType(FrmGrid_Main).Assembly.GetType("VirdiFingerPrintMachine.My.MySettings")
        Dim s = t.GetProperty("Default", BindingFlags.Public Or BindingFlags.Static).GetValue(Nothing)
        t.GetProperty("ServerName").SetValue(s, server)
        t.GetProperty("DatabaseName").SetValue(s, database)
        t.GetProperty("Login").SetValue(s, login)
        t.GetProperty("Password").SetValue(s, password)
    End Sub

    Private Sub Punch(uid As Integer, day As String, time As String, Optional mode As Integer = 1)
        ' The day is a yyyyMMdd string and the time an HHmmss string, matching how tEnter stores
        ' them. L_TID is always 1, and mode defaults to 1, which the form shows as "Check In".
        Sql.Execute(String.Format("insert into tEnter (C_Date, C_Time, L_TID, L_UID, L_Mode) values ('{0}', '{1}', 1, {2}, {3})", day, time, uid, mode))
    End Sub

    Private Shared Function OpenForm() As FrmGrid_Main
        Dim f As New FrmGrid_Main()
        f.Show()
        ' DoEvents processes the messages queued while the form was shown, so the grid is filled
        ' before the tests read it.
        Application.DoEvents()
        Return f
    End Function

    Private Shared Function Ctl(Of T As Control)(f As Form, name As String) As T
        ' Find searches nested containers because its second argument is True; indexing with (0)
        ' throws when no control has that name.
        Return DirectCast(f.Controls.Find(name, True)(0), T)
    End Function

    Private Shared Function GridRows(f As Form) As List(Of DataRowView)
        ' Each grid row's DataBoundItem is a DataRowView over the table the form bound, so the
        ' tests read cells by column name rather than by grid cell.
        Return Ctl(Of RadGridView)(f, "grdAttendsLog").Rows.Select(Function(r) DirectCast(r.DataBoundItem, DataRowView)).ToList()
    End Function

    Private Shared Function Argument(f As FrmGrid_Main) As String
        ' The private field is read through reflection; the Save test checks that it matches the
        ' first command-line argument.
        Return CStr(GetType(FrmGrid_Main).GetField("FileName_Argument", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
    End Function

    ''' <summary>Answers a message box with the button whose text starts with button, noting its text
    ''' (Mono's message box keeps its text in a private field).</summary>
    Private Shared Function Answer(button As String, said As List(Of String)) As Action(Of Form)
        Return Sub(m)
                   ' Every private string field of the message box is collected, so the message
                   ' text is captured without knowing which field holds it.
                   Dim texts = m.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).
                       Where(Function(x) x.FieldType Is GetType(String)).Select(Function(x) CStr(x.GetValue(m)))
                   said.Add(m.Text & " | " & String.Join(" | ", texts))
                   TestSupport.Click(m, button)
               End Sub
    End Function

    ' ---- the form's jobs ----

    <Fact>
    Public Sub Load_ShowsTEnterSortedWithModesDatesAndTimesAsText()
        ' The expected order shows rows sorted by worker and then by date: worker 3's 14th comes
        ' before its 16th, and worker 7 comes last. Mode 5 shows as Visitor and 2 as Check Out.
        ' The time 083005 becomes "08:30 AM", with the seconds dropped.
        Punch(7, "20240315", "083005", 1)
        Punch(3, "20240316", "143000", 2)
        Punch(3, "20240314", "090000", 5)

        Dim f = OpenForm()

        Dim rows = GridRows(f)
        Assert.Equal({3, 3, 7}, rows.Select(Function(r) CInt(r("WorkerCode_"))).ToArray())
        Assert.Equal({"14/03/2024", "16/03/2024", "15/03/2024"}, rows.Select(Function(r) CStr(r("DateX_Str"))).ToArray())
        Assert.Equal({"09:00 AM", "02:30 PM", "08:30 AM"}, rows.Select(Function(r) CStr(r("TimeX_Str"))).ToArray())
        Assert.Equal({"Visitor", "Check Out", "Check In"}, rows.Select(Function(r) CStr(r("InOutMode_"))).ToArray())
        Assert.All(rows, Sub(r) Assert.Equal("Finger Print", CStr(r("VerifyMode_"))))
        Dim headers = Ctl(Of RadGridView)(f, "grdAttendsLog").Columns.Cast(Of GridViewColumn)().Select(Function(c) c.HeaderText).ToList()
        ' Count_ has no friendlier header, so its column name shows as it stands.
        Assert.Equal({"Count_", "Employee Serial", "Verify Mode", "Type Of Operation", "Date Of Operation", "Time Of Operation"}, headers)
    End Sub

    <Fact>
    Public Sub Filter_KeepsDaysWithinBothBoundsAndRunsOnTheWholeLog()
        ' With the range 10 to 20 March, both boundary days are kept (workers 2 and 3) and the 1st
        ' and 31st are dropped.
        Punch(1, "20240301", "080000")
        Punch(2, "20240310", "080000")
        Punch(3, "20240320", "080000")
        Punch(4, "20240331", "080000")
        Dim f = OpenForm()
        Dim fromPicker = Ctl(Of DateTimePicker)(f, "StartDate_DatePicker")
        Dim toPicker = Ctl(Of DateTimePicker)(f, "EndDate_DatePicker")

        fromPicker.Value = New Date(2024, 3, 10)
        toPicker.Value = New Date(2024, 3, 20, 9, 0, 0)
        TestSupport.Click(f, "Filter")
        Assert.Equal({2, 3}, GridRows(f).Select(Function(r) CInt(r("WorkerCode_"))).ToArray())

        ' A wider range after a narrow one brings back rows the first filter hid.
        fromPicker.Value = New Date(2024, 3, 1)
        ' Because the wider range brings back all four rows, the filter must run on the whole log
        ' and not on the rows currently shown.
        toPicker.Value = New Date(2024, 3, 31)
        TestSupport.Click(f, "Filter")
        Assert.Equal({1, 2, 3, 4}, GridRows(f).Select(Function(r) CInt(r("WorkerCode_"))).ToArray())
    End Sub

    <Fact>
    Public Sub Save_WritesTheRowsShownToArgumentXml()
        Punch(1, "20240301", "080000")
        Punch(2, "20240310", "170000", 2)
        ' A stale file is written at the path the form will use, so the test can check that the
        ' form deletes it when it opens.
        Dim stale = Path.Combine(Application.StartupPath, Environment.GetCommandLineArgs()(1) & ".xml")
        File.WriteAllText(stale, "stale")

        Dim f = OpenForm()
        Dim target = Path.Combine(Application.StartupPath, Argument(f) & ".xml")
        Assert.Equal(stale, target)
        Assert.False(File.Exists(target), "the stale save is removed at start")
        Try
            Ctl(Of DateTimePicker)(f, "StartDate_DatePicker").Value = New Date(2024, 3, 5)
            Ctl(Of DateTimePicker)(f, "EndDate_DatePicker").Value = New Date(2024, 3, 15)
            ' The range 5 to 15 March leaves only worker 2's punch on the 10th, so the saved file
            ' must hold the rows shown and not the whole log.
            TestSupport.Click(f, "Filter")
            Dim said As New List(Of String)
            Answering(Sub() TestSupport.Click(f, "Save"), Answer("OK", said))

            Assert.Contains("Attendance Log Saved Successfully!", said.Single())
            Dim ds As New DataSet
            ds.ReadXml(target)
            ' The saved DataSet must keep the table name TblX, because the test looks the table up
            ' by that name.
            Dim saved = ds.Tables("TblX")
            Assert.Equal(1, saved.Rows.Count)
            Assert.Equal("2", CStr(saved.Rows(0)("WorkerCode_")))
            Assert.Equal("Check Out", CStr(saved.Rows(0)("InOutMode_")))
        Finally
            ' The save file is deleted even when an assertion fails, so a later run starts without
            ' it.
            File.Delete(target)
        End Try
    End Sub

    <Fact>
    Public Sub Clear_AsksThenWritesBackupAndEmptiesTEnter()
        Punch(1, "20240301", "080000")
        Punch(2, "20240302", "080000")
        Dim backups = Path.Combine(Application.StartupPath, "Backups")
        Dim hadFolder = Directory.Exists(backups)
        ' The existing backups are listed first, so that only the files this test writes are
        ' checked and deleted.
        Dim before = If(hadFolder, Directory.GetFiles(backups).ToList(), New List(Of String))
        Dim f = OpenForm()
        Dim said As New List(Of String)

        ' Answering No must leave both punches in place; the message box still adds an entry to
        ' said.
        Answering(Sub() TestSupport.Click(f, "Clear"), Answer("No", said))
        Assert.Equal(2, CInt(Sql.Scalar("select count(*) from tEnter")))

        ' After the second Clear, said(1) is the Yes prompt's text, and the backup must hold both
        ' deleted rows.
        Answering(Sub() TestSupport.Click(f, "Clear"), Answer("Yes", said))
        Dim written = Directory.GetFiles(backups).Except(before).ToList()
        Try
            Assert.Equal(2, said.Count)
            Assert.Contains("Do You Want To Continue?", said(1))
            Assert.Equal(0, CInt(Sql.Scalar("select count(*) from tEnter")))
            Dim backup = written.Single()
            ' The backup's name must not contain ':', which Windows does not allow in file names,
            ' even if the name includes a time.
            Assert.DoesNotContain(":", Path.GetFileName(backup))
            Dim ds As New DataSet
            ds.ReadXml(backup)
            Assert.Equal({"1", "2"}, ds.Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("WorkerCode_"))).OrderBy(Function(x) x).ToArray())
        Finally
            written.ForEach(AddressOf File.Delete)
            ' The Backups folder is removed only when this test created it.
            If Not hadFolder Then Directory.Delete(backups)
        End Try
    End Sub

    <Fact>
    Public Sub Clear_KeepsPunchesWrittenAfterTheRead()
        Punch(1, "20240301", "080000")
        Punch(2, "20240302", "080000")
        Dim backups = Path.Combine(Application.StartupPath, "Backups")
        Dim hadFolder = Directory.Exists(backups)
        Dim before = If(hadFolder, Directory.GetFiles(backups).ToList(), New List(Of String))
        Dim f = OpenForm()
        ' The clock writes a punch after the form has read the log.
        Punch(3, "20240303", "080000")
        Dim said As New List(Of String)

        ' Only the rows the form read are deleted. The punch for worker 3, written after the read,
        ' is the one row left.
        Answering(Sub() TestSupport.Click(f, "Clear"), Answer("Yes", said))
        Dim written = Directory.GetFiles(backups).Except(before).ToList()
        Try
            Assert.Equal(1, CInt(Sql.Scalar("select count(*) from tEnter")))
            Assert.Equal(3, CInt(Sql.Scalar("select L_UID from tEnter")))
        Finally
            written.ForEach(AddressOf File.Delete)
            If Not hadFolder Then Directory.Delete(backups)
        End Try
    End Sub

    <Fact>
    Public Sub WrongPassword_ShowsErrorAndFormStaysOpen()
        Punch(1, "20240301", "080000")
        SetSettings(Sql.ServerName, "UNIS", SqlServerFixture.Login, "wrong")
        Dim said As New List(Of String)
        Dim f As FrmGrid_Main = Nothing

        ' The form reads the log while it is being constructed, so the error box appears inside
        ' New and the construction must run inside Answering.
        Answering(Sub() f = New FrmGrid_Main(), Answer("OK", said))
        f.Show()
        Application.DoEvents()

        Assert.Contains("Cannot Read Attendance Log From Database", said.Single())
        Assert.True(f.Visible AndAlso Not f.IsDisposed)
        Assert.Empty(GridRows(f))
    End Sub

    ' ---- TEnter.GetDataTable ----

    <Fact>
    Public Sub GetDataTable_DatabaseError_ReachesTheCaller()
        ' The wrong password must surface as an exception from GetDataTable, so the login
        ' failure's message reaches the caller.
        Dim t As New TEnter("Server=" & Sql.ServerName & ";Database=UNIS;User ID=" & SqlServerFixture.Login & ";Password=wrong", "UNIS")
        Dim ex = Assert.ThrowsAny(Of Exception)(Function() t.GetDataTable(New List(Of TEnter.EnumColumns) From {TEnter.EnumColumns.L_UID}, Nothing))
        Assert.Contains("Login failed", ex.Message)
    End Sub

    <Fact>
    Public Sub GetDataTable_ContainsWithDoubleSpace_FindsTheRow()
        Sql.Execute("insert into tEnter (C_Date, C_Time, L_UID, C_Name) values ('20240301', '080000', 1, 'red blue'), ('20240301', '090000', 2, 'green')")
        Dim t As New TEnter(Sql.ConnectionString(), "UNIS")
        ' The search text has two spaces but must still match 'red blue', while 'green' stays out;
        ' the result is read from the table named d0.
        Dim search As New TEnter.Criteria(TEnter.EnumColumns.C_Name, TEnter.EnumDataType.Txt, "red  blue", TEnter.EnumOperation.Contains)
        Dim d0 = t.GetDataTable(New List(Of TEnter.EnumColumns) From {TEnter.EnumColumns.L_UID}, New List(Of TEnter.Criteria) From {search}).Tables("d0")
        Assert.Equal({1}, d0.Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("L_UID"))))
    End Sub

    ' ---- GetAttendanceLog's rules ----

    Private Function ReadLog() As DataTable
        ' The log is read straight from DatabaseUtilities with the fixture's credentials, without
        ' any form.
        Return New DatabaseUtilities(Sql.ServerName, "UNIS", SqlServerFixture.Login, SqlServerFixture.Password).GetAttendanceLog()
    End Function

    <Fact>
    Public Sub GetAttendanceLog_LeavesUnparsableDateOrTimeEmpty()
        Punch(1, "20240315", "083005")
        ' Month 13 cannot be parsed, so only the date fields stay empty. In the next punch, hour
        ' 25 leaves only the time fields empty.
        Punch(2, "20241399", "083005")
        Punch(3, "20240315", "256000")

        Dim rows = ReadLog().Rows.Cast(Of DataRow)().OrderBy(Function(r) CInt(r("WorkerCode_"))).ToList()

        Assert.Equal(3, rows.Count)
        ' DateX counts days from 1 January 2000, and TimeX counts minutes since midnight with the
        ' seconds dropped: 083005 gives 8*60+30 = 510.
        Assert.Equal(DateDiff("d", New Date(2000, 1, 1), New Date(2024, 3, 15)), CLng(rows(0)("DateX")))
        Assert.Equal(8 * 60 + 30, CInt(rows(0)("TimeX")))
        Assert.True(IsDBNull(rows(1)("DateX")) AndAlso IsDBNull(rows(1)("DateX_Str")))
        Assert.Equal("08:30 AM", CStr(rows(1)("TimeX_Str")))
        Assert.True(IsDBNull(rows(2)("TimeX")) AndAlso IsDBNull(rows(2)("TimeX_Str")))
        Assert.Equal("15/03/2024", CStr(rows(2)("DateX_Str")))
    End Sub

    <Fact>
    Public Sub GetAttendanceLog_NamesEachMode()
        ' Each worker number equals its mode, so sorting by worker lists modes 0 to 6 in order;
        ' the expected names show 0 and 6 both as Unknown.
        For mode = 0 To 6
            Punch(mode, "20240315", "083005", mode)
        Next

        Dim log = ReadLog()
        Dim modes = log.Rows.Cast(Of DataRow)().OrderBy(Function(r) CInt(r("WorkerCode_"))).Select(Function(r) CStr(r("InOutMode_"))).ToArray()

        Assert.Equal({"Unknown", "Check In", "Check Out", "Check Out For Mission", "Check Back In After Mission", "Visitor", "Unknown"}, modes)
        ' The raw L_Mode column is removed from the result, and every row is Unchanged, so no edit
        ' made while filling the derived columns remains pending.
        Assert.False(log.Columns.Contains("L_Mode"))
        Assert.All(log.Rows.Cast(Of DataRow)(), Sub(r) Assert.Equal(DataRowState.Unchanged, r.RowState))
    End Sub
End Class
