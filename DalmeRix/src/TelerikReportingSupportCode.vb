' Renders Telerik reports to PDF, XLS, RTF or TIFF files with ReportProcessor and adds a default
' extension to the target path; PDF output is then re-saved with print-only encryption. Also
' converts report units to centimetres and builds settings file paths under the application's
' temp\reports folder. TelerikReportSerializer walks a report's sections and items recursively and
' records visibility, font size, bold and group print-on-every-page settings as DataTable rows. It
' writes those rows to XML, then later reads the file back and applies each row to the first item
' found by name. SaveReportFormatToFile must have run for a report type before
' FormatReportFromFile can find its file.
Option Explicit On
Imports System.IO
Imports System.Data.Sql
Imports Telerik.Reporting
Imports Telerik.Reporting.Drawing
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.Data
Imports Telerik.WinControls.Export
Imports Telerik.WinControls
Imports System.Data
Imports System.IO.File
Imports System.IO.Directory
Imports System.Data.OleDb



Module TelerikReportingSupportCode

    Public UniquePrimaryOrderColumnName As String = "ZallevexUniqueCol_01"


    ''' <summary>
    ''' Any exception from rendering, writing or securing the file is logged with a location tag and
    ''' turned into False. True means no exception reached this method.
    ''' </summary>
    Public Function ExportTelerikReportToPDF(ByVal reportName As String, ByVal reportToExport As Telerik.Reporting.Report) As Boolean
        Try

            Dim deviceInfo As Hashtable = Nothing
            ' When fonts are not to be embedded, the FontEmbedding "None" device setting keeps
            ' them out of the PDF. Otherwise deviceInfo stays Nothing and the renderer's defaults
            ' apply.
            If EmbedFontsInReport = False Then
                deviceInfo = New Hashtable()
                deviceInfo("FontEmbedding") = "None"
            End If

            Dim reportProcessor As New Telerik.Reporting.Processing.ReportProcessor
            Dim renderResult As Telerik.Reporting.Processing.RenderingResult = reportProcessor.RenderReport("PDF", reportToExport, deviceInfo)

            ' The extension test ignores case, so "Sales.PDF" is kept as it is and "Sales" becomes
            ' "Sales.pdf". FileMode.Create overwrites an existing file.
            Using fs As New FileStream(IIf(reportName.ToLower.EndsWith(".pdf"), reportName, reportName & ".pdf"), FileMode.Create)
                fs.Write(renderResult.DocumentBytes, 0, renderResult.DocumentBytes.Length)
                fs.Flush()
                fs.Close()
            End Using
            ' The same path expression is repeated so the securing step works on the file just
            ' written. It runs after the Using block, so the stream is already closed and the file
            ' can be copied and deleted.
            SecureExported_PDF_File_Without_ExceptionHandling(IIf(reportName.ToLower.EndsWith(".pdf"), reportName, reportName & ".pdf"))

            Return True
        Catch ex As Exception
            LogError(ex.ToString & " ::@dalmerix.TelerikCode.ExportTelerikReportToPDF")
            Return False
        End Try
    End Function

    Public Function ExportTelerikReportToExcel(ByVal reportName As String, ByVal reportToExport As Telerik.Reporting.Report) As Boolean
        Try
            Dim reportProcessor As New Telerik.Reporting.Processing.ReportProcessor
            Dim renderResult As Telerik.Reporting.Processing.RenderingResult = reportProcessor.RenderReport("XLS", reportToExport, Nothing)

            ' This EndsWith test is case-sensitive, so "Book.XLS" becomes "Book.XLS.xls".
            Using fs As New FileStream(IIf(reportName.EndsWith(".xls"), reportName, reportName & ".xls"), FileMode.Create)
                fs.Write(renderResult.DocumentBytes, 0, renderResult.DocumentBytes.Length)
                fs.Flush()
                fs.Close()
            End Using

            Return True
        Catch ex As Exception
            ' Failures are logged without a location tag, and False is returned.
            LogError(ex.ToString)
            Return False
        End Try
    End Function

    Public Function ExportTelerikReportToWord(ByVal reportName As String, ByVal reportToExport As Telerik.Reporting.Report) As Boolean
        Try
            Dim reportProcessor As New Telerik.Reporting.Processing.ReportProcessor
            Dim renderResult As Telerik.Reporting.Processing.RenderingResult = reportProcessor.RenderReport("RTF", reportToExport, Nothing)

            ' The RTF rendering is stored under a .doc extension, and the check is case-sensitive
            ' as in the Excel export.
            Using fs As New FileStream(IIf(reportName.EndsWith(".doc"), reportName, reportName & ".doc"), FileMode.Create)
                fs.Write(renderResult.DocumentBytes, 0, renderResult.DocumentBytes.Length)
                fs.Flush()
                fs.Close()
            End Using
            Return True
        Catch ex As Exception
            LogError(ex.ToString)
            Return False
        End Try
    End Function

    Public Function ExportTelerikReportToImage(ByVal reportName As String, ByVal reportToExport As Telerik.Reporting.Report) As Boolean
        Try
            Dim deviceInfo As Hashtable = New Hashtable()
            ' The IMAGE renderer takes its picture format from the OutputFormat device setting.
            ' TIFF matches the .tif extension added below.
            deviceInfo("OutputFormat") = "TIFF"
            Dim reportProcessor As New Telerik.Reporting.Processing.ReportProcessor
            Dim renderResult As Telerik.Reporting.Processing.RenderingResult = reportProcessor.RenderReport("IMAGE", reportToExport, deviceInfo)

            ' There is no explicit Flush here. Disposing the FileStream at End Using writes any
            ' buffered bytes.
            Using fs As New FileStream(IIf(reportName.EndsWith(".tif"), reportName, reportName & ".tif"), FileMode.Create)
                fs.Write(renderResult.DocumentBytes, 0, renderResult.DocumentBytes.Length)
            End Using
            Return True
        Catch ex As Exception
            LogError(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Converts to centimetres, for example 2 inch = 5.08 cm, 15 mm = 1.5 cm, 6 pica ≈ 2.54 cm, and
    ''' 96 px ≈ 2.54 cm (96 DPI), 72 pt ≈ 2.54 cm. Other unit types match no case, so Unit's
    ''' default value is returned.
    ''' </summary>
    Public Function ConvertUnitToCentimeters(ByVal Measure As Unit) As Unit
        Select Case Measure.Type
            Case UnitType.Cm
                Return Measure
            Case UnitType.Inch
                Return New Unit(Measure.Value * 2.54, UnitType.Cm)
            Case UnitType.Mm
                Return New Unit(Measure.Value * 0.1, UnitType.Cm)
            Case UnitType.Pica
                Return New Unit(Measure.Value * 0.423333333, UnitType.Cm)
            Case UnitType.Pixel
                Return New Unit(Measure.Value * 0.026458333, UnitType.Cm)
            Case UnitType.Point
                Return New Unit(Measure.Value * 0.035277778, UnitType.Cm)
        End Select
    End Function

    Public Function GetReportAdvancedFormattingFileName(ByVal Rep As Telerik.Reporting.Report, ByVal _UID As String) As String
        ' For report type "MyApp.SalesReport" and UID "42", the result is
        ' StartupPath\temp\reports\MyApp.SalesReport_42.trxml. A blank UID drops the underscore
        ' part.
        Return Application.StartupPath & "\temp\reports\" & Rep.GetType.ToString & IIf(_UID.Trim.Length > 0, "_" & _UID, "") & ".trxml"

    End Function

    ''' <summary>
    ''' Holds a report and a table of setting rows. Dispose releases only the table; the report
    ''' itself is not disposed here.
    ''' </summary>
    Public Class TelerikReportSerializer : Implements System.IDisposable
        Private RepObject As Telerik.Reporting.Report
        Private TBL As DataTable
        ''' <summary>
        ''' These values are stored as integers in the PropertyType column of saved files, so
        ''' renumbering them would misread existing files.
        ''' </summary>
        Public Enum EnumReportObjectProperty
            Visible = 0
            PrintOnEveryPage = 1
            Fontsize = 2
            FontBold = 3

        End Enum

        Sub New(ByVal _RepObject As Telerik.Reporting.Report)
            RepObject = _RepObject
            ' These column names are the keys that FormatReportItems reads back from the XML file.
            TBL = New DataTable("d")
            With TBL.Columns
                .Add("controlname", GetType(String))
                .Add("controltype", GetType(String))
                .Add("PropertyType", GetType(Integer))
                .Add("value", GetType(String))

            End With
            ' Makes sure the temp\reports folder exists before any settings file is written there.
            ValidateTempFolderExistance("reports")
        End Sub

        ''' <summary>
        ''' Boolean arguments arrive as the strings "True" or "False" through VB conversion, and
        ''' CBool reads those back.
        ''' </summary>
        Private Sub AddProperty(ByVal ControlName As String, ByVal ControlType As String, ByVal PropertyType As EnumReportObjectProperty, ByVal PropertyValue As String)
            Dim rw As DataRow = TBL.NewRow
            With rw
                .Item("controlname") = ControlName
                .Item("PropertyType") = PropertyType
                .Item("value") = PropertyValue
                .Item("controltype") = ControlType
            End With
            TBL.Rows.Add(rw)

        End Sub

        Private Function GetReportFormatFileName() As String
            Return Application.StartupPath & "\temp\reports\" & RepObject.GetType.ToString & "_Format.xml"
        End Function

        Public Sub SaveReportFormatToFile()
            ' Clearing the table first stops a repeated save from writing duplicate rows.
            TBL.Clear()
            TBL.AcceptChanges()

            For Each itm As Object In RepObject.Items
                ParseItems(itm)
            Next
            Dim substituteDataSet As New DataSet("D")
            ' A copy is added because a DataTable can belong to only one DataSet. Adding TBL
            ' itself would make the next save fail.
            substituteDataSet.Tables.Add(TBL.Copy)
            ' The file name depends only on the report type, so every instance of that report
            ' shares one settings file.
            substituteDataSet.WriteXml(GetReportFormatFileName)


        End Sub

        Public Sub FormatReportFromFile()
            Dim substituteDataSet As New DataSet
            ' ReadXml throws if no file has been saved yet. WriteXml stored no schema, so every
            ' column comes back as text, which is why FormatReportItems uses CInt, CBool and Val.
            substituteDataSet.ReadXml(GetReportFormatFileName)
            TBL = substituteDataSet.Tables(0)
            FormatReportItems()
        End Sub

        Private Sub ParseItems(ByVal obj As Object)
            ' Sections record only Visible, plus PrintOnEveryPage for group headers and footers.
            ' Other report items also record font size and bold.
            If GetType(Telerik.Reporting.ReportSectionBase).IsAssignableFrom(obj.GetType) Then
                Dim ob As Telerik.Reporting.ReportSectionBase = obj
                AddProperty(ob.Name, ob.GetType.ToString, EnumReportObjectProperty.Visible, ob.Visible)

                ' Types are compared by exact name, so a class derived from a group section gets
                ' no PrintOnEveryPage row.
                Select Case obj.GetType.ToString
                    Case GetType(Telerik.Reporting.GroupHeaderSection).ToString
                        Dim oGH As Telerik.Reporting.GroupHeaderSection = obj
                        AddProperty(oGH.Name, oGH.GetType.ToString, EnumReportObjectProperty.PrintOnEveryPage, oGH.PrintOnEveryPage)
                        oGH = Nothing

                    Case GetType(Telerik.Reporting.GroupFooterSection).ToString
                        Dim oGF As Telerik.Reporting.GroupFooterSection = obj
                        AddProperty(oGF.Name, oGF.GetType.ToString, EnumReportObjectProperty.PrintOnEveryPage, oGF.PrintOnEveryPage)
                        oGF = Nothing
                End Select
                ' Recursion reaches nested children, giving one set of rows per named item at any
                ' depth.
                For Each itm As Object In ob.Items
                    ParseItems(itm)
                Next
                ob = Nothing
            ElseIf GetType(Telerik.Reporting.ReportItem).IsAssignableFrom(obj.GetType) Then
                Dim ri As Telerik.Reporting.ReportItem = obj
                AddProperty(ri.Name, ri.GetType.ToString, EnumReportObjectProperty.Visible, ri.Visible)
                ' Only the number is stored, for example "10" for 10pt, with a point for any
                ' fraction ("10.5") as Val reads it back. The unit is taken from the control when
                ' the setting is restored.
                AddProperty(ri.Name, ri.GetType.ToString, EnumReportObjectProperty.Fontsize, ri.Style.Font.Size.Value.ToString(Globalization.CultureInfo.InvariantCulture))
                AddProperty(ri.Name, ri.GetType.ToString, EnumReportObjectProperty.FontBold, ri.Style.Font.Bold)
                For Each itm As Object In ri.Items
                    ParseItems(itm)
                Next
                ri = Nothing

            End If

        End Sub

        Private Sub FormatReportItems()
            ' Sub to parse controls and set specifc property from a data table 
            For Each rw As DataRow In TBL.Rows

                ' Find with True searches all descendants. Only the first match is used, so items
                ' sharing a name all take their settings from the rows aimed at the first one.
                ' Rows whose names are no longer in the report are skipped.
                Dim FoundItems As ReportItemBase() = RepObject.Items.Find(rw.Item("controlname"), True)
                If FoundItems.Length > 0 Then

                    Dim obj As Object = FoundItems(0)


                    ' Rows are applied in table order, so a later row for the same item and
                    ' property overrides an earlier one.
                    Select Case CInt(rw.Item("PropertyType"))
                        Case EnumReportObjectProperty.FontBold

                            ' Bold and size are saved for every ReportItem but restored only on
                            ' TextBox items.
                            If GetType(Telerik.Reporting.TextBox).IsAssignableFrom(obj.GetType) Then
                                Dim tb As Telerik.Reporting.TextBox = obj
                                With tb.Style.Font
                                    .Bold = CBool(rw.Item("value"))
                                End With
                            End If
                        Case EnumReportObjectProperty.Fontsize
                            If GetType(Telerik.Reporting.TextBox).IsAssignableFrom(obj.GetType) Then
                                Dim tb As Telerik.Reporting.TextBox = obj

                                With tb.Style.Font
                                    ' A value of "10.5" on a control sized in points gives 10.5pt.
                                    ' Val returns 0 for text that does not start with a number.
                                    .Size = New Telerik.Reporting.Drawing.Unit(Val(rw.Item("value")), .Size.Type)
                                End With
                            End If
                        Case EnumReportObjectProperty.PrintOnEveryPage

                            Select Case obj.GetType.ToString
                                Case GetType(Telerik.Reporting.GroupHeaderSection).ToString
                                    Dim oGH As Telerik.Reporting.GroupHeaderSection = obj
                                    oGH.PrintOnEveryPage = CBool(rw.Item("value"))
                                Case GetType(Telerik.Reporting.GroupFooterSection).ToString
                                    Dim oGF As Telerik.Reporting.GroupFooterSection = obj
                                    oGF.PrintOnEveryPage = CBool(rw.Item("value"))
                            End Select


                        Case EnumReportObjectProperty.Visible
                            ' The section test comes first. Any other item is set through
                            ' ReportItemBase, and anything else is left unchanged.
                            If GetType(Telerik.Reporting.ReportSectionBase).IsAssignableFrom(obj.GetType) Then
                                CType(obj, Telerik.Reporting.ReportSectionBase).Visible = CBool(rw.Item("value"))

                            ElseIf GetType(Telerik.Reporting.ReportItemBase).IsAssignableFrom(obj.GetType) Then
                                CType(obj, Telerik.Reporting.ReportItemBase).Visible = CBool(rw.Item("value"))

                            End If
                    End Select

                End If
            Next

        End Sub


#Region "IDisposable Support"
        Private disposedValue As Boolean = False        ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            ' The flag makes a repeated Dispose call a no-op, so TBL is disposed at most once.
            If Not Me.disposedValue Then
                If disposing Then
                    If Not IsNothing(TBL) Then TBL.Dispose()
                End If

            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region


    End Class
End Module
