' Stand-in for Microsoft.Office.Interop.Excel (not served here): only what this project's files call.
' Workbooks are read from the real .xls/.xlsx file through ExcelDataReader.
Imports ExcelDataReader
Imports ExcelNumberFormat

Namespace Microsoft.Office.Interop.Excel

    Public Class Application
        Public ReadOnly Property Workbooks As New Workbooks

        ' Workbooks are read whole on Open, so there is no Excel process to end.
        Public Sub Quit()
        End Sub
    End Class

    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Workbooks
        ''' <summary>
        ''' Empty here: the file is already closed when Open returns. In Excel, a workbook stays
        ''' open until Close is called.
        ''' </summary>
        Public Function Open(ByVal Filename As String) As Workbook
            Dim book As New Workbook
            Using stream = New FileStream(Filename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Using reader = ExcelReaderFactory.CreateReader(stream)
                    Do
                        Dim sheet As New Worksheet With {.Name = reader.Name}
                        While reader.Read()
                            Dim cells(reader.FieldCount - 1) As Cell
                            For i As Integer = 0 To reader.FieldCount - 1
                                Dim value = reader.GetValue(i)
                                If value IsNot Nothing Then
                                    cells(i) = New Cell With {.Value = value, .Format = reader.GetNumberFormatString(i), .FormatIndex = reader.GetNumberFormatIndex(i)}
                                End If
                            Next
                            sheet.Data.Add(cells)
                        End While
                        book.Sheets.List.Add(sheet)
                    Loop While reader.NextResult()
                End Using
            End Using
            Return book
        End Function

        Public Sub Close()
        End Sub
    End Class

    Public Class Workbook
        Public ReadOnly Property Sheets As New Sheets

        ''' <summary>
        ''' Empty here: the whole file was read and closed inside Open. In Excel, Close is what
        ''' closes the workbook.
        ''' </summary>
        Public Sub Close()
        End Sub
    End Class

    Public Class Sheets
        Friend List As New List(Of Worksheet)

        ' 1-based, as in Excel.
        Default Public ReadOnly Property Item(ByVal Index As Integer) As Worksheet
            Get
                Return List(Index - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property
    End Class

    Friend Class Cell
        Public Value As Object
        Public Format As String
        Public FormatIndex As Integer
    End Class

    Public Class Worksheet
        Public Property Name As String
        Friend Data As New List(Of Cell())

        Friend Function GetCell(ByVal Row As Integer, ByVal Col As Integer) As Cell
            If Row < 0 OrElse Row >= Data.Count Then Return Nothing
            If Col < 0 OrElse Col >= Data(Row).Length Then Return Nothing
            Return Data(Row)(Col)
        End Function

        ' From the first to the last non-empty cell, as Excel's used range.
        Public ReadOnly Property UsedRange As Range
            Get
                ' Only cells that hold a value count toward this range. Excel's used range also
                ' takes in cells that are empty but formatted.
                Dim r0 As Integer = -1, r1 As Integer = -1, c0 As Integer = Integer.MaxValue, c1 As Integer = -1
                For r As Integer = 0 To Data.Count - 1
                    For c As Integer = 0 To Data(r).Length - 1
                        If Data(r)(c) IsNot Nothing Then
                            If r0 < 0 Then r0 = r
                            r1 = r
                            c0 = Math.Min(c0, c)
                            c1 = Math.Max(c1, c)
                        End If
                    Next
                Next
                If r0 < 0 Then Return New Range(Me, 0, 0, 1, 1)
                Return New Range(Me, r0, c0, r1 - r0 + 1, c1 - c0 + 1)
            End Get
        End Property
    End Class

    Public Class Range
        Private ReadOnly Sheet As Worksheet
        Private ReadOnly Row0, Col0, RowCount, ColCount As Integer
        Private ReadOnly CountOf As Integer ' 0 cells, 1 rows, 2 columns

        Friend Sub New(ByVal sheet As Worksheet, ByVal row0 As Integer, ByVal col0 As Integer, ByVal rowCount As Integer, ByVal colCount As Integer, Optional ByVal countOf As Integer = 0)
            Me.Sheet = sheet
            Me.Row0 = row0
            Me.Col0 = col0
            Me.RowCount = rowCount
            Me.ColCount = colCount
            Me.CountOf = countOf
        End Sub

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Sheet, Row0, Col0, RowCount, ColCount, 1)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Sheet, Row0, Col0, RowCount, ColCount, 2)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Select Case CountOf
                    Case 1 : Return RowCount
                    Case 2 : Return ColCount
                    Case Else : Return RowCount * ColCount
                End Select
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return Me
            End Get
        End Property

        ' 1-based, relative to the range's top-left cell.
        Default Public ReadOnly Property Item(ByVal RowIndex As Object, ByVal ColumnIndex As Object) As Range
            Get
                Return New Range(Sheet, Row0 + CInt(RowIndex) - 1, Col0 + CInt(ColumnIndex) - 1, 1, 1)
            End Get
        End Property

        ' The cell's value; dates as their serial number, as Excel gives them.
        Public ReadOnly Property Value2 As Object
            Get
                Dim c = Sheet.GetCell(Row0, Col0)
                If c Is Nothing Then Return Nothing
                If TypeOf c.Value Is DateTime Then Return CDate(c.Value).ToOADate()
                Return c.Value
            End Get
        End Property

        ' The cell's text as displayed, through its number format.
        Public ReadOnly Property Text As Object
            Get
                Dim c = Sheet.GetCell(Row0, Col0)
                If c Is Nothing Then Return ""
                If TypeOf c.Value Is String Then Return c.Value
                If TypeOf c.Value Is Boolean Then Return If(CBool(c.Value), "TRUE", "FALSE")
                ' Built-in format 14 is the system's short date.
                If c.FormatIndex = 14 AndAlso TypeOf c.Value Is DateTime Then Return CDate(c.Value).ToString("d", Globalization.CultureInfo.CurrentCulture)
                Dim fmt As New NumberFormat(If(c.Format, "General"))
                If Not fmt.IsValid Then Return Convert.ToString(c.Value, Globalization.CultureInfo.CurrentCulture)
                Return fmt.Format(c.Value, Globalization.CultureInfo.CurrentCulture)
            End Get
        End Property
    End Class

End Namespace
