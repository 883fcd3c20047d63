Imports System.Reflection
Imports System.Globalization
Imports FingerPrintMachine
Imports Telerik.WinControls.UI

' FingerPrintMachine's jobs, driven through its own forms' handlers against a terminal file of
' the zkemkeeper stand-in (ZK_TERMINALS_DIR points at a folder of the test's own).
Public Class FingerPrintMachineTests
    Implements IDisposable

    ''' <summary>
    ''' The port is part of the terminal file name below, so each connect meant to succeed uses
    ''' "4370"; a connect to port 4999 finds no such file and fails with code 201.
    ''' </summary>
    Private Const Port As String = "4370"
    ''' <summary>
    ''' Captured at construction, before the constructor switches the culture, so Dispose can put
    ''' the thread back as it found it.
    ''' </summary>
    Private ReadOnly OldCulture As CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
    ''' <summary>
    ''' A folder of this test instance's own; Dispose deletes it with everything written into it.
    ''' </summary>
    Private ReadOnly Folder As String = NewFolder("fpmt")
    Private ReadOnly TerminalFile As String = Path.Combine(Folder, "127.0.0.1_" & Port & ".txt")
    ''' <summary>
    ''' Texts of every message box answered through Answer, in the order answered; tests read
    ''' Single() when exactly one box is expected and Messages(1) for the second one.
    ''' </summary>
    Private ReadOnly Messages As New List(Of String)

    Public Sub New()
        ' en-GB makes the grid's dates read day first, so the punch of 2026-12-01 is expected as
        ' "01/12/2026".
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-GB")
        Environment.SetEnvironmentVariable("ZK_TERMINALS_DIR", Folder)
        ' Each test starts from password 1234 and the five punches; tests that need another
        ' password or extra lines rewrite or append afterwards.
        WriteTerminal("1234")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Threading.Thread.CurrentThread.CurrentCulture = OldCulture
        ' The recursive delete takes the terminal file and anything else written into the folder
        ' with it.
        Directory.Delete(Folder, True)
    End Sub

    ' Worker 2 punches first in the file; dates run 30 Nov .. 3 Dec 2026.
    Private Sub WriteTerminal(password As String)
        ' The first line holds the communication password; each later line is one punch whose
        ' first field shows up as WorkerCode_ in the grid, e.g. "1,1,1,2026-12-02 16:30" is worker
        ' 1 at 16:30 on 2 December.
        File.WriteAllLines(TerminalFile, {"password=" & password,
                                          "2,1,0,2026-11-30 09:05", "1,1,0,2026-12-01 08:05", "2,15,1,2026-12-02 17:02",
                                          "1,1,1,2026-12-02 16:30", "1,2,0,2026-12-03 07:58"})
    End Sub

    ''' <summary>
    ''' Invokes a member by name, public or not, so the forms' private event handlers can be called
    ''' directly with Nothing as sender; a misspelt name makes GetMethod return Nothing and the call
    ''' fail with NullReferenceException.
    ''' </summary>
    Private Shared Sub Run(target As Object, name As String, ParamArray args() As Object)
        target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, args)
    End Sub

    ''' <summary>
    ''' Searches all nested controls and takes the first match; no match throws
    ''' IndexOutOfRangeException, and a control of another type throws InvalidCastException.
    ''' </summary>
    Private Shared Function Ctl(Of T As Control)(f As Form, name As String) As T
        Return DirectCast(f.Controls.Find(name, True)(0), T)
    End Function

    ' Records the message box's text, then clicks the button.
    Private Function Answer(button As String) As Action(Of Form)
        Return Sub(m)
                   ' Every private string field of the box is joined with "|", so the recorded
                   ' text also carries the box's other strings; tests therefore check it with
                   ' Contains, never with equality.
                   Dim text = m.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic).
                       Where(Function(fi) fi.FieldType Is GetType(String)).Select(Function(fi) CStr(fi.GetValue(m)))
                   Messages.Add(String.Join("|", text))
                   Click(m, button)
               End Sub
    End Function

    ''' <summary>
    ''' Opens a working connection and reads the whole log once, failing the test at once with the
    ''' error text if the connect does not succeed; the status and table are what FrmGrid_Main
    ''' takes.
    ''' </summary>
    Private Shared Function Connect() As Tuple(Of BooleanCustomResult, DataTable)
        Dim fp As New FingerPrintMachineSharedData
        Dim status = fp.ConnectStatus("127.0.0.1", Port, "1234", FingerPrintMachineSharedData.EnumCommPasswords.Password, True)
        Assert.True(status.Result, status.ErrorString)
        Return Tuple.Create(status, fp.GetAttendanceLog(status, True).ResultTbl)
    End Function

    Private Shared Function GridRows(g As Form) As List(Of String)
        ' Reads each row's bound DataRowView in grid order, so the list reflects the grid's
        ' sorting rather than the table's.
        Return Ctl(Of RadGridView)(g, "grdAttendsLog").Rows.Select(Function(r) As String
                                                                       Dim v = DirectCast(r.DataBoundItem, DataRowView)
                                                                       ' Only the first five characters of the time are
                                                                       ' kept; the tests expect the 16:30 punch to read
                                                                       ' "04:30" and the 17:02 one "05:02".
                                                                       Return CStr(v("WorkerCode_")) & " " & CStr(v("DateX_Str")) & " " & CStr(v("TimeX_Str")).Substring(0, 5)
                                                                   End Function).ToList()
    End Function

    ' Reads the terminal through a fresh instance: Nothing when the shared terminal is disconnected.
    Private Shared Function ReadsTerminal() As Boolean
        ' The status passed claims success, so a Nothing table comes from the terminal side; the
        ' close and failure tests use this to tell whether a disconnect happened.
        Return New FingerPrintMachineSharedData().GetAttendanceLog(New BooleanCustomResult(True, "off"), True).ResultTbl IsNot Nothing
    End Function

    <Fact>
    Public Sub Connect_NoPasswordFails_WithPasswordOpensGridSortedByEmployee()
        ' Password 4321 differs from what the form sends by default, so the first click, with no
        ' communication password ticked, must be refused.
        WriteTerminal("4321")
        Dim rows As List(Of String) = Nothing, columns As List(Of String) = Nothing
        Using f As New FrmConnect
            Ctl(Of ComboBox)(f, "txtIPAddress").Text = "127.0.0.1"
            Ctl(Of TextBox)(f, "txtPort").Text = Port
            Answering(Sub() Run(f, "btnConnect_Click", Nothing, EventArgs.Empty), Answer("OK"))
            ' Code 202 is the wrong-password failure, the same code
            ' ConnectStatus_Failures_GiveTheErrorCode gets from password 9999.
            Assert.Contains("Connect To Machine-202", Messages.Single())

            Ctl(Of CheckBox)(f, "ChckNoCommPass").Checked = False
            Ctl(Of TextBox)(f, "txtCommPassword").Text = "4321"
            ' After the grid form is handled, Yes answers the confirmation its close raises, as in
            ' CloseGrid_YesDisconnects_NoKeepsOpen, which is why ReadsTerminal is False at the
            ' end.
            Answering(Sub() Run(f, "btnConnect_Click", Nothing, EventArgs.Empty),
                      Sub(g)
                          rows = GridRows(g)
                          columns = Ctl(Of RadGridView)(g, "grdAttendsLog").Columns.Select(Function(c) c.FieldName).ToList()
                          ' The close is posted with BeginInvoke, so it runs only after this
                          ' handler has returned.
                          g.BeginInvoke(New Action(AddressOf g.Close))
                      End Sub,
                      Answer("Yes"))
        End Using
        Assert.Equal({"Count_", "WorkerCode_", "VerifyMode_", "InOutMode_", "DateX_Str", "TimeX_Str"}, columns)
        ' Rows come out grouped by worker and by date within a worker: worker 2's 30 Nov punch is
        ' listed after all of worker 1's although it is first in the terminal file.
        Assert.Equal({"1 01/12/2026 08:05", "1 02/12/2026 04:30", "1 03/12/2026 07:58", "2 30/11/2026 09:05", "2 02/12/2026 05:02"}, rows)
        Assert.False(ReadsTerminal())
    End Sub

    <Fact>
    Public Sub Connect_ReadFails_ClosesWaitFormAndDisconnects()
        ' Month 13 cannot be a valid date, so the read after a successful connect fails on this
        ' sixth punch.
        File.AppendAllLines(TerminalFile, {"1,1,1,2026-13-01 16:30"})
        ' While the wait form stays open it takes an answer of its own; the message box is answered OK.
        Dim ok As Action(Of Form) = Sub(m)
                                        ' The wait form is left unanswered here; the Finally below
                                        ' closes it if it is still open.
                                        If Not TypeOf m Is FrmLoading_Wait Then Answer("OK")(m)
                                    End Sub
        Try
            Using f As New FrmConnect
                Ctl(Of ComboBox)(f, "txtIPAddress").Text = "127.0.0.1"
                Ctl(Of TextBox)(f, "txtPort").Text = Port
                Ctl(Of CheckBox)(f, "ChckNoCommPass").Checked = False
                Ctl(Of TextBox)(f, "txtCommPassword").Text = "1234"
                Answering(Sub() Run(f, "btnConnect_Click", Nothing, EventArgs.Empty), ok, ok)
                Assert.Contains("No Data Returns From Machine", Messages.Single())
                ' After the failure no FrmLoading_Wait may remain open and the button text must be
                ' back to "Connect", ready for another try.
                Assert.Empty(Application.OpenForms.OfType(Of FrmLoading_Wait)())
                Assert.Equal("Connect", Ctl(Of Button)(f, "btnConnect").Text)
            End Using
            ' Good data is written back first, so a False from ReadsTerminal shows the disconnect
            ' and not the bad line.
            WriteTerminal("1234")
            Assert.False(ReadsTerminal())
        Finally
            ' Runs even when an assertion fails, so a wait form left open does not carry over into
            ' later tests.
            FrmLoading_Wait.CloseForm_Custom()
        End Try
    End Sub

    <Fact>
    Public Sub ConnectStatus_Failures_GiveTheErrorCode()
        Dim fp As New FingerPrintMachineSharedData
        Dim pw = FingerPrintMachineSharedData.EnumCommPasswords.Password
        ' Port 4999 has no terminal file and gives 201; the right port with password 9999 gives
        ' 202.
        Dim r = fp.ConnectStatus("127.0.0.1", "4999", "0", pw, True)
        Assert.False(r.Result)
        Assert.EndsWith("Machine-201", r.ErrorString)
        r = fp.ConnectStatus("127.0.0.1", Port, "9999", pw, True)
        Assert.False(r.Result)
        Assert.EndsWith("Machine-202", r.ErrorString)
        ' A non-numeric port fails before the SDK is called: the SDK's last code is reported.
        r = fp.ConnectStatus("127.0.0.1", "abc", "1234", pw, True)
        Assert.False(r.Result)
        Assert.Equal("Cannot Connect To Finger Print Machine. Error Code = -202", r.ErrorString)
        ' The last argument picks the form of the error: True gives the full sentence, False only
        ' the code.
        r = fp.ConnectStatus("127.0.0.1", "abc", "1234", pw, False)
        Assert.Equal("-202", r.ErrorString)
    End Sub

    <Fact>
    Public Sub GetAttendanceLog_NotConnected_GivesErrorText()
        Dim fp As New FingerPrintMachineSharedData
        ' The failed connect leaves -201 on this instance, and the read below reports that code
        ' instead of a table.
        fp.ConnectStatus("127.0.0.1", "4999", "0", FingerPrintMachineSharedData.EnumCommPasswords.Password, True)
        Dim r = fp.GetAttendanceLog(New BooleanCustomResult(False, ""), True)
        Assert.Null(r.ResultTbl)
        Assert.Equal("Reading Data From Machine Failed, Error -201", r.ErrorString)
        ' With False only the code comes back, as with ConnectStatus.
        Assert.Equal("-201", fp.GetAttendanceLog(New BooleanCustomResult(False, ""), False).ErrorString)
    End Sub

    <Fact>
    Public Sub GetAttendanceLog_ReadFailsAfterConnect_GivesErrorText()
        Dim fp As New FingerPrintMachineSharedData
        Dim status = fp.ConnectStatus("127.0.0.1", Port, "1234", FingerPrintMachineSharedData.EnumCommPasswords.Password, True)
        ' The link to the terminal is lost between the connect and the read.
        fp.DisconnectMachine(status, True)
        ' After the disconnect the read gives -203 and no table, even though status still records
        ' a successful connect.
        Dim r = fp.GetAttendanceLog(status, True)
        Assert.Null(r.ResultTbl)
        Assert.Equal("Reading Data From Machine Failed, Error -203", r.ErrorString)
    End Sub

    <Fact>
    Public Sub GetAttendanceLog_TwiceOnOneInstance_GivesEachPunchOnce()
        Dim fp As New FingerPrintMachineSharedData
        Dim status = fp.ConnectStatus("127.0.0.1", Port, "1234", FingerPrintMachineSharedData.EnumCommPasswords.Password, True)
        ' The first read's result is dropped; only the second one is checked.
        fp.GetAttendanceLog(status, True)
        Dim tbl = fp.GetAttendanceLog(status, True).ResultTbl
        ' Count_ runs 0 to 4 on the second read, so a repeated read on one instance neither
        ' continues the numbering nor repeats punches.
        Assert.Equal({0, 1, 2, 3, 4}, tbl.Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("Count_"))))
    End Sub

    <Fact>
    Public Sub SavedIPList_AddClearAndSaveOnClose()
        ' The IP list file lives beside the program; an existing one is kept in memory and removed
        ' so the test starts without it, and the Finally puts it back.
        Dim ipFile = Path.Combine(Application.StartupPath, "IPAddresses.xml")
        Dim saved As Byte() = If(File.Exists(ipFile), File.ReadAllBytes(ipFile), Nothing)
        If saved IsNot Nothing Then File.Delete(ipFile)
        Try
            Using f As New FrmConnect
                Dim ip = Ctl(Of ComboBox)(f, "txtIPAddress")
                ip.Text = "127.0.0.1"
                ' Adding the same address twice must leave a single entry, both in the file and in
                ' the combo box.
                Run(f, "LnkLblAdd_LinkClicked", Nothing, New LinkLabelLinkClickedEventArgs(Nothing))
                ip.Text = "127.0.0.1"
                Run(f, "LnkLblAdd_LinkClicked", Nothing, New LinkLabelLinkClickedEventArgs(Nothing))
                Dim ds As New DataSet
                ds.ReadXml(ipFile)
                Assert.Equal({"127.0.0.1"}, ds.Tables("IPAddresses").Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Name"))))
                Assert.Equal(1, ip.Items.Count)

                ' Yes to the clear prompt deletes the file and empties the combo box.
                Answering(Sub() Run(f, "LnkLblClear_LinkClicked", Nothing, New LinkLabelLinkClickedEventArgs(Nothing)), Answer("Yes"))
                Assert.False(File.Exists(ipFile))
                Assert.Equal(0, ip.Items.Count)

                ip.Text = "127.0.0.2"
                Ctl(Of TextBox)(f, "txtPort").Text = "4371"
                ' Show then Close runs the form's closing path, which writes the typed address to
                ' the file and the address and port to the settings.
                f.Show()
                f.Close()
                ' The close calls Application.Exit, which queues a quit message under Mono: take it here
                ' so the next modal window (in any later test) is not ended by it.
                Application.DoEvents()
                ds = New DataSet
                ds.ReadXml(ipFile)
                Assert.Equal("127.0.0.2", CStr(ds.Tables("IPAddresses").Rows(0)("Name")))
                ' The generated settings class is not public, so its Default instance is reached
                ' by reflection.
                Dim settings = GetType(FrmConnect).Assembly.GetType("FingerPrintMachine.My.MySettings").
                    GetProperty("Default", BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(Nothing)
                Assert.Equal("127.0.0.2", settings.GetType().GetProperty("IPAddress").GetValue(settings))
                Assert.Equal("4371", settings.GetType().GetProperty("Port").GetValue(settings))
            End Using
        Finally
            ' Removes the test's file, then restores the saved bytes when there were any.
            File.Delete(ipFile)
            If saved IsNot Nothing Then File.WriteAllBytes(ipFile, saved)
        End Try
    End Sub

    <Fact>
    Public Sub Filter_KeepsBothEndDays()
        Dim c = Connect()
        Using g As New FrmGrid_Main(c.Item2, c.Item1, "fpmt")
            ' Start 23:00 on 1 Dec and end 00:30 on 2 Dec: the 08:05 punch on the 1st and both
            ' punches on the 2nd still pass, so the filter compares whole days and ignores the
            ' pickers' times, while 30 Nov and 3 Dec drop out.
            Ctl(Of DateTimePicker)(g, "StartDate_DatePicker").Value = New Date(2026, 12, 1, 23, 0, 0)
            Ctl(Of DateTimePicker)(g, "EndDate_DatePicker").Value = New Date(2026, 12, 2, 0, 30, 0)
            Run(g, "btnFilter_Click", Nothing, EventArgs.Empty)
            Assert.Equal({"1 01/12/2026 08:05", "1 02/12/2026 04:30", "2 02/12/2026 05:02"}, GridRows(g))
        End Using
    End Sub

    <Fact>
    Public Sub SaveSheet_WritesArgumentXmlWithTblX()
        ' A random six-character suffix keeps the saved file from clashing with one left by
        ' another run.
        Dim name = "fpmt-save-" & Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim target = Path.Combine(Application.StartupPath, name & ".xml")
        Dim c = Connect()
        Try
            ' The third constructor argument names the XML file written beside the program.
            Using g As New FrmGrid_Main(c.Item2, c.Item1, name)
                Answering(Sub() Run(g, "BtnSaveSheet_Click", Nothing, EventArgs.Empty), Answer("OK"))
            End Using
            Assert.Contains("Attendance Log Saved Successfully!", Messages.Single())
            Dim ds As New DataSet
            ds.ReadXml(target)
            Dim tbl = ds.Tables("TblX")
            Assert.Equal(5, tbl.Rows.Count)
            ' Row 0 holds worker 1 and row 4 worker 2, while the terminal's first punch is worker
            ' 2's, so the saved rows are not in terminal order.
            Assert.Equal("1 2", tbl.Rows(0)("WorkerCode_") & " " & tbl.Rows(4)("WorkerCode_"))
        Finally
            File.Delete(target)
        End Try
    End Sub

    <Fact>
    Public Sub SaveSheet_WithoutTable_ShowsError()
        ' With no table and no status the save must end in its error message.
        Using g As New FrmGrid_Main(Nothing, Nothing, "fpmt")
            Answering(Sub() Run(g, "BtnSaveSheet_Click", Nothing, EventArgs.Empty), Answer("OK"))
        End Using
        Assert.Contains("Error Occurd While Trying To Save Attendance Log", Messages.Single())
    End Sub

    <Fact>
    Public Sub ClearLog_EmptiesTerminalAndWritesBackup()
        Dim backups = Path.Combine(Application.StartupPath, "Backups")
        Dim hadFolder = Directory.Exists(backups)
        ' Files already in Backups are remembered so the one this test makes can be told apart.
        Dim before = If(hadFolder, Directory.GetFiles(backups), {})
        Dim c = Connect()
        Try
            Using g As New FrmGrid_Main(c.Item2, c.Item1, "fpmt")
                Answering(Sub() Run(g, "btnClearLog_Click", Nothing, EventArgs.Empty), Answer("Yes"))
            End Using
            ' Only the password line remains: every punch was cleared.
            Assert.Equal({"password=1234"}, File.ReadAllLines(TerminalFile))
            Dim made = Directory.GetFiles(backups).Except(before).Single()
            Dim ds As New DataSet
            ds.ReadXml(made)
            Assert.Equal(5, ds.Tables(0).Rows.Count)
            File.Delete(made)
        Finally
            ' The folder is removed only when this test created it and nothing is left in it.
            If Not hadFolder AndAlso Directory.Exists(backups) AndAlso Directory.GetFiles(backups).Length = 0 Then Directory.Delete(backups)
        End Try
    End Sub

    <Fact>
    Public Sub ClearLog_BackupFails_KeepsTerminalLog()
        Dim backups = Path.Combine(Application.StartupPath, "Backups")
        ' An existing Backups folder is moved to a randomly suffixed name and moved back in the
        ' Finally.
        Dim aside = backups & "-" & Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim hadFolder = Directory.Exists(backups)
        If hadFolder Then Directory.Move(backups, aside)
        ' A file where the Backups folder belongs: the backup cannot be written.
        File.WriteAllText(backups, "")
        Dim c = Connect()
        Try
            Using g As New FrmGrid_Main(c.Item2, c.Item1, "fpmt")
                ' Yes confirms the clear and OK closes the error box, which is Messages(1) because
                ' the confirmation is Messages(0).
                Answering(Sub() Run(g, "btnClearLog_Click", Nothing, EventArgs.Empty), Answer("Yes"), Answer("OK"))
            End Using
            Assert.Contains("Unexpected Error Occurd!", Messages(1))
            ' Six lines, the password plus five punches: the failed backup stops the clear.
            Assert.Equal(6, File.ReadAllLines(TerminalFile).Length)
        Finally
            File.Delete(backups)
            If hadFolder Then Directory.Move(aside, backups)
        End Try
    End Sub

    <Fact>
    Public Sub CloseGrid_YesDisconnects_NoKeepsOpen()
        Dim c = Connect()
        Using g As New FrmGrid_Main(c.Item2, c.Item1, "fpmt")
            g.Show()
            Answering(Sub() g.Close(), Answer("No"))
            ' No cancels the close, so the form stays visible and the terminal still reads.
            Assert.True(g.Visible)
            Assert.True(ReadsTerminal())
            ' Yes closes the form and disconnects the terminal.
            Answering(Sub() g.Close(), Answer("Yes"))
            Assert.False(g.Visible)
            Assert.False(ReadsTerminal())
        End Using
    End Sub
End Class
