' Loads one Excel sheet into a caller-supplied DataTable in one of two ways, and lists a
' workbook's sheet names. ImportFileToDataTable reads the sheet through the ACE OLE DB provider
' and converts each cell to the type of the matching existing column. ImportRawFileToDataTable and
' GetSheetsNamesList instead start their own Excel instance through Office interop and copy
' displayed cell text. Every public method first checks that the file exists and has an .xls or
' .xlsx extension, and reports the outcome as an EnumResult; caught exceptions are logged through
' LogError instead of being thrown. The shared DateIsInvalid flag describes only the most recent
' OLE DB import.
#Region "ImportsSection"

Imports System.Data.OleDb


#End Region

Public Class ExcelImporter
#Region "Sheets And Enums"
    ''' <summary>
    ''' Return value of GetSheetsNamesList: EnumResults gives the outcome, and SheetsNamesList stays
    ''' Nothing unless the file exists and has an accepted extension.
    ''' </summary>
    Public Class SheetsNames
        Public EnumResults As EnumResult
        Public SheetsNamesList As List(Of String)
    End Class


    ''' <summary>
    ''' Outcome codes returned by the import methods; Error_ covers any exception caught while
    ''' reading, which is also logged.
    ''' </summary>
    Public Enum EnumResult
        Error_
        Success
        FileOpened
        WrongExtension
        FileNotExists
    End Enum
#End Region
    ''' <summary>
    ''' Reset to False once the OLE DB fill succeeds, and set to True when a non-empty cell cannot
    ''' be read as a date for a date-typed column; being Shared, each import call overwrites it.
    ''' </summary>
    Public Shared DateIsInvalid As Boolean

    ''' <summary>
    ''' Copies values by position, so the sheet's n-th value goes to dTable's n-th column: dTable
    ''' must already have at least as many columns as the sheet, and since rows are addressed by a
    ''' counter from 0 it is expected to start with no rows. The checks run as existence, then not
    ''' locked, then extension, and each failure returns its own code before any connection is made.
    ''' </summary>
    Public Shared Function ImportFileToDataTable(ByVal filePath As String, ByRef dTable As DataTable,
                                              Optional FileHasHeader As Boolean = False,
                                              Optional SheetName As String = "Sheet1") As EnumResult
        Dim EnumResults As EnumResult = Nothing

        If System.IO.File.Exists(filePath) Then
            If Not (IsFileOpen(filePath)) Then
                If CheckExtension(filePath) Then
                    Dim ConString As String
                    ' IMEX=1 makes the provider read mixed-type columns as text, and HDR=YES
                    ' consumes the first sheet row as column names instead of data; those names
                    ' are not used, since values are copied by position.
                    ConString = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & filePath &
                        ";Extended Properties=""Excel 12.0;IMEX=1;" & "HDR=" &
                                IIf(FileHasHeader = True, "YES;", "NO;") & """"
                    Dim rowindex As Integer = 0
                    Dim colindex As Integer = 0
                    Using connection = New OleDbConnection(ConString)
                        ' A whole worksheet is queried as [name$]; any ] is removed so it cannot
                        ' end the bracket early, e.g. "Data]" queries [Data$].
                        Using command = New OleDbCommand("SELECT * FROM [" + Replace(SheetName, "]", "") + "$]",
                                                connection)
                            Using dataAdapter = New OleDbDataAdapter(command)
                                Using data = New DataTable()
                                    Try
                                        dataAdapter.Fill(data)
                                        ' Cleared only after Fill succeeds, so a failed fill
                                        ' leaves the previous call's value in place.
                                        DateIsInvalid = False
                                        For Each SourceRow As DataRow In data.Rows
                                            ' The new row starts with column defaults, and each
                                            ' cell below overwrites one column of it, so cells the
                                            ' loop skips keep the default.
                                            dTable.Rows.Add()
                                            For Each value In SourceRow.ItemArray
                                                If Not IsNothing(value) Then
                                                    ' DBNull cells write nothing and keep the value the
                                                    ' new row got from the column's default.
                                                    If Not IsDBNull(value) Then
                                                        With dTable.Columns(colindex)
                                                            ' Conversion order: string columns take any value,
                                                            ' then an exact type match, then a numeric value
                                                            ' into a numeric column, then the date and Boolean
                                                            ' cases; anything else becomes DBNull.
                                                            If .DataType Is GetType(String) Then
                                                                dTable.Rows(rowindex).Item(colindex) = value
                                                            Else
                                                                If value.GetType Is .DataType Then
                                                                    dTable.Rows(rowindex).Item(colindex) = value
                                                                Else
                                                                    ' IsNumeric also accepts numeric text, e.g. "12.5"
                                                                    ' into a Double column, and the assignment converts
                                                                    ' it; a failed conversion here is outside the inner
                                                                    ' Try, so it reaches the outer Catch and ends the
                                                                    ' whole import with Error_.
                                                                    If IsNumeric(value) And IsNumericType(.DataType) Then
                                                                        dTable.Rows(rowindex).Item(colindex) = value
                                                                    Else
                                                                        'handling
                                                                        Try
                                                                            If .DataType Is _
                                                                                GetType(DateTime) Or _
                                                                                  .DataType Is _
                                                                                  GetType(Date) Or _
                                                                                    .DataType Is _
                                                                                    GetType(DateAndTime) Then
                                                                                ' Unparseable date text leaves DBNull and, when
                                                                                ' non-empty, sets DateIsInvalid and marks the cell
                                                                                ' with an "Invalid Date" column error the caller can
                                                                                ' find through the row's HasErrors and
                                                                                ' GetColumnError; empty text is treated as blank.
                                                                                If IsDate(value) Then
                                                                                    dTable.Rows(rowindex).Item(colindex) = _
                                                                                    value
                                                                                Else
                                                                                    dTable.Rows(rowindex).Item(colindex) = DBNull.Value
                                                                                    If value.ToString.Length <> 0 Then

                                                                                        DateIsInvalid = True
                                                                                        dTable.Rows(rowindex).SetColumnError(colindex, "Invalid Date")
                                                                                    End If

                                                                                End If
                                                                            ElseIf .DataType Is _
                                                                                GetType(Boolean) Then
                                                                                ' CBool accepts numbers (zero is False) and text
                                                                                ' such as "True"; other text throws and becomes
                                                                                ' DBNull in the Catch below.
                                                                                dTable.Rows(rowindex).Item(colindex) = _
                                                                                CBool(value)
                                                                            Else
                                                                                dTable.Rows(rowindex).
                                                                                    Item(colindex) =
                                                                                    DBNull.Value
                                                                            End If
                                                                        Catch ex As Exception
                                                                            ' A failure inside this inner Try costs only the one
                                                                            ' cell, unlike failures at the plain assignments
                                                                            ' above, which abort the import.
                                                                            dTable.Rows(rowindex).Item(colindex) = _
                                                                            DBNull.Value
                                                                        End Try
                                                                    End If
                                                                End If
                                                            End If
                                                        End With
                                                    End If
                                                Else
                                                    dTable.Rows(rowindex).Item(colindex) = DBNull.Value
                                                End If
                                                colindex += 1
                                            Next
                                            rowindex += 1
                                            ' Column position restarts for each source row.
                                            colindex = 0
                                        Next
                                        Return EnumResult.Success
                                    Catch ex As Exception
                                        ' Rows already added to dTable before the exception are
                                        ' not removed.
                                        LogError(ex.ToString _
                                            + " :: Dalmerix.ExcelImporter.ImportFileToDataTable")
                                        Return EnumResult.Error_
                                    End Try
                                End Using
                            End Using
                        End Using
                    End Using
                Else
                    Return EnumResult.WrongExtension
                End If
            Else
                Return EnumResult.FileOpened
            End If
        Else
            Return EnumResult.FileNotExists
        End If
        Return EnumResults
    End Function

    ''' <summary>
    ''' Copies each cell's displayed text (Range.Text, so dates and numbers appear as formatted in
    ''' the sheet) into Tablex through a dedicated Excel instance that is always quit in the Finally
    ''' block.
    ''' </summary>
    Public Shared Function ImportRawFileToDataTable(filePath As String, ByRef Tablex As DataTable,
                                                    Optional FileHasHeader As Boolean = False,
                                                    Optional SheetName As String = "Sheet1") As EnumResult
        Dim EnumResults As EnumResult
        If System.IO.File.Exists(filePath) Then
            If CheckExtension(filePath) Then
                Dim CurentCultureBackUp As Globalization.CultureInfo
                ' The thread culture is switched to en-US for the interop calls and restored after
                ' the Try, which is reached on success and on logged failure alike; the early
                ' returns for a missing file or bad extension happen before the switch.
                CurentCultureBackUp = System.Threading.Thread.CurrentThread.CurrentCulture
                System.Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
                Dim RowIndex As Integer = 0
                Dim ExcelProcess As Microsoft.Office.Interop.Excel.Application
                ExcelProcess = New Microsoft.Office.Interop.Excel.ApplicationClass
                Try
                    Dim WorkbookObj As Microsoft.Office.Interop.Excel.Workbook = ExcelProcess.Workbooks.Open(
                        filePath)

                    ' GetSheetIndex opens the file in a second Excel instance; an unknown name
                    ' falls back to the first sheet instead of failing.
                    Dim SheetObj = WorkbookObj.Sheets(GetSheetIndex(filePath, SheetName))
                    ' UsedRange starts at the first used cell, not necessarily A1, so row and
                    ' column numbers below are relative to it.
                    Dim RangeObj = SheetObj.UsedRange
                    Dim cell
                    ' The sheet column (1-based) that each column of Tablex reads from.
                    Dim SheetColumns As New List(Of Integer)
                    '//check if header
                    If FileHasHeader Then
                        ' Cells is 1-based and relative to the UsedRange's top-left cell, so i
                        ' + 1 reads header cells 1 to Count. Blank header cells add no column,
                        ' and the sheet columns below them are not read.
                        For i As Integer = RowIndex To RangeObj.Columns.Count - 1
                            cell = RangeObj.Cells(1, i + 1).value2
                            If Not IsNothing(cell) Then
                                If cell.ToString.Trim.Length > 0 Then
                                    Tablex.Columns.Add(cell.ToString)
                                    SheetColumns.Add(i + 1)
                                End If
                            End If
                        Next
                        RowIndex += 1
                    End If

                    '//get values
                    For I As Integer = RowIndex To RangeObj.Rows.Count - 1 'loop tru all rows
                        Dim RowObj As DataRow = Tablex.NewRow
                        ' Without a header Tablex must already have its columns, and column J
                        ' reads range column J + 1; with a header, SheetColumns maps each added
                        ' column to its sheet column, which lines up only if Tablex had no columns
                        ' before.
                        For J As Integer = 0 To Tablex.Columns.Count - 1 'loop tru all columns
                            RowObj.Item(J) = RangeObj.Cells(I + 1, If(FileHasHeader, SheetColumns(J), J + 1)).text
                        Next
                        Tablex.Rows.Add(RowObj)
                    Next

                    RangeObj = Nothing
                    SheetObj = Nothing
                    'close workbook
                    WorkbookObj.Close()
                    WorkbookObj = Nothing
                    EnumResults = EnumResult.Success

                Catch ex As Exception
                    LogError(ex.ToString _
                        + " :: Dalmerix.ExcelDllImporter.ImportRawFileDataToDataTable")
                    EnumResults = EnumResult.Error_
                Finally
                    ' Closing the Workbooks collection also closes a workbook left open by an
                    ' error, and Quit ends this Excel instance.
                    ExcelProcess.Workbooks.Close()
                    ExcelProcess.Quit()
                    ExcelProcess = Nothing
                End Try
                System.Threading.Thread.CurrentThread.CurrentCulture = CurentCultureBackUp
            Else
                Return EnumResult.WrongExtension
            End If
        Else
            Return EnumResult.FileNotExists
        End If
        Return EnumResults
    End Function

    ''' <summary>
    ''' Lists every sheet name in workbook order. EnumResults starts as Error_ and becomes Success
    ''' only after all names are read, so after a caught error the list may hold some names while
    ''' the result still reports Error_.
    ''' </summary>
    Public Shared Function GetSheetsNamesList(filePath As String) As SheetsNames
        Dim sheetsTable As New SheetsNames

        sheetsTable.EnumResults = EnumResult.Error_

        If System.IO.File.Exists(filePath) Then
            If CheckExtension(filePath) Then

                sheetsTable.SheetsNamesList = New List(Of String)
                Dim CurentCultureBackUp As Globalization.CultureInfo
                CurentCultureBackUp = System.Threading.Thread.CurrentThread.CurrentCulture
                System.Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
                Dim ExcelProcess As Microsoft.Office.Interop.Excel.Application
                ExcelProcess = New Microsoft.Office.Interop.Excel.ApplicationClass
                Try

                    Dim WorkbookObj As Microsoft.Office.Interop.Excel.Workbook = ExcelProcess.Workbooks.Open(
                        filePath)

                    ' Sheets is 1-based, so the index runs from 1 to Count.
                    For index As Integer = 1 To WorkbookObj.Sheets.Count
                        sheetsTable.SheetsNamesList.Add(WorkbookObj.Sheets(index).Name)
                    Next


                    'close workbook
                    WorkbookObj.Close()
                    WorkbookObj = Nothing
                    sheetsTable.EnumResults = EnumResult.Success

                Catch ex As Exception
                    LogError(ex.ToString _
                        + " :: Dalmerix.ExcelDllImporter.GetSheetsNamesList")

                Finally
                    ExcelProcess.Workbooks.Close()
                    ExcelProcess.Quit()
                    ExcelProcess = Nothing
                End Try
                System.Threading.Thread.CurrentThread.CurrentCulture = CurentCultureBackUp
            Else
                sheetsTable.EnumResults = EnumResult.WrongExtension
            End If
        Else
            sheetsTable.EnumResults = EnumResult.FileNotExists
        End If
        Return sheetsTable
    End Function

    ''' <summary>
    ''' Finds the 1-based position of the sheet whose name equals SheetName; returns 1 when no sheet
    ''' matches or when opening fails, so every path yields an index of at least 1.
    ''' </summary>
    Private Shared Function GetSheetIndex(filePath As String, SheetName As String) As Integer
        Dim SheetIndex As Integer = 1
        Dim ExcelProcess As Microsoft.Office.Interop.Excel.Application
        Try
            ExcelProcess = New Microsoft.Office.Interop.Excel.ApplicationClass
            Dim WorkbookObj As Microsoft.Office.Interop.Excel.Workbook = ExcelProcess.Workbooks.Open(filePath)


            For i As Integer = 1 To WorkbookObj.Sheets.Count
                If WorkbookObj.Sheets(i).Name = SheetName Then
                    SheetIndex = i
                    Exit For
                End If
            Next

            'close workbook
            WorkbookObj.Close()
            WorkbookObj = Nothing

        Catch ex As Exception
            LogError(ex.ToString _
                + " :: Dalmerix.ExcelImporter.GetSheetIndex")

        Finally
            ' ExcelProcess is Nothing here if creating the Excel instance itself threw.
            If Not IsNothing(ExcelProcess) Then
                ExcelProcess.Workbooks.Close()
                ExcelProcess.Quit()
                ExcelProcess = Nothing
            End If
        End Try
        Return SheetIndex
    End Function

    Private Shared Function CheckExtension(filePath As String) As Boolean
        ' ToLower makes the test case-insensitive, e.g. "Book.XLSX" passes; a path without an
        ' extension fails.
        Select Case IO.Path.GetExtension(filePath).ToLower
            Case ".xls", ".xlsx"
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' TypeCode values 4 through 15 (Char, the integer types, Single, Double, Decimal) each have
    ''' bit 4 or bit 8 set, while Boolean (3), DateTime (16) and String (18) have neither; e.g.
    ''' Int32 is 9, and 9 And 12 = 8, so it counts as numeric, and Char does too.
    ''' </summary>
    Private Shared Function IsNumericType(ByVal this As Type) As Boolean
        If this.IsArray Then
            Return False
        Else
            Dim type_code As TypeCode = Type.GetTypeCode(this)
            If (CInt(type_code) And 12) > 0 Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' File.Open with only a mode asks for read/write access with no sharing, so a lock held by
    ''' another process makes it throw and the file counts as open; any other failure, such as
    ''' missing permissions, is also reported as open.
    ''' </summary>
    Private Shared Function IsFileOpen(ByVal filePath As String) As Boolean
        Try
            Using stream = IO.File.Open(filePath, IO.FileMode.Open)
                IsFileOpen = False
                stream.Close()
            End Using
        Catch ex As Exception
            Return True
        End Try
    End Function
End Class
