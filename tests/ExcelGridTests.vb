Imports System.Data.SqlClient
Imports System.IO.Compression
Imports System.Text.RegularExpressions
Imports System.Drawing
Imports DalmeRix
Imports Telerik.WinControls.UI

' The library's Excel jobs (import, export of tables and grids), Telerik grid helpers, grid events,
' grid layout files, the differential cache and the identity-aware command builder.
<Collection("SqlServer")>
Public Class ExcelGridTests
    Implements IDisposable
    ''' <summary>
    ''' Shared SQL Server fixture from the "SqlServer" collection; the database tests create their
    ''' tables and run statements through its Execute and get the connection string from it.
    ''' </summary>
    Private ReadOnly Sql As SqlServerFixture
    ''' <summary>
    ''' Folder for the workbooks and exports this class writes; it is set from NewFolder when each
    ''' test instance is created.
    ''' </summary>
    Private ReadOnly Dir As String = NewFolder("excelgrid")
    ''' <summary>
    ''' Every form opened through Shown is added here so that Dispose can close and dispose it after
    ''' the test, whether the test passed or failed.
    ''' </summary>
    Private ReadOnly Forms As New List(Of Form)

    ''' <summary>
    ''' Field initializers run before the constructor body, so this captures the caller's culture
    ''' before the constructor replaces it. Dispose puts it back.
    ''' </summary>
    Private ReadOnly Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture

    Public Sub New(sql As SqlServerFixture)
        Me.Sql = sql
        ' Exported cells, the strings built by Cells and Names, and IsNumeric in Sheet all format
        ' or parse decimals with the current culture. The invariant culture keeps values such as
        ' 3.5 as "3.5" on any machine.
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
    End Sub

    ''' <summary>
    ''' xUnit creates a new instance for each test and disposes it afterwards, so the culture and
    ''' the forms are reset per test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Threading.Thread.CurrentThread.CurrentCulture = Culture
        For Each f In Forms
            f.Close() : f.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' The form is named "FrmItems" because the layout files key each grid by form and grid name
    ''' (the test reads table "FrmItems.Data1"). Showing the form gives the controls handles and a
    ''' binding context, so bound grids create their columns before the tests look them up.
    ''' </summary>
    Private Function Shown(ParamArray controls() As Control) As Form
        Dim f As New Form With {.Name = "FrmItems", .Width = 900, .Height = 600}
        f.Controls.AddRange(controls)
        f.Show()
        Forms.Add(f)
        Return f
    End Function

    ''' <summary>
    ''' The rows are added out of serial order (3, 1, 2) so that output which is sorted can be told
    ''' apart from insertion order. For example, sorting by name gives Apple, Banana, Cherry, while
    ''' table order gives Cherry, Apple, Banana.
    ''' </summary>
    Private Shared Function Items() As DataTable
        Dim t As New DataTable
        t.Columns.Add("serial", GetType(Integer)) : t.Columns.Add("name") : t.Columns.Add("amount", GetType(Decimal))
        t.Rows.Add(3, "Cherry", 3.5D) : t.Rows.Add(1, "Apple", 1.25D) : t.Rows.Add(2, "Banana", 2D)
        Return t
    End Function

    ''' <summary>
    ''' Joins cells with "|" and rows with ";", in table order. The two-column table from the Prices
    ''' sheet gives "Apple|1.5;Pear|2;Plum|7".
    ''' </summary>
    Private Shared Function Cells(t As DataTable) As String
        Return String.Join(";", t.Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
    End Function

    ' A minimal .xlsx: two sheets, text as inline strings, numbers as values.
    Private Shared Sub WriteXlsx(file As String)
        ' Relationships namespace, used both as the r: prefix in the workbook and as the prefix of
        ' each relationship type.
        Const Rel = "http://schemas.openxmlformats.org/officeDocument/2006/relationships"
        ' The archive is disposed before the file stream, in reverse order of the Using list, so
        ' the zip directory is written while the file is still open.
        Using fs As New FileStream(file, FileMode.Create), z As New ZipArchive(fs, ZipArchiveMode.Create)
            ' Writes one package part. Disposing the writer flushes and closes the entry's stream,
            ' which has to happen before the next entry is created, because a zip being created
            ' accepts only one open entry at a time.
            Dim put = Sub(name As String, xml As String)
                          Using w As New StreamWriter(z.CreateEntry(name).Open())
                              w.Write("<?xml version=""1.0""?>" & xml)
                          End Using
                      End Sub
            ' Shared prefix of the content types for the workbook and worksheet parts.
            Dim ct = "application/vnd.openxmlformats-officedocument.spreadsheetml."
            ' Defaults for .rels and .xml parts, plus overrides for the workbook part and both
            ' worksheet parts.
            put("[Content_Types].xml", "<Types xmlns=""http://schemas.openxmlformats.org/package/2006/content-types""><Default Extension=""rels"" ContentType=""application/vnd.openxmlformats-package.relationships+xml""/><Default Extension=""xml"" ContentType=""application/xml""/>" &
                "<Override PartName=""/xl/workbook.xml"" ContentType=""" & ct & "sheet.main+xml""/><Override PartName=""/xl/worksheets/sheet1.xml"" ContentType=""" & ct & "worksheet+xml""/><Override PartName=""/xl/worksheets/sheet2.xml"" ContentType=""" & ct & "worksheet+xml""/></Types>")
            ' Package-level relationship that points readers to the workbook part.
            put("_rels/.rels", "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""" & Rel & "/officeDocument"" Target=""xl/workbook.xml""/></Relationships>")
            ' Sheet order here is Items, then Prices. GetSheetsNamesList is expected to return
            ' this order, and a request for an unknown sheet falls back to Items.
            put("xl/workbook.xml", "<workbook xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main"" xmlns:r=""" & Rel & """><sheets><sheet name=""Items"" sheetId=""1"" r:id=""rId1""/><sheet name=""Prices"" sheetId=""2"" r:id=""rId2""/></sheets></workbook>")
            ' rId1 maps to sheet1 and rId2 to sheet2, so Items is sheet1.xml and Prices is
            ' sheet2.xml.
            put("xl/_rels/workbook.xml.rels", "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""" & Rel & "/worksheet"" Target=""worksheets/sheet1.xml""/><Relationship Id=""rId2"" Type=""" & Rel & "/worksheet"" Target=""worksheets/sheet2.xml""/></Relationships>")
            ' Items holds a name/qty header and two data rows; Prices holds an item/price header
            ' and three data rows.
            put("xl/worksheets/sheet1.xml", Sheet({"name", "qty"}, {"Apple", "3"}, {"Pear", "5"}))
            put("xl/worksheets/sheet2.xml", Sheet({"item", "price"}, {"Apple", "1.5"}, {"Pear", "2"}, {"Plum", "7"}))
        End Using
    End Sub

    ''' <summary>
    ''' Each inner array is one row. The row number is r + 1 and the cell letter is Chr(65 + c), so
    ''' only columns A to Z can be written. Header cells are always inline strings. A data cell that
    ''' IsNumeric accepts becomes a value cell, so "3" in the second row, second column becomes
    ''' &lt;c r="B2"&gt;&lt;v&gt;3&lt;/v&gt;&lt;/c&gt;. An empty string is not numeric and becomes
    ''' an inline string with empty text.
    ''' </summary>
    Private Shared Function Sheet(ParamArray rows()() As String) As String
        Dim sb As New System.Text.StringBuilder("<worksheet xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main""><sheetData>")
        For r = 0 To rows.Length - 1
            sb.Append("<row r=""" & (r + 1) & """>")
            For c = 0 To rows(r).Length - 1
                Dim v = rows(r)(c)
                sb.Append(If(r > 0 AndAlso IsNumeric(v), "<c r=""" & Chr(65 + c) & (r + 1) & """><v>" & v & "</v></c>",
                             "<c r=""" & Chr(65 + c) & (r + 1) & """ t=""inlineStr""><is><t>" & v & "</t></is></c>"))
            Next
            sb.Append("</row>")
        Next
        Return sb.Append("</sheetData></worksheet>").ToString()
    End Function

    ' ---------------------------------------------------------------- Excel import

    <Fact>
    Public Sub ImportsSheetsOfAWorkbookAsRawText()
        Dim xlsx = Path.Combine(Dir, "book.xlsx")
        WriteXlsx(xlsx)
        ' The call returns a status together with the sheet names, and the names come back in
        ' workbook order.
        Dim names = ExcelImporter.GetSheetsNamesList(xlsx)
        Assert.Equal(ExcelImporter.EnumResult.Success, names.EnumResults)
        Assert.Equal({"Items", "Prices"}, names.SheetsNamesList.ToArray())

        ' Header row as column names, from the sheet named.
        Dim withHeader As New DataTable
        ' The arguments are file, target table, header flag and sheet name. With the flag True,
        ' the first row supplies the column names and the remaining rows become data. Numeric
        ' cells come back as their text, so 1.5 reads as "1.5".
        Assert.Equal(ExcelImporter.EnumResult.Success, ExcelImporter.ImportRawFileToDataTable(xlsx, withHeader, True, "Prices"))
        Assert.Equal({"item", "price"}, withHeader.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
        Assert.Equal("Apple|1.5;Pear|2;Plum|7", Cells(withHeader))

        ' Without a header the caller's columns decide how many are read; the header row is data.
        Dim noHeader As New DataTable
        noHeader.Columns.Add("a")
        ' The table has one column, "a", so only column A is read and the qty column is dropped.
        ' Without a header, row 1 ("name") is the first data row, which gives "name;Apple;Pear".
        Assert.Equal(ExcelImporter.EnumResult.Success, ExcelImporter.ImportRawFileToDataTable(xlsx, noHeader, False, "Items"))
        Assert.Equal("name;Apple;Pear", Cells(noHeader))

        ' An unknown sheet name falls back to the first sheet.
        Dim unknown As New DataTable
        ' The status is not checked here; only the fallback to the Items sheet is.
        ExcelImporter.ImportRawFileToDataTable(xlsx, unknown, True, "Nope")
        Assert.Equal("Apple|3;Pear|5", Cells(unknown))
    End Sub

    <Fact>
    Public Sub ImportRefusesMissingWrongOrBrokenFiles()
        Dim txt = Path.Combine(Dir, "a.txt") : File.WriteAllText(txt, "x")
        Dim bad = Path.Combine(Dir, "bad.xlsx") : File.WriteAllText(bad, "not a workbook")
        Dim missing = Path.Combine(Dir, "none.xlsx")
        Dim t As New DataTable
        ' The checks run in this order: existence, then extension, then content. Each failure is
        ' reported as a distinct status instead of an exception.
        Assert.Equal(ExcelImporter.EnumResult.FileNotExists, ExcelImporter.ImportRawFileToDataTable(missing, t))
        Assert.Equal(ExcelImporter.EnumResult.WrongExtension, ExcelImporter.ImportRawFileToDataTable(txt, t))
        ' The file has an .xlsx name but plain text inside, so it passes the extension check and
        ' fails when parsed.
        Assert.Equal(ExcelImporter.EnumResult.Error_, ExcelImporter.ImportRawFileToDataTable(bad, t))
        Assert.Equal(ExcelImporter.EnumResult.FileNotExists, ExcelImporter.GetSheetsNamesList(missing).EnumResults)
        Assert.Equal(ExcelImporter.EnumResult.WrongExtension, ExcelImporter.GetSheetsNamesList(txt).EnumResults)
        Assert.Equal(ExcelImporter.EnumResult.Error_, ExcelImporter.GetSheetsNamesList(bad).EnumResults)

        ' The typed import (ACE OLE DB) checks the file first. Past these checks Mono's OleDb
        ' throws NotImplementedException, and again in the connection's finalizer, which ends
        ' the process: that path is not run here.
        Assert.Equal(ExcelImporter.EnumResult.FileNotExists, ExcelImporter.ImportFileToDataTable(missing, t))
        Assert.Equal(ExcelImporter.EnumResult.WrongExtension, ExcelImporter.ImportFileToDataTable(txt, t))
        ' FileShare.None keeps any other open of the file from succeeding until End Using. The
        ' typed import reports this as FileOpened rather than Error_.
        Using held As New FileStream(bad, FileMode.Open, FileAccess.Read, FileShare.None)
            Assert.Equal(ExcelImporter.EnumResult.FileOpened, ExcelImporter.ImportFileToDataTable(bad, t))
        End Using
    End Sub

    ' ---------------------------------------------------------------- Excel export

    ' Loads the file as XML and selects xpath, "ss" being the SpreadsheetML namespace.
    Private Shared Function SelectSpreadsheet(path_ As String, xpath As String) As Xml.XmlNodeList
        ' Loading the export as XML also checks that the file is well formed. This matters for the
        ' name containing "&" and "<", which only reads back unchanged if the exporter escaped it.
        Dim doc As New Xml.XmlDocument
        doc.Load(path_)
        ' XPath 1.0 has no default namespace, so the SpreadsheetML elements can only be matched
        ' through a registered prefix; unprefixed names would select nothing.
        Dim ns As New Xml.XmlNamespaceManager(doc.NameTable)
        ns.AddNamespace("ss", "urn:schemas-microsoft-com:office:spreadsheet")
        Return doc.SelectNodes(xpath, ns)
    End Function

    ' The file's cells, read back as SpreadsheetML.
    Private Shared Function DataCells(path_ As String) As String
        ' Takes every ss:Data node in document order, so the header row comes first and then each
        ' row's cells left to right.
        Return String.Join("|", SelectSpreadsheet(path_, "//ss:Data").Cast(Of Xml.XmlNode).Select(Function(n) n.InnerText))
    End Function

    <Fact>
    Public Sub ExportsTableAndGridToSpreadsheetML()
        Dim t = Items()
        ' The ampersand and angle brackets show whether the exporter escapes text, as read back
        ' through DataCells.
        t.Rows(0)("name") = "Salt & Pepper <large>"
        Dim xml = Path.Combine(Dir, "table.xml")
        ' ExportToExcel returns True when the file is written and False when it cannot be, as the
        ' final assert of this test shows.
        Assert.True(ExportToExcel(t, xml))
        Assert.Equal("serial|name|amount|3|Salt & Pepper <large>|3.5|1|Apple|1.25|2|Banana|2", DataCells(xml))
        ' Four rows means one header row plus three data rows. The regex counts the literal text
        ' "<ss:Row", so this depends on the exporter writing the ss prefix.
        Assert.Equal(4, Regex.Matches(File.ReadAllText(xml), "<ss:Row").Count)

        ' From a grid: visible columns only, as shown, right-to-left for Arabic.
        Dim g As New DataGridView With {.AllowUserToAddRows = False}
        Shown(g)
        ' The grid is bound to the same modified table, so its first row is the renamed Cherry
        ' row.
        g.DataSource = t
        g.Columns("amount").Visible = False
        Dim gx = Path.Combine(Dir, "grid.xml")
        Assert.True(ExportToExcel(g, gx, Languages.Arabic))
        ' The hidden amount column is missing from both the header and the data rows, and the rows
        ' keep the grid's order.
        Assert.Equal("serial|name|3|Salt & Pepper <large>|1|Apple|2|Banana", DataCells(gx))
        ' With Languages.Arabic, the exporter marks the worksheet right-to-left.
        Assert.Contains("ss:RightToLeft=""1""", File.ReadAllText(gx))

        ' The exporter does not create missing directories; it returns False instead of throwing.
        Assert.False(ExportToExcel(t, Path.Combine(Dir, "no", "such", "dir.xml")))
    End Sub

    <Fact>
    Public Sub ExportsRadGridWithTitleRow()
        Dim g As New RadGridView
        Shown(g)
        g.DataSource = Items()
        Dim xls = Path.Combine(Dir, "rad.xls")
        ' The third argument is a title that the exporter writes as its own row above the column
        ' headers.
        Assert.True(New RadGridToExcelExporter_Class().ExportRadGridToExcel(g, xls, "Price List"))
        Dim rows = SelectSpreadsheet(xls, "//ss:Worksheet[1]/ss:Table/ss:Row")
        ' Five rows in the first worksheet: the title, the header and three data rows in table
        ' order.
        Assert.Equal(5, rows.Count)
        Assert.Equal("Price List", rows(0).InnerText)
        ' The title row gets an explicit height of 48, unlike the other rows.
        Assert.Equal("48", rows(0).Attributes("ss:Height").Value)
        ' The title text is itself a Data cell, so it leads the list ahead of the column headers.
        Assert.Equal("Price List|serial|name|amount|3|Cherry|3.5|1|Apple|1.25|2|Banana|2", DataCells(xls))

        ' As with ExportToExcel, a path whose folder does not exist gives False rather than an
        ' exception.
        Assert.False(New RadGridToExcelExporter_Class().ExportRadGridToExcel(g, Path.Combine(Dir, "no", "dir.xls"), "x"))
    End Sub

    ' ---------------------------------------------------------------- Telerik grid helpers

    <Fact>
    Public Sub ListAndComboHelpersFillReadAndSelect()
        Dim t = Items()
        Dim lst As New RadListControl, dd As New RadDropDownList, mc As New RadMultiColumnComboBox
        Shown(lst, dd, mc)

        ' Sorted by name, with a first item, filtered, preselected by codex.
        LoadData_Telerik(lst, t, "serial < 3", New OptionalParameters.OptionalString(True, "(all)"), New OptionalParameters.OptionalInteger(True, 0), 2)
        ' The filter "serial < 3" removes Cherry. The first-item parameters add "(all)" with value
        ' 0 at the top, and the remaining items are sorted by name. The final argument, 2,
        ' preselects Banana.
        Assert.Equal("(all)=0,Apple=1,Banana=2", String.Join(",", lst.Items.Select(Function(i) i.Text & "=" & i.Value.ToString)))
        ' GetCodex reads the selected item's value as an integer and GetText reads its text.
        Assert.Equal(2, GetCodex(lst)) : Assert.Equal("Banana", GetText(lst))
        ' LockOnKey selects the item whose value is 1, which is Apple.
        LockOnKey(lst, 1)
        Assert.Equal("Apple", GetText(lst))
        UnSelectAll(lst)
        ' With nothing selected, both getters return the default the caller passes in.
        Assert.Equal(-9, GetCodex(lst, -9)) : Assert.Equal("none", GetText(lst, "none"))
        ' The value "12abc" is not a plain number, yet the next assert expects GetCodex to give
        ' 12. With True, the new item becomes the selection.
        AddRadItem(lst, "Extra", "12abc", True)
        Assert.Equal(12, GetCodex(lst)) : Assert.Equal("Extra", GetText(lst))

        ' A view keeps its own order and filter.
        LoadData_Telerik(lst, New DataView(t, "amount > 1.5", "serial DESC", DataViewRowState.CurrentRows), "", Nothing, Nothing, 2)
        ' A DataView is used as it is: its filter keeps Cherry (3.5) and Banana (2), and its
        ' "serial DESC" sort puts Cherry first. No name sort is applied, and no first item is
        ' added because both optional parameters are Nothing.
        Assert.Equal("Cherry,Banana", String.Join(",", lst.Items.Select(Function(i) i.Text)))
        ' The preselect value 2 is matched among the view's items, which selects Banana.
        Assert.Equal(2, GetCodex(lst))

        ' The drop-down gets the same name-sorted load without a filter, and preselect 3 selects
        ' Cherry.
        LoadData_Telerik(dd, t, "", Nothing, Nothing, 3)
        ' An item added through AddRadItem is appended after the loaded ones.
        AddRadItem(dd, "Extra", "99")
        Assert.Equal("Apple,Banana,Cherry,Extra", String.Join(",", dd.Items.Select(Function(i) i.Text)))
        Assert.Equal("Cherry", dd.SelectedItem.Text)
        ' An unparseable filter leaves the list empty instead of raising; the items from the
        ' earlier load are gone as well.
        LoadData_Telerik(dd, t, "bad filter ((", Nothing, Nothing)
        Assert.Equal(0, dd.Items.Count)

        ' The combo is unbound and has no selection, so each getter returns its default, including
        ' GetValue with a decimal default.
        Assert.Equal(-1, GetCodex(mc, -1)) : Assert.Equal("none", GetText(mc, "none")) : Assert.Equal(-1D, GetValue(mc, -1D))
        mc.DataSource = t
        ' Index 2 is the third row in table order: serial 2, Banana, amount 2. The asserts expect
        ' the three getters to read serial, name and amount respectively.
        mc.SelectedIndex = 2
        Assert.Equal(2, GetCodex(mc)) : Assert.Equal("Banana", GetText(mc)) : Assert.Equal(2D, GetValue(mc))
        ' Asking for a field that the row does not have returns the default (-7).
        Assert.Equal(-7, GetCodex(mc, -7, "nofield"))
    End Sub

    <Fact>
    Public Sub LocalizerGivesTheTextOfTheCurrentLanguage()
        ' Lang is global state. It is saved here and restored in Finally so that later tests keep
        ' their language.
        Dim oldLang = Lang
        Try
            ' The provider is set globally. Finally sets it back to Nothing.
            Localization.RadGridLocalizationProvider.CurrentProvider = New TelerikRadGridLocalizer_WinForms_Zallevex
            Dim p = Localization.RadGridLocalizationProvider.CurrentProvider
            Lang = Languages.Arabic
            ' The same provider instance gives Arabic text here and English text after Lang
            ' changes, so the language is read on every lookup, not when the provider is created.
            Assert.Equal("لا يوجد بيانات لعرضها", p.GetLocalizedString(Localization.RadGridStringId.NoDataText))
            Assert.Equal("فى ما بين", p.GetLocalizedString("FilterFunctionsBetween"))
            Lang = Languages.English
            Assert.Equal("No data to display", p.GetLocalizedString(Localization.RadGridStringId.NoDataText))
            Assert.Equal("Between", p.GetLocalizedString("FilterFunctionsBetween"))
            ' A string not listed gets the built-in default.
            Assert.Equal(New Localization.RadGridLocalizationProvider().GetLocalizedString("NoSuchId"), p.GetLocalizedString("NoSuchId"))
        Finally
            Lang = oldLang
            Localization.RadGridLocalizationProvider.CurrentProvider = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub PropertyGridChangesAndPanoramaSearch()
        Dim pg As New RadPropertyGrid, pan As New RadPanorama
        Shown(pg, pan)
        ' An empty property grid reports no changes, and the store helper returns an empty
        ' collection.
        Assert.False(TelerikRadPropertyGrid_WinForms_Zallevex.HasChanges(pg))
        Assert.Equal(0, TelerikRadPropertyGrid_WinForms_Zallevex.GetAllPropertyValues_StoreItems(pg).Count)
        Dim store As New RadPropertyStore
        store.Add(New PropertyStoreItem(GetType(String), "Title", "A"))
        store.Add(New PropertyStoreItem(GetType(Integer), "Size", 10))
        pg.SelectedObject = store
        pg.FilterDescriptors.Add(New PropertyGridFilter With {.Value = "Ti"})
        ' Selecting a store and adding a filter do not count as changes.
        Assert.False(TelerikRadPropertyGrid_WinForms_Zallevex.HasChanges(pg))
        ' The helper returns the selected store instance itself.
        Assert.Same(store, TelerikRadPropertyGrid_WinForms_Zallevex.GetAllPropertyValues_StoreItems(pg))
        ' Items(1) is the Size property; changing it from 10 to 12 counts as a change.
        pg.Items(1).Value = 12
        Assert.True(TelerikRadPropertyGrid_WinForms_Zallevex.HasChanges(pg))
        ' The filter entered as "Ti" is still in place after HasChanges.
        Assert.Equal("Ti", pg.FilterDescriptors(0).Value)
        pg.Items(1).Value = 10
        pg.Tag = "edited"
        ' This holds after Size is set back to 10 and the Tag is set to "edited".
        Assert.True(TelerikRadPropertyGrid_WinForms_Zallevex.HasChanges(pg))

        Dim grp As New TileGroupElement
        For Each s In {"Invoice", "Receipt", "Inventory"}
            grp.Items.Add(New RadTileElement With {.Text = s})
        Next
        pan.Groups.Add(grp)
        ' Lists each tile's Visibility in the order the tiles were added.
        Dim state = Function() String.Join(",", grp.Items.Select(Function(x) x.Visibility.ToString))
        ' "Inv" matches Invoice and Inventory, so only Receipt is collapsed.
        Panorama_SharedCode.ApplySearchFilter_OnTiles_NoExceptionHandling(pan, "Inv")
        Assert.Equal("Visible,Collapsed,Visible", state())
        ' Empty search text makes every tile visible again.
        Panorama_SharedCode.ApplySearchFilter_OnTiles_NoExceptionHandling(pan, "")
        Assert.Equal("Visible,Visible,Visible", state())
        grp.Items.Add(New RadMenuItem("not a tile"))
        ' This variant does no exception handling, so the menu item, which is not a tile, makes
        ' the InvalidCastException reach the caller.
        Assert.Throws(Of InvalidCastException)(Sub() Panorama_SharedCode.ApplySearchFilter_OnTiles_NoExceptionHandling(pan, "R"))
    End Sub

    <Fact>
    Public Sub ConditionalRuleAndRefreshKeepingSelectedAndExpandedRows()
        ' The arguments are column, fore color, value and back color; the fore color is omitted
        ' here. The rule is named "Condition_" plus the column, its expression is column=value,
        ' and it colors the cell only, with white text by default.
        Dim rule = GetRadGridViewConditional_CellFormatting_EqualValueRule("qty", , "5", Color.Red.ToArgb())
        Assert.Equal("Condition_qty", rule.Name) : Assert.Equal("qty=5", rule.Expression) : Assert.False(rule.ApplyToRow)
        Assert.Equal(Color.White.ToArgb(), rule.CellForeColor.ToArgb()) : Assert.Equal(Color.Red.ToArgb(), rule.CellBackColor.ToArgb())
        ' The value is placed into the expression as given, so text has to carry its own quotes,
        ' as in 'A'. An omitted back color stays empty.
        rule = GetRadGridViewConditional_CellFormatting_EqualValueRule("name", Color.Blue.ToArgb(), "'A'")
        Assert.Equal("name='A'", rule.Expression) : Assert.Equal(Color.Blue.ToArgb(), rule.CellForeColor.ToArgb()) : Assert.True(rule.CellBackColor.IsEmpty)

        Dim t = Items()
        Dim g As New RadGridView
        Shown(g)
        ' The grid is bound to a DataView, which is the case in which the refresh helper rebinds
        ' the grid (see the bare-table case at the end of this test).
        g.DataSource = t.DefaultView
        g.ClearSelection()
        g.Rows(1).IsSelected = True
        g.Rows(2).IsExpanded = True
        ' The row is added to the table after the selection and expansion have been set, so the
        ' refresh has to pick it up and keep both states.
        t.Rows.Add(4, "Date", 4D)
        RefreshGridUsingTheSameDataSource(g)
        Assert.Equal(4, g.Rows.Count)
        ' Contains is used for the selection because other rows may be selected as well. The
        ' expanded set must be exactly row 2.
        Assert.Contains(1, Get_ListOfSelectedRows_Indexes(g))
        Assert.Equal({2}, Get_ListOfExpendedRows_Indexes(g).ToArray())
        ' With False, the selection is restored but the expanded rows are not.
        RefreshGridUsingTheSameDataSource(g, False)
        Assert.Contains(1, Get_ListOfSelectedRows_Indexes(g))
        Assert.Empty(Get_ListOfExpendedRows_Indexes(g))
        ' A bare table is not a DataView: the grid keeps its binding.
        g.DataSource = t
        RefreshGridUsingTheSameDataSource(g)
        Assert.Same(t, g.DataSource)
    End Sub

    ' ---------------------------------------------------------------- Grid events

    Private Shared Sub EditCell(g As RadGridView, row As Integer, col As String, text As String)
        ' The edit is made through the DataGridView returned from this conversion.
        Dim d As DataGridView = g
        ' The current cell is set, the editor is opened with its text selected, the new text is
        ' typed and EndEdit is called. The value is therefore parsed and committed to the bound
        ' row the way a user edit would be, and the end-of-edit handling then decides whether to
        ' best-fit the column.
        d.CurrentCell = d.Rows(row).Cells(d.Columns(col).Index)
        d.BeginEdit(True)
        d.EditingControl.Text = text
        d.EndEdit()
    End Sub

    <Fact>
    Public Sub GridEventsFillColumnCurrentRowBestFitAndFontMenu()
        Dim t = Items()
        Dim g As New RadGridView With {.Width = 500, .Height = 300}, g2 As New RadGridView With {.Width = 500, .Height = 300, .Top = 300}
        Shown(g, g2)
        g.DataSource = t
        Dim ev As New RadGridViewEvents
        ' The arguments name "name" as the fill column; turn on resizing, selecting rows when rows
        ' change, and best fit with an empty tag; and set the fill column's minimum width to 50.
        ev.AddEventsToGrid(g, "name", AddResize:=True, AddSelectionOnRowsChanged:=True, BestFitcolumns:=True, BestFitTag_:="", MinfillColumnWidth_:=50)

        ' The fill column takes the width the others leave (each counted one pixel short).
        g.Width = 700
        ' The serial and amount columns are counted as 99 each. At a grid width of 700, the fill
        ' column gets 700 - 198 - the row header width.
        Assert.Equal(700 - 99 - 99 - g.TableElement.RowHeaderColumnWidth, g.Columns("name").Width)
        g.Width = 100
        ' At a width of 100, the computed width would be negative, so the minimum of 50 applies.
        Assert.Equal(50, g.Columns("name").Width)

        t.Rows.Add(4, "Date", 4D)
        ' With selection-on-rows-changed active, adding a row makes it the current row; the new
        ' row is index 3.
        Assert.Equal(3, g.CurrentRow.Index)
        ev.SelectFirstGridRow(g)
        Assert.Equal(0, g.CurrentRow.Index)
        t.Rows(2)("name") = "Banana2"
        ' Changing a value in row 2 also moves the current row there.
        Assert.Equal(2, g.CurrentRow.Index)

        ' With an empty tag every edited column is fitted.
        g.Columns("amount").Width = 30
        EditCell(g, 0, "amount", "123456789.123")
        ' The edited text was parsed as a decimal with the invariant culture set in the
        ' constructor and stored in the table.
        Assert.Equal(123456789.123D, CDec(t.Rows(0)("amount")))
        Assert.True(g.Columns("amount").Width > 60)

        ' With a tag only columns tagged with it are fitted; the font menu opens FrmChangeFont.
        g2.DataSource = Items()
        Dim ev2 As New RadGridViewEvents
        ' Only best fit is enabled here, with the default tag argument. The asserts below show
        ' that the tag now limits best fit to the columns tagged for it.
        ev2.AddEventsToGrid(g2, BestFitcolumns:=True)
        g2.Columns("name").SetValue(ColumnProperties.TagProperty, "x BestFit")
        g2.Columns("name").Width = 30 : g2.Columns("amount").Width = 30
        EditCell(g2, 1, "name", "A rather long name here")
        EditCell(g2, 1, "amount", "1234567890")
        Assert.True(g2.Columns("name").Width > 60)
        ' Amount was edited as well but is untagged, so it keeps its 30 pixels.
        Assert.Equal(30, g2.Columns("amount").Width)

        Dim size0 = g2.Font.Size
        ' With the font menu enabled by default, AddEventsToGrid gives the grid a context menu
        ' whose first item edits the font size.
        Dim item = g2.ContextMenuStrip.Items(0)
        Assert.Equal("Edit Font Size", item.Text)
        Dim opened As String = ""
        ' Answering runs the click and passes the form that opens to the second delegate. Clicking
        ' its "+" once raises the grid's font size by one point.
        Answering(Sub() item.PerformClick(), Sub(f)
                                                 opened = f.GetType().Name
                                                 Click(f, "+")
                                                 f.Close()
                                             End Sub)
        Assert.Equal("FrmChangeFont", opened)
        Assert.Equal(size0 + 1, g2.Font.Size)

        ' With the default menu on and the font menu off, the default menu's font item opens for this grid.
        Dim g3 As New RightClickGrid With {.Width = 500, .Height = 300}
        Shown(g3)
        g3.DataSource = Items()
        ' Call is needed to invoke a method on a New expression in statement form.
        Call New RadGridViewEvents().AddEventsToGrid(g3, ShowDefaultContextMenu_:=True, ShowFontMenu_:=False)
        Dim menu As RadContextMenu = Nothing
        ' The handler keeps the default menu that the grid built and cancels the event, so the
        ' menu is never displayed but its items can still be clicked.
        AddHandler g3.ContextMenuOpening, Sub(s, e)
                                              menu = e.ContextMenu
                                              e.Cancel = True
                                          End Sub
        g3.RightClick()
        Dim size3 = g3.Font.Size
        Answering(Sub() menu.Items(0).PerformClick(), Sub(f)
                                                          Click(f, "+")
                                                          f.Close()
                                                      End Sub)
        Assert.Equal(size3 + 1, g3.Font.Size)
    End Sub

    ''' <summary>
    ''' Exposes the protected OnMouseUp, so a right-button release at (10, 10) can be simulated
    ''' without real mouse input.
    ''' </summary>
    Private Class RightClickGrid : Inherits RadGridView
        Public Sub RightClick()
            OnMouseUp(New MouseEventArgs(MouseButtons.Right, 1, 10, 10, 0))
        End Sub
    End Class

    ' ---------------------------------------------------------------- Grid layout files

    <Fact>
    Public Sub GridStylerSavesAndRestoresColumnLayout()
        ' The settings file name repeats the code, which gives "GridsSettings_90419041.xml".
        Const Code = 9041
        Dim file = Path.Combine(Application.StartupPath, "GridsSettings_" & Code & Code & ".xml")
        ' "GridsSettings_9041190411.xml" belongs to code 90411 but begins with the same characters
        ' as this code's file. It checks that dropping a file for a new version matches the exact
        ' name and not a prefix.
        Dim otherCode = Path.Combine(Application.StartupPath, "GridsSettings_90411" & "90411.xml")
        ' Version 2 uses the form code_version, which gives "GridsSettings_9041_2.xml".
        Dim version2 = Path.Combine(Application.StartupPath, "GridsSettings_" & Code & "_2.xml")
        ' The files live in the application folder, outside the test folder, so Finally deletes
        ' all three. File.Delete does not throw for a file that is absent.
        Try
            Dim d1 As New DataGridView With {.Name = "Data1", .AllowUserToAddRows = False}
            Shown(d1)
            d1.DataSource = Items()
            d1.Columns("name").Width = 222 : d1.Columns("amount").Visible = False
            Dim saved As New ZallevexGridStyler(d1, Code)
            saved.SaveStyles()
            Assert.True(IO.File.Exists(file))
            Dim ds As New DataSet : ds.ReadXml(file)
            ' The saved table is named after the form and the grid, and it holds one row per
            ' column, including the hidden amount column, in column order.
            Assert.Equal("serial,name,amount", String.Join(",", ds.Tables("FrmItems.Data1").Rows.Cast(Of DataRow).Select(Function(r) r("ColumnName"))))
            ' Mono's DataGridView does not reorder columns by DisplayIndex reliably, so only
            ' visibility and width are checked on the grid.
            Dim d2 As New DataGridView With {.Name = "Data1", .AllowUserToAddRows = False}
            Shown(d2)
            d2.DataSource = Items()
            ' A second grid with the same name reads the same table, so its width and visibility
            ' come from d1.
            Call New ZallevexGridStyler(d2, Code).LoadStyles()
            Assert.Equal(222, d2.Columns("name").Width)
            Assert.False(d2.Columns("amount").Visible)

            ' Telerik grid: order, visibility, width and font size, kept in the same file.
            Dim r1 As New RadGridView With {.Name = "RadGrid1"}
            Shown(r1)
            r1.DataSource = Items()
            ' Move(0, 2) sends serial to the end, which gives the order name, amount, serial.
            r1.Columns("name").Width = 211 : r1.Columns("amount").IsVisible = False : r1.Columns.Move(0, 2)
            r1.Font = New Font(r1.Font.FontFamily, 13)
            Call New ZallevexGridStyler(r1, Code).SaveTelerikStyles(True, True)
            Dim r2 As New RadGridView With {.Name = "RadGrid1"}
            Shown(r2)
            r2.DataSource = Items()
            Dim loader As New ZallevexGridStyler(r2, Code)
            ' The two flags are passed the same way as on save; with them, the font size of 13 is
            ' restored along with the column order, widths and visibility.
            loader.LoadTelerikStyles(True, True)
            Assert.Equal("name,amount,serial", String.Join(",", r2.Columns.Select(Function(c) c.Name)))
            Assert.Equal(211, r2.Columns("name").Width)
            Assert.False(r2.Columns("amount").IsVisible)
            Assert.Equal(13.0F, r2.Font.Size)
            Dim tbl = Items()
            ' The saved Telerik column order is also applied to a DataTable's columns.
            loader.LoadTelerikColOrder(tbl)
            Assert.Equal("name,amount,serial", String.Join(",", tbl.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName)))

            ' The other grid's layout is still in the file; a new version drops the old file.
            Dim d3 As New DataGridView With {.Name = "Data1"}
            Shown(d3)
            d3.DataSource = Items()
            ' Saving the Telerik layout left the DataGridView table in the same file, so d3 still
            ' gets a width of 222.
            Call New ZallevexGridStyler(d3, Code).LoadStyles()
            Assert.Equal(222, d3.Columns("name").Width)
            ' Code 90411's file starts with the same digits and is not dropped.
            IO.File.WriteAllText(otherCode, "<NewDataSet />")
            ' Creating a styler for version 2 deletes the version-1 file for this code before any
            ' save.
            Dim nextVersion As New ZallevexGridStyler(d3, Code, 2)
            Assert.False(IO.File.Exists(file))
            Assert.True(IO.File.Exists(otherCode))
            ' Making another grid active keeps the version, and its saved file.
            nextVersion.SaveStyles()
            nextVersion.SetActiveGrid(d2)
            ' After SaveStyles writes the version-2 file, switching the active grid leaves that
            ' file in place.
            Assert.True(IO.File.Exists(version2))
        Finally
            Array.ForEach({file, otherCode, version2}, AddressOf IO.File.Delete)
        End Try
    End Sub

    ' ---------------------------------------------------------------- Differential cache

    Private Function CacheFiles(table As String, db As String) As String()
        ' One keys file per database and one data file per table and database; for example
        ' "keysfile-GridT.xml" and "DiffGridDcItems-GridT.dat".
        Return {Path.Combine(Application.StartupPath, "keysfile-" & db & ".xml"), Path.Combine(Application.StartupPath, "Diff" & table & "-" & db & ".dat")}
    End Function

    Private Sub NewIdentityTable(name As String)
        ' The identity starts at 1, so the four inserts get serials 1 to 4. The tests rely on
        ' these values.
        Sql.Execute("CREATE TABLE " & name & " (serial int IDENTITY(1,1) NOT NULL PRIMARY KEY, name nvarchar(50), amount decimal(18,2))")
        For Each n In {"Apple", "Banana", "Cherry", "Date"}
            Sql.Execute("insert into " & name & " (name, amount) values ('" & n & "', 1.5)")
        Next
    End Sub

    Private Shared Function Names(t As DataTable) As String
        ' Sorts by serial whatever the row order and joins serial and name, as in
        ' "1Apple,2Banana".
        Return String.Join(",", t.Select("", "serial").Select(Function(r) r("serial").ToString & r("name").ToString))
    End Function

    <Fact>
    Public Sub DifferentialCacheMergesServerChanges()
        NewIdentityTable("GridDcItems")
        Dim files = CacheFiles("GridDcItems", "GridT")
        Try
            Dim cs = Sql.ConnectionString()
            ' The first load reads the whole table from the server and writes the disk copy
            ' checked in the next assert.
            Dim first = New DifferentialCache("GridDcItems", cs, "GridT").GetDataTable()
            Assert.Equal("1Apple,2Banana,3Cherry,4Date", Names(first))
            Assert.True(File.Exists(files(1)))
            ' A new instance reads the key that the previous load saved for this database.
            Dim key = New DifferentialCache("GridDcItems", cs, "GridT").KeyValue
            Assert.True(CInt(key) > 0)

            ' Added, changed (the lowest serial too) and deleted on the server.
            Sql.Execute("insert into GridDcItems (name, amount) values ('Elder', 9)")
            Sql.Execute("update GridDcItems set name = 'Apple2' where serial = 1")
            Sql.Execute("update GridDcItems set name = 'Banana2' where serial = 2")
            Sql.Execute("delete from GridDcItems where serial = 3")
            Dim merged = New DifferentialCache("GridDcItems", cs, "GridT").GetDataTable()
            ' The merge applies the two updates, removes serial 3 and adds serial 5 to the cached
            ' rows.
            Assert.Equal("1Apple2,2Banana2,4Date,5Elder", Names(merged))
            ' The merge stores a new, larger key for this database.
            Assert.True(CInt(New DifferentialCache("GridDcItems", cs, "GridT").KeyValue) > CInt(key))

            Sql.Execute("delete from GridDcItems where serial = 1")
            Assert.Equal("2Banana2,4Date,5Elder", Names(New DifferentialCache("GridDcItems", cs, "GridT").GetDataTable()))
            Dim dc As New DifferentialCache("GridDcItems", cs, "GridT")
            ' Reads only the disk copy, which matches the last merge without contacting the
            ' server.
            Assert.Equal("2Banana2,4Date,5Elder", Names(dc.GetDataTableFromFile()))

            dc.ClearCacheOnDisk()
            Assert.False(File.Exists(files(1)))
            ' With no file, reading from disk returns a table named "error" instead of throwing.
            Assert.Equal("error", dc.GetDataTableFromFile().TableName)
            ' After the cache is cleared, a normal load rebuilds it from the server.
            Assert.Equal("2Banana2,4Date,5Elder", Names(New DifferentialCache("GridDcItems", cs, "GridT").GetDataTable()))

            ' A server that cannot be reached: the disk copy is returned.
            Dim offline = New DifferentialCache("GridDcItems", "Server=127.0.0.1,1;Database=UNIS;User ID=x;Password=y;Connect Timeout=2", "GridT")
            Assert.Equal("2Banana2,4Date,5Elder", Names(offline.GetDataTable()))
        Finally
            Array.ForEach(files, AddressOf File.Delete)
        End Try
    End Sub

    <Fact>
    Public Sub DifferentialCacheEncryptedFileAndOwnKeyPerDatabase()
        NewIdentityTable("GridDcEnc")
        Dim files = CacheFiles("GridDcEnc", "GridE")
        Dim plain = {Path.Combine(Application.StartupPath, "DiffGridDcEnc.dat")}
        ' keysfile.xml is deleted afterwards only if this test creates it; a copy that already
        ' existed is kept.
        If Not File.Exists(Path.Combine(Application.StartupPath, "keysfile.xml")) Then plain = {plain(0), Path.Combine(Application.StartupPath, "keysfile.xml")}
        Dim cs = Sql.ConnectionString()
        ' Each call creates a fresh cache for database GridE that uses ZallevexDatasetEncryptor
        ' for the disk file.
        Dim Enc = Function() New DifferentialCache("GridDcEnc", cs, "GridE") With {.EncryptionMethod = DifferentialCache.EnumEncryptionMethod.ZallevexDatasetEncryptor}
        Try
            Dim first = Enc().GetDataTable()
            Assert.Equal("1Apple,2Banana,3Cherry,4Date", Names(first))
            Dim bytes = File.ReadAllBytes(files(1))
            ' The encrypted file must not contain the row text in readable form.
            Assert.DoesNotContain("Banana", System.Text.Encoding.UTF8.GetString(bytes))
            Assert.Equal("1Apple,2Banana,3Cherry,4Date", Names(Enc().GetDataTableFromFile()))

            ' The plain database's newer key must not hide this database's changes.
            Sql.Execute("insert into GridDcEnc (name, amount) values ('Fig', 3)")
            ' Without a database name, this load writes the files without a suffix and records its
            ' own key after the Fig insert.
            Call New DifferentialCache("GridDcEnc", cs).GetDataTable()
            Sql.Execute("update GridDcEnc set name = 'Date2' where serial = 4")
            ' The encrypted cache still picks up both Fig and the later Date2 update.
            Assert.Equal("1Apple,2Banana,3Cherry,4Date2,5Fig", Names(Enc().GetDataTable()))
        Finally
            Array.ForEach(files.Concat(plain).ToArray(), AddressOf File.Delete)
        End Try
    End Sub

    <Fact>
    Public Sub DifferentialCacheDeletesFromACopyNotInSerialOrder()
        Dim files = CacheFiles("GridDcLoose", "GridL")
        Try
            ' No server table is created for this test; only
            ' GetDataTable_Without_GetDataFromServer is used, with tables built here.
            Dim dc As New DifferentialCache("GridDcLoose", Sql.ConnectionString(), "GridL")
            Dim rows As New DataTable("GridDcLoose")
            rows.Columns.Add("serial", GetType(Integer)) : rows.Columns.Add("name", GetType(String))
            ' The rows go in from serial 8 down to 1, so the cached copy is in descending serial
            ' order.
            For s = 8 To 1 Step -1
                rows.Rows.Add(s, "N" & s)
            Next
            ' The arguments are the new rows, the deleted rows and the key. The first call caches
            ' all eight rows under key "5" with nothing deleted.
            dc.GetDataTable_Without_GetDataFromServer(rows, Nothing, "5")
            Dim gone = rows.Clone()
            gone.Rows.Add(7, "N7")
            ' The second call passes no new rows and one deleted row, serial 7. The result is the
            ' cached copy without that row, even though the copy is not in serial order.
            Assert.Equal("1N1,2N2,3N3,4N4,5N5,6N6,8N8", Names(dc.GetDataTable_Without_GetDataFromServer(rows.Clone(), gone, "6")))
        Finally
            Array.ForEach(files, AddressOf File.Delete)
        End Try
    End Sub

    ' ---------------------------------------------------------------- Command builder

    <Fact>
    Public Sub CommandBuilderInsertsUpdatesAndDeletesWithIdentities()
        Sql.Execute("CREATE TABLE GridCbItems (serial int IDENTITY(1,1) NOT NULL PRIMARY KEY, name nvarchar(50), amount decimal(18,2))")
        For Each n In {"Apple", "Banana", "Cherry"}
            Sql.Execute("insert into GridCbItems (name, amount) values ('" & n & "', 1)")
        Next
        Using da As New SqlDataAdapter("select serial, name, amount from GridCbItems", Sql.ConnectionString())
            Dim t As New DataTable
            da.Fill(t)
            Dim before = t.Rows.Add(Nothing, "Date", 4D)
            ' Building on key column "serial" gives the row that is already added -1. Rows added
            ' later continue at -2, so their temporary keys stay apart from the positive serials
            ' loaded from the server.
            Dim cb As New ZallevexCommandBuilder(da, t, "serial")
            Assert.Equal(-1, CInt(before("serial")))
            Dim after = t.NewRow : after("name") = "Elder" : after("amount") = 5D : t.Rows.Add(after)
            Assert.Equal(-2, CInt(after("serial")))
            t.Rows(1)("name") = "Banana2"
            t.Rows(0).Delete()
            ' The four changes are two inserts, one update and one delete, and Update returns that
            ' count.
            Assert.Equal(4, da.Update(t))
            ' After Update, the inserted rows carry the identities the server assigned, which
            ' continue from 3 to 4 and 5.
            Assert.Equal(4, CInt(before("serial"))) : Assert.Equal(5, CInt(after("serial")))
        End Using
        Dim server As New DataTable
        Using da As New SqlDataAdapter("select serial, name from GridCbItems", Sql.ConnectionString())
            da.Fill(server)
        End Using
        ' Serial 1 is gone, serial 2 is renamed and the two inserts were stored.
        Assert.Equal("2Banana2,3Cherry,4Date,5Elder", Names(server))
    End Sub

    ' ---------------------------------------------------------------- Excel import: a header with a gap

    <Fact>
    Public Sub ImportWithHeaderReadsEachColumnUnderItsOwnHeader()
        Dim xlsx = Path.Combine(Dir, "gap.xlsx")
        WriteXlsx(xlsx)
        ' The Prices sheet gets a column with no header between item and price.
        Using fs As New FileStream(xlsx, FileMode.Open), z As New ZipArchive(fs, ZipArchiveMode.Update)
            ' In update mode, a zip entry cannot be overwritten in place, so it is deleted and a
            ' new entry is created under the same name.
            z.GetEntry("xl/worksheets/sheet2.xml").Delete()
            Using w As New StreamWriter(z.CreateEntry("xl/worksheets/sheet2.xml").Open())
                ' The header of the middle column is "", which Sheet writes as an inline string
                ' with empty text in B1.
                w.Write("<?xml version=""1.0""?>" & Sheet({"item", "", "price"}, {"Apple", "fresh", "1.5"}, {"Pear", "ripe", "2"}))
            End Using
        End Using
        Dim t As New DataTable
        Assert.Equal(ExcelImporter.EnumResult.Success, ExcelImporter.ImportRawFileToDataTable(xlsx, t, True, "Prices"))
        ' The column with an empty header is skipped. Price values still come from column C under
        ' "price" instead of moving into the gap.
        Assert.Equal({"item", "price"}, t.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
        Assert.Equal("Apple|1.5;Pear|2", Cells(t))
    End Sub
End Class
