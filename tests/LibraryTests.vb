Imports System.Drawing
Imports System.Globalization
Imports System.Threading
Imports DalmeRix
Imports DalmeRix.ZallevexCTLS2

' The DalmeRix library's dialogs, list/number controls, ZallevexGrid and helpers, called through
' the library's public entries the way the programs call them; dialogs are answered from a timer.
Public Class LibraryTests
    Implements IDisposable

    ''' <summary>
    ''' Lang and the thread culture are shared by the library's code, so each test instance saves
    ''' them here and Dispose puts them back.
    ''' </summary>
    Private ReadOnly OldLang As Byte
    Private ReadOnly OldCulture As CultureInfo

    Public Sub New()
        OldLang = Lang
        Lang = Languages.English
        OldCulture = Thread.CurrentThread.CurrentCulture
        ' en-US makes dates in the library's texts read month first, e.g. " from 3/1/2024 -
        ' 3/31/2024".
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Lang = OldLang
        Thread.CurrentThread.CurrentCulture = OldCulture
    End Sub

    ' ---- helpers ----

    Friend Shared Function C(Of T As Control)(f As Control, name As String) As T
        ' Friend so LibrarySqlTests can use it; it throws when no control of that name, or one of
        ' another type, is found.
        Return DirectCast(f.Controls.Find(name, True)(0), T)
    End Function

    Friend Shared Sub Press(f As Control, name As String)
        ' Works for any IButtonControl, so every button type is clicked the same way.
        DirectCast(f.Controls.Find(name, True)(0), IButtonControl).PerformClick()
    End Sub

    ''' <summary>A name/serial table; serials are 1, 2, 3 … in the order given.</summary>
    Friend Shared Function Items(ParamArray names() As String) As DataTable
        ' Columns are name then serial, the order Rows.Add fills them in; Items("Alpha", "Beta")
        ' gives Alpha 1 and Beta 2.
        Dim t = Create_NameSerial_New_DataTable()
        For i = 0 To names.Length - 1
            t.Rows.Add(names(i), i + 1)
        Next
        Return t
    End Function

    Private Shared Function Shown(Of T As Control)(ctl As T) As Form
        ' The control is docked into a plain form that is shown and given one pass of the message
        ' loop, so handles and current cells exist before the test uses them; the caller must
        ' close the returned form.
        Dim f As New Form
        ctl.Dock = DockStyle.Fill
        f.Controls.Add(ctl)
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' ProcessCmdKey is protected, so this subclass exposes it to feed keys the way the grid would
    ''' receive them.
    ''' </summary>
    Private Class KeyGrid : Inherits ZallevexGrid
        Public Function Key(k As Keys) As Boolean
            ' &H100 is the key-down window message; Key returns ProcessCmdKey's answer, True when
            ' the grid handled the key.
            Dim m = Message.Create(Handle, &H100, New IntPtr(CInt(k)), IntPtr.Zero)
            Return ProcessCmdKey(m, k)
        End Function
    End Class

    ' ---- jobs ----

    <Fact>
    Public Sub Msg_And_Connerror_ShowTheirText()
        Dim seen As New List(Of String)
        Dim read As Action(Of Form) = Sub(f)
                       seen.Add(C(Of Label)(f, "lblmsg").Text)
                       Press(f, "BtnOk")
                   End Sub
        ' Both the Msg box and Connerror's box show their text in lblmsg; switching Lang to Arabic
        ' must switch Connerror's built-in text.
        Answering(Sub() Msg("Saved", "Title"), read)
        Lang = Languages.Arabic
        Answering(Sub() Connerror(), read)
        Assert.Equal({"Saved", "لم يتم التمكن من الوصول للبيانات المطلوبة . . . "}, seen.ToArray())
        Lang = Languages.English
        Dim box As String = ""
        ' With an argument Connerror shows another window, whose type name contains MessageBox, so
        ' it is answered by its first button instead of BtnOk.
        Answering(Sub() Connerror("Server lost"), Sub(f)
                    box = f.GetType().Name
                    FindAll(Of Button)(f).First().PerformClick()
                End Sub)
        Assert.Contains("MessageBox", box)
    End Sub

    <Fact>
    Public Sub Conf_YesIsTrue_NoIsFalse()
        Dim yes, no As Boolean
        Answering(Sub() yes = Conf("Delete?"), Sub(f) Press(f, "BtnYes"))
        Answering(Sub() no = Conf("Delete?"), Sub(f) Press(f, "BtnNo"))
        Assert.True(yes)
        Assert.False(no)
    End Sub

    <Fact>
    Public Sub Getmsg_ReturnsTrimmedText_CancelReturnsFalse()
        Dim ok, cancelled As Boolean, preset As String = ""
        ' The preset "old" must appear in the box, and the typed "  Ali  " comes back trimmed in
        ' UserStr.
        Answering(Sub() ok = getmsg("Name?", 50, "T", "old"), Sub(f)
                    preset = C(Of TextBox)(f, "txt1").Text
                    C(Of TextBox)(f, "txt1").Text = "  Ali  "
                    Press(f, "BtnOk")
                End Sub)
        Assert.True(ok)
        Assert.Equal("old", preset)
        Assert.Equal("Ali", UserStr)
        ' Cancel makes getmsg return False.
        Answering(Sub() cancelled = getmsg("Name?"), Sub(f) Press(f, "BtnCancel"))
        Assert.False(cancelled)
    End Sub

    <Fact>
    Public Sub GetMultiLineMsg_SaveReturnsText_ClosingReturnsFalse()
        Dim ok, closed As Boolean
        Answering(Sub() ok = getMultiLineMsg(100, "Notes"), Sub(f)
                    ' Inner line breaks are kept and only the trailing space is trimmed.
                    C(Of TextBox)(f, "txt1").Text = "line1" & vbCrLf & "line2 "
                    Press(f, "btnsave")
                End Sub)
        Assert.True(ok)
        Assert.Equal("line1" & vbCrLf & "line2", UserStr)
        ' Closing the window without saving makes getMultiLineMsg return False.
        Answering(Sub() closed = getMultiLineMsg(), Sub(f) f.Close())
        Assert.False(closed)
    End Sub

    <Fact>
    Public Sub Get2Date_Range_AllData_And_Get1Date()
        Dim ok As Boolean
        Answering(Sub() ok = Get2Date(), Sub(f)
                    C(Of DateTimePicker)(f, "txtfrom").Value = #3/1/2024#
                    C(Of DateTimePicker)(f, "txtto").Value = #3/31/2024#
                    Press(f, "BtnConfirm")
                End Sub)
        Assert.True(ok)
        ' Startx and Endx hold getdatex day numbers, Edate the plain end date, and DateStr the
        ' readable range.
        Assert.Equal(getdatex(#3/1/2024#), Startx)
        Assert.Equal(getdatex(#3/31/2024#), Endx)
        Assert.Equal(#3/31/2024#, Edate)
        Assert.Equal(" from 3/1/2024 - 3/31/2024", DateStr)
        Assert.False(IsAllDataSelected())

        ' All Data also returns True and is told apart only by IsAllDataSelected.
        Answering(Sub() ok = Get2Date(), Sub(f) Press(f, "btnallData"))
        Assert.True(ok AndAlso IsAllDataSelected())
        Assert.Equal(" All Data ", DateStr)

        ' get1date takes a day number and sets Startx and Endx both to the one confirmed day.
        Answering(Sub() ok = get1date(getdatex(#5/5/2024#)), Sub(f) Press(f, "BtnConfirm"))
        Assert.True(ok)
        Assert.Equal(getdatex(#5/5/2024#), Startx)
        Assert.Equal(Startx, Endx)
    End Sub

    <Fact>
    Public Sub GetDatesAndItemfromUser_ReturnsRangeAndItem()
        Dim ok As Boolean, preset As Integer, count As Integer
        ' "All" with code 0 is added before the three items, giving four, and the last argument
        ' preselects code 2.
        Answering(Sub() ok = GetDatesAndItemfromUser(Items("Alpha", "Beta", "Gamma"), "Pick", True, "All", 0, 2),
                  Sub(f)
                      Dim item = C(Of ComboX2)(f, "txtitem")
                      preset = item.GetCodex : count = item.Items.Count
                      C(Of DateTimePicker)(f, "txtfrom").Value = #1/1/2024#
                      C(Of DateTimePicker)(f, "txtto").Value = #1/31/2024#
                      ' Code 3 is Gamma, which comes back as LastSelectedItem 3 and UserStr
                      ' "Gamma".
                      item.LockOnKey(3)
                      Press(f, "btnsave")
                  End Sub)
        Assert.True(ok)
        Assert.Equal({2, 4}, {preset, count})
        Assert.Equal(3, LastSelectedItem)
        Assert.Equal("Gamma", UserStr)
        Assert.Equal({getdatex(#1/1/2024#), getdatex(#1/31/2024#)}, {Startx, Endx})
        Assert.Equal({#1/1/2024#, #1/31/2024#}, {Sdate, Edate})
    End Sub

    <Fact>
    Public Sub SelectDayFromTheWeek_ReturnsDayNumberAndName()
        Dim ok As Boolean
        Answering(Sub() ok = SelectDayFromTheWeek(), Sub(f)
                    ' Day key 3 comes back in Startx, with its name, Wednesday, in UserStr.
                    C(Of ListX2)(f, "List1").LockOnKey(3)
                    Press(f, "btnsave")
                End Sub)
        Assert.True(ok)
        Assert.Equal(3, Startx)
        Assert.Equal("Wednesday", UserStr)
    End Sub

    <Fact>
    Public Sub Get2No_ReturnsTheRange()
        Dim ok As Boolean, preset As String = ""
        ' Save with text that is not a number keeps the dialog open; it is then cancelled.
        Dim stillOpen As Boolean
        Answering(Sub() ok = Get2No("Range"), Sub(f)
                    C(Of LongX)(f, "txtfrom").Text = "abc"
                    Press(f, "BtnSave")
                    ' DialogResult still None after Save shows the dialog did not accept the text.
                    stillOpen = f.DialogResult = DialogResult.None
                    Press(f, "BtnCancel")
                End Sub)
        Assert.True(stillOpen)
        Assert.False(ok)

        ' The two numbers after the title preset the boxes, read back below as "3-7".
        Answering(Sub() ok = Get2No("Range", 3, 7), Sub(f)
                    preset = C(Of LongX)(f, "txtfrom").Text & "-" & C(Of LongX)(f, "txtto").Text
                    C(Of LongX)(f, "txtfrom").Text = "5"
                    C(Of LongX)(f, "txtto").Text = "9"
                    Press(f, "BtnSave")
                End Sub)
        Assert.True(ok)
        Assert.Equal("3-7", preset)
        Assert.Equal({5, 9}, {Startx, Endx})
    End Sub

    <Fact>
    Public Sub GetUserSelection_FromTableAndView_ListOfSelection_And_ShowList()
        Dim t = Items("Gamma", "Alpha", "Beta")   ' listed by name: Alpha 2, Beta 3, Gamma 1
        Dim ok As Boolean
        ' The list is ordered by name, so index 1 is Beta and its serial 3 lands in Startx.
        Answering(Sub() ok = GetUserSelection(t), Sub(f)
                    C(Of Telerik.WinControls.UI.RadListControl)(f, "RadList1").SelectedIndex = 1
                    Press(f, "btnsave")
                End Sub)
        Assert.True(ok)
        Assert.Equal(3, Startx) : Assert.Equal("Beta", UserStr)

        Dim shownCount As Integer
        ' The filter drops Beta, leaving two entries, and the last argument preselects serial 1,
        ' so Save alone returns Gamma.
        Answering(Sub() ok = GetUserSelection(t.DefaultView, "serial <> 3", "Title", False, 1),
                  Sub(f)
                      shownCount = C(Of Telerik.WinControls.UI.RadListControl)(f, "RadList1").Items.Count
                      Press(f, "btnsave")
                  End Sub)
        Assert.True(ok)
        Assert.Equal(2, shownCount)
        Assert.Equal(1, Startx) : Assert.Equal("Gamma", UserStr)

        Dim chosen As New List(Of Integer) From {1, 3}
        ' Save without touching the list returns the serials passed in, so chosen again holds 1
        ' and 3.
        Answering(Sub() ok = GetListOfUserSelection(t.DefaultView, "", chosen, False), Sub(f) Press(f, "btnsave"))
        Assert.True(ok)
        Assert.Equal({1, 3}, chosen.OrderBy(Function(x) x).ToArray())

        Dim saveVisible As Boolean = True, listed As Integer
        ' ShowListToUSer only shows the list: its save button is hidden and cancel closes it.
        Answering(Sub() ShowListToUSer("Files", New List(Of String) From {"a.txt", "b.txt"}),
                  Sub(f)
                      saveVisible = C(Of Button)(f, "btnsave").Visible
                      listed = C(Of Telerik.WinControls.UI.RadListControl)(f, "RadList1").Items.Count
                      Press(f, "btncancel")
                  End Sub)
        Assert.False(saveVisible)
        Assert.Equal(2, listed)
    End Sub

    <Fact>
    Public Sub FindX_SelectsFirstMatch_OrSaysNotFound()
        Dim lst As New ListBox
        lst.Items.AddRange({"Cairo", "Giza", "Alexandria"})
        ' "ZA" matches Giza at index 1, so the search ignores case and matches inside the text.
        Answering(Sub() FindX(lst), Sub(f)
                    C(Of TextBox)(f, "txt1").Text = "ZA"
                    Press(f, "BtnOk")
                End Sub)
        Assert.Equal(1, lst.SelectedIndex)

        Dim cmb As New ComboBox
        cmb.Items.AddRange({"Cairo", "Giza"})
        Dim msgText As String = ""
        ' The second handler answers the message a failed search shows; the selection stays at -1.
        Answering(Sub() FindX(cmb), Sub(f)
                    C(Of TextBox)(f, "txt1").Text = "Luxor"
                    Press(f, "BtnOk")
                End Sub,
                  Sub(f)
                      msgText = C(Of Label)(f, "lblmsg").Text
                      Press(f, "BtnOk")
                  End Sub)
        Assert.Equal("Text not Found!!", msgText)
        Assert.Equal(-1, cmb.SelectedIndex)
    End Sub

    <Fact>
    Public Sub SearchInGrid_MovesTheCurrentCell()
        Dim g As New DataGridView With {.AllowUserToAddRows = False}
        g.DataSource = Items("Alpha", "Beta", "Gamma")
        Dim host = Shown(g)
        Try
            Answering(Sub() SearchInGrid(g), Sub(f)
                    ' "gam" moves the current cell to Gamma's row 2, in column 0, the name column.
                    C(Of TextBox)(f, "txt1").Text = "gam"
                    Press(f, "BtnFind")
                    Press(f, "BtnClose")
                End Sub)
            Assert.Equal({2, 0}, {g.CurrentCell.RowIndex, g.CurrentCell.ColumnIndex})
        Finally
            host.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ShowGridColumnsSelection_HidesUncheckedColumns()
        Dim g As New DataGridView
        For Each h In {"A", "B", "C"}
            ' Each column is tagged "Selection"; unchecking code 1 hides the second column, B, so
            ' the codes follow column positions from 0.
            g.Columns.Add(New DataGridViewTextBoxColumn With {.HeaderText = h, .Tag = "Selection"})
        Next
        Dim uncheck As Action(Of Form) = Sub(f)
                    Dim l = C(Of CheckedListX2)(f, "List1")
                    l.SetItemChecked(l.GetItemIndexByCodex(1), False)
                    Press(f, "btnsave")
                      End Sub
        Answering(Sub() ShowGridColumnsSelection(g), uncheck)
        Assert.Equal({True, False, True}, g.Columns.Cast(Of DataGridViewColumn).Select(Function(x) x.Visible).ToArray())

        Dim r As New Telerik.WinControls.UI.RadGridView
        For Each h In {"A", "B", "C"}
            Dim col As New Telerik.WinControls.UI.GridViewTextBoxColumn(h) With {.HeaderText = h}
            ' The Telerik column gets the same tag through ColumnProperties.TagProperty.
            col.SetValue(ColumnProperties.TagProperty, "Selection")
            r.Columns.Add(col)
        Next
        Answering(Sub() ShowGridColumnsSelection(r), uncheck)
        Assert.False(r.Columns(1).IsVisible)
        Assert.True(r.Columns(0).IsVisible AndAlso r.Columns(2).IsVisible)
    End Sub

    <Fact>
    Public Sub FrmChangeFont_PlusAndMinusResizeTheGridFont()
        Dim r As New Telerik.WinControls.UI.RadGridView With {.Font = New Font("Tahoma", 10)}
        Dim afterPlus As Single
        Using frm As New FrmChangeFont(r)
            ' Button1 enlarges the font by one point, 10 to 11, and each btnminus shrinks it by
            ' one, leaving 9; cancel does not undo the change.
            Answering(Sub() frm.ShowDialog(), Sub(f)
                    Press(f, "Button1")
                    afterPlus = r.Font.Size
                    Press(f, "btnminus")
                    Press(f, "btnminus")
                    Press(f, "btncancel")
                End Sub)
        End Using
        Assert.Equal(11.0F, afterPlus)
        Assert.Equal(9.0F, r.Font.Size)
    End Sub

    <Fact>
    Public Sub ListControls_LoadCodesLockAndCheckAll()
        Dim t = Items("Alpha", "Beta", "O'Neil")
        Dim l As New ListX2 With {.SelectionMode = SelectionMode.MultiSimple}
        ' The filter "serial > 1" keeps Beta and O'Neil.
        l.LoadData(t.DefaultView, "serial > 1")
        Assert.Equal(2, l.Items.Count)
        l.LockOnKey(3)
        Assert.Equal(3, l.GetCodex)
        l.SetSelected(0, True)
        ' Codes start with a 0 entry followed by the selected codes: index 0 is Beta, code 2, and
        ' LockOnKey had selected code 3.
        Assert.Equal("0,2,3", l.GetCheckedCodes)
        ' Names come quoted for SQL after an empty first entry, with the apostrophe in O'Neil
        ' doubled.
        Assert.Equal("'','Beta','O''Neil'", l.GetCheckedNames)

        Dim cl As New CheckedListX2
        cl.LoadData(t.DefaultView)
        cl.CheckAll()
        ' The checked list leads its codes with -999 instead of 0.
        Assert.Equal("-999,1,2,3", cl.GetCheckedCodes)
        Assert.Equal(3, cl.GetListTable.Rows.Count)
        cl.UnCheckAll()
        ' Index 1 is Beta, so the checked integer list holds 2.
        cl.SetItemChecked(1, True)
        Assert.Equal({2}, cl.GetSelectedIntegerList.ToArray())

        Dim cb As New ComboX2
        ' "All" with code 0 comes first, so three items make four.
        cb.LoadData(t.DefaultView, "All", 0)
        Assert.Equal(4, cb.Items.Count)
        cb.LockOnKey(2)
        Assert.Equal({"Beta", "2"}, {cb.Text, CStr(cb.GetCodex)})
        ' ClearAll empties the items and marks the list as not loaded.
        cb.ClearAll()
        Assert.Equal(0, cb.Items.Count)
        Assert.False(cb.IsListLoaded)
    End Sub

    <Fact>
    Public Sub ZallevexGrid_ColumnStyles()
        Dim g As New ZallevexGrid
        ' The style is mapped to "t", the name the grid's source table must carry.
        g.NewStyle("t")
        g.AddNewColumnStyle(New DataGridTextBoxColumn, "name", "Name", 120, True)
        g.FormatLastColumn("N2")
        g.AddNewColumnStyle(New ZallevexBoolColumn, "flag", "Flag", 40)
        g.AddNewColumnStyle(New RustemSoft.DataGridColumns.DataGridDateTimePicker, "day", "Day", 80)
        g.AddNewColumnStyle(New RustemSoft.DataGridColumns.DataGridMemoColumn, "memo", "Memo", 80)
        g.AddNewColumnStyle(New ZallevexColorColumn, "color", "Color", 30)
        g.AddNewColumnStyle(New RustemSoft.DataGridColumns.DataGridXPButtonColumn, "go", "Go", 50)
        Dim cols = g.TableStyles(0).GridColumnStyles
        ' Six columns were styled and StyleNo is 5, the index of the last one.
        Assert.Equal(5, CInt(g.StyleNo))
        Assert.Equal("t", g.TableStyles(0).MappingName)
        ' The True argument made the name column read-only, and FormatLastColumn put N2 on that
        ' same column.
        Assert.True(cols(0).ReadOnly AndAlso cols(0).Width = 120 AndAlso cols(0).HeaderText = "Name")
        Assert.Equal("N2", DirectCast(cols(0), DataGridTextBoxColumn).Format)
        Dim b = DirectCast(cols(1), ZallevexBoolColumn)
        ' The bool column stores 1 for true and 0 for false and allows no null state.
        Assert.Equal({1, 0}, {CInt(b.TrueValue), CInt(b.FalseValue)})
        Assert.False(b.AllowNull)
        ' The button column shows its header text, Go, as its null text.
        Assert.Equal("Go", cols(5).NullText)
        Assert.True(g.RemoveColumn("memo"))
        ' Six styles less memo leave five.
        Assert.Equal(5, cols.Count)
        ' After a removal the next column is still the last one styled.
        g.AddNewColumnStyle(New DataGridTextBoxColumn, "note", "Note", 60)
        g.CenterLastColumn()
        Assert.Equal(HorizontalAlignment.Center, cols(5).Alignment)
    End Sub

    <Fact>
    Public Sub ZallevexGrid_F3FindsAndEnterMovesOn()
        Dim t = Items("Alpha", "Beta", "Gamma")
        t.TableName = "t"
        Dim g As New KeyGrid
        g.NewStyle("t")
        g.AddNewColumnStyle(New DataGridTextBoxColumn, "name", "Name", 100)
        g.AddNewColumnStyle(New DataGridTextBoxColumn, "serial", "No", 50)
        ' The table is named "t" above so the style mapped to "t" applies to it.
        g.DataSource = t.DefaultView
        Dim host = Shown(g)
        Try
            ' F3 opens the search box; "bet" puts the current cell on Beta, row 1, column 0.
            Answering(Sub() g.Key(Keys.F3), Sub(f)
                    C(Of TextBox)(f, "txt1").Text = "bet"
                    Press(f, "BtnOk")
                End Sub)
            Assert.Equal({1, 0}, {g.CurrentCell.RowNumber, g.CurrentCell.ColumnNumber})
            Dim entered As String = ""
            ' EnterPressed passes the current row and column, and Key(Enter) returns True because
            ' the grid handled it.
            AddHandler g.EnterPressed, Sub(r, col) entered = r & "," & col
            Assert.True(g.Key(Keys.Enter))
            Assert.Equal("1,0", entered)
        Finally
            host.Close()
        End Try
    End Sub

    <Fact>
    Public Sub DateTimeAndMonthHelpers()
        ' Day numbers count from 1/1/2000 as 0, so 1/2/2000 is 1, and getdate turns a number back
        ' into its date.
        Assert.Equal(1, getdatex(#1/2/2000#))
        Assert.Equal(#7/15/2023#, getdate(getdatex(#7/15/2023#)))
        Assert.Equal({getdatex(#2/1/2024#), getdatex(#2/29/2024#)}, {GetFirstDay(2, 2024), GetLastDay(2, 2024)})
        ' Time numbers are minutes since midnight: 13:45 is 13×60+45 = 825, and GetTime puts that
        ' minute on 1/1/2000.
        Assert.Equal(825, GetTimex(#1/1/2000 1:45:00 PM#))
        Assert.Equal("13:45:00 1/1/2000", GetTime(825))
        ' FlatMinute counts minutes from midnight of 1/1/2000: 1440 for the first day plus 10
        ' gives 1450.
        Assert.Equal(1450, FlatMinute(#1/2/2000 12:10:00 AM#))
        Assert.Equal(#1/2/2000 12:10:00 AM#, DeflatMinute(1450))
        Assert.Equal("Wednesday", GetWeekDayName(#3/6/2024#))
        Assert.Equal("March", GetMonth(3))
        ' GetMonth works both ways: a number gives the English name under Lang English, and the
        ' Arabic name gives back 3.
        Assert.Equal(3, CInt(GetMonth("مارس")))
        Startx = getdatex(#1/5/2024#) : Endx = getdatex(#1/9/2024#)
        Assert.Equal(" from : 1/5/2024 to : 1/9/2024", GetCustomDateStr(Languages.English))
        Dim m As New Monthes
        Assert.Equal(12, m.GetCodex("December"))
        Assert.Equal(2, m.GetCodex("February"))
        Assert.Equal("March", m.GetName(3))
        Assert.Equal(12, m.ExposeData.Rows.Count)
        Dim counter As New GridStyleCounter
        Assert.Equal(0, counter.Count)
        ' Each read of index returns the current count and then adds one, so three reads give 0,
        ' 1, 2 and leave Count at 3.
        Assert.Equal({0, 1, 2}, {counter.index, counter.index, counter.index})
        Assert.Equal(3, counter.Count)
    End Sub

    <Fact>
    Public Sub XmlSettings_WriteKeepsOtherKeys_AndReplacesTheValue()
        Dim file = Path.Combine(NewFolder("xml"), "Settings.xml")
        ' Dark is replaced by Light while Size keeps 12.
        WriteXML(file, "Theme", "Dark")
        WriteXML(file, "Size", "12")
        WriteXML(file, "Theme", "Light")
        Assert.Equal("Light", ReadXML(file, "Theme"))
        Assert.Equal("12", ReadXML(file, "Size"))
    End Sub

    <Fact>
    Public Sub DataTableHelpers()
        Dim t = Items("Alpha", "Beta", "Gamma")
        Assert.Equal("Beta", GetDataBySerial(2, t))
        ' With both column names given, the lookup searches serial and returns name.
        Assert.Equal("Gamma", GetDataBySerial(3, t, "serial", "name"))
        Assert.Equal({"Beta", "2"}, GetDataBySerial(2, t, New List(Of String) From {"name", "serial"}).ToArray())
        ' The name lookup ignores case: "gamma" finds serial 3.
        Assert.Equal(3, GetSerialByName("gamma", t))
        ' Only Beta and Gamma pass the filter: 2 + 3 = 5.
        Assert.Equal(5D, GetColumnTotal(t, "serial", "serial > 1"))
        Dim copy = CloneDataRow(t.Rows(0))
        ' The copy is detached from the table yet keeps the row's values.
        Assert.Equal(DataRowState.Detached, copy.RowState)
        Assert.Equal("Alpha", copy("name"))
        t.Rows.Add("Alpha", 9)
        ' The duplicate Alpha added above collapses, leaving three names.
        Assert.Equal({"Alpha", "Beta", "Gamma"}, GetUniqueTable(t, "name").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray())
        Assert.Equal("1,2,3", GetListOfIntegersForSQL(New List(Of Integer) From {1, 2, 3}))
        ' % becomes [%], [ becomes [[] and ] becomes []], and the apostrophe is doubled.
        Assert.Equal("50[%] O''N[[]1[]]", EscapeSpecialCharacters("50% O'N[1]"))
        ' The ListItem's value "7" becomes serial 7 in the new table.
        Dim fromList = GetDataTableFrom(New List(Of ListItem) From {New ListItem("x", "7")})
        Assert.Equal(7, fromList.Rows(0)("serial"))

        Dim n As New DataTable
        n.Columns.Add("i", GetType(Integer)) : n.Columns.Add("s", GetType(String)) : n.Columns.Add("b", GetType(Boolean)) : n.Columns.Add("d", GetType(String))
        n.Rows.Add(DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value)
        ' Integers become 0, strings "" and booleans False, with the decimal option left unset;
        ' with the last argument True the row is left Unchanged.
        FormatDataTableToAvoidNulls(n, New OptionalInteger(True, 0), New OptionalDecimal(), New OptionalString(True, ""), New OptionalBoolean(True, False), True)
        Assert.Equal(New Object() {0, "", False, ""}, n.Rows(0).ItemArray)
        Assert.Equal(DataRowState.Unchanged, n.Rows(0).RowState)
        n.Rows(0)("i") = DBNull.Value
        n.Rows(0)("s") = getdatex(#1/5/2024#).ToString
        ' TerminateDBNulls turns the new null back to 0.
        TerminateDBNulls(n, True)
        Assert.Equal(0, n.Rows(0)("i"))
        ' The day number in s is written as a date into column 3, d: 1/5/2024 under en-US.
        ShapeDateColumns_WithinDataTable(n, "s", 3)
        Assert.Equal("1/5/2024", n.Rows(0)("d"))
    End Sub

    <Fact>
    Public Sub FileAndTextHelpers()
        Dim dir = NewFolder("files")
        Dim src = Path.Combine(dir, "a.bin")
        File.WriteAllBytes(src, {1, 2, 3, 4})
        Assert.Equal(New Byte() {1, 2, 3, 4}, GetBytesArrayFromFile(src))
        Dim mem = GetMemStreamFromFile(src)
        ' The stream comes back rewound to position 0.
        Assert.Equal(0L, mem.Position)
        File.WriteAllBytes(Path.Combine(dir, "b.bin"), {7, 7, 7, 7, 7, 7})
        ' The six-byte file is overwritten with the stream's four bytes, leaving nothing of the
        ' old content.
        WriteMemoryStreamToFile(mem, Path.Combine(dir, "b.bin"))
        Assert.Equal(New Byte() {1, 2, 3, 4}, File.ReadAllBytes(Path.Combine(dir, "b.bin")))
        Assert.True(SaveSQLImageTypeToFile({9, 9}, Path.Combine(dir, "c.bin")))
        ' a.bin, b.bin and c.bin make 3.
        Assert.Equal(3L, CountFiles(dir))
        Assert.Equal("c.txt", StripFileName("C:\a\b\c.txt"))
        ' "/" becomes a space, "|" a dash and "*" an x.
        Assert.Equal("a b-cxx", GetValidFileName_TobeSavedOnDesk("a/b|c*x"))

        Assert.Equal("cba", InverseStr("abc"))
        ' <br/> becomes a line break, &amp; an ampersand and &nbsp; a space, while the other tags
        ' are dropped.
        Assert.Equal("Hi" & Environment.NewLine & "there & you", StripText_From_HTML("<p>Hi<br/>there &amp;&nbsp;you</p>"))
        Assert.Equal("a@b.com", ExtractEmailFromZallevexTag("a@b.com|Ali"))
        ' "*" becomes "%", and a pattern without one gets "%" added at the end.
        Assert.Equal({"ab%c", "ab%"}, {GetSearchBattern("ab*c"), GetSearchBattern("ab")})
        ' FormatXML puts child elements on new lines indented by the given two spaces.
        Assert.Contains(Environment.NewLine & "  <b>1</b>", XML_Shared_Code.FormatXML("<a><b>1</b></a>", 2))
    End Sub

    <Fact>
    Public Sub StartUp_StartsTheLog_AndLogErrorAppends()
        Dim logFile = Application.StartupPath & "\DalmeRix.log"
        ' StartUp writes the opening line of DalmeRix.log and creates DbTrace.log beside it;
        ' LogError then appends to the log.
        StartUp()
        Dim note = "test note " & Guid.NewGuid().ToString("N")
        LogError(note)
        Dim text = File.ReadAllText(logFile)
        Assert.StartsWith("Starting Zallevex Library Module on:", text)
        Assert.Contains(note, text)
        Assert.True(File.Exists(Application.StartupPath & "\DbTrace.log"))
    End Sub

    ' ---- rules the jobs rest on ----

    <Fact>
    Public Sub Dialogs_CancelAndMissingChoiceBranches()
        Dim ok As Boolean = True
        Answering(Sub() ok = Get2Date(), Sub(f) Press(f, "BtnCancel"))
        Assert.False(ok)
        ' Cancel returns False and clears DateStr.
        Assert.Equal("", DateStr)

        ' FrmSelect: nothing selected, Save does nothing; several selected give "0,a,b".
        Dim stillOpen As Boolean
        ok = True
        Answering(Sub() ok = GetUserSelection(Items("Alpha", "Beta")), Sub(f)
                    Press(f, "btnsave")
                    stillOpen = f.Visible
                    Press(f, "btncancel")
                End Sub)
        ' Save with nothing selected leaves the window open, and after cancel the result is False.
        Assert.True(stillOpen)
        Assert.False(ok)
        Answering(Sub() ok = GetUserSelection(Items("Alpha", "Beta", "Gamma"), True), Sub(f)
                    Dim l = C(Of Telerik.WinControls.UI.RadListControl)(f, "RadList1")
                    l.SetSelected(0, True) : l.SetSelected(2, True)
                    Press(f, "btnsave")
                End Sub)
        Assert.True(ok)
        ' With multi-select the serials of the picked rows follow a leading 0: Alpha and Gamma
        ' give "0,1,3".
        Assert.Equal("0,1,3", UserStr)

        Dim all As New List(Of Integer)
        ' The last argument True preselects every item, so Save alone returns all three serials.
        Answering(Sub() ok = GetListOfUserSelection(Items("A", "B", "C").DefaultView, "", all, True), Sub(f) Press(f, "btnsave"))
        Assert.Equal({1, 2, 3}, all.OrderBy(Function(x) x).ToArray())
    End Sub

    <Fact>
    Public Sub ListControls_NotFoundAndFilterRules()
        Dim t = Items("Alpha", "Beta")
        ' The view's own filter is restored after loading, while the load itself uses "serial > 0"
        ' and lists both rows.
        t.DefaultView.RowFilter = "serial = 1"
        Dim l As New ListX2
        l.LoadData(t.DefaultView, "serial > 0")
        Assert.Equal(2, l.Items.Count)
        Assert.Equal("serial = 1", t.DefaultView.RowFilter)
        t.Rows.Add(DBNull.Value, 3)   ' a row that cannot be listed still leaves the filter as it was
        l.LoadData(t.DefaultView, "serial > 0")
        Assert.Equal("serial = 1", t.DefaultView.RowFilter)
        t.Rows.RemoveAt(2)
        l.LockOnKey(2)
        ' An unknown key clears the selection: index -1, code 0 and only the leading "0" in the
        ' codes.
        l.LockOnKey(77)
        Assert.Equal(-1, l.SelectedIndex)
        Assert.Equal(0, l.GetCodex)
        Assert.Equal("0", l.GetCheckedCodes)
        Assert.Equal(-1, l.GetItemIndexByCodex(77))

        Dim cl As New CheckedListX2
        cl.LoadData(Items("Alpha", "Beta").DefaultView)
        cl.LockOnKey(2)
        cl.LockOnKey(77)
        ' The checked list keeps its earlier selection on an unknown key, and with nothing checked
        ' its codes are just "-999".
        Assert.Equal(1, cl.SelectedIndex)
        Assert.Equal("-999", cl.GetCheckedCodes)
        ' An index past the end gives code 0.
        Assert.Equal(0, cl.GetCodex(9))
    End Sub

    <Fact>
    Public Sub NumberBoxes_ClampAndRejectText()
        ' Text above the maximum reads as 10, and text below the minimum as 2.
        Dim n As New LongX With {.MaxValue = 10, .MinValue = 2, .Text = "25"}
        Assert.Equal(10L, n.Value)
        n.Text = "1"
        Assert.Equal(2L, n.Value)
        n.Text = "abc"
        ' After Validate the invalid text gives way to 2, the minimum.
        n.Validate()
        Assert.Equal("2", n.Text)
        Dim d As New DecimalX With {.MaxValue = 5D, .Text = "7.5"}
        Assert.Equal(5D, d.Value)
        ' A DecimalX shows two decimals by default, and Precesion 0 drops them.
        Assert.Equal("5.00", d.Text)
        d.Precesion = 0
        Assert.Equal("5", d.Text)
        d.Text = "x"
        d.Validate()
        ' The invalid text gives way to 0, as this box has no minimum.
        Assert.Equal("0", d.Text)

        ' A minimum alone sets no maximum.
        Assert.Equal(25L, New LongX With {.MinValue = 2, .Text = "25"}.Value)
        Assert.Equal(7.5D, New DecimalX With {.MinValue = 1D, .Text = "7.5"}.Value)
        ' A new number that shows as the same text is still the one kept.
        Dim kept As New DecimalX With {.Text = "1.239"}
        Assert.Equal(1.239D, kept.Value)
        ' 1.239 and 1.241 both show as 1.24 at two decimals, yet the value follows the new text.
        kept.Text = "1.241"
        Assert.Equal(1.241D, kept.Value)
        ' Numbers beyond the box's type read as 0.
        Assert.Equal(0L, New LongX With {.Text = "1e20"}.Value)
        Assert.Equal(0D, New DecimalX With {.Text = "1e30"}.Value)
    End Sub

    <Fact>
    Public Sub ZallevexGrid_NotFoundMessage_AndSearchNeedsStyles()
        Dim t = Items("Alpha")
        t.TableName = "t"
        Dim g As New KeyGrid
        g.DataSource = t.DefaultView
        Dim host = Shown(g)
        Try
            ' The form count before FindFast; the same count after it means no search window
            ' opened.
            Dim opened As Integer = Application.OpenForms.Count
            g.FindFast()   ' no column styles: no search window
            Assert.Equal(opened, Application.OpenForms.Count)
            g.NewStyle("t")
            g.AddNewColumnStyle(New DataGridTextBoxColumn, "name", "Name", 100)
            Dim msgText As String = ""
            ' With a column style the search opens; "zzz" finds nothing and the second handler
            ' answers the not-found message.
            Answering(Sub() g.FindFast(), Sub(f)
                    C(Of TextBox)(f, "txt1").Text = "zzz"
                    Press(f, "BtnOk")
                End Sub,
                      Sub(f)
                    msgText = C(Of Label)(f, "lblmsg").Text
                    Press(f, "BtnOk")
                      End Sub)
            Assert.Equal("Text not Found!!", msgText)
            ' RemoveColumn returns False for a name that has no style.
            Assert.False(g.RemoveColumn("nothere"))
        Finally
            host.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Helpers_ErrorPathsGiveEmptyResults()
        ' No password is built in: with no BackDoorPassword setting nothing passes.
        Assert.False(VerifyBackDoor("Scorpion"))
        Assert.False(VerifyBackDoor(""))
        Dim dir = NewFolder("errs")
        Dim missing = Path.Combine(dir, "none.xml")
        ' A missing file reads as "", and after Theme is written an absent key still reads as "".
        Assert.Equal("", ReadXML(missing, "Theme"))
        WriteXML(missing, "Theme", "Dark")
        Assert.Equal("", ReadXML(missing, "Other"))
        Dim empty = Path.Combine(dir, "empty.bin")
        File.WriteAllBytes(empty, New Byte() {})
        ' An empty file gives Nothing instead of an empty array.
        Assert.Null(GetBytesArrayFromFile(empty))
        ' Writing to a path that already holds a file returns False.
        Assert.False(SaveSQLImageTypeToFile({1}, empty))
        ' A folder that does not exist counts as -1.
        Assert.Equal(-1L, CountFiles(Path.Combine(dir, "nodir")))
        Dim t = Items("Alpha")
        ' A missing serial gives "", a missing name 0, and a filter with no matching rows totals
        ' 0.
        Assert.Equal("", GetDataBySerial(5, t))
        Assert.Equal(0, GetSerialByName("zzz", t))
        Assert.Equal(0D, GetColumnTotal(t, "serial", "serial > 10"))
        ' Unbalanced XML yields the fixed error text instead of formatted output.
        Assert.Equal("Error Formatting XML", XML_Shared_Code.FormatXML("<a>"))
        UserStr = "not a colour"
        ' Text in UserStr that names no colour gives Black.
        Assert.Equal(Color.Black, GetLastSelectedColor())
        Assert.Equal("", New Monthes().GetName(13))
        ' Month 13 gives "" from Monthes and "Bad Data" from GetMonth.
        Assert.Equal("Bad Data", GetMonth(13))
    End Sub
End Class

' The SQL-loaded lists and the SQL pick-list, against the SQL Server stand-in, on a table of their own.
<Collection("SqlServer")>
Public Class LibrarySqlTests
    Implements IDisposable

    ''' <summary>
    ''' The fixture shared by the SqlServer collection; xUnit runs the tests of one collection one
    ''' at a time, so lib_items is never used by two tests at once.
    ''' </summary>
    Private ReadOnly Sql As SqlServerFixture
    Private ReadOnly OldLang As Byte

    ''' <summary>
    ''' xUnit builds a new instance for each test, so lib_items is created with the same four rows
    ''' before each test and dropped after it.
    ''' </summary>
    Public Sub New(sql As SqlServerFixture)
        Me.Sql = sql
        OldLang = Lang
        Lang = Languages.English
        sql.Execute("create table lib_items (name nvarchar(50), serial int)")
        ' Row 3 has a NULL name, to show how each list control treats it.
        sql.Execute("insert into lib_items (name, serial) values ('Alpha', 1), ('Beta', 2), (NULL, 3), ('Gamma', 4)")
        ' The connection string the library's SQL-loading calls below use.
        SetCnString("Server=" & sql.ServerName & ";Database=t;User ID=" & SqlServerFixture.Login & ";Password=" & SqlServerFixture.Password)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Sql.Execute("drop table lib_items")
        Lang = OldLang
    End Sub

    <Fact>
    Public Sub ListsAndPickList_LoadFromSql()
        Dim l As New ListX2
        l.LoadData("select name, serial from lib_items order by serial")
        Assert.Equal(3, l.Items.Count)   ' the NULL name is skipped
        ' Serial 4 is Gamma.
        l.LockOnKey(4)
        Assert.Equal("Gamma", l.Text)

        Dim cl As New CheckedListX2
        cl.LoadData("select name, serial from lib_items order by serial")
        cl.CheckAll()
        Assert.Equal("-999,1,2,3,4", cl.GetCheckedCodes)   ' the NULL name is kept

        Dim ok As Boolean
        ' The query leaves out the NULL name, so index 1 is Beta, serial 2.
        Answering(Sub() ok = GetUserSelection("select name, serial from lib_items where name is not null order by serial"),
                  Sub(f)
                      LibraryTests.C(Of Telerik.WinControls.UI.RadListControl)(f, "RadList1").SelectedIndex = 1
                      LibraryTests.Press(f, "btnsave")
                  End Sub)
        Assert.True(ok)
        Assert.Equal(2, Startx)
        Assert.Equal("Beta", UserStr)
    End Sub

    <Fact>
    Public Sub SqlLists_FirstItemAndBadSql()
        Dim l As New ListX2
        ' "All" is listed first, followed by the two rows below serial 3.
        l.LoadData("select name, serial from lib_items where serial < 3 order by serial", "All", 0)
        Assert.Equal({"All", "Alpha", "Beta"}, l.Items.Cast(Of ListItem).Select(Function(i) i.MyText).ToArray())
        ' A query that fails to run leaves the list empty.
        l.LoadData("select nothing from nowhere")
        Assert.Equal(0, l.Items.Count)
    End Sub
End Class
