' Stand-in for Telerik UI for WinForms (not served here): only what this project's files call.
Imports System.Globalization
Imports System.Xml
Imports Telerik.WinControls.UI.Export.ExcelML

Namespace Telerik.WinControls.UI.Export.ExcelML

    Public Enum HorizontalAlignmentType
        Automatic
        Left
        Center
        Right
        Fill
        Justify
    End Enum

    Public Enum VerticalAlignmentType
        Automatic
        Top
        Center
        Bottom
        Justify
    End Enum

    Public Enum InteriorPatternType
        None
        Solid
        Gray75
        Gray50
        Gray25
    End Enum

    Public Class AlignmentStyleElement
        Public Property HorizontalAlignment As HorizontalAlignmentType = HorizontalAlignmentType.Automatic
        Public Property VerticalAlignment As VerticalAlignmentType = VerticalAlignmentType.Automatic
        Public Property WrapText As Boolean
    End Class

    Public Class InteriorStyleElement
        Public Property Color As Color = Color.Empty
        Public Property Pattern As InteriorPatternType = InteriorPatternType.None
    End Class

    Public Class FontStyleElement
        Public Property Color As Color = Color.Empty
        Public Property Bold As Boolean
        Public Property Italic As Boolean
        Public Property Size As Single
        Public Property FontName As String
    End Class

    ''' <summary>The look of one cell or row in the sheet.</summary>
    Public Class SingleStyleElement
        Public ReadOnly Property AlignmentElement As New AlignmentStyleElement
        Public ReadOnly Property InteriorStyle As New InteriorStyleElement
        Public ReadOnly Property FontStyle As New FontStyleElement
        Public Property NumberFormat As String = ""

        Private Shared Function Hex(ByVal c As Color) As String
            Return "#" & c.R.ToString("X2") & c.G.ToString("X2") & c.B.ToString("X2")
        End Function

        ''' <summary>Writes the Style body (without ss:ID); also used to tell styles apart.</summary>
        Friend Sub WriteBody(ByVal w As XmlWriter)
            Const ss As String = "urn:schemas-microsoft-com:office:spreadsheet"
            If AlignmentElement.HorizontalAlignment <> HorizontalAlignmentType.Automatic OrElse AlignmentElement.VerticalAlignment <> VerticalAlignmentType.Automatic OrElse AlignmentElement.WrapText Then
                w.WriteStartElement("", "Alignment", ss)
                If AlignmentElement.HorizontalAlignment <> HorizontalAlignmentType.Automatic Then w.WriteAttributeString("ss", "Horizontal", ss, AlignmentElement.HorizontalAlignment.ToString())
                If AlignmentElement.VerticalAlignment <> VerticalAlignmentType.Automatic Then w.WriteAttributeString("ss", "Vertical", ss, AlignmentElement.VerticalAlignment.ToString())
                If AlignmentElement.WrapText Then w.WriteAttributeString("ss", "WrapText", ss, "1")
                w.WriteEndElement()
            End If
            If FontStyle.Bold OrElse FontStyle.Italic OrElse FontStyle.Size > 0 OrElse Not FontStyle.Color.IsEmpty OrElse Not String.IsNullOrEmpty(FontStyle.FontName) Then
                w.WriteStartElement("", "Font", ss)
                If Not String.IsNullOrEmpty(FontStyle.FontName) Then w.WriteAttributeString("ss", "FontName", ss, FontStyle.FontName)
                If FontStyle.Size > 0 Then w.WriteAttributeString("ss", "Size", ss, FontStyle.Size.ToString(CultureInfo.InvariantCulture))
                If Not FontStyle.Color.IsEmpty Then w.WriteAttributeString("ss", "Color", ss, Hex(FontStyle.Color))
                If FontStyle.Bold Then w.WriteAttributeString("ss", "Bold", ss, "1")
                If FontStyle.Italic Then w.WriteAttributeString("ss", "Italic", ss, "1")
                w.WriteEndElement()
            End If
            If Not InteriorStyle.Color.IsEmpty OrElse InteriorStyle.Pattern <> InteriorPatternType.None Then
                w.WriteStartElement("", "Interior", ss)
                If Not InteriorStyle.Color.IsEmpty Then w.WriteAttributeString("ss", "Color", ss, Hex(InteriorStyle.Color))
                If InteriorStyle.Pattern <> InteriorPatternType.None Then w.WriteAttributeString("ss", "Pattern", ss, InteriorStyle.Pattern.ToString())
                w.WriteEndElement()
            End If
            If NumberFormat.Length > 0 Then
                w.WriteStartElement("", "NumberFormat", ss)
                w.WriteAttributeString("ss", "Format", ss, NumberFormat)
                w.WriteEndElement()
            End If
        End Sub
    End Class

    Public Class CellElement
        Public Property Value As Object
        Public Property Style As SingleStyleElement
    End Class

    Public Class RowElement
        Public Property Height As Integer
        Public ReadOnly Property Cells As New List(Of CellElement)
    End Class

    ''' <summary>A worksheet table: its rows in order.</summary>
    Public Class TableElement
        Public ReadOnly Property Rows As New List(Of RowElement)
    End Class

    Public Class ExcelCellFormattingEventArgs : Inherits EventArgs
        Public ReadOnly Property GridRowIndex As Integer
        Public ReadOnly Property GridColumnIndex As Integer
        Public ReadOnly Property GridRowInfoType As Type
        Public ReadOnly Property ExcelCellElement As CellElement
        Public ReadOnly Property ExcelStyleElement As SingleStyleElement
        Public Sub New(ByVal cell As CellElement, ByVal rowIndex As Integer, ByVal columnIndex As Integer, ByVal rowType As Type)
            ExcelCellElement = cell : ExcelStyleElement = cell.Style : GridRowIndex = rowIndex : GridColumnIndex = columnIndex : GridRowInfoType = rowType
        End Sub
    End Class
    Public Delegate Sub ExcelCellFormattingEventHandler(ByVal sender As Object, ByVal e As ExcelCellFormattingEventArgs)

    Public Class ExcelTableCreatedEventArgs : Inherits EventArgs
        Public ReadOnly Property ExcelTableElement As TableElement
        Public ReadOnly Property SheetIndex As Integer
        Public Sub New(ByVal table As TableElement, ByVal sheetIndex As Integer)
            ExcelTableElement = table : Me.SheetIndex = sheetIndex
        End Sub
    End Class
    Public Delegate Sub ExcelTableCreatedEventHandler(ByVal sender As Object, ByVal e As ExcelTableCreatedEventArgs)

End Namespace

Namespace Telerik.WinControls.UI.Export

    ''' <summary>
    ''' Writes a grid to an Excel 2003 XML (SpreadsheetML) file: rows added on ExcelTableCreated
    ''' first, then a header row and one row per grid row, over the visible columns in their order.
    ''' Header cells have GridRowIndex -1; every cell passes through ExcelCellFormatting.
    ''' </summary>
    Public Class ExportToExcelML
        Private Const ss As String = "urn:schemas-microsoft-com:office:spreadsheet"
        Private ReadOnly Grid As RadGridView

        ''' <summary>
        ''' When set, this stub only fills header and data cells with the grid's default back colors
        ''' as solid interiors, while Telerik carries the grid's own cell formatting into the sheet.
        ''' </summary>
        Public Property ExportVisualSettings As Boolean
        Public Property SheetName As String = "Sheet1"

        Public Event ExcelCellFormatting As ExcelCellFormattingEventHandler
        Public Event ExcelTableCreated As ExcelTableCreatedEventHandler

        Public Sub New(ByVal grid As RadGridView)
            Me.Grid = grid
        End Sub

        ''' <summary>Adds a row holding values, one per cell from the first; all its cells share the
        ''' returned style.</summary>
        Public Function AddCustomExcelRow(ByVal table As TableElement, ByVal height As Integer, ByVal ParamArray values As Object()) As SingleStyleElement
            Dim style As New SingleStyleElement
            Dim row As New RowElement With {.Height = height}
            For Each v As Object In values
                row.Cells.Add(New CellElement With {.Value = v, .Style = style})
            Next
            table.Rows.Add(row)
            Return style
        End Function

        Public Sub RunExport(ByVal fileName As String)
            Dim cols As New List(Of GridViewColumn)
            For Each c As GridViewColumn In Grid.Columns
                If c.IsVisible Then cols.Add(c)
            Next

            Dim table As New TableElement
            RaiseEvent ExcelTableCreated(Me, New ExcelTableCreatedEventArgs(table, 0))

            Dim header As New RowElement
            For Each c As GridViewColumn In cols
                Dim cell As New CellElement With {.Value = c.HeaderText, .Style = New SingleStyleElement}
                cell.Style.FontStyle.Bold = True
                If ExportVisualSettings Then SetInterior(cell.Style, Grid.ColumnHeadersDefaultCellStyle.BackColor)
                header.Cells.Add(cell)
                RaiseEvent ExcelCellFormatting(Me, New ExcelCellFormattingEventArgs(cell, -1, c.Index, GetType(GridViewRowInfo)))
            Next
            table.Rows.Add(header)

            For Each r As GridViewRowInfo In Grid.Rows
                Dim row As New RowElement
                For Each c As GridViewColumn In cols
                    Dim v As Object = r.DgvRow.Cells(c.Col.Index).Value
                    Dim cell As New CellElement With {.Value = v, .Style = New SingleStyleElement}
                    If TypeOf v Is DateTime Then cell.Style.NumberFormat = "General Date"
                    If ExportVisualSettings Then SetInterior(cell.Style, Grid.DefaultCellStyle.BackColor)
                    row.Cells.Add(cell)
                    RaiseEvent ExcelCellFormatting(Me, New ExcelCellFormattingEventArgs(cell, r.Index, c.Index, GetType(GridViewRowInfo)))
                Next
                table.Rows.Add(row)
            Next

            Write(fileName, cols, table)
        End Sub

        Private Shared Sub SetInterior(ByVal style As SingleStyleElement, ByVal c As Color)
            If c.IsEmpty Then c = Color.White
            style.InteriorStyle.Color = c
            style.InteriorStyle.Pattern = InteriorPatternType.Solid
        End Sub

        Private Shared Function StyleKey(ByVal s As SingleStyleElement) As String
            Dim sb As New System.Text.StringBuilder
            Using w As XmlWriter = XmlWriter.Create(sb, New XmlWriterSettings With {.ConformanceLevel = ConformanceLevel.Fragment})
                s.WriteBody(w)
            End Using
            Return sb.ToString()
        End Function

        Private Sub Write(ByVal fileName As String, ByVal cols As List(Of GridViewColumn), ByVal table As TableElement)
            ' Equal styles share one ss:ID.
            Dim ids As New Dictionary(Of String, String)
            Dim cellIds As New Dictionary(Of CellElement, String)
            Dim styles As New List(Of SingleStyleElement)
            For Each r As RowElement In table.Rows
                For Each c As CellElement In r.Cells
                    If c.Style Is Nothing Then Continue For
                    Dim k As String = StyleKey(c.Style)
                    If k.Length = 0 Then Continue For
                    If Not ids.ContainsKey(k) Then ids(k) = "s" & (ids.Count + 21) : styles.Add(c.Style)
                    cellIds(c) = ids(k)
                Next
            Next

            Dim settings As New XmlWriterSettings With {.Indent = True, .Encoding = New System.Text.UTF8Encoding(False)}
            Using w As XmlWriter = XmlWriter.Create(fileName, settings)
                w.WriteStartDocument()
                w.WriteProcessingInstruction("mso-application", "progid=""Excel.Sheet""")
                w.WriteStartElement("", "Workbook", ss)
                w.WriteAttributeString("xmlns", "o", Nothing, "urn:schemas-microsoft-com:office:office")
                w.WriteAttributeString("xmlns", "x", Nothing, "urn:schemas-microsoft-com:office:excel")
                w.WriteAttributeString("xmlns", "ss", Nothing, ss)

                w.WriteStartElement("", "Styles", ss)
                For Each s As SingleStyleElement In styles
                    w.WriteStartElement("", "Style", ss)
                    w.WriteAttributeString("ss", "ID", ss, ids(StyleKey(s)))
                    s.WriteBody(w)
                    w.WriteEndElement()
                Next
                w.WriteEndElement()

                w.WriteStartElement("", "Worksheet", ss)
                w.WriteAttributeString("ss", "Name", ss, SheetName)
                w.WriteStartElement("", "Table", ss)
                For Each c As GridViewColumn In cols
                    w.WriteStartElement("", "Column", ss)
                    w.WriteAttributeString("ss", "Width", ss, (c.Width * 0.75).ToString(CultureInfo.InvariantCulture))
                    w.WriteEndElement()
                Next
                For Each r As RowElement In table.Rows
                    w.WriteStartElement("", "Row", ss)
                    If r.Height > 0 Then w.WriteAttributeString("ss", "Height", ss, r.Height.ToString(CultureInfo.InvariantCulture))
                    For Each c As CellElement In r.Cells
                        w.WriteStartElement("", "Cell", ss)
                        If cellIds.ContainsKey(c) Then w.WriteAttributeString("ss", "StyleID", ss, cellIds(c))
                        WriteData(w, c.Value)
                        w.WriteEndElement()
                    Next
                    w.WriteEndElement()
                Next
                w.WriteEndElement()
                w.WriteEndElement()
                w.WriteEndElement()
                w.WriteEndDocument()
            End Using
        End Sub

        Private Shared Sub WriteData(ByVal w As XmlWriter, ByVal v As Object)
            If v Is Nothing OrElse IsDBNull(v) Then Return
            Dim dataType As String = "String"
            Dim text As String
            Select Case System.Type.GetTypeCode(v.GetType())
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    dataType = "Number" : text = Convert.ToString(v, CultureInfo.InvariantCulture)
                Case TypeCode.Boolean
                    dataType = "Boolean" : text = If(CBool(v), "1", "0")
                Case TypeCode.DateTime
                    dataType = "DateTime" : text = CDate(v).ToString("yyyy-MM-dd\THH:mm:ss", CultureInfo.InvariantCulture)
                Case Else
                    text = v.ToString()
            End Select
            w.WriteStartElement("", "Data", ss)
            w.WriteAttributeString("ss", "Type", ss, dataType)
            w.WriteString(text)
            w.WriteEndElement()
        End Sub
    End Class

End Namespace
