Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading
Imports DalmeRix
Imports Microsoft.Office.Interop
Imports DAO = DalmeRix.SharedEmailsSentLogs_DAO

' The library's e-mail jobs: SendEmail / SendSecuredEmail to an SMTP listener on 127.0.0.1, the
' Outlook hand-over, FrmEmailTelerikReport's buttons, the sent-mail archive and the
' SharedEmailsSentLogs DAO against the SQL Server stand-in. Rows of this class carry Scode 9100-9199.
<Collection("SqlServer")>
Public Class EmailTests
    Implements IDisposable

    ''' <summary>
    ''' Shared through the "SqlServer" collection, so the same database serves every test in it;
    ''' each test cleans only its own Scode range 9100-9199.
    ''' </summary>
    Private ReadOnly Sql As SqlServerFixture
    ''' <summary>
    ''' xUnit builds a new EmailTests for every test, so each test gets its own sink on a fresh
    ''' port, which the constructor hands to MailServerOutGoingPort.
    ''' </summary>
    Private ReadOnly Smtp As New SmtpSink
    ''' <summary>
    ''' Read as raw bytes by LogLength and LogSince, so a test can check only the entries written
    ''' during its own calls.
    ''' </summary>
    Private ReadOnly LogFile As String = Path.Combine(Application.StartupPath, "DalmeRix.log")
    Private ReadOnly Att As String
    ''' <summary>
    ''' Snapshot taken when the test instance is built, so Dispose deletes only temp files the test
    ''' itself created.
    ''' </summary>
    Private ReadOnly TempBefore As String() = TempFiles()

    Public Sub New(sql As SqlServerFixture)
        Me.Sql = sql
        ' Shared mail settings the library's send routines use; the port is not passed to
        ' SendEmail, so changing MailServerOutGoingPort later is what makes a send fail.
        MailServer = "127.0.0.1"
        MailServerOutGoingPort = Smtp.Port
        EmailUSerName = "sender@example.com"
        EmailPassword = "pw"
        ' Kept empty so body checks are not affected; the signature test sets its own text and
        ' puts this back.
        EmailSignature = ""
        Att = Path.Combine(NewFolder("mail"), "report.bin")
        ' 300 bytes counting 0..255 and then 0..43 (byte 299 is 299 Mod 256 = 43), so every byte
        ' value occurs and the base64 check in Carries compares real binary content.
        File.WriteAllBytes(Att, Enumerable.Range(0, 300).Select(Function(i) CByte(i Mod 256)).ToArray())
        ' Clears rows left by an earlier run that stopped before its Dispose, so the row counts in
        ' the archive and DAO tests start from zero.
        sql.Execute("delete from SharedEmailsSentLogs where Scode between 9100 and 9199")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stopping the listener makes the blocked AcceptTcpClient throw, which ends Serve's thread
        ' through its Catch.
        Smtp.Dispose()
        ' The archive switch has no "off" call: it is put back through reflection so later tests
        ' do not log to a server that is gone.
        GetType(Zallevex_Library_Variables_and_Routines).GetField("IsArchiveAllSentEmailsEnabled", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, False)
        ' A test that fails before closing its compose window would otherwise leave it open for
        ' the next test.
        If Outlook.MailItem.LastWindow IsNot Nothing Then Outlook.MailItem.LastWindow.Dispose()
        Sql.Execute("delete from SharedEmailsSentLogs where Scode between 9100 and 9199")
        ' Except against the constructor's snapshot, so files that were already in temp are kept.
        For Each f In TempFiles().Except(TempBefore)
            File.Delete(f)
        Next
    End Sub

    ' ---- helpers ----

    ''' <summary>A minimal SMTP server on 127.0.0.1 (netDumbster 3.1.1 drops Mono's SmtpClient mid-DATA).</summary>
    Private Class SmtpSink
        Implements IDisposable
        ''' <summary>
        ''' Port 0 lets the system pick any free loopback port; the chosen one is read back in the
        ''' constructor.
        ''' </summary>
        Private ReadOnly Listener As New TcpListener(IPAddress.Loopback, 0)
        Private ReadOnly Received As New List(Of String)
        Public ReadOnly Port As Integer

        Public Sub New()
            Listener.Start()
            Port = CType(Listener.LocalEndpoint, IPEndPoint).Port
            ' A background thread, so the test process can exit while Serve is still blocked
            ' waiting for a client.
            Dim t As New Thread(AddressOf Serve) With {.IsBackground = True}
            t.Start()
        End Sub

        ''' <summary>
        ''' Returns a copy taken under the lock, so callers can enumerate it while Serve adds
        ''' messages on its own thread.
        ''' </summary>
        Public ReadOnly Property Messages As List(Of String)
            Get
                SyncLock Received
                    Return Received.ToList()
                End SyncLock
            End Get
        End Property

        ''' <summary>
        ''' Handles one connection at a time on a single thread, so messages are stored in the order
        ''' they were sent. Data is non-null only between a DATA command and the lone "." line;
        ''' every line in between is collected, and the "." stores them as one raw message.
        ''' </summary>
        Private Sub Serve()
            Try
                Do
                    Using c = Listener.AcceptTcpClient(), s = c.GetStream(), r As New StreamReader(s, Text.Encoding.ASCII),
                          w As New StreamWriter(s, Text.Encoding.ASCII) With {.NewLine = vbCrLf, .AutoFlush = True}
                        w.WriteLine("220 sink")
                        Dim data As Text.StringBuilder = Nothing
                        Do
                            Dim line = r.ReadLine()
                            If line Is Nothing Then Exit Do
                            If data IsNot Nothing Then
                                If line = "." Then
                                    SyncLock Received
                                        Received.Add(data.ToString())
                                    End SyncLock
                                    data = Nothing
                                    w.WriteLine("250 OK")
                                Else
                                    data.AppendLine(line)
                                End If
                            ElseIf line.StartsWith("EHLO", StringComparison.OrdinalIgnoreCase) Then
                                ' A multi-line EHLO reply: "250-" continues it and "250 " ends it;
                                ' offering AUTH PLAIN lets a client that logs in do so, and the
                                ' AUTH branch accepts any credentials.
                                w.WriteLine("250-sink")
                                w.WriteLine("250 AUTH PLAIN")
                            ElseIf line.StartsWith("AUTH", StringComparison.OrdinalIgnoreCase) Then
                                w.WriteLine("235 OK")
                            ElseIf line.StartsWith("DATA", StringComparison.OrdinalIgnoreCase) Then
                                data = New Text.StringBuilder
                                w.WriteLine("354 go on")
                            ElseIf line.StartsWith("QUIT", StringComparison.OrdinalIgnoreCase) Then
                                w.WriteLine("221 bye")
                                Exit Do
                            Else
                                ' Every other command, such as MAIL FROM, RCPT TO or RSET, is
                                ' simply accepted.
                                w.WriteLine("250 OK")
                            End If
                        Loop
                    End Using
                Loop
            Catch ex As Exception
                ' the listener was stopped
            End Try
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Listener.Stop()
        End Sub
    End Class

    ''' <summary>True when the raw message carries the file's bytes as a base64 part.</summary>
    Private Shared Function Carries(raw As String, file As String) As Boolean
        ' Line breaks are removed so that a base64 part split over several lines still matches the
        ' file's one-line encoding; the 300-byte attachment encodes to 400 characters.
        Return raw.Replace(vbCr, "").Replace(vbLf, "").Contains(Convert.ToBase64String(IO.File.ReadAllBytes(file)))
    End Function

    Private Shared Function FreePort() As Integer
        ' The listener is stopped at once, so nothing is likely to be listening on the returned
        ' port, and a send to it fails with a refused connection.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim p = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return p
    End Function

    Private Function LogLength() As Long
        ' 0 when no log exists yet, so a later LogSince reads the whole file.
        Return If(File.Exists(LogFile), New FileInfo(LogFile).Length, 0)
    End Function

    Private Function LogSince(length As Long) As String
        Dim all = File.ReadAllBytes(LogFile)
        ' Decodes only the bytes appended after the earlier length, as UTF-16 (Encoding.Unicode);
        ' the offset falls on a character boundary as long as the log is only ever appended to.
        Return Text.Encoding.Unicode.GetString(all, CInt(length), all.Length - CInt(length))
    End Function

    Private Shared Function NewReport(text As String) As Telerik.Reporting.Report
        ' A one-section report whose single text box holds the given text, which the archive test
        ' later finds in the stored Rawdata.
        Dim r As New Telerik.Reporting.Report
        Dim d As New Telerik.Reporting.ReportHeaderSection
        r.Items.Add(d)
        d.Items.Add(New Telerik.Reporting.TextBox With {.Value = text})
        Return r
    End Function

    Private Shared Sub Run(target As Object, handler As String)
        ' Calls a private event handler by name with a null sender and empty args, without going
        ' through the control; if no method has that name, GetMethod gives Nothing and the call
        ' throws.
        target.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {Nothing, EventArgs.Empty})
    End Sub

    ''' <summary>Closes a message window, keeping its label texts.</summary>
    Private Shared Function Dismiss(seen As List(Of String)) As Action(Of Form)
        ' The label texts are joined with spaces into one entry per window, and Close is queued
        ' with BeginInvoke to run on the form's message loop instead of inside this callback.
        Return Sub(f)
                   seen.Add(String.Join(" ", FindAll(Of Label)(f).Select(Function(l) l.Text)))
                   f.BeginInvoke(New Action(AddressOf f.Close))
               End Sub
    End Function

    Private Shared Function TempFiles() As String()
        ' The folder where the attachment files checked by these tests are expected; an empty
        ' array when it does not exist keeps the Except in Dispose working.
        Dim dir = Path.Combine(Application.StartupPath, "temp")
        Return If(Directory.Exists(dir), Directory.GetFiles(dir), New String() {})
    End Function

    ' ---- job 1: SMTP ----

    <Fact>
    Public Sub SendEmail_And_SendSecuredEmail_Reach_The_Server_Or_Log_The_Refusal()
        Assert.True(SendEmail("me@example.com", "pw", MailServer, "you@example.com", "Plain subject", "Plain body", Att))
        Assert.True(SendSecuredEmail("me@example.com", "user", "pw", MailServer, "a@example.com,b@example.com", "Html subject", "<b>Html body</b>", Att, True))
        Dim msgs = Smtp.Messages
        ' Because Serve handles one connection at a time, msgs(0) is the plain send and msgs(1)
        ' the secured one.
        Assert.Equal(2, msgs.Count)
        Assert.Contains("Subject: Plain subject", msgs(0))
        Assert.Contains("To: you@example.com", msgs(0))
        Assert.Contains("report.bin", msgs(0))
        Assert.True(Carries(msgs(0), Att))
        ' The comma-separated recipient string is expected to come out as one To header with ", "
        ' between the addresses.
        Assert.Contains("To: a@example.com, b@example.com", msgs(1))
        Assert.Contains("text/html", msgs(1))
        Assert.True(Carries(msgs(1), Att))

        ' The port now points at nothing, so both calls must return False and log their own names
        ' with the refusal.
        MailServerOutGoingPort = FreePort()
        ' Taken before the failing sends so only their log entries are searched.
        Dim before = LogLength()
        Assert.False(SendEmail("me@example.com", "pw", MailServer, "you@example.com", "S", "B", Att))
        Assert.False(SendSecuredEmail("me@example.com", "user", "pw", MailServer, "you@example.com", "S", "B"))
        Dim logged = LogSince(before)
        Assert.Contains("SendEmail", logged)
        Assert.Contains("SendSecuredEmail", logged)
        Assert.Contains("refused", logged)
    End Sub

    ' ---- job 2: Outlook ----

    <Fact>
    Public Sub SendEmail_Via_Outlook_Shows_A_Compose_Window()
        ' The two recipients are expected back in the compose window joined with "; ", and the
        ' attachment is shown by file name only.
        Assert.True(SendEmail_Via_Outlook(New List(Of String) From {"a@example.com", "b@example.com"}, "Outlook subject", "Outlook body", Att, Outlook.OlBodyFormat.olFormatHTML))
        Dim w = Outlook.MailItem.LastWindow
        Assert.True(w.Visible)
        Dim box = Function(name As String) FindAll(Of TextBox)(w).First(Function(t) t.Name = name).Text
        Assert.Equal("a@example.com; b@example.com", box("TxtTo"))
        Assert.Equal("Outlook subject", box("TxtSubject"))
        Assert.Equal("Outlook body", box("TxtBody"))
        Assert.Equal("report.bin", box("TxtAttached"))
        w.Close()
    End Sub
    ' ---- job 3: FrmEmailTelerikReport ----

    <Fact>
    Public Sub FrmEmailTelerikReport_Picks_Recipients_Views_Hands_To_Outlook_And_Sends()
        Dim seen As New List(Of String)
        ' The arguments are the report, the subject "Quarter: Q1", an empty list, the default
        ' recipient and the body. The expected file names show the colon in the subject replaced
        ' by a space, so "Quarter: Q1" becomes "Quarter  Q1" with two spaces.
        Using f As New FrmEmailTelerikReport(NewReport("Quarterly mail report"), "Quarter: Q1", New List(Of String), "boss@example.com", "See attached")
            ' Entries are "address|name" or a bare address; the entry with no valid address must
            ' not reach the selection list, as the listed check below shows.
            f.LoadEmailsList(New List(Of String) From {"ali@example.com|Ali", "not an address|Bad", "sara@example.com"})
            f.Show()
            Dim ctl = Function(name As String) FindAll(Of Control)(f).First(Function(c) c.Name = name)
            ' The radio buttons choose the attachment format: chkImage gives .tif, chkdoc .doc and
            ' chkexcel .xls, as the extensions in the checks show.
            DirectCast(ctl("chkImage"), RadioButton).Checked = True
            ' The file, named after the subject, goes to the desktop's opener; a machine without
            ' one (no xdg-open here) gets the form's "unable to preview" message instead.
            Dim viewed As New List(Of String)
            Answering(Sub() DirectCast(ctl("btnviewattachment"), Button).PerformClick(), Dismiss(viewed))
            ' The file must exist even when the preview message appeared.
            Assert.True(File.Exists(Path.Combine(Application.StartupPath, "temp", "Quarter  Q1.tif")))
            ' Assert.All also passes on an empty list, so a machine that can open the file and
            ' shows no message passes too.
            Assert.All(viewed, Sub(m) Assert.Contains("لم يتم التمكن من عرض الملف", m))

            DirectCast(ctl("chkdoc"), RadioButton).Checked = True
            ' Here PerformClick works, and the Outlook button opens a compose window addressed
            ' from txtto with the .doc as its attachment.
            DirectCast(ctl("BtnSendViaOutlook"), Button).PerformClick()
            Dim w = Outlook.MailItem.LastWindow
            Assert.Equal("boss@example.com", FindAll(Of TextBox)(w).First(Function(t) t.Name = "TxtTo").Text)
            Assert.Equal("Quarter  Q1.doc", FindAll(Of TextBox)(w).First(Function(t) t.Name = "TxtAttached").Text)
            w.Close()

            Dim listed As New List(Of String)
            Answering(Sub() DirectCast(ctl("btnselectUsers"), Button).PerformClick(),
                      Sub(s)
                          ' The window that opens is a FrmSelect; every item is read, selected and
                          ' saved, so all valid addresses go back to the form.
                          Dim lst = DirectCast(s, FrmSelect).GetRadListControl()
                          For i = 0 To lst.Items.Count - 1
                              listed.Add(lst.Items(i).Text)
                              lst.SetSelected(i, True)
                          Next
                          FindAll(Of Button)(s).First(Function(b) b.Name = "btnsave").PerformClick()
                      End Sub)
            Assert.Equal({"ali@example.com|Ali", "sara@example.com"}, listed)
            Assert.Equal("boss@example.com,ali@example.com,sara@example.com", ctl("txtto").Text)

            DirectCast(ctl("chkexcel"), RadioButton).Checked = True
            ' (Under Mono the form stays disabled after FrmSelect hides itself, so OK is run through
            ' its handler, and the form's own Close after sending does not take.)
            Answering(Sub() Run(f, "saveimage_Click"), Dismiss(seen))
        End Using
        ' Single means exactly one message was shown after sending; the preview messages were
        ' collected in viewed, not in seen.
        Assert.Contains("تم إرسال رسالة البريد الإليكترونى", seen.Single())
        Dim raw = Smtp.Messages.Single()
        Assert.Contains("To: boss@example.com, ali@example.com, sara@example.com", raw)
        Assert.Contains("See attached", raw)
        ' Takes the attachment's file name from the raw message's filename parameter, quoted or
        ' not, ending in .xls, then checks that file's bytes appear base64-encoded in the message.
        Dim xls = Text.RegularExpressions.Regex.Match(raw, "filename=""?([^""\r\n]+\.xls)").Groups(1).Value
        Assert.True(Carries(raw, Path.Combine(Application.StartupPath, "temp", xls)))
    End Sub

    <Fact>
    Public Sub FrmEmailTelerikReport_Keeps_The_Callers_Body_Above_The_Signature()
        ' Set before the form is built, so the form sees it when it fills its body box.
        EmailSignature = "Regards, Accounts"
        Try
            Using f As New FrmEmailTelerikReport(NewReport("Signed report"), "Signed", New List(Of String), "client@example.com", "Please find the report attached")
                f.Show()
                Dim body = FindAll(Of Control)(f).First(Function(c) c.Name = "txtbody").Text
                ' The caller's body must come first and the signature last.
                Assert.StartsWith("Please find the report attached", body)
                Assert.EndsWith("Regards, Accounts", body)
            End Using
        Finally
            ' Restored in Finally so later tests start with an empty signature even if an
            ' assertion fails.
            EmailSignature = ""
        End Try
    End Sub

    ' ---- job 4: the sent-mail archive ----

    <Fact>
    Public Sub Archive_Logs_Each_Send_With_Its_Status_Attachment_And_Pdf_Text()
        ' Turns on archiving of every send into this database under Scode 9101; Dispose turns it
        ' off through reflection.
        Management_SendEmailArchive.EnableSendEmailsArchiving(Sql.ConnectionString(), "UNIS", 9101)
        Dim seen As New List(Of String)
        Using f As New FrmEmailTelerikReport(NewReport("Archived invoice 4711"), "Invoice", New List(Of String), "client@example.com", "Body text")
            f.Show()
            ' The port still points at this test's sink, so this first send succeeds.
            Answering(Sub() Run(f, "saveimage_Click"), Dismiss(seen))
        End Using
        ' The second send goes to a port nobody listens on; it must fail but still be archived
        ' with a failed status.
        MailServerOutGoingPort = FreePort()
        Using f As New FrmEmailTelerikReport(NewReport("Refused invoice 4712"), "Invoice 2", New List(Of String), "client@example.com", "Body text")
            f.Show()
            DirectCast(FindAll(Of Control)(f).First(Function(c) c.Name = "chkexcel"), RadioButton).Checked = True
            Answering(Sub() Run(f, "saveimage_Click"), Dismiss(seen))
        End Using
        ' Only the first send reached the sink.
        Assert.Equal(1, Smtp.Messages.Count)
        ' seen(0) is the first send's message and seen(1) the second's, which must be the failure
        ' text.
        Assert.Contains("لم يتم التمكن من اللإرسال", seen(1))

        Using dao As New DAO(Sql.ConnectionString(), "UNIS")
            ' Every column except the NoColumnName placeholder, so all archived fields are loaded.
            Dim all = [Enum].GetValues(GetType(DAO.EnumColumns)).Cast(Of DAO.EnumColumns)().Where(Function(c) c <> DAO.EnumColumns.NoColumnName).ToList()
            ' Sorted by Serial so the earlier, successful send comes first.
            Dim rows = dao.GetListDataObj(all, New List(Of DAO.Criteria) From {New DAO.Criteria(DAO.EnumColumns.Scode, DAO.EnumDataType.Int, 9101, DAO.EnumOperation.Equal)},
                                          SortColumns:=New List(Of DAO.SortColumn) From {New DAO.SortColumn(DAO.EnumColumns.Serial)})
            Assert.Equal(2, rows.Count)
            Dim sent = rows(0), failed = rows(1)
            Assert.Equal(CInt(DAO.EnumEmailSendStatus.SentSuccessfully), sent.Sendstatus)
            Assert.Equal(CInt(DAO.EnumEmailSendStatus.FailedToSend), failed.Sendstatus)
            Assert.Equal("sender@example.com", sent.Fromemail)
            Assert.Equal("client@example.com", sent.Toemail)
            Assert.Equal("Invoice", sent.Msgtitle)
            Assert.EndsWith(".pdf", sent.Filename)
            ' The Excel send is archived under a name ending in .xls.pdf, and both rows, including
            ' the failed one, keep the report's text in Rawdata.
            Assert.EndsWith(".xls.pdf", failed.Filename)
            ' The stored attachment must equal the file written to temp byte for byte.
            Assert.Equal(File.ReadAllBytes(Path.Combine(Application.StartupPath, "temp", sent.Filename)), sent.Attachment)
            Assert.Contains("Archived invoice 4711", sent.Rawdata)
            Assert.Contains("Refused invoice 4712", failed.Rawdata)
        End Using
    End Sub

    ' ---- job 5: the DAO's own calls ----

    Private Function Insert(dao As DAO, scode As Integer, worker As Integer, title As String) As Integer
        ' Serial 0 makes SaveData insert a row and return its new serial in NewCode; Movedate is
        ' 20240101 + worker, so worker 1 gives 20240102, the value checked after loading.
        Dim sr = dao.SaveData(0, "f@example.com", "t@example.com", scode, worker, 20240101 + worker, title, "body " & worker, "f.pdf", 0, "raw " & worker)
        Assert.Equal(DAO.Result.Success, sr.Result_)
        Return sr.NewCode
    End Function

    Private Shared Function ByScode(scode As Integer) As List(Of DAO.Criteria)
        Return New List(Of DAO.Criteria) From {New DAO.Criteria(DAO.EnumColumns.Scode, DAO.EnumDataType.Int, scode, DAO.EnumOperation.Equal)}
    End Function

    <Fact>
    Public Sub Dao_Saves_Loads_Updates_And_Deletes()
        Using dao As New DAO(Sql.ConnectionString(), "UNIS")
            Dim id = Insert(dao, 9110, 1, "first")
            Dim it = dao.LoadItem(id)
            Assert.Equal(id, it.Serial)
            Assert.Equal("first", it.Msgtitle)
            Assert.Equal(20240102, it.Movedate)
            ' Filled when the row is loaded, so it must not be left at Date.MinValue.
            Assert.NotEqual(Date.MinValue, it.Servernow)

            ' Saving with an existing serial updates that row and returns the same serial.
            Assert.Equal(id, dao.SaveData(id, "g@example.com", "t@example.com", 9110, 5, 1, "second", "b", "x.pdf", 2, "r").NewCode)
            dao.Attachment(id) = New Byte() {0, 1, 255}
            ' These indexed setters each write one column of row id; the following LoadItem
            ' re-reads the row so both writes can be checked.
            dao.Msgbody(id, UpdateInternalObj:=False) = "set body"
            it = dao.LoadItem(id)
            Assert.Equal({"g@example.com", "second", "set body"}, {it.Fromemail, it.Msgtitle, it.Msgbody})
            Assert.Equal(New Byte() {0, 1, 255}, it.Attachment)
            Assert.Equal("second", dao.Msgtitle(id))   ' the getter reads the cached record of that serial

            ' GetDataTable returns a DataSet whose result table is named "d0".
            Dim tbl = dao.GetDataTable(New List(Of DAO.EnumColumns) From {DAO.EnumColumns.Serial, DAO.EnumColumns.Scode, DAO.EnumColumns.Msgtitle}, ByScode(9110)).Tables("d0")
            tbl.Rows(0)("Msgtitle") = "by table"
            ' A row with a DBNull Serial is inserted by UpdateDataTable, which writes the new
            ' serial back into the row, as the next line reads.
            tbl.Rows.Add(DBNull.Value, 9110, "added")
            ' The list names the columns that are written; Serial is the key used to match rows.
            Assert.True(dao.UpdateDataTable(tbl, New List(Of DAO.EnumColumns) From {DAO.EnumColumns.Scode, DAO.EnumColumns.Msgtitle}, DAO.EnumColumns.Serial))
            Dim added = CInt(tbl.Rows(1)("Serial"))
            Assert.Equal("by table", dao.LoadItem(id).Msgtitle)
            Assert.Equal("added", dao.LoadItem(added).Msgtitle)
            ' AcceptChanges clears the edits already saved, so the next update sends only the
            ' delete.
            tbl.AcceptChanges()
            tbl.Rows(1).Delete()
            Assert.True(dao.UpdateDataTable(tbl, New List(Of DAO.EnumColumns) From {DAO.EnumColumns.Msgtitle}, DAO.EnumColumns.Serial))
            ' Loading a serial that no longer exists gives an item with Serial 0.
            Assert.Equal(0, dao.LoadItem(added).Serial)

            Dim a = Insert(dao, 9110, 2, "a"), b = Insert(dao, 9111, 3, "b")
            Assert.Equal("a", dao.Msgtitle(a))   ' another row is cached; this one is loaded
            ' Rows can be deleted either by a list of serials or by criteria.
            Assert.True(dao.DeleteSomeItems(New List(Of Integer) From {id, a}))
            Assert.True(dao.DeleteSomeItems(ByScode(9111)))
            Assert.Equal(DAO.EnumDeleteSharedEmailsSentLog.Success, dao.DeleteItem(b))
            ' Counted directly through the fixture, so the check does not depend on the DAO.
            Assert.Equal(0, CInt(Sql.Scalar("select count(*) from SharedEmailsSentLogs where Scode in (9110, 9111)")))
        End Using
    End Sub

    <Fact>
    Public Sub Dao_Filters_Sorts_Tops_Pages_And_Groups()
        Using dao As New DAO(Sql.ConnectionString(), "UNIS")
            ' Workers 1 to 5; workers 1-3 get Scode 9120 and 4-5 get 9121, with titles odd1,
            ' even2, odd3, even4, odd5.
            Dim ids = Enumerable.Range(1, 5).Select(Function(w) Insert(dao, If(w <= 3, 9120, 9121), w, If(w Mod 2 = 0, "even", "odd") & w)).ToList()
            Dim cols As New List(Of DAO.EnumColumns) From {DAO.EnumColumns.Serial, DAO.EnumColumns.Worker, DAO.EnumColumns.Msgtitle}
            Dim byWorkerDesc As New List(Of DAO.SortColumn) From {New DAO.SortColumn(DAO.EnumColumns.Worker, True)}
            ' Limits every query to the five rows this test inserted.
            Dim mine As New DAO.Criteria(DAO.EnumColumns.Serial, DAO.EnumDataType.ListOfInteger, ids, DAO.EnumOperation.EqualList)
            ' In the first query below, Scode 9120 keeps workers 1-3, "odd%" keeps 1 and 3, and
            ' sorting by worker descending gives {3, 1}.
            Dim workers = Function(l As List(Of DAO.SharedEmailsSentLogInfo)) l.Select(Function(x) x.Worker).ToArray()

            ' Int, Txt like, range and OR with brackets; sort; top
            Assert.Equal({3, 1}, workers(dao.GetListDataObj(cols, New List(Of DAO.Criteria) From {mine,
                New DAO.Criteria(DAO.EnumColumns.Scode, DAO.EnumDataType.Int, 9120, DAO.EnumOperation.Equal),
                New DAO.Criteria(DAO.EnumColumns.Msgtitle, DAO.EnumDataType.Txt, "odd%", DAO.EnumOperation.Like_)}, SortColumns:=byWorkerDesc)))
            ' Between 2 and 5 keeps workers 2-5, descending gives 5, 4, 3, 2, and ResultsCount 2
            ' keeps {5, 4}.
            Assert.Equal({5, 4}, workers(dao.GetListDataObj(cols, New List(Of DAO.Criteria) From {mine,
                New DAO.Criteria(DAO.EnumColumns.Worker, DAO.EnumDataType.RangeValues, New DAO.RangeInfo(True, 2, 5), DAO.EnumOperation.Between)}, ResultsCount:=2, SortColumns:=byWorkerDesc)))
            ' The brackets group (Worker = 1 OR Worker = 5), which is then ANDed with mine, giving
            ' workers 1 and 5, or {5, 1} in descending order.
            Assert.Equal({5, 1}, workers(dao.GetListDataObj(cols, New List(Of DAO.Criteria) From {mine,
                New DAO.Criteria(DAO.EnumColumns.Worker, DAO.EnumDataType.Int, 1, DAO.EnumOperation.Equal, DAO.EnumCondition_And_Or.And_, DAO.EnumConditionPosition.OpenBracket),
                New DAO.Criteria(DAO.EnumColumns.Worker, DAO.EnumDataType.Int, 5, DAO.EnumOperation.Equal, DAO.EnumCondition_And_Or.OR_, DAO.EnumConditionPosition.CloseBracket)}, SortColumns:=byWorkerDesc)))
            ' a disabled range is dropped; random order keeps the rows
            Dim rnd = dao.GetDataTable(cols, New List(Of DAO.Criteria) From {mine,
                New DAO.Criteria(DAO.EnumColumns.Worker, DAO.EnumDataType.RangeValues, New DAO.RangeInfo(False, 9, 9), DAO.EnumOperation.Between)}, RandomResults:=True).Tables("d0")
            ' The range is disabled, so all five rows come back; their order is random, so they
            ' are sorted before comparing.
            Assert.Equal({1, 2, 3, 4, 5}, rnd.Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("Worker"))).OrderBy(Function(x) x).ToArray())

            ' paging: d0 holds rows 2-4 of the sorted set, d1 the count of all filtered rows
            Dim ds = dao.GetDataTable(cols, New List(Of DAO.Criteria) From {mine}, New DAO.RangeInfo(True, 2, 4), 0, byWorkerDesc)
            ' Descending, the workers are 5, 4, 3, 2, 1; rows 2 to 4 of that order are 4, 3, 2. d1
            ' holds the count of all filtered rows, 5, whatever page is taken.
            Assert.Equal({4, 3, 2}, ds.Tables("d0").Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("Worker"))).ToArray())
            Assert.Equal(5, CInt(ds.Tables("d1").Rows(0)("RowsCount")))
            ' The same page with ResultsCount 2 keeps only the first two of it.
            Assert.Equal({4, 3}, workers(dao.GetListDataObj(cols, New List(Of DAO.Criteria) From {mine}, New DAO.RangeInfo(True, 2, 4), 2, byWorkerDesc)))

            ' group by
            Dim scodes As New List(Of DAO.EnumColumns) From {DAO.EnumColumns.Scode}
            ' Grouping on Scode turns the five rows into one per Scode, 9120 and 9121.
            Dim grouped = dao.GetListDataObj(scodes, New List(Of DAO.Criteria) From {mine}, SortColumns:=New List(Of DAO.SortColumn) From {New DAO.SortColumn(DAO.EnumColumns.Scode)}, GroupBy:=scodes)
            Assert.Equal({9120, 9121}, grouped.Select(Function(x) x.Scode).ToArray())
        End Using
    End Sub
End Class
