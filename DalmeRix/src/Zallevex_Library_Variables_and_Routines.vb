#Region " Imports "

Imports System.Data.SqlClient
Imports DalmeRix.ZallevexCTLS2
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Net
Imports System.Net.Mail
Imports Telerik.WinControls.UI
Imports System.Xml

#End Region

''' <summary>
''' Shared state and helper routines for the application. Public fields such as IfCancel, UserStr,
''' Startx and Endx carry results out of the modal dialogs shown here. A caller shows a dialog
''' through one of these functions and then reads those fields.
''' </summary>
Public Module Zallevex_Library_Variables_and_Routines

#Region " Globally Shared Variables "

#Region " Constants "

#Region " Languages "

    ''' <summary>
    ''' Read by Connerror, GetMonth, GetWeekDayName and the wait panel painter to choose between
    ''' Arabic and English text; other values fall into each routine's default branch.
    ''' </summary>
    Public Lang As Byte = Languages.Arabic ' 0 for Arabic, 1 for English

#End Region

#End Region

#Region " General "

    Public Frmmainmnu, WaitMenu As MainMenu
    ''' <summary>
    ''' Text result of the input dialogs. getmsg and getMultiLineMsg empty it before showing their
    ''' forms, and GetLastSelectedColor parses it as an ARGB integer.
    ''' </summary>
    Public UserStr As String
    ''' <summary>
    ''' Shared cancel flag, read after a modal form closes. get1date, Get2Date, getMultiLineMsg,
    ''' SelectDayFromTheWeek and the GetUserSelection overloads turn it into their Boolean result,
    ''' so its value when the form closes decides success.
    ''' </summary>
    Public IfCancel As Boolean
    Public LastSelectedItem As Int32
    ''' <summary>
    ''' Permission string indexed by checksec; a "1" at a position grants the permission code equal
    ''' to that zero-based index.
    ''' </summary>
    Public SecStr As String
    Public Sdate, Edate As Date
    ''' <summary>
    ''' Start of the selected range as a day number counted from 1 Jan 2000 (the getdatex scale).
    ''' GetCustomDateStr and IsAllDataSelected read it, and get1date overwrites it with Endx.
    ''' </summary>
    Public Startx As Integer
    ''' <summary>
    ''' End of the selected range on the same day-number scale. Together with Startx, the pair
    ''' -9999999 and 9999999 is what GetCustomDateStr reports as all data.
    ''' </summary>
    Public Endx As Integer
    ''' <summary>
    ''' Set by get1date to an Arabic caption followed by the chosen day in short date form.
    ''' </summary>
    Public DateStr As String
    ' -------------------------------------------------------------------------------------------
    ' 5/9/2011
    ' -------------------------------------------------------------------------------------------
    Public LastStartx As Integer = -99999
    ''' <summary>
    ''' With LastStartx, preloaded by get1date with a requested day number before the date form
    ''' opens. Both start at -99999 until something sets them.
    ''' </summary>
    Public LastEndx As Integer = -99999
    ' -------------------------------------------------------------------------------------------
    ' 11/10/2010
    ' -------------------------------------------------------------------------------------------
    Public ShowReportIn As Byte = 0
    ' -------------------------------------------------------------------------------------------
    ' 28/12/2011
    ' -------------------------------------------------------------------------------------------
    Public IsReportsControlled As Boolean = False
    ''' <summary>
    ''' AllowReportPrint, AllowReportExport and AllowReportEmail are used by the report form
    ''' builders only while IsReportsControlled is True. In that case they replace the per-call
    ''' AllowPrint and AllowExport arguments.
    ''' </summary>
    Public AllowReportAttach As Boolean = False
    Public AllowReportPrint As Boolean = False
    Public AllowReportExport As Boolean = False
    Public AllowReportEmail As Boolean = False
    ''' <summary>
    ''' Filled by Initialize_ReportLimits. ReportLimitDays and MinDateAllowedForReports keep their
    ''' previous values when the limit is switched off.
    ''' </summary>
    Public IsUserLimited_by_ReportDays As Boolean = False
    Public ReportLimitDays As Integer
    ''' <summary>
    ''' Earliest day number allowed for reports, computed as the server day minus the limit. For
    ''' example, server day 5000 with a 30-day limit gives 4970.
    ''' </summary>
    Public MinDateAllowedForReports As Integer
    ''' <summary>
    ''' Server day number recorded when Initialize_ReportLimits is asked to update it; it stays 0
    ''' until then.
    ''' </summary>
    Public ServerDatex_OnLogin As Integer = 0
    ' -------------------------------------------------------------------------------------------
    ' Initialize_ReportLimits
    ' 28/12/2011
    ' -------------------------------------------------------------------------------------------
    Public Sub Initialize_ReportLimits(ByVal IsReportLimitDaysEnabled_ As Boolean, ByVal LimitDays_ As Integer, ByVal ServerDatex_ As Integer, ByVal UpdateServerDatexOnLogin_SharedVariable_ As Boolean)

        ' The recorded login day is overwritten only on request. Later calls can therefore
        ' recompute the limit against another day without disturbing the value captured at login.
        If UpdateServerDatexOnLogin_SharedVariable_ Then
            ServerDatex_OnLogin = ServerDatex_
        End If
        ' Switching limits off only clears the flag. The earlier day count and minimum day stay in
        ' place but are no longer meant to apply.
        IsUserLimited_by_ReportDays = IsReportLimitDaysEnabled_
        If IsUserLimited_by_ReportDays Then
            ReportLimitDays = LimitDays_
            ' Day numbers are plain integers, so subtraction gives the earliest permitted day. A
            ' LimitDays_ of 0 gives the server day itself.
            MinDateAllowedForReports = ServerDatex_ - LimitDays_
        End If
    End Sub

    ''' <summary>
    ''' Reports a data access error to the user. For Arabic it uses the module's own Msg dialog with
    ''' the error background; any other language gets a critical MsgBox. An empty message falls back
    ''' to a fixed default text in the matching language.
    ''' </summary>
    Public Sub Connerror(Optional ByVal _Msg As String = "")
        Select Case Lang
            Case Languages.Arabic
                ' Trim makes a message of only spaces count as empty. Only the default "" is
                ' guarded, so a Nothing _Msg throws here.
                If _Msg.Trim.Length = 0 Then
                    Msg("لم يتم التمكن من الوصول للبيانات المطلوبة . . . ", "", Nothing, True)
                Else
                    Msg(_Msg, "", Nothing, True)
                End If
            Case Else
                If _Msg.Trim.Length = 0 Then
                    MsgBox("Unable to Access Data, Possible Cause: Bad Connection with the Server", MsgBoxStyle.Critical)
                Else
                    MsgBox(_Msg, MsgBoxStyle.Critical)
                End If
        End Select
    End Sub

#End Region

#Region " Deployment Programming Variables "
    ''' <summary>
    ''' Holds the text passed to SetWaitingText.
    ''' </summary>
    Public StatusStr As String = ""
#End Region

#Region " Emailing "

    Public MailServer As String = ""
    Public EmailUSerName As String = ""
    Public EmailPassword As String = ""
    Public UserEmail As String = ""
    Public EmailSignature As String = ""
    Public MyEmail As String = ""

    ''' <summary>
    ''' The port and SSL flag are applied to every SmtpClient built by SendEmail and
    ''' SendSecuredEmail. Callers change these fields before sending to use another port or SSL.
    ''' </summary>
    Public MailServerOutGoingPort As Integer = 25
    Public IsMailServerSSLEnabled As Boolean = False

    ''' <summary>
    ''' These archive settings are private to the module. They are set only through
    ''' Management_SendEmailArchive.EnableSendEmailsArchiving and read back through its read-only
    ''' properties.
    ''' </summary>
    Private IsArchiveAllSentEmailsEnabled As Boolean = False
    Private EmailArchiveDBName As String = ""
    Private EmailArchiveCNString As String = ""
    Private EmailArchiveScode As Integer

#End Region

    ''' <summary>
    ''' The application's main form. Dialogs here are owned by it, report viewers use it as their
    ''' MDI parent, and WaitOn and Waitoff change its cursor. Most helpers check it for Nothing
    ''' before use, but WaitOn and Waitoff do not.
    ''' </summary>
    Public FrmMain As System.Windows.Forms.Form = Nothing

#Region " Report Design Table Linked to Database And holds Dataset Objects "

    Public DynamicReport_TemplatesDefinitionTable_FilePath As String = ""
    Public DynamicReport_ContentTable_FiltePath As String = ""
    Public EmbedFontsInReport As Boolean = False
#End Region

#End Region

#Region " Libaray Routines "

#Region " Database Related Routines "

    Public CurrentZallevexSoftwareType As EnumZallevexSystemType = EnumZallevexSystemType.Unidentified
    ' -------------------------------------------------------------------------------------------
    Public Sub StartUp(Optional ByVal Frmx As System.Windows.Forms.Form = Nothing)
        Try
            ' The main form is saved only when one is passed, so calling StartUp without an
            ' argument keeps any FrmMain set earlier.
            If Not IsNothing(Frmx) Then
                FrmMain = Frmx
            End If

            ' Append is False, so each start truncates DalmeRix.log and writes a fresh header.
            ' LogError later appends to the same file in the same Unicode encoding.
            Dim RR As New StreamWriter(Application.StartupPath & "\DalmeRix.log", False, System.Text.Encoding.Unicode)
            RR.WriteLine("Starting Zallevex Library Module on: " & DateAndTime.Now.ToString)
            RR.WriteLine("")
            RR.WriteLine("")
            RR.Close()
            RR = Nothing

            ' DbTrace.log is likewise recreated with only a header on each start.
            Dim Dbt As New StreamWriter(Application.StartupPath & "\DbTrace.log", False, System.Text.Encoding.Unicode)
            Dbt.WriteLine("Starting Datatabase Trace on: " & DateAndTime.Now.ToString)
            Dbt.WriteLine("")
            Dbt.WriteLine("")
            Dbt.Close()
            Dbt = Nothing
        Catch ex As Exception
            ' A failure while creating either log is passed to LogError, which suppresses its own
            ' errors, so StartUp does not throw from this block.
            LogError(ex.ToString & " :: @ EllaDor.Startup")
        End Try
    End Sub
    ' -------------------------------------------------------------------------------------------
    ' 28/12/2011
    Friend DBcnstr As String = ""
    ' -------------------------------------------------------------------------------------------
    ' 28/12/2011
    Friend Function GetCnString() As String
        ' Drops the three padding characters added by SetCnString. SetCnString("Data Source=x")
        ' stores 16 characters and 13 come back here. The initial "" and the three-character value
        ' stored by SetCnString("") both give "".
        If DBcnstr.Length > 3 Then
            Return Left(DBcnstr, DBcnstr.Length - 3)
        Else
            Return ""
        End If
    End Function
    ' -------------------------------------------------------------------------------------------
    Public Sub LogError(ByRef str As String)
        ' On Error Resume Next keeps a locked or unwritable log file from raising into the caller;
        ' the entry is simply lost.
        On Error Resume Next

        ' Each entry is a timestamp line, the text, and a blank separator line, appended to the
        ' file StartUp recreated.
        Using R As New StreamWriter(Application.StartupPath & "\DalmeRix.log", True, System.Text.Encoding.Unicode)
            R.WriteLine(Now.ToString)
            R.WriteLine(str)
            R.WriteLine("")
            R.Close()
        End Using
    End Sub
    ' -------------------------------------------------------------------------------------------
    Public Sub KillCn(ByVal cn As SqlConnection)
        ' Null-safe close. A connection in any state other than Open is left untouched, and
        ' nothing is disposed.
        If Not cn Is Nothing Then
            If cn.State = ConnectionState.Open Then
                cn.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same rule for OleDb connections.
    ''' </summary>
    Public Sub KillCn(ByVal cn As System.Data.OleDb.OleDbConnection)
        If Not cn Is Nothing Then
            If cn.State = ConnectionState.Open Then
                cn.Close()
            End If
        End If
    End Sub

#End Region

#Region " Files And Converstion from File to Memory Streaming "

    ''' <summary>
    ''' Reads the whole file into a new MemoryStream positioned at 0. On any failure, such as a
    ''' missing file, denied access or a length too large for CInt, the error is logged and an empty
    ''' stream is returned, never Nothing.
    ''' </summary>
    Public Function GetMemStreamFromFile(ByVal FilePath As String) As MemoryStream
        Dim Mem As New MemoryStream
        Try
            Dim R As Stream = File.Open(FilePath, FileMode.Open, FileAccess.Read)
            ' The buffer is sized from the file length, and a single Read call fills it.
            Dim arr As Byte() = New Byte(CInt(R.Length) - 1) {}
            R.Read(arr, 0, arr.Length)

            Mem.Write(arr, 0, arr.Length)
            R.Close()
            ' Rewinding lets the caller read from the first byte; without it the stream would sit
            ' at its end and read nothing.
            Mem.Seek(0, SeekOrigin.Begin)
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
        Return Mem
    End Function

    ''' <summary>
    ''' Returns the file's bytes, or Nothing after logging when the file cannot be opened or is
    ''' empty. A zero-length file is turned into an exception so it takes the same Nothing path.
    ''' </summary>
    Public Function GetBytesArrayFromFile(ByVal FileName As String) As Byte()
        Try
            Dim _FInfo As New System.IO.FileInfo(FileName)

            Using R As System.IO.FileStream = _FInfo.OpenRead
                Dim SizeOfFile As Long = R.Length
                If SizeOfFile > 0 Then
                    ' VB array bounds are upper indexes, so SizeOfFile - 1 gives exactly
                    ' SizeOfFile elements. For example, a 10-byte file gives indexes 0 to 9.
                    Dim ByteArray(CInt(SizeOfFile - 1)) As Byte
                    R.Read(ByteArray, 0, CInt(SizeOfFile))
                    R.Close()
                    Return ByteArray
                Else
                    Throw New Exception("Array Returned from file is zero lenght . . . ")
                End If
            End Using
        Catch ex As Exception
            LogError(ex.ToString)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' There is no error handling here, so failures propagate to the caller. File.Create overwrites
    ''' an existing file, and MemoryStream.WriteTo writes the whole buffer regardless of the
    ''' stream's Position.
    ''' </summary>
    Public Sub WriteMemoryStreamToFile(ByVal Mem As MemoryStream, ByVal FileName As String)
        Dim FS As FileStream = File.Create(FileName)
        Mem.WriteTo(FS)
        FS.Close()
    End Sub

    Public Function SaveSQLImageTypeToFile(ByVal Bytes As Byte(), ByVal FullPathFileName As String) As Boolean
        Try
            ' FileMode.CreateNew refuses a path that already exists. Such a call logs the error
            ' and returns False instead of overwriting.
            Using fs As New FileStream(FullPathFileName, FileMode.CreateNew)
                fs.Write(Bytes, 0, Bytes.Length)
                fs.Close()
            End Using
            Return True
        Catch ex As Exception
            LogError(ex.ToString)
            Return False
        End Try
    End Function
#End Region

#Region " Text Cleaning "

#Region " Stop Stop Words "

    ''' <summary>
    ''' Reformats a parseable date string as day/month/year with no zero padding; the fifth of March
    ''' 2010 becomes "5/3/2010". CDate follows the current culture and throws on text it cannot
    ''' parse.
    ''' </summary>
    Public Function GetArabDate(ByVal StrDate As String) As String
        Dim D As Date = CDate(StrDate)
        Return D.Day & "/" & D.Month & "/" & D.Year
    End Function

    ''' <summary>
    ''' Reverses the string character by character, so "abc" gives "cba". An empty string skips the
    ''' loop and gives "".
    ''' </summary>
    Public Function InverseStr(ByVal OldStr As String) As String

        Dim NewStr As String = ""
        For F As Integer = Len(OldStr) - 1 To 0 Step -1

            NewStr = NewStr & OldStr(F)

        Next F
        Return NewStr
    End Function

#End Region

#End Region

#Region " Controls Values "

    ''' <summary>
    ''' Returns a new Font with the original's family and style at NewSize; the original font is
    ''' neither changed nor disposed.
    ''' </summary>
    Public Function GetNewFontsize(ByVal OriginalFont As Font, ByVal NewSize As Single) As Font
        Return New Font(OriginalFont.FontFamily, NewSize, OriginalFont.Style)
    End Function

    ''' <summary>
    ''' Shows the date-and-item dialog. A given table's default view fills the item list, optionally
    ''' headed by an extra entry built from ShowAllName and ShowAllCodex. Success is read from the
    ''' shared IfCancel after the dialog closes.
    ''' </summary>
    Public Function GetDatesAndItemfromUser(Optional ByVal Datax As DataTable = Nothing _
                                            , Optional ByVal _title As String = "" _
                                            , Optional ByVal ShowAllOption As Boolean = False _
                                            , Optional ByVal ShowAllName As String = "" _
                                            , Optional ByVal ShowAllCodex As Integer = 0 _
                                            , Optional ByVal SelectedValue As Integer = 0) As Boolean
        Using Frm As New FrmSelectDateandItem
            With Frm
                If Not IsNothing(Datax) Then
                    If ShowAllOption Then
                        .txtitem.LoadData(Datax.DefaultView, ShowAllName, ShowAllCodex)
                    Else
                        .txtitem.LoadData(Datax.DefaultView)
                    End If
                    ' LockOnKey runs only when data was loaded, so SelectedValue has no effect
                    ' without Datax.
                    .txtitem.LockOnKey(SelectedValue)
                End If
                ' An empty title keeps the label text the form was designed with.
                If _title.Length > 0 Then
                    .lbltitle.Text = _title
                End If
                .ShowDialog()
                Return Not IfCancel
            End With
        End Using
    End Function

    ''' <summary>
    ''' Parses UserStr as a 32-bit ARGB value; "-65536" gives opaque red, since it is FF FF 00 00 in
    ''' hex. Empty or non-numeric text fails the conversion and yields Black after logging.
    ''' </summary>
    Public Function GetLastSelectedColor() As Color
        Try
            Return Color.FromArgb(CInt(UserStr))
        Catch ex As Exception
            LogError(ex.ToString)
            Return Color.Black
        End Try
    End Function

    Public Function ExtractEmailFromZallevexTag(ByVal Str As String) As String
        If Str.Contains("|") Then
            Return Str.Substring(0, Str.IndexOf("|"))
        Else
            Return Str
        End If
    End Function

    ''' <summary>
    ''' Copies the array into a new list in the same order; a Nothing array throws.
    ''' </summary>
    Public Function TransformArrayToListOfString(ByVal _str As String()) As List(Of String)
        Dim Lst As New List(Of String)
        For Each s As String In _str
            Lst.Add(s)
        Next
        Return Lst
    End Function

    ''' <summary>
    ''' Builds one text snapshot of a control tree's values, so snapshots taken at different times
    ''' can be compared as plain strings. DecimalX and LongX controls are validated first, so the
    ''' snapshot reads their settled values.
    ''' </summary>
    Public Function GetControlsValue(ByRef MainCTl As Control) As String
        Validateall(MainCTl)
        Dim Sb As New StringBuilder("")
        GetControlValue(MainCTl, Sb)
        Return Sb.ToString
    End Function

    Private Function GetControlValue(ByVal CTL As Control, ByRef STR As StringBuilder) As String
        ' Each control adds "::", its Name, "=" and its Tag text, then its type-specific values,
        ' then its children in order. A TextBox named txtA with no tag and text "5" adds
        ' "::txtA=5".
        STR.Append("::").Append(CTL.Name).Append("=")
        If Not IsNothing(CTL.Tag) Then
            STR.Append(CTL.Tag.ToString)
        End If
        ' The tag "dontcheck" is written into the snapshot but then stops this control: none of
        ' its values and none of its children are included.
        If Not IsNothing(CTL.Tag) AndAlso CTL.Tag.ToString = "dontcheck" Then
            Return STR.ToString
        End If

        ' The type checks are separate If blocks, not an ElseIf chain, so a control matching
        ' several tests appends each matching value.
        If TypeOf CTL Is DateTimePicker Then
            STR.Append(CType(CTL, DateTimePicker).Checked.ToString)
            STR.Append(CType(CTL, DateTimePicker).Value.ToString)
        End If
        If TypeOf CTL Is TextBox Then
            STR.Append(CTL.Text)
        End If
        If TypeOf CTL Is RichTextBox Then
            ' The Rtf length is added besides the plain text, so an edit that changes only
            ' formatting still changes the snapshot.
            STR.Append(CType(CTL, RichTextBox).Rtf.Length)
            STR.Append(CTL.Text)
        End If
        If TypeOf CTL Is ComboX2 Then
            STR.Append(CType(CTL, ComboX2).GetCodex)
        End If
        If TypeOf CTL Is DecimalX Then
            STR.Append(CType(CTL, DecimalX).Value)
        End If
        If TypeOf CTL Is ListX2 Then
            STR.Append(CType(CTL, ListX2).GetCodex)
        End If
        If TypeOf CTL Is LongX Then
            STR.Append(CType(CTL, LongX).Value)
        End If
        If TypeOf CTL Is CheckedListX2 Then
            STR.Append(CType(CTL, CheckedListX2).GetCheckedCodes)
        End If
        If TypeOf CTL Is CheckBox Then
            STR.Append(CType(CTL, CheckBox).Checked.ToString)
        End If
        If TypeOf CTL Is RadioButton Then
            STR.Append(CType(CTL, RadioButton).Checked.ToString)
        End If
        If TypeOf CTL Is ListBox Then
            STR.Append(CType(CTL, ListBox).SelectedIndex.ToString)
        End If
        If TypeOf CTL Is ComboBox Then
            STR.Append(CType(CTL, ComboBox).SelectedIndex.ToString)
        End If

        ' Grids contribute no cell values. A bound DataTable, DataView or DataSet with uncommitted
        ' changes appends the current time instead, so the snapshot differs from one taken while
        ' the source had no pending changes.
        If TypeOf CTL Is DataGridView Then
            Dim Grd As DataGridView = CType(CTL, DataGridView)
            If Not IsNothing(Grd.DataSource) Then
                If TypeOf Grd.DataSource Is DataTable AndAlso Not IsNothing(CType(Grd.DataSource, DataTable).GetChanges) Then
                    STR.Append(Now.ToShortTimeString)
                End If
                If TypeOf Grd.DataSource Is DataView AndAlso Not IsNothing(CType(Grd.DataSource, DataView).Table.GetChanges) Then
                    STR.Append(Now.ToShortTimeString)
                End If
                If TypeOf Grd.DataSource Is DataSet AndAlso Not IsNothing(CType(Grd.DataSource, DataSet).GetChanges) Then
                    STR.Append(Now.ToShortTimeString)
                End If
            End If
        End If

        ' The same pending-change rule applies to the Telerik grid and its DataTable, DataView or
        ' DataSet sources.
        If TypeOf CTL Is RadGridView Then
            Dim RGrd As RadGridView = CType(CTL, RadGridView)
            If Not IsNothing(RGrd.DataSource) Then
                If TypeOf RGrd.DataSource Is DataTable AndAlso Not IsNothing(CType(RGrd.DataSource, DataTable).GetChanges) Then
                    STR.Append(Now.ToShortTimeString)
                End If
                If TypeOf RGrd.DataSource Is DataView AndAlso Not IsNothing(CType(RGrd.DataSource, DataView).Table.GetChanges) Then
                    STR.Append(Now.ToShortTimeString)
                End If
                If TypeOf RGrd.DataSource Is DataSet AndAlso Not IsNothing(CType(RGrd.DataSource, DataSet).GetChanges) Then
                    STR.Append(Now.ToShortTimeString)
                End If
            End If
        End If

        ' A property grid showing a RadPropertyStore adds each item's label, value and
        ' description. Its Tag is then appended a second time, after the copy written at the
        ' start.
        If TypeOf CTL Is RadPropertyGrid Then
            Dim PGrid As RadPropertyGrid = CType(CTL, RadPropertyGrid)
            If Not IsNothing(PGrid.SelectedObject) AndAlso Not IsNothing(TryCast(PGrid.SelectedObject, RadPropertyStore)) Then
                For Each Item As PropertyStoreItem In CType(PGrid.SelectedObject, RadPropertyStore)
                    STR.Append(Item.Label).Append(Item.Value).Append(Item.Description)
                Next
            End If
            If Not IsNothing(CTL.Tag) Then
                STR.Append(CTL.Tag)
            End If
        End If

        ' Picture boxes take part only through their Tag.
        If TypeOf CTL Is PictureBox AndAlso Not IsNothing(CTL.Tag) Then
            STR.Append(CTL.Tag)
        End If

        ' TabControl pages are walked through TabPages in index order, and other containers
        ' through Controls. The snapshot therefore follows each collection's order.
        If CTL.HasChildren Then
            If TypeOf CTL Is TabControl Then
                For I As Integer = 0 To CType(CTL, TabControl).TabPages.Count - 1
                    GetControlValue(CType(CTL, TabControl).TabPages(I), STR)
                Next
            Else
                For Each Child As Control In CTL.Controls
                    GetControlValue(Child, STR)
                Next
            End If
        End If
        ' The StringBuilder passed in carries the result; GetControlsValue reads it from there,
        ' not from this return value.
        Return STR.ToString
    End Function

    ''' <summary>
    ''' Nothing and DBNull give 0; anything else goes through Val. Val reads a leading number and
    ''' stops at the first invalid character, so "12.5kg" gives 12.5 and "abc" gives 0.
    ''' </summary>
    Public Function GetDecimalValue(ByVal Obj As Object) As Decimal
        If IsNothing(Obj) Then Return 0
        If IsDBNull(Obj) Then Return 0
        Return CDec(Val(Obj))
    End Function

    ''' <summary>
    ''' Same conversion rules as GetDecimalValue: Nothing and DBNull give 0 and other values go
    ''' through Val.
    ''' </summary>
    Public Function EvaluateNumericData(ByVal Obj As Object) As Decimal
        If IsNothing(Obj) Then Return 0
        If IsDBNull(Obj) Then Return 0
        Return CDec(Val(Obj))
    End Function

#End Region

#Region " Clear and Reload Controls "
    ''' <summary>
    ''' Recurses through the tree and validates only controls without children that are DecimalX or
    ''' LongX.
    ''' </summary>
    Public Sub Validateall(ByVal ctl As Control)
        Dim ctlz As Control
        If ctl.HasChildren Then
            For Each ctlz In ctl.Controls
                Validateall(ctlz)

            Next
        Else
            If TypeOf ctl Is ZallevexCTLS2.DecimalX Then
                CType(ctl, ZallevexCTLS2.DecimalX).Validate()
            End If
            If TypeOf ctl Is ZallevexCTLS2.LongX Then
                CType(ctl, ZallevexCTLS2.LongX).Validate()
            End If
        End If
    End Sub
#End Region

#Region " Get User Input "
    ' -------------------------------------------------------------------------------------------
    ' ClearAll ( "save " )
    ' 11 / 7 / 2009
    ' -------------------------------------------------------------------------------------------
    Public Sub ClearAll(ByVal Frm As Control)
        ' Errors are skipped rather than raised, so one control that fails, such as one whose Tag
        ' is Nothing, does not end the loop over the rest.
        On Error Resume Next
        Dim Ctlx As Control ' Create control variable.
        ' Enumerate to all the controls on the form and Clear control contents.
        For Each Ctlx In Frm.Controls


            ' A Tag exactly equal to "save" protects the control and its whole subtree. Below
            ' that, a Tag merely containing "save" in any case protects text boxes.
            If Not Ctlx.Tag = "save" Then

                ' Rich text boxes are emptied before the container test, whatever their children.
                If TypeOf Ctlx Is RichTextBox Then
                    Ctlx.Text = ""
                End If
                ' Containers are cleared recursively; only controls with no children get the text
                ' box and combo rules.
                If Ctlx.Controls.Count > 0 Then
                    Call ClearAll(Ctlx)
                Else
                    ' Controls whose immediate base type is TextBox are emptied with Clear. Plain
                    ' TextBox controls fall to the Else branch and get an empty Text.
                    If Ctlx.GetType.BaseType Is GetType(TextBox) And InStr(Ctlx.Tag.ToString, "save", CompareMethod.Text) = 0 Then
                        CType(Ctlx, TextBox).Clear()
                    Else
                        If TypeOf Ctlx Is TextBox _
                                    And InStr(Ctlx.Tag.ToString, "save", CompareMethod.Text) = 0 Then
                            Ctlx.Text() = ""
                        End If
                    End If
                    ' Only editable combos lose their text; a DropDownList keeps its selected
                    ' item.
                    If Ctlx.GetType.BaseType Is GetType(ComboBox) Or Ctlx.GetType Is GetType(ComboBox) Then
                        With CType(Ctlx, ComboBox)
                            If .DropDownStyle <> ComboBoxStyle.DropDownList And Not Ctlx.Tag = "save" Then
                                Ctlx.Text() = ""
                            End If
                        End With
                    End If
                End If
            End If
        Next
    End Sub
    ' -------------------------------------------------------------------------------------------

    Public Function getmsg(ByVal MsgStr As String, Optional ByVal MaxLen As Integer = 32000, Optional ByVal Title As String = "", Optional ByVal DefTxt As String = "", Optional ByVal PassChar As String = "", Optional ByVal MultiLineText As Boolean = False) As Boolean
        ' Cleared before the dialog, so a value from an earlier prompt cannot be read after this
        ' one is cancelled.
        UserStr = ""
        Using FrmMsg As New FrmGetMsg

            FrmMsg.txt1.PasswordChar = PassChar
            ' ClearAll runs before DefTxt is assigned, so the default text is not wiped.
            ClearAll(FrmMsg)
            If Title.Length > 0 Then
                FrmMsg.Text = Title
            Else
                FrmMsg.Text = ""
            End If
            FrmMsg.txt1.Text = DefTxt
            FrmMsg.lblmsg.Text = MsgStr
            FrmMsg.txt1.MaxLength = MaxLen

            ' ShowMultiLine switches the form to multi-line input before it is shown.
            If MultiLineText Then
                FrmMsg.ShowMultiLine()
            End If

            ' Success comes from the form's DialogResult here, not from IfCancel. In both cases
            ' focus returns to FrmMain when it exists.
            If FrmMsg.ShowDialog = DialogResult.Cancel Then
                If Not IsNothing(FrmMain) Then FrmMain.Focus()
                Return False
            Else
                If Not IsNothing(FrmMain) Then FrmMain.Focus()
                Return True
            End If
        End Using
    End Function

    ''' <summary>
    ''' Multi-line input dialog sized by FormWidth and FormHeight. Unlike getmsg, its result is read
    ''' from the shared IfCancel after ShowDialog returns.
    ''' </summary>
    Public Function getMultiLineMsg(Optional ByVal MaxLen As Integer = 32000, Optional ByVal Title As String = "", Optional ByVal DefTxt As String = "", Optional ByVal FormWidth As Integer = 400, Optional ByVal FormHeight As Integer = 250) As Boolean

        UserStr = ""
        Using FrmMsg As New FrmGetMultiLineMsg

            ClearAll(FrmMsg)
            If Title.Length > 0 Then
                FrmMsg.lbltitle.Text = Title
            End If
            With FrmMsg
                .txt1.Text = DefTxt
                .txt1.MaxLength = MaxLen
                .Height = FormHeight
                .Width = FormWidth
                .ShowDialog()
            End With

            If IfCancel Then
                If Not IsNothing(FrmMain) Then FrmMain.BringToFront()
                Return False
            Else
                If Not IsNothing(FrmMain) Then FrmMain.BringToFront()
                Return True
            End If
        End Using
    End Function
    ' -------------------------------------------------------------------------------------------
    Public Sub Msg(ByVal Msg As String, Optional ByVal Title As String = "", Optional ByVal owner As Windows.Forms.Form = Nothing, Optional ByVal IsError As Boolean = False)
        ' Modal message box. IsError swaps in the red background resource, and afterwards FrmMain,
        ' when set, is brought to the front.
        Using _Frm As New frmmsg
            If IsError Then
                _Frm.BackgroundImage = My.Resources.redback
            End If
            _Frm.Text = Title
            _Frm.lblmsg.Text = Msg
            _Frm.Owner = FrmMain
            _Frm.ShowDialog()
        End Using
        If Not IsNothing(FrmMain) Then FrmMain.BringToFront()
    End Sub
    ' -------------------------------------------------------------------------------------------

    Public Function Conf(ByVal msgstr As String, Optional ByVal IsError As Boolean = False) As Boolean
        ' -------------------------------------------------------------------------------------------
        'in:
        'str:Question
        'out:True if Yes false if No
        ' -------------------------------------------------------------------------------------------
        Dim IfConf As Boolean = False

        ' Returns True only when the confirmation form closes with DialogResult.Yes. Any other
        ' result, including closing the window, counts as No.
        Using _Frm As New FrmConfirm
            _Frm.lblmsg.Text = msgstr
            _Frm.Owner = FrmMain
            If IsError Then
                _Frm.BackgroundImage = My.Resources.redback
            End If

            If _Frm.ShowDialog = Windows.Forms.DialogResult.Yes Then
                If Not IsNothing(FrmMain) Then FrmMain.BringToFront()
                IfConf = True
            Else
                If Not IsNothing(FrmMain) Then FrmMain.BringToFront()
                IfConf = False
            End If
        End Using
        Return IfConf
    End Function

    ' -------------------------------------------------------------------------------------------
    Public Function SelectDayFromTheWeek() As Boolean
        ' Success is taken from IfCancel after the form closes.
        Using _Frm As New FrmSelectDayofTheWeek
            _Frm.ShowDialog()
            Return Not IfCancel
        End Using
    End Function
    ' -------------------------------------------------------------------------------------------
    Public Sub FindX(ByVal listCTL As System.Windows.Forms.ListBox)
        ' -------------------------------------------------------------------------------------------
        ' 7/2/2009
        ' -------------------------------------------------------------------------------------------
        Static Frm As New FrmFind
        ' FrmFind is Static, so one instance is created on the first call and reused later,
        ' keeping its other state. Each call only clears the search box and rebinds the target
        ' list.
        Frm.txt1.Clear()
        Frm.Listx = listCTL

        Frm.ShowDialog()
        If Not IsNothing(FrmMain) Then FrmMain.BringToFront()
    End Sub
    Public Sub FindX(ByVal listCTL As System.Windows.Forms.ComboBox)
        ' -------------------------------------------------------------------------------------------
        ' 7/2/2009
        ' -------------------------------------------------------------------------------------------
        On Error Resume Next
        ' This overload has its own Static FrmFind, separate from the ListBox one, and sets Typex
        ' to 1 before showing it. On Error Resume Next makes any failure silent.
        Static Frm As New FrmFind
        Frm.txt1.Clear()
        Frm.combox = listCTL
        Frm.Typex = 1
        Frm.ShowDialog()
        If Not IsNothing(FrmMain) Then FrmMain.BringToFront()
    End Sub
    ' -------------------------------------------------------------------------------------------
    Public Function GetCustomDateStr(ByVal _Lang As Languages) As String
        ' The pair -9999999 and 9999999 is reported as all data. Any other pair is shown as
        ' from/to dates converted with getdate in the current short date format. Languages other
        ' than Arabic and English give "".
        Select Case _Lang
            Case Languages.Arabic
                If (Startx = -9999999) And (Endx = 9999999) Then
                    Return " كل البيانات "
                Else
                    Return " من : " & getdate(Startx).ToShortDateString & " إلى : " & getdate(Endx).ToShortDateString
                End If
            Case Languages.English
                If (Startx = -9999999) And (Endx = 9999999) Then
                    Return " All Data "
                Else
                    Return " from : " & getdate(Startx).ToShortDateString & " to : " & getdate(Endx).ToShortDateString
                End If
            Case Else
                Return ""
        End Select
    End Function
    ' -------------------------------------------------------------------------------------------
    Public Function getdatex(ByVal datex As Date) As Integer
        ' ----------------------------------------------------------------------------------------
        ' 12/18/2007
        ' ----------------------------------------------------------------------------------------
        Return CInt(DateDiff("d", New DateTime(2000, 1, 1), datex.ToShortDateString))
    End Function
    ' -------------------------------------------------------------------------------------------
    Public Function getdate(ByVal datex As Integer) As Date
        ' ----------------------------------------------------------------------------------------
        ' 12/18/2007
        ' ----------------------------------------------------------------------------------------
        Return DateAdd("d", datex, New DateTime(2000, 1, 1))
    End Function
    ' ---------------------------------------------------------------------------------------------
    Public Function Get2Date(Optional ByVal AllData As Boolean = True) As Boolean
        ' The same FrmGetDate is reused on every call, so it keeps whatever was picked last time.
        ' Only the all-data button is reset from AllData.
        Static DateForm As New FrmGetDate
        DateForm.btnallData.Enabled = AllData
        DateForm.ShowDialog()
        If Not IsNothing(FrmMain) Then FrmMain.BringToFront()
        If IfCancel Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Function get1date(Optional ByVal SelectedDate As Integer = Integer.MinValue, Optional ByVal FormTitle As String = "", Optional ByVal MinDate As Integer = 0, Optional ByVal EnsureMinReviseDate_IfApplicable As Boolean = True) As Boolean
        ' -------------------------------------------------------------------------------------------
        ' Form Title Parameter
        ' 08/05/2009
        ' -------------------------------------------------------------------------------------------
        ' 15/03/2012
        Using Frm As New FrmGetDate(EnsureMinReviseDate_IfApplicable)
            ' Puts the form into single-date mode before it is shown.
            Frm.EnableSingleDateSelection()
            ' Integer.MinValue is the "none given" default. Any other value preloads LastStartx
            ' and LastEndx with that day number before the form opens.
            If Not SelectedDate = Integer.MinValue Then
                LastStartx = SelectedDate
                LastEndx = SelectedDate
            End If
            If FormTitle.Trim.Length > 0 Then
                Frm.lbltitle.Text = FormTitle
            End If

            If EnsureMinReviseDate_IfApplicable Then
                ' MinDate is an Integer and so never Nothing, meaning the picker's minimum is set
                ' whenever EnsureMinReviseDate_IfApplicable is True. The default 0 maps to 1 Jan
                ' 2000.
                If Not IsNothing(MinDate) Then
                    With Frm
                        .txtto.MinDate = CDate(getdate(MinDate).ToShortDateString)
                    End With
                End If
            End If
            Frm.ShowDialog()
        End Using
        If Not IsNothing(FrmMain) Then FrmMain.BringToFront()
        If IfCancel Then
            Return False
        Else
            ' After a confirmed pick both ends become the chosen day: Startx is copied from Endx,
            ' so range code sees a one-day range. DateStr then carries the Arabic caption with
            ' that day.
            DateStr = " بتاريخ : " & getdate(Endx).ToShortDateString()
            Startx = Endx
            Return True
        End If
    End Function

    ' ---------------------------------------------------------------------------------------------------------------------------------------------------
    Public Function IsAllDataSelected() As Boolean
        ' -----------------------------------------------------------------------------------------------------------------------------------------------
        ' 9/23/2008
        ' -----------------------------------------------------------------------------------------------------------------------------------------------
        If (Startx * -1) = Endx Then Return True Else Return False
    End Function
    ' ---------------------------------------------------------------------------------------------------------------------------------------------------
    '   Public IfCancel As Boolean after the procedure it distinguish if the operation has been canceled. in this case it returns false or 
    ' returns true
    Public Function Get2No(Optional ByVal Strmsg As String = "Please select Interval", Optional ByVal startvalue As Long = 0, Optional ByVal Endvalue As Long = 0) As Boolean
        ' ----------------------------------------------------------------------------------------
        'in:Message or Null,Defaults startvalue,endvalue 
        'out:Startx Endx 
        ' ----------------------------------------------------------------------------------------
        Static fg As New Get2nofrm
        ' The Static Get2nofrm is reused, but its labels and text boxes are rewritten on every
        ' call. A start or end value of 0 shows as blank rather than "0".
        fg.lblmsg.Text = Strmsg

        If startvalue <> 0 Then
            fg.txtfrom.Text = startvalue
        Else
            fg.txtfrom.Text = ""
        End If

        If Endvalue <> 0 Then
            fg.txtto.Text = Endvalue
        Else
            fg.txtto.Text = ""
        End If

        ' Any result other than Cancel counts as success. FrmMain, when set, is activated in both
        ' cases.
        If fg.ShowDialog = DialogResult.Cancel Then
            If Not IsNothing(FrmMain) Then FrmMain.Activate()
            Return False
        Else
            If Not IsNothing(FrmMain) Then FrmMain.Activate()
            Return True
        End If
    End Function
#End Region

#Region " Translations "

#Region " Month Names "

    ''' <summary>
    ''' Maps 1 to 12 to a month name in the current Lang. Other codes give a fallback text in that
    ''' language, and a Lang other than Arabic or English gives "Language Not Supported".
    ''' </summary>
    Public Function GetMonth(ByVal codex As Long) As String
        ' ----------------------------------------------------------------------------------------
        'In:codex of month
        'Out:month Name; latin
        ' ----------------------------------------------------------------------------------------
        Select Case Lang
            Case Languages.Arabic
                Select Case codex
                    Case 1
                        Return "يناير"
                    Case 2
                        Return "فبراير"
                    Case 3
                        Return "مارس"
                    Case 4
                        Return "أبريل"
                    Case 5
                        Return "مايو"
                    Case 6
                        Return "يونيو"
                    Case 7
                        Return "يوليو"
                    Case 8
                        Return "أغسطس"
                    Case 9
                        Return "سبتمبر"
                    Case 10
                        Return "أكتوبر"
                    Case 11
                        Return "نوفمبر"
                    Case 12
                        Return "ديسمبر"
                    Case Else
                        Return "غير محدد"
                End Select
            Case Languages.English
                Select Case codex
                    Case 1
                        Return "January"
                    Case 2
                        Return "February"
                    Case 3
                        Return "March"
                    Case 4
                        Return "April"
                    Case 5
                        Return "May"
                    Case 6
                        Return "June"
                    Case 7
                        Return "July"
                    Case 8
                        Return "August"
                    Case 9
                        Return "September"
                    Case 10
                        Return "October"
                    Case 11
                        Return "November"
                    Case 12
                        Return "December"
                    Case Else
                        Return "Bad Data"
                End Select
            Case Else
                Return "Language Not Supported"
        End Select
    End Function
    ' ------------------------------------------------------------------------------------------------------------------------------------------------------------
    Public Function GetMonth(ByVal namex As String) As Byte
        ' -----------------------------------------------------------------------------------------------------------------------------------------------
        ' 11/20/2008
        ' -----------------------------------------------------------------------------------------------------------------------------------------------

        Select Case namex
            ' The reverse lookup accepts only the Arabic names exactly as spelled in
            ' GetMonth(Long). English names and unknown text match no case, so the function ends
            ' without a Return and yields 0.
            Case "يناير"
                Return 1
            Case "فبراير"
                Return 2
            Case "مارس"
                Return 3
            Case "أبريل"
                Return 4
            Case "مايو"
                Return 5
            Case "يونيو"
                Return 6
            Case "يوليو"
                Return 7
            Case "أغسطس"
                Return 8
            Case "سبتمبر"
                Return 9
            Case "أكتوبر"
                Return 10
            Case "نوفمبر"
                Return 11
            Case "ديسمبر"
                Return 12
        End Select
    End Function
#End Region

#Region " WeekDay "
    ''' <summary>
    ''' Returns the weekday name of MoveDate in the current Lang; a Lang other than Arabic or
    ''' English returns "".
    ''' </summary>
    Public Function GetWeekDayName(ByVal MoveDate As Date) As String
        Dim ss As String = ""
        Select Case MoveDate.DayOfWeek
            Case DayOfWeek.Sunday
                Select Case Lang
                    Case Languages.Arabic
                        ss = "الأحد"
                    Case Languages.English
                        ss = "Sunday"
                End Select
            Case DayOfWeek.Monday
                Select Case Lang
                    Case Languages.Arabic
                        ss = "الإثنين"
                    Case Languages.English
                        ss = "Monday"
                End Select
            Case DayOfWeek.Tuesday
                Select Case Lang
                    Case Languages.Arabic
                        ss = "الثلاثاء"
                    Case Languages.English
                        ss = "Tuesday"
                End Select
            Case DayOfWeek.Wednesday
                Select Case Lang
                    Case Languages.Arabic
                        ss = "الأربعاء"
                    Case Languages.English
                        ss = "Wednesday"
                End Select
            Case DayOfWeek.Thursday
                Select Case Lang
                    Case Languages.Arabic
                        ss = "الخميس"
                    Case Languages.English
                        ss = "Thursday"
                End Select
            Case DayOfWeek.Friday
                Select Case Lang
                    Case Languages.Arabic
                        ss = "الجمعة"
                    Case Languages.English
                        ss = "Friday"
                End Select
            Case DayOfWeek.Saturday
                Select Case Lang
                    Case Languages.Arabic
                        ss = "السبت"
                    Case Languages.English
                        ss = "Saturday"
                End Select
        End Select
        Return ss
    End Function

    ''' <summary>
    ''' Gives the day number of the month's first day. Starting from 1 Jan 2000 and adding years,
    ''' then months, never builds an invalid date. Month 3 of 2001 gives 1 Mar 2001, day number 366
    ''' + 31 + 28 = 425.
    ''' </summary>
    Public Function GetFirstDay(ByVal monthno As Byte, ByVal Yearx As Int32) As Int32
        Dim DD As New System.DateTime(2000, 1, 1)
        DD = DD.AddYears(Yearx - 2000)
        DD = DD.AddMonths(monthno - 1)
        Return getdatex(DD)
    End Function
    ''' <summary>
    ''' Gives the day number of the month's last day. February 2000 ends on the 29th, day number 31
    ''' + 28 = 59. A month outside 1 to 12 throws.
    ''' </summary>
    Public Function GetLastDay(ByVal monthno As Byte, ByVal Yearx As Int32) As Int32
        Dim DD As New System.DateTime(Yearx, monthno, System.DateTime.DaysInMonth(Yearx, monthno))
        Return getdatex(DD)
    End Function

#End Region

#End Region

#Region " State Management "

#Region " Wait "

    ''' <summary>
    ''' WaitOn and Waitoff both need FrmMain to be set; with FrmMain Nothing they throw.
    ''' </summary>
    Public Sub WaitOn()
        FrmMain.Cursor = Cursors.WaitCursor
    End Sub

    Public Sub Waitoff()
        FrmMain.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Draws the wait text in white Tahoma 12 at a point offset from the panel centre; a 400 by 100
    ''' panel draws at (140, 35). A Lang other than Arabic or English draws nothing.
    ''' </summary>
    Private Sub WaitPanelPaintEvent(ByVal sender As Object, ByVal e As PaintEventArgs)
        Using Br As New SolidBrush(Color.White)
            Using _Font As New Font("tahoma", 12, FontStyle.Regular)

                Dim x As Integer = 0
                Dim y As Integer = 0

                ' "/" yields a Double, which is rounded to Integer on assignment.
                x = (CType(sender, Panel).Width / 2) - 60
                y = (CType(sender, Panel).Height / 2) - 15

                Select Case Lang
                    Case Languages.Arabic
                        e.Graphics.DrawString("رجــاء الإنتظــار", _Font, Br, x, y)
                    Case Languages.English
                        e.Graphics.DrawString("Please Wait . . . ", _Font, Br, x, y)
                End Select
            End Using
        End Using
    End Sub

#End Region

#Region " Items Management "

    ''' <summary>
    ''' DoEvents processes pending window messages, so controls showing StatusStr can repaint during
    ''' long work on the UI thread.
    ''' </summary>
    Public Sub SetWaitingText(ByVal str As String)
        StatusStr = str
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Counts the files directly in sPath; subfolders are not searched. An empty folder gives 0,
    ''' from an upper bound of -1 plus 1, and a missing or unreadable path gives -1.
    ''' </summary>
    Public Function CountFiles(ByVal sPath As String) As Long
        Try
            CountFiles = Directory.GetFiles(sPath).GetUpperBound(0) + 1
        Catch
            CountFiles = -1
        End Try
    End Function

#End Region

#Region " time "
    ''' <summary>
    ''' Minutes since midnight, ignoring seconds and the date, so 13:45 gives 825.
    ''' </summary>
    Public Function GetTimex(ByVal xval As Date) As Integer
        Dim Time As New System.DateTime

        Time = xval
        Dim CodeX As Integer
        CodeX = Time.Hour * 60
        CodeX = CodeX + Time.Minute
        Return CodeX
    End Function
    ''' <summary>
    ''' Turns a minute count back into time text on the fixed day 1/1/2000, without zero padding.
    ''' 825 gives "13:45:00 1/1/2000", and 605 gives "10:5:00 1/1/2000".
    ''' </summary>
    Public Function GetTime(ByVal codex As Integer) As String
        Dim Hours As Int64 = codex \ 60
        Dim Minutes As Int64 = codex - (Hours * 60)
        Return Hours & ":" & Minutes & ":00" & " " & "1/1/2000"
    End Function

    ''' <summary>
    ''' Whole minutes since midnight of 1 Jan 2000. 2 Jan 2000 at 01:30 gives 1440 + 90 = 1530, and
    ''' earlier dates give negative values.
    ''' </summary>
    Public Function FlatMinute(ByVal DateTimeValue As Date) As Integer
        Dim LowBase As New Date(2000, 1, 1)
        Return DateDiff(DateInterval.Minute, LowBase, DateTimeValue)
    End Function


    ''' <summary>
    ''' Inverse of FlatMinute: 1530 becomes 2 Jan 2000 at 01:30.
    ''' </summary>
    Public Function DeflatMinute(ByVal MinuteX As Integer) As Date
        Dim LowBase As New Date(2000, 1, 1)
        Return LowBase.AddMinutes(MinuteX)
    End Function
#End Region

#Region " Security "

    ''' <summary>
    ''' PermCode is a zero-based index into SecStr. With SecStr "0101", code 1 gives True and code 0
    ''' gives False, because the function ends without a Return and yields the Boolean default. An
    ''' index past the end, or a Nothing SecStr, raises an exception that is turned into False.
    ''' </summary>
    Public Function checksec(ByVal PermCode As Integer) As Boolean
        Try
            If SecStr.Chars(PermCode) = "1" Then
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region


#End Region

#Region " Windows APIS "

    ''' <summary>
    ''' Registers a DSN for an Access database through the ODBC installer API. Each attribute is
    ''' written as key=value and terminated by a null character: DSN, Uid, an empty pwd, then DBQ.
    ''' </summary>
    Public Sub AddLocalDSN(ByVal intDSName As String, ByVal intDBPath As String)
        Dim hwndParent As IntPtr = IntPtr.Zero
        Dim fRequest As Integer = 4
        ' The driver name is also terminated by a null character.
        Dim lpszDriver As String = "Microsoft Access Driver (*.MDB)" & vbNullChar
        Dim CreateOK As Boolean = CreateDataSource(hwndParent, fRequest, lpszDriver, "DSN=" & intDSName & vbNullChar & _
                                 "Uid=Admin" & vbNullChar & _
                                 "pwd=" & vbNullChar & _
                                 "DBQ=" & intDBPath & vbNullChar)
    End Sub

    ''' <summary>
    ''' Thin pass-through to the DllImport declaration below, returning its Boolean result.
    ''' </summary>
    Public Function CreateDataSource(ByVal hwndParent As IntPtr, ByVal fRequest As Integer, ByVal lpszDriver As String, ByVal lpszAttributes As String) As Boolean
        Return SQLConfigDataSource(hwndParent, fRequest, lpszDriver, lpszAttributes)
    End Function

    ''' <summary>
    ''' With DllImport the empty body is never run; calls go to the native function in ODBCCP32.DLL.
    ''' </summary>
    <DllImport("ODBCCP32.DLL")> _
    Public Function SQLConfigDataSource(ByVal hwndParent As System.IntPtr, ByVal fRequest As Integer, ByVal lpszDriver As String, ByVal lpszAttributes As String) As Boolean
        ' use this declartion copy here to remove reference for odbccp32       
    End Function

#End Region

#Region " Reports "

    ''' <summary>
    ''' Builds the viewer through GetTelerikReportForm_WindowsApp and then places it. With
    ''' ShowReportIn equal to 0 it becomes a maximized MDI child only if ShowInsideParent is True,
    ''' otherwise a free form. Any other ShowReportIn value always makes it an MDI child at its own
    ''' size.
    ''' </summary>
    Public Sub ShowTelerikReport(ByVal RepObject As Telerik.Reporting.Report _
                                   , ByVal RepTitle As String _
                                   , Optional ByVal AllowPrint As Boolean = True _
                                   , Optional ByVal AllowExport As Boolean = True _
                                   , Optional ByVal ShowInsideParent As Boolean = True _
                                   , Optional ByVal EmailSubject As String = "" _
                                   , Optional ByVal ToEmail As String = "" _
                                   , Optional ByVal EmailBody As String = "" _
                                   , Optional ByVal EmailsList As List(Of String) = Nothing _
                                   , Optional ByVal ShowHideDetailsOption As Boolean = False _
                                   , Optional ByVal ShowHideSectionNameStartsWith As String = "" _
                                   , Optional ByVal ShowHideDefaultValue As Boolean = False _
                                   , Optional ByVal SortCriteria As List(Of ListItem) = Nothing _
                                   , Optional ByVal AdditionalEmptyRows As Integer = 0 _
                                   , Optional ByVal _ReportUID As String = "")

        Dim Frm As FrmTelerikReportViewer = _
     GetTelerikReportForm_WindowsApp(RepObject _
                                   , RepTitle _
                                   , AllowPrint _
                                   , AllowExport _
                                   , ShowInsideParent _
                                   , EmailSubject _
                                   , ToEmail _
                                   , EmailBody _
                                   , EmailsList _
                                   , ShowHideDetailsOption _
                                   , ShowHideSectionNameStartsWith _
                                   , ShowHideDefaultValue _
                                   , SortCriteria _
                                   , AdditionalEmptyRows _
                                   , _ReportUID)
        If ShowReportIn = 0 Then
            If ShowInsideParent Then
                Frm.MdiParent = FrmMain
                Frm.WindowState = FormWindowState.Maximized
            End If
        Else
            Frm.MdiParent = FrmMain
            Frm.Invalidate()
        End If
        ' Show is modeless, so this returns while the report is still open; FrmMain is then
        ' brought forward and activated.
        Frm.Show()
        If Not IsNothing(FrmMain) Then
            FrmMain.BringToFront()
            FrmMain.Focus()
            FrmMain.Activate()
        End If
    End Sub

    Public Function GetTelerikReportForm_WindowsApp(ByVal RepObject As Telerik.Reporting.Report _
                                   , ByVal RepTitle As String _
                                   , Optional ByVal AllowPrint As Boolean = True _
                                   , Optional ByVal AllowExport As Boolean = True _
                                   , Optional ByVal ShowInsideParent As Boolean = True _
                                   , Optional ByVal EmailSubject As String = "" _
                                   , Optional ByVal ToEmail As String = "" _
                                   , Optional ByVal EmailBody As String = "" _
                                   , Optional ByVal EmailsList As List(Of String) = Nothing _
                                   , Optional ByVal ShowHideDetailsOption As Boolean = False _
                                   , Optional ByVal ShowHideSectionNameStartsWith As String = "" _
                                   , Optional ByVal ShowHideDefaultValue As Boolean = False _
                                   , Optional ByVal SortCriteria As List(Of ListItem) = Nothing _
                                   , Optional ByVal AdditionalEmptyRows As Integer = 0 _
                                   , Optional ByVal _ReportUID As String = "") As FrmTelerikReportViewer

        ' A Nothing list is replaced, so the viewer always receives a list.
        If IsNothing(EmailsList) Then EmailsList = New List(Of String)

        ' DocumentName is set only when the report has none. The title is turned into
        ' file-name-friendly text, so "Sales: Q1/Q2?" becomes "Sales  Q1.Q2 ".
        If RepObject.DocumentName.Length = 0 Then
            Try
                RepObject.DocumentName = RepTitle.Replace(":", " ").Replace("\", ".").Replace("/", ".").Replace("*", " ").Replace("?", " ").Replace("؟", " ").Replace("<", " ").Replace(">", " ").Replace("|", " ").Replace("""", " ").Replace(Environment.NewLine, " ")
            Catch ex As Exception
                ' A failure here, such as a Nothing title, is only logged, and the report keeps
                ' its empty name.
                LogError("RepTitle Not Compaitable is File Name in Dalmerix.ShowTelerik Report")
            End Try
        End If

        Dim Frm As New FrmTelerikReportViewer(RepObject, RepTitle, EmailsList, EmailSubject, EmailBody, ToEmail, ShowHideDetailsOption, ShowHideSectionNameStartsWith, ShowHideDefaultValue, SortCriteria, AdditionalEmptyRows, _ReportUID)

        ' 28/12/2011
        If IsReportsControlled Then
            ' With central control on, the shared Allow flags override the arguments, and the
            ' email menu follows AllowReportEmail.
            Frm.RepViewer1.ShowExportButton = AllowReportExport
            Frm.RepViewer1.ShowPrintButton = AllowReportPrint
            Frm.MnuBtnEmailReport.Enabled = AllowReportEmail
        Else
            ' Otherwise the arguments decide, and the email menu follows AllowExport.
            Frm.RepViewer1.ShowExportButton = AllowExport
            Frm.RepViewer1.ShowPrintButton = AllowPrint
            Frm.MnuBtnEmailReport.Enabled = AllowExport
        End If
        ' 28/12/2011

        Return Frm
    End Function

    ''' <summary>
    ''' Uses the same naming and placement rules as ShowTelerikReport, for a report book. The viewer
    ''' is built directly here, and its email menu is left as the form sets it.
    ''' </summary>
    Public Sub ShowTelerikReportBook(ByVal RepObject As Telerik.Reporting.ReportBook _
                       , ByVal RepTitle As String _
                       , Optional ByVal AllowPrint As Boolean = True _
                       , Optional ByVal AllowExport As Boolean = True _
                       , Optional ByVal ShowInsideParent As Boolean = True _
                       , Optional ByVal EmailSubject As String = "" _
                       , Optional ByVal ToEmail As String = "" _
                       , Optional ByVal EmailBody As String = "" _
                       , Optional ByVal EmailsList As List(Of String) = Nothing _
                       , Optional ByVal ShowHideDetailsOption As Boolean = False _
                       , Optional ByVal ShowHideSectionNameStartsWith As String = "" _
                       , Optional ByVal ShowHideDefaultValue As Boolean = False _
                       , Optional ByVal SortCriteria As List(Of ListItem) = Nothing _
                       , Optional ByVal AdditionalEmptyRows As Integer = 0 _
                       , Optional ByVal _ReportUID As String = "")

        If IsNothing(EmailsList) Then EmailsList = New List(Of String)

        If RepObject.DocumentName.Length = 0 Then
            Try
                RepObject.DocumentName = RepTitle.Replace(":", " ").Replace("\", ".").Replace("/", ".").Replace("*", " ").Replace("?", " ").Replace("؟", " ").Replace("<", " ").Replace(">", " ").Replace("|", " ").Replace("""", " ").Replace(Environment.NewLine, " ")
            Catch ex As Exception
                LogError("RepTitle Not Compaitable is File Name in Dalmerix.ShowTelerik Report")
            End Try
        End If

        '11/03/2012
        Dim Frm As New FrmTelerikReportViewer(RepObject, RepTitle, EmailsList, EmailSubject, EmailBody, ToEmail, _ReportUID)

        ' 28/12/2011
        If IsReportsControlled Then
            ' Only the export and print buttons are governed here.
            Frm.RepViewer1.ShowExportButton = AllowReportExport
            Frm.RepViewer1.ShowPrintButton = AllowReportPrint
        Else
            Frm.RepViewer1.ShowExportButton = AllowExport
            Frm.RepViewer1.ShowPrintButton = AllowPrint
        End If
        ' 28/12/2011

        If ShowReportIn = 0 Then
            If ShowInsideParent Then
                Frm.MdiParent = FrmMain
                Frm.WindowState = FormWindowState.Maximized
            End If
        Else
            Frm.MdiParent = FrmMain
            Frm.Invalidate()
        End If
        Frm.Show()
        If Not IsNothing(FrmMain) Then
            FrmMain.BringToFront()
            FrmMain.Focus()
            FrmMain.Activate()
        End If
    End Sub
#End Region

#Region " Objects "

    ''' <summary>
    ''' Returns the text after the last backslash by walking backwards, so "C:\data\a.txt" gives
    ''' "a.txt". Text without a backslash comes back whole, a trailing backslash gives "", and
    ''' forward slashes are not separators.
    ''' </summary>
    Public Function StripFileName(ByVal FileNamestr As String) As String
        Dim str As String = ""
        Try
            With FileNamestr
                Dim A As Integer
                Dim Result As String = ""
                Dim prev As String
                For A = .length To 1 Step -1
                    ' A Nothing argument fails on the first member access and yields "" after
                    ' logging.
                    prev = .chars(A - 1)
                    If prev = "\" Then
                        Exit For
                    Else
                        Result = .chars(A - 1) & Result
                    End If
                Next
                str = Result
            End With
        Catch ex As Exception
            LogError(ex.ToString)
            str = ""
        End Try
        Return str
    End Function

    ''' <summary>
    ''' Replaces characters Windows forbids in file names, so "A/B: C?" becomes "A B  C ".
    ''' </summary>
    Public Function GetValidFileName_TobeSavedOnDesk(ByVal _SubjectTitle As String) As String
        Return _SubjectTitle.Replace("\", " ").Replace("/", " ").Replace("|", "-").Replace("*", "x") _
                            .Replace("?", " ").Replace("""", " ").Replace("<", "-").Replace(">", "-").Replace(":", " ")
    End Function

    ''' <summary>
    ''' Returns the distinct values of one column as a one-column table in ascending order. The
    ''' source is copied into a throwaway DataSet that UTBL adds the result to, and the original
    ''' table's rows are not changed.
    ''' </summary>
    Public Function GetUniqueTable(ByVal tbl As DataTable, ByVal columnname As String) As DataTable
        Dim ds As New DataSet
        ds.Tables.Add(tbl.Copy)
        Dim UTBL As New UTBL(ds)
        Return UTBL.SelectDistinct("", tbl, columnname)
    End Function

#Region " DataSet Objects "

    ''' <summary>
    ''' Wraps an optional DataSet; SelectDistinct adds its result table to that DataSet when one is
    ''' present.
    ''' </summary>
    Private Class UTBL
        Public ds As DataSet
        Public Sub New(ByVal DataSet As System.Data.DataSet)
            ds = DataSet
        End Sub
        Public Sub New()
            ds = Nothing
        End Sub

        Private Function ColumnEqual(ByVal A As Object, ByVal B As Object) As Boolean
            ' Compares two values to see if they are equal. Also compares DBNULL.Value. 
            If (A Is DBNull.Value) AndAlso (B Is DBNull.Value) Then
                Return True ' Both are DBNull.Value. 
            End If
            If (A Is DBNull.Value) OrElse (B Is DBNull.Value) Then
                Return False ' Only one is DBNull.Value. 
            End If
            Return (A = B) ' Value type standard comparison.    
        End Function

        ''' <summary>
        ''' Distinct values come from sorting by the field and keeping each row whose value differs
        ''' from the previous one, so equal values are always adjacent. Values 3, 1, 3, 1 sort to 1,
        ''' 1, 3, 3 and yield 1 and 3. The result column keeps the source column's type.
        ''' </summary>
        Public Function SelectDistinct(ByVal TableName As String, ByVal SourceTable As DataTable, ByVal FieldName As String) As DataTable
            Dim dt As New DataTable(TableName)
            dt.Columns.Add(FieldName, SourceTable.Columns(FieldName).DataType)

            Dim LastValue As Object = Nothing
            For Each dr As DataRow In SourceTable.Select("", FieldName)
                ' LastValue starts as Nothing, so the first sorted row is always taken.
                ' ColumnEqual treats two DBNull values as equal, so at most one DBNull row is
                ' kept.
                If (LastValue Is Nothing) OrElse (Not (ColumnEqual(LastValue, dr(FieldName)))) Then
                    LastValue = dr(FieldName)
                    dt.Rows.Add(New Object() {LastValue})
                End If
            Next
            If Not ds Is Nothing Then ds.Tables.Add(dt)
            Return dt
        End Function
    End Class

    ''' <summary>
    ''' Turns a byte-array column into an image. A Nothing row gives a 1 by 1 bitmap. A missing
    ''' column, DBNull or unreadable image data is logged, a message box is shown, and Nothing is
    ''' returned.
    ''' </summary>
    Public Function GetRowImage(ByVal rowx As DataRow, ByVal colname As String) As Image
        ' -30/09/2010----------------------------------------------------------------------------------------------------
        ' 8/23/2006
        ' ------------------------------------------------------------------------------------------------------
        If rowx Is Nothing Then
            Return New Bitmap(1, 1)
        End If
        Dim img As Image = Nothing
        Dim ms As New MemoryStream()
        Try
            Dim arr1 As Byte() = CType(rowx(colname), Byte())
            ms.Write(arr1, 0, arr1.Length)
            ' A copy is returned, since an image read from a stream needs that stream kept open.
            Using Src As Image = Image.FromStream(ms)
                img = New Bitmap(Src)
            End Using
            ms.Close()
        Catch E As Exception
            LogError(E.ToString)
            MsgBox("Unable to preview Picture")
        End Try
        Return img
    End Function

    ''' <summary>
    ''' Turns simple HTML into text. Non-breaking spaces and "&amp;amp;" are decoded and the three
    ''' br spellings become new lines. Every run of tags and the whitespace after them then becomes
    ''' one space, so "&lt;p&gt;Hi&amp;nbsp;&lt;b&gt;there&lt;/b&gt;&lt;/p&gt;" gives "Hi  there".
    ''' </summary>
    Public Function StripText_From_HTML(ByVal HTML_ As String) As String
        HTML_ = HTML_.Replace("&nbsp;", " ").Replace("&nbsp", " ")
        HTML_ = HTML_.Replace("<br>", Environment.NewLine).Replace("<br/>", Environment.NewLine) _
                     .Replace("<br />", Environment.NewLine).Replace("&amp;", "&")
        ' The lazy .*? ends each match at the nearest ">", and Singleline lets a tag span line
        ' breaks.
        Dim regex As New Regex("(<.*?>\s*)+", RegexOptions.Singleline)
        Return regex.Replace(HTML_, " ").Trim()
    End Function

#End Region

#Region " DataBase and Selection Ui"
    ''' <summary>
    ''' Drops the first three characters, the "txt" prefix LoadCmd checks for, and trims, so
    ''' "txtAmount" gives "Amount". Names shorter than three characters throw.
    ''' </summary>
    Public Function stripTxt(ByVal str As String) As String
        Return str.Substring(3, str.Length - 3).Trim
    End Function

    Public Sub LoadCmd(ByVal Outctl As Control, ByVal Cmd As SqlCommand, Optional ByVal NeglectTag As String = "**************")
        For Each CTLz As Control In Outctl.Controls
            If Not TypeOf CTLz Is Label Then
                If Not CTLz.Tag = NeglectTag Then
                    If Not TypeOf CTLz Is Button Then
                        If TypeOf CTLz Is DecimalX Then

                            If CTLz.Name.StartsWith("txt") Then
                                Cmd.Parameters.AddWithValue("@" & stripTxt(CTLz.Name), CType(CTLz, DecimalX).Value)
                            End If
                        End If


                        If TypeOf CTLz Is LongX Then

                            If CTLz.Name.StartsWith("txt") Then
                                Cmd.Parameters.AddWithValue("@" & stripTxt(CTLz.Name), CType(CTLz, LongX).Value)
                            End If
                        End If
                        If TypeOf CTLz Is ComboX2 Then

                            If CTLz.Name.StartsWith("txt") Then
                                Cmd.Parameters.AddWithValue("@" & stripTxt(CTLz.Name), CType(CTLz, ComboX2).GetCodex)
                            End If
                        End If
                        ' The TextBox branch excludes LongX and DecimalX, so a control of either
                        ' type that is also a TextBox does not get a second, text-valued parameter
                        ' with the same name.
                        If Not TypeOf CTLz Is LongX Then
                            If Not TypeOf CTLz Is DecimalX Then
                                If TypeOf CTLz Is TextBox Then
                                    If CTLz.Name.StartsWith("txt") Then
                                        Cmd.Parameters.AddWithValue("@" & stripTxt(CTLz.Name), CTLz.Text.Trim)
                                    End If
                                End If
                            End If
                        End If

                        If TypeOf CTLz Is DateTimePicker Then
                            If CTLz.Name.StartsWith("txt") Then
                                ' Dates are sent as getdatex day numbers rather than DateTime
                                ' values, so the command receives integers.
                                Cmd.Parameters.AddWithValue("@" & stripTxt(CTLz.Name), getdatex(CType(CTLz, DateTimePicker).Value))
                            End If
                        End If

                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Every GetUserSelection overload shows FrmSelect modally and returns Not IfCancel after it
    ''' closes. This one disposes the form through Using, and the next three call Dispose after
    ''' ShowDialog.
    ''' </summary>
    Public Function GetUserSelection(ByVal SqlStr As String, Optional ByVal AllowMultipleSelection As Boolean = False) As Boolean
        Using FrmSel As New FrmSelect
            FrmSel.LoadData(SqlStr, AllowMultipleSelection)
            FrmSel.ShowDialog()
            Return Not IfCancel
        End Using
    End Function

    Public Function GetUserSelection(ByVal datax As DataTable, Optional ByVal AllowMultipleSelection As Boolean = False) As Boolean
        Dim FrmSel As New FrmSelect

        FrmSel.LoadData(datax, AllowMultipleSelection)

        FrmSel.ShowDialog()
        FrmSel.Dispose()
        Return Not IfCancel
    End Function

    Public Function GetUserSelection(ByVal datax As DataTable, ByVal RowFilter As String, Optional ByVal AllowMultipleSelection As Boolean = False, Optional ByVal FirstItemName As String = "", Optional ByVal FirstItemSerial As Integer = 0, Optional ByVal CurrentSelection As Integer = -1) As Boolean
        Dim FrmSel As New FrmSelect

        FrmSel.LoadData(datax, RowFilter, AllowMultipleSelection, FirstItemName, FirstItemSerial, CurrentSelection)

        FrmSel.ShowDialog()
        FrmSel.Dispose()
        Return Not IfCancel
    End Function


    Public Function GetUserSelection(ByVal Dview As DataView, ByVal RowFilter As String, Optional ByVal AllowMultipleSelection As Boolean = False, Optional ByVal FirstItemName As String = "", Optional ByVal FirstItemSerial As Integer = 0, Optional ByVal CurrentSelection As Integer = -1, Optional ByVal _Width As Integer = 0, Optional ByVal _Height As Integer = 0) As Boolean
        Dim FrmSel As New FrmSelect
        ' A height is applied only when a width is also given; a height alone is ignored.
        If _Width > 0 Then
            FrmSel.Width = _Width
            If _Height > 0 Then
                FrmSel.Height = _Height
            End If
        End If

        FrmSel.LoadData(Dview, RowFilter, AllowMultipleSelection, FirstItemName, FirstItemSerial, CurrentSelection)

        FrmSel.ShowDialog()
        FrmSel.Dispose()
        Return Not IfCancel
    End Function

    Public Function GetUserSelection(ByVal Dview As DataView, ByVal RowFilter As String, ByVal Title As String, ByVal AllowMultipleSelection As Boolean, Optional ByVal CurrentSelection As Integer = -1, Optional ByVal FirstItemName As String = "", Optional ByVal FirstItemSerial As Integer = 0, Optional ByVal Width_ As Integer = 0, Optional ByVal Height_ As Integer = 0) As Boolean
        ' Like the previous overload plus a title label, with a different parameter order. Title
        ' and AllowMultipleSelection are required, and CurrentSelection comes before
        ' FirstItemName.
        Using FrmSel As New FrmSelect
            If Width_ > 0 Then
                FrmSel.Width = Width_
                If Height_ > 0 Then
                    FrmSel.Height = Height_
                End If
            End If
            FrmSel.LoadData(Dview, RowFilter, AllowMultipleSelection, FirstItemName, FirstItemSerial, CurrentSelection)
            FrmSel.lbltitle.Text = Title
            FrmSel.ShowDialog()
        End Using
        Return Not IfCancel
    End Function

    ''' <summary>
    ''' Multi-select picker whose selection travels in the ByRef list. Codes in the incoming list
    ''' are preselected, SelectAll selects everything instead, and on confirm the list is replaced
    ''' by the form's selected codes. Cancel or any exception returns False and leaves the list as
    ''' passed.
    ''' </summary>
    Public Function GetListOfUserSelection(ByVal Dview As DataView, ByVal RowFilter As String, ByRef ListOfSelections As List(Of Integer), ByVal SelectAll As Boolean, Optional ByVal _Width As Integer = 0, Optional ByVal _Height As Integer = 0) As Boolean
        Using FrmSel As New FrmSelect
            Try
                If _Width > 0 Then
                    FrmSel.Width = _Width
                    If _Height > 0 Then
                        FrmSel.Height = _Height
                    End If
                End If

                ' The view's current filter is saved before LoadData receives RowFilter and is
                ' restored once the items are loaded, so the caller's DataView ends with the
                ' filter it came in with.
                Dim SavedRowFilter As String = Dview.RowFilter
                FrmSel.LoadData(Dview, RowFilter, True, "", 0, -1)

                If Not IsNothing(ListOfSelections) Then
                    ' The form's existing selection is cleared first, so only the given codes end
                    ' up selected. Each code selects the first item with that value.
                    TelerikSharedCode_WinFormsControls.UnSelectAll(FrmSel.GetRadListControl)
                    For Each SelectedCode As Integer In ListOfSelections
                        For Each Item As RadListDataItem In FrmSel.GetRadListControl.Items
                            If CType(Item.Value, Integer) = SelectedCode Then
                                Item.Selected = True
                                Exit For
                            End If
                        Next
                    Next
                End If

                ' SelectAll runs after the preselection and overrides it.
                If SelectAll Then
                    FrmSel.GetRadListControl.SelectAll()
                End If

                Dview.RowFilter = SavedRowFilter
                FrmSel.ShowDialog()
                If IfCancel Then
                    Return False
                Else
                    ListOfSelections = FrmSel.GetListOfSelectedCodes
                    Return True
                End If
            Catch ex As Exception
                LogError(ex.ToString & " :: @dalmerix.GetListOfUserSelection")
                Return False
            End Try
        End Using
    End Function

    ''' <summary>
    ''' View-only list: the save button is hidden. The strings are added between BeginUpdate and
    ''' EndUpdate, so the list redraws once rather than per item.
    ''' </summary>
    Public Sub ShowListToUSer(ByVal FormTitle_ As String, ByVal ILists As List(Of String), Optional ByVal CurrentSelection As Integer = -1, Optional ByVal Width_ As Integer = 0, Optional ByVal Height_ As Integer = 0)
        Using _Frm As New FrmSelect
            _Frm.lbltitle.Text = FormTitle_
            _Frm.btnsave.Hide()
            With _Frm.RadList1
                .BeginUpdate()
                Dim _items = .Items
                _items.Clear()
                For Each s As String In ILists
                    _items.Add(s)
                Next
                _items = Nothing
                .EndUpdate()
            End With
            _Frm.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Converts list items into a two-column table with name and serial; a MyValue that cannot
    ''' convert to Int32 throws. AcceptChanges leaves every row Unchanged, so GetChanges on the
    ''' result returns Nothing.
    ''' </summary>
    Public Function GetDataTableFrom(ByVal _Lst As List(Of ListItem)) As DataTable
        Dim tbl As New DataTable("d")
        With tbl.Columns
            .Add("name", GetType(String))
            .Add("serial", GetType(Int32))
        End With
        For Each _item As ZallevexCTLS2.ListItem In _Lst
            Dim row As DataRow = tbl.NewRow
            row.Item("name") = _item.MyText
            row.Item("serial") = CType(_item.MyValue, Int32)
            tbl.Rows.Add(row)
        Next
        tbl.AcceptChanges()
        Return tbl
    End Function

#End Region

#Region " Outlook, Emailing, ExceL Exporting "
    ''' <summary>
    ''' Sends one SMTP message, logging in with the sender address as the user name; port and SSL
    ''' come from the shared mail fields. A FilePath that does not exist is skipped, and the mail
    ''' goes without an attachment. Any failure is logged and gives False.
    ''' </summary>
    Public Function SendEmail(ByVal FromEmailAccount As String _
                              , ByVal EmailPassword As String _
                              , ByVal MailServername As String _
                              , ByVal ToEmail As String _
                              , ByVal Subjectstr As String _
                              , ByVal BodyStr As String _
                              , Optional ByVal FilePath As String = "") As Boolean
        Dim MSG As Mail.MailMessage = Nothing
        Try
            ' -----------------------------------------------------------------------------
            ' 5/12/2007
            ' -----------------------------------------------------------------------------
            MSG = New Mail.MailMessage(FromEmailAccount, ToEmail, Subjectstr, BodyStr)
            Dim Client As New Mail.SmtpClient(MailServername)
            Client.Port = MailServerOutGoingPort
            Client.EnableSsl = IsMailServerSSLEnabled

            Dim NC As New System.Net.NetworkCredential(FromEmailAccount, EmailPassword)
            Client.Credentials = NC
            If FilePath.Length > 0 Then
                If File.Exists(FilePath) Then
                    MSG.Attachments.Add(New Attachment(FilePath))
                End If
            End If
            ' Send is synchronous; the message is disposed afterwards, which releases the
            ' attachment file.
            Client.Send(MSG)
            MSG.Dispose()
            Return True
        Catch ex As Exception
            LogError(ex.ToString)
            ' The message is released on failure too, so its attachment file is not left open.
            If MSG IsNot Nothing Then MSG.Dispose()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same flow as SendEmail, but the login user name is passed separately and the body can be
    ''' sent as HTML.
    ''' </summary>
    Public Function SendSecuredEmail(ByVal FromEmailAccount As String _
                      , ByVal EmailUserName As String _
                      , ByVal EmailPassword As String _
                      , ByVal MailServername As String _
                      , ByVal ToEmail As String _
                      , ByVal Subjectstr As String _
                      , ByVal BodyStr As String _
                      , Optional ByVal FilePath As String = "" _
                      , Optional ByVal HTMLFormat As Boolean = False) As Boolean
        Dim MSG As Mail.MailMessage = Nothing
        Try
            ' -----------------------------------------------------------------------------
            ' 5/12/2007
            ' -----------------------------------------------------------------------------
            MSG = New Mail.MailMessage(FromEmailAccount, ToEmail, Subjectstr, BodyStr)
            MSG.IsBodyHtml = HTMLFormat
            Dim Client As New Mail.SmtpClient(MailServername)
            Client.Port = MailServerOutGoingPort
            Client.EnableSsl = IsMailServerSSLEnabled

            Dim NC As New System.Net.NetworkCredential(EmailUserName, EmailPassword)
            Client.Credentials = NC
            If FilePath.Length > 0 Then
                If File.Exists(FilePath) Then
                    MSG.Attachments.Add(New Attachment(FilePath))
                End If
            End If
            Client.Send(MSG)
            MSG.Dispose()
            Return True
        Catch ex As Exception
            LogError(ex.ToString)
            ' The message is released on failure too, so its attachment file is not left open.
            If MSG IsNot Nothing Then MSG.Dispose()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds a mail item in the local Outlook through COM interop and displays it, leaving sending
    ''' to the user. Recipients are optional, but FilePath is always attached, so a missing file
    ''' raises an error that is logged and reported through Connerror.
    ''' </summary>
    Public Function SendEmail_Via_Outlook(ByVal Emails_To As List(Of String) _
                                          , ByVal Subject As String _
                                          , ByVal Message As String _
                                          , ByVal FilePath As String _
                                          , ByVal BodyFormat As Microsoft.Office.Interop.Outlook.OlBodyFormat) As Boolean
        Dim Outlook As New Microsoft.Office.Interop.Outlook.ApplicationClass

        Dim item As Microsoft.Office.Interop.Outlook.MailItem

        Try
            item = Outlook.CreateItem(Microsoft.Office.Interop.Outlook.OlItemType.olMailItem)

            If Not IsNothing(Emails_To) Then
                If Emails_To.Count > 0 Then
                    With item.Recipients
                        For Each _str As String In Emails_To
                            .Add(_str)
                        Next
                    End With
                End If
            End If

            item.Subject = Subject
            item.Body = Message
            item.BodyFormat = BodyFormat
            item.Attachments.Add(FilePath, Microsoft.Office.Interop.Outlook.OlAttachmentType.olEmbeddeditem)
            item.Display()
            Return True
        Catch ex As Exception
            LogError(ex.ToString & " :: @dalmerix.library.vb , SendEmail_Via_Outlook")
            Connerror()
            Return False
        Finally
            ' Clearing the variables only drops the managed references; the COM objects are
            ' released when the runtime frees them.
            item = Nothing
            Outlook = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Loads the RTF into a temporary RichTextBox to extract its text; input that is not valid RTF
    ''' is returned unchanged.
    ''' </summary>
    Public Function RTFtoText(ByVal rtfstring As String) As String
        Using textbox As New Windows.Forms.RichTextBox
            Try
                textbox.Rtf = rtfstring
            Catch
                Return rtfstring
            End Try
            Return RTFToPlainText(textbox)
        End Using
    End Function

    ''' <summary>
    ''' Joins the lines with CRLF and adds one after the last line as well, so "a" becomes "a"
    ''' followed by CRLF.
    ''' </summary>
    Private Function RTFToPlainText(ByVal rtfbox As Windows.Forms.RichTextBox) As String
        Dim output As String = String.Empty
        For Each line As String In rtfbox.Lines
            output &= line & ControlChars.CrLf
        Next
        Return output
    End Function

    ''' <summary>
    ''' Writes the grid as an Excel XML spreadsheet in the
    ''' urn:schemas-microsoft-com:office:spreadsheet namespace. A bold header row (style 1) comes
    ''' first, then one row per grid row at its pixel height. Cell text comes from FormattedValue
    ''' and is escaped, so characters such as &amp; and &lt; keep the XML valid. Any failure is
    ''' logged and returns False.
    ''' </summary>
    Public Function ExportToExcel(ByVal GridX As System.Windows.Forms.DataGridView, ByVal FileNameStr As String, Optional ByVal SheetDirection As Languages = Languages.All) As Boolean
        Dim DirectionStr As String = ""
        ' Arabic makes the sheet right-to-left and English left-to-right; the default All leaves
        ' the attribute out.
        Select Case SheetDirection
            Case Languages.Arabic
                DirectionStr = "ss:RightToLeft=""1"""
            Case Languages.English
                DirectionStr = "ss:RightToLeft=""0"""
            Case Else
        End Select
        Try
            Using sw As New System.IO.StreamWriter(FileNameStr, False)
                'Starting Xml and Excell Workbook
                sw.WriteLine("<?xml version=""1.0""?>")
                sw.WriteLine("<?mso-application progid=""Excel.Sheet""?>")
                sw.WriteLine("<ss:Workbook xmlns:ss=""urn:schemas-microsoft-com:office:spreadsheet"">")

                'Styles
                sw.WriteLine("    <ss:Styles>")
                sw.WriteLine("        <ss:Style ss:ID=""1"">")
                sw.WriteLine("           <ss:Font ss:Bold=""1""/>")
                sw.WriteLine("        </ss:Style>")
                sw.WriteLine("    </ss:Styles>")

                'Starting Sheet1
                sw.WriteLine("    <ss:Worksheet " & DirectionStr & " ss:Name=""Sheet1"">")
                sw.WriteLine("        <ss:Table>")

                'Adding Columns
                For i As Integer = 0 To GridX.Columns.Count - 1
                    ' Every column gets a width entry, visible or not. The header and data rows
                    ' below skip hidden columns and checkbox and image cells.
                    sw.WriteLine("            <ss:Column ss:Width=""{0}""/>", GridX.Columns(i).Width)
                Next

                'Adding Column Headers
                sw.WriteLine("            <ss:Row ss:StyleID=""1"">")
                For i As Integer = 0 To GridX.Columns.Count - 1
                    If GridX.Columns(i).Visible Then
                        Select Case GridX.Columns(i).CellType.Name
                            Case "DataGridViewCheckBoxCell"
                            Case "DataGridViewImageCell"
                            Case Else
                                sw.WriteLine("                <ss:Cell>")
                                sw.WriteLine(String.Format("                   <ss:Data ss:Type=""String"">{0}</ss:Data>", System.Security.SecurityElement.Escape(CStr(GridX.Columns(i).HeaderCell.Value))))
                                sw.WriteLine("                </ss:Cell>")
                        End Select
                    End If
                Next
                sw.WriteLine("            </ss:Row>")

                'Shifting Rows ...
                For i As Integer = 0 To GridX.RowCount - 1
                    sw.WriteLine(String.Format("            <ss:Row ss:Height =""{0}"">", GridX.Rows(i).Height))
                    For j As Integer = 0 To GridX.Columns.Count - 1
                        If GridX.Columns(j).Visible Then
                            Select Case GridX.Columns(j).CellType.Name
                                Case "DataGridViewCheckBoxCell"
                                Case "DataGridViewImageCell"
                                Case Else
                                    sw.WriteLine("                <ss:Cell>")
                                    ' The indexer takes the column first, so GridX(j, i) is column
                                    ' j of row i.
                                    sw.WriteLine(String.Format("                   <ss:Data ss:Type=""String"">{0}</ss:Data>", System.Security.SecurityElement.Escape(GridX(j, i).FormattedValue.ToString)))
                                    sw.WriteLine("                </ss:Cell>")
                            End Select
                        End If
                    Next
                    sw.WriteLine("            </ss:Row>")
                Next


                ' Closing Tags
                sw.WriteLine("        </ss:Table>")
                sw.WriteLine("    </ss:Worksheet>")
                sw.WriteLine("</ss:Workbook>")
                sw.Close()
            End Using
            Return True
        Catch ex As Exception
            LogError(ex.ToString & " :: ExportToExcel BY DataTable")
            Return False
        End Try
    End Function

    ' ---------------------------------------------------------------------------------------------------------
    Public Function ExportToExcel(ByVal Tablex As System.Data.DataTable, ByVal FileNameStr As String, Optional ByVal ColWidth As Integer = 100, Optional ByVal ColHeight As Integer = 20) As Boolean
        ' ------------------------------------------------------------------------------------------------------
        ' Excel
        ' 2/15/2008
        ' -------------------------------------------------------------------------------------------------------     
        Try


            ' Same workbook layout for a DataTable. Every column is exported with its name as the
            ' header, and every cell is written as escaped ToString text with the fixed ColWidth
            ' and ColHeight.
            Using sw As New StreamWriter(FileNameStr, False)
                'Starting Xml and Excell Workbook
                sw.WriteLine("<?xml version=""1.0""?>")
                sw.WriteLine("<?mso-application progid=""Excel.Sheet""?>")
                sw.WriteLine("<ss:Workbook xmlns:ss=""urn:schemas-microsoft-com:office:spreadsheet"">")

                'Styles
                sw.WriteLine("    <ss:Styles>")
                sw.WriteLine("        <ss:Style ss:ID=""1"">")
                sw.WriteLine("           <ss:Font ss:Bold=""1""/>")
                sw.WriteLine("        </ss:Style>")
                sw.WriteLine("    </ss:Styles>")

                'Starting Sheet1
                sw.WriteLine("    <ss:Worksheet ss:Name=""Sheet1"">")
                sw.WriteLine("        <ss:Table>")

                'Adding Columns
                For i As Integer = 0 To Tablex.Columns.Count - 1
                    sw.WriteLine("            <ss:Column ss:Width=""{0}""/>", ColWidth)
                Next

                'Adding Column Headers
                sw.WriteLine("            <ss:Row ss:StyleID=""1"">")
                For i As Integer = 0 To Tablex.Columns.Count - 1
                    sw.WriteLine("                <ss:Cell>")
                    sw.WriteLine(String.Format("                   <ss:Data ss:Type=""String"">{0}</ss:Data>", System.Security.SecurityElement.Escape(Tablex.Columns(i).ColumnName)))
                    sw.WriteLine("                </ss:Cell>")
                Next
                sw.WriteLine("            </ss:Row>")
                'Shifting Rows ...
                For i As Integer = 0 To Tablex.Rows.Count - 1
                    sw.WriteLine(String.Format("            <ss:Row ss:Height =""{0}"">", ColHeight))
                    For j As Integer = 0 To Tablex.Columns.Count - 1
                        sw.WriteLine("                <ss:Cell>")
                        sw.WriteLine(String.Format("                   <ss:Data ss:Type=""String"">{0}</ss:Data>", System.Security.SecurityElement.Escape(Tablex.Rows(i)(j).ToString)))
                        sw.WriteLine("                </ss:Cell>")
                    Next
                    sw.WriteLine("            </ss:Row>")
                Next

                ' Closing Tags
                sw.WriteLine("        </ss:Table>")
                sw.WriteLine("    </ss:Worksheet>")
                sw.WriteLine("</ss:Workbook>")
                sw.Close()
            End Using
            Return True
        Catch ex As Exception
            LogError(ex.ToString)
            Return False
        End Try
    End Function
#End Region

#End Region

#Region " Database "

#Region " Searching "

    ''' <summary>
    ''' Converts a user pattern into a SQL LIKE pattern. Each "*" becomes "%", so "ab*c" gives
    ''' "ab%c"; without "*" a trailing "%" makes a prefix search, so "abc" gives "abc%".
    ''' </summary>
    Public Function GetSearchBattern(ByVal str As String) As String
        If str.Contains("*") Then
            Return str.Replace("*", "%")
        Else
            Return str & "%"
        End If
    End Function

    Public Function VerifyBackDoor(ByVal Str As String) As Boolean
        ' The password comes from the BackDoorPassword app setting; with none set, nothing passes.
        Dim Secret As String = System.Configuration.ConfigurationManager.AppSettings("BackDoorPassword")
        If Not String.IsNullOrEmpty(Secret) AndAlso Str = Secret Then
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region " Cloning "

    ''' <summary>
    ''' Copies all values into a new row of the same table. The row is detached until the caller
    ''' adds it to Rows; in a table with a primary key it carries the same key value as its source.
    ''' </summary>
    Public Function CloneDataRow(ByVal Rowx As DataRow) As DataRow
        With Rowx
            Dim newRow As DataRow = .Table.NewRow
            newRow.ItemArray = .ItemArray
            Return newRow
        End With
    End Function

#End Region

#Region " Miscellaneous "

    ''' <summary>
    ''' Modal column chooser for a WinForms grid; the overload below takes a Telerik grid.
    ''' </summary>
    Public Sub ShowGridColumnsSelection(ByRef Grd As DataGridView)
        Using FrmGridSel As New FrmGridSelection(Grd)
            FrmGridSel.ShowDialog()
        End Using
    End Sub

    Public Sub ShowGridColumnsSelection(ByRef Grd As RadGridView)

        Using FrmGridSel As New FrmGridSelection(Grd)
            FrmGridSel.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Replaces DBNull with 0 in integer, decimal and floating-point columns and with False in
    ''' Boolean columns; strings, dates and other types keep their nulls. BeginLoadData and
    ''' EndLoadData suspend notifications and constraints while cells change. An exception part way
    ''' through is logged and leaves earlier rows changed.
    ''' </summary>
    Public Sub TerminateDBNulls(ByRef tbl As DataTable _
                             , ByVal CallAcceptChanges As Boolean)
        Try
            With tbl
                .BeginLoadData()
                For Each _row As DataRow In .Rows
                    For Each Dc As DataColumn In .Columns
                        If Dc.DataType Is System.Type.GetType("System.Int32") Then
                            If IsDBNull(_row.Item(Dc.ColumnName)) Then _row.Item(Dc.ColumnName) = 0
                        ElseIf Dc.DataType Is System.Type.GetType("System.Int16") Then
                            If IsDBNull(_row.Item(Dc.ColumnName)) Then _row.Item(Dc.ColumnName) = 0
                        ElseIf Dc.DataType Is System.Type.GetType("System.Int64") Then
                            If IsDBNull(_row.Item(Dc.ColumnName)) Then _row.Item(Dc.ColumnName) = 0
                        ElseIf Dc.DataType Is System.Type.GetType("System.Decimal") Then
                            If IsDBNull(_row.Item(Dc.ColumnName)) Then _row.Item(Dc.ColumnName) = 0
                        ElseIf Dc.DataType Is System.Type.GetType("System.Double") Then
                            If IsDBNull(_row.Item(Dc.ColumnName)) Then _row.Item(Dc.ColumnName) = 0
                        ElseIf Dc.DataType Is System.Type.GetType("System.Byte") Then
                            If IsDBNull(_row.Item(Dc.ColumnName)) Then _row.Item(Dc.ColumnName) = 0
                        ElseIf Dc.DataType Is System.Type.GetType("System.SByte") Then
                            If IsDBNull(_row.Item(Dc.ColumnName)) Then _row.Item(Dc.ColumnName) = 0
                        ElseIf Dc.DataType Is System.Type.GetType("System.Single") Then
                            If IsDBNull(_row.Item(Dc.ColumnName)) Then _row.Item(Dc.ColumnName) = 0
                        ElseIf Dc.DataType Is System.Type.GetType("System.Boolean") Then
                            If IsDBNull(_row.Item(Dc.ColumnName)) Then _row.Item(Dc.ColumnName) = False
                        ElseIf Dc.DataType Is System.Type.GetType("System.Char") Then
                            If IsDBNull(_row.Item(Dc.ColumnName)) Then _row.Item(Dc.ColumnName) = ""
                        End If
                    Next
                Next
                .EndLoadData()
                ' Without AcceptChanges the replaced values stay as pending modifications that
                ' GetChanges will report.
                If CallAcceptChanges Then .AcceptChanges()
            End With
        Catch ex As Exception
            LogError(ex.ToString & " ::::--> Dalmerix.Library.TerminateDBNulls")
        End Try
    End Sub

    ''' <summary>
    ''' Joins integers with commas for an SQL IN list, so {3, 5, 9} gives "3,5,9". An empty list
    ''' gives "", so the caller has to handle that case before building the query.
    ''' </summary>
    Public Function GetListOfIntegersForSQL(ByVal Lst As List(Of Integer)) As String
        Dim MyStr As New StringBuilder
        For Each I As Integer In Lst
            If MyStr.Length = 0 Then
                MyStr.Append(I)
            Else
                MyStr.Append(",").Append(I)
            End If
        Next
        Return MyStr.ToString
    End Function

#End Region

#End Region

#Region " General Benchmarking "

    ''' <summary>
    ''' Ensures StartupPath\temp, or temp\InnerFolderName, exists; CreateDirectory also makes any
    ''' missing parent folders. Returns False only when checking or creating fails, after logging.
    ''' </summary>
    Public Function ValidateTempFolderExistance(Optional ByVal InnerFolderName As String = "") As Boolean
        Try
            ' IIf evaluates both branches, which is harmless here since both are plain strings.
            Dim _DirectoryPath As String = Application.StartupPath & "\temp" & IIf(InnerFolderName.Trim.Length = 0, "", "\" & InnerFolderName)
            If System.IO.Directory.Exists(_DirectoryPath) Then Return True Else System.IO.Directory.CreateDirectory(_DirectoryPath)
            Return True
        Catch ex As Exception
            LogError(ex.ToString & " :: @ dalmerix.Zallevex_Library_Variables_and_Routines.ValidateTempFolderExistance")
            Return False
        End Try
    End Function

#End Region

#Region " Sent Emails Archive "

    ''' <summary>
    ''' Shared entry point for the sent-email archive settings. EnableSendEmailsArchiving stores
    ''' them in the module's private fields and switches archiving on, and the read-only properties
    ''' expose them. No member here switches archiving off again.
    ''' </summary>
    Public Class Management_SendEmailArchive

        Public Shared Sub EnableSendEmailsArchiving(ByVal _ConnStr As String, ByVal _DBName As String, ByVal _Scode As Integer)
            IsArchiveAllSentEmailsEnabled = True
            EmailArchiveCNString = _ConnStr
            EmailArchiveDBName = _DBName
            EmailArchiveScode = _Scode
        End Sub

        Public Shared ReadOnly Property IsEmailSentArchiveEnabled As Boolean
            Get
                Return IsArchiveAllSentEmailsEnabled
            End Get
        End Property

        Public Shared ReadOnly Property ConnStr_EmailArchive As String
            Get
                Return EmailArchiveCNString
            End Get
        End Property

        Public Shared ReadOnly Property DBName_EmailArchive As String
            Get
                Return EmailArchiveDBName
            End Get
        End Property

        Public Shared ReadOnly Property Scode_EmailArchive As Integer
            Get
                Return EmailArchiveScode
            End Get
        End Property

    End Class

#End Region

#Region " Windows APIs Interface "

    ''' <summary>
    ''' Tests whether a DLL can be loaded on this machine by loading it with LoadLibraryA and
    ''' freeing it straight away.
    ''' </summary>
    Public Class WindowsAPIs_Interface

        Private Declare Function LoadLibrary Lib "kernel32" Alias "LoadLibraryA" (ByVal lpLibFileName As String) As IntPtr

        Private Declare Function FreeLibrary Lib "kernel32" (ByVal hLibModule As IntPtr) As Boolean

        Public Function IsDLLAvailable_OnCurrentMachine_NoExHandling(ByVal DllFilename As String) As Boolean
            Dim lngLibHandle As IntPtr
            lngLibHandle = LoadLibrary(DllFilename)
            ' Any handle value above 32 counts as loaded, and only then is FreeLibrary called.
            If lngLibHandle.ToInt64 > 32 Then
                Call FreeLibrary(lngLibHandle)
                IsDLLAvailable_OnCurrentMachine_NoExHandling = True
            Else
                IsDLLAvailable_OnCurrentMachine_NoExHandling = False
            End If
        End Function

    End Class

#End Region

#Region " XML Functions "

    Public Class XML_Shared_Code

        ''' <summary>
        ''' Pretty-prints XML with Indentation_ spaces per level. XmlResolver is Nothing, so
        ''' external resources are not fetched while loading. Text that fails to parse is logged and
        ''' "Error Formatting XML" is returned instead of an exception.
        ''' </summary>
        Public Shared Function FormatXML(ByVal RawXML_ As String, Optional ByVal Indentation_ As Integer = 5) As String

            Try
                Dim _XmlDocument As XmlDocument = New XmlDocument
                _XmlDocument.XmlResolver = Nothing
                _XmlDocument.LoadXml(RawXML_)

                Using sw As StringWriter = New StringWriter()
                    Using xtw As XmlTextWriter = New XmlTextWriter(sw)
                        xtw.Formatting = Formatting.Indented
                        xtw.Indentation = Indentation_
                        _XmlDocument.WriteTo(xtw)
                        xtw.Flush()
                        ' The XML writer is flushed first, so the StringWriter holds all output
                        ' when it is read.
                        Return sw.ToString
                    End Using
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " :: @DalmeRix.XMlFunctions.FormatXML")
                Return "Error Formatting XML"
            End Try

        End Function
    End Class

#End Region

#End Region

End Module
