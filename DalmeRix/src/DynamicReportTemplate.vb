' Adds template-driven content to a Telerik report. Each row of a contents table is filtered by
' template number and adds either a picture box or a one-cell HTML table to one of four report
' sections, creating that section when the report lacks it. Every item this code adds is named
' with a "_Temp" suffix, and ClearTemplate relies on that suffix to strip the items and give back
' their height. SetExistingContent gathers a touched section's own items into one panel named
' "Pnl_PnlTemp", which ClearTemplate later unpacks. The chosen template number is stored per
' report type and UID in an XML settings file, so the last choice can be reapplied later, and the
' required order is clear, then build, then move existing content.
Imports Telerik.Reporting.Drawing
Public Class DynamicReportTemplate
    Implements IDisposable
    ''' <summary>
    ''' These values are compared with the integer ReportSection column, so the stored data must use
    ''' PageHeader=0, PageFooter=1, ReportHeader=2 and ReportFooter=3; any other value is skipped by
    ''' the builder.
    ''' </summary>
    Public Enum ReportSections
        PageHeader
        PageFooter
        ReportHeader
        ReportFooter
    End Enum
    ''' <summary>
    ''' Compared with the ContentType column: 0 adds a picture and 1 adds HTML text; any other value
    ''' makes SetContent add nothing, though the section still grows by the row's height.
    ''' </summary>
    Public Enum ContentTypes
        Image
        Text
    End Enum
    ''' <summary>
    ''' The settings file sits beside the executable, and its keys are the report's full type name
    ''' joined to the UID, so one report class can remember a separate template for each UID.
    ''' </summary>
    Private Function ReportTemplatesFileName() As String
        Return Application.StartupPath & "\DalmeRix_ReportTemplates_Settings.xml"
    End Function
    ''' <summary>
    ''' Storing "0" turns off reapplying, because BuildReportBasedOnLastSelectedTemplate acts only
    ''' on values above 0.
    ''' </summary>
    Public Sub DeleteReportLastTemplateHistory(ByVal _Rep As Telerik.Reporting.Report, ByVal _ReportUID As String)
        xmlSettings.WriteXML(ReportTemplatesFileName(), _Rep.GetType.ToString & _ReportUID, "0")
    End Sub
    ''' <summary>
    ''' Returns True only when the settings file exists, the stored number is above 0, both data
    ''' files exist and the build raises no exception; every other path returns False and leaves the
    ''' report untouched.
    ''' </summary>
    Public Function BuildReportBasedOnLastSelectedTemplate(ByVal _Rep As Telerik.Reporting.Report, ByVal _ReportUID As String, ByVal _ViewerControl As Telerik.ReportViewer.WinForms.ReportViewer) As Boolean
        If System.IO.File.Exists(ReportTemplatesFileName) Then
            Dim lastTemplate As Integer
            ' Val reads leading digits only, so a stored value that is not numeric becomes 0 and
            ' falls through to False.
            lastTemplate = Val(xmlSettings.ReadXML(ReportTemplatesFileName(), _Rep.GetType.ToString & _ReportUID))

            If lastTemplate > 0 Then
                If System.IO.File.Exists(DynamicReport_ContentTable_FiltePath) AndAlso System.IO.File.Exists(DynamicReport_TemplatesDefinitionTable_FilePath) Then
                    Try
                        Dim reportContentsDs As New DataSet, reportTemplatesDS As New DataSet
                        reportTemplatesDS.ReadXml(DynamicReport_TemplatesDefinitionTable_FilePath, XmlReadMode.Auto)
                        ' Only the first table of the contents file feeds the build; its rows are
                        ' later filtered by their template column.
                        reportContentsDs.ReadXml(DynamicReport_ContentTable_FiltePath, XmlReadMode.Auto)
                        Using DynamicReportTemplate1 As New DynamicReportTemplate
                            DynamicReportTemplate1.ClearTemplate(_Rep)
                            DynamicReportTemplate1.BuildReport_Using_Template(_Rep, lastTemplate, reportContentsDs.Tables(0), _ReportUID)
                            If Not IsNothing(_ViewerControl) Then
                                ' Makes the viewer render again with the rebuilt sections; the
                                ' viewer may be Nothing when the report is built with no screen
                                ' attached.
                                _ViewerControl.RefreshReport()
                            End If
                            Return True
                        End Using
                    Catch ex As Exception
                        ' A failure here can happen after some sections were already changed, so
                        ' the report may be partly built when False is returned.
                        LogError(ex.ToString & " :: @Dalmerix.DynamicReportTemplate.BuildReportBasedOnLastSelectedTemplate")
                        Return False
                    End Try
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' When GetUserSelection returns True, the value in Startx is used as the template number to
    ''' build and is saved under the same key that BuildReportBasedOnLastSelectedTemplate reads. A
    ''' Nothing contents table skips everything and still returns True; False comes only from the
    ''' selection step.
    ''' </summary>
    Public Function GetRequired_ReportTemplate(ByRef Rep As Telerik.Reporting.Report, ByVal TemplateContentsTbl As DataTable, ByVal ReportTemplatesTbl As DataTable, ByVal _ReportUID As String) As Boolean
        If Not IsNothing(TemplateContentsTbl) Then
            If GetUserSelection(ReportTemplatesTbl.DefaultView, "status=1", False, "", 0, -1, 0, 0) Then
                BuildReport_Using_Template(Rep, Startx, TemplateContentsTbl, _ReportUID)
                xmlSettings.WriteXML(ReportTemplatesFileName, Rep.GetType.ToString & _ReportUID, Startx)
            Else
                Return False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Each matching row adds its Height, in pixels, both to its section's height and as one docked
    ''' item of that height. A section's final height is therefore its starting height plus the sum
    ''' of its rows. Example: a new page header with rows of 40 and 25 ends at 65 px and holds two
    ''' items.
    ''' </summary>
    Public Sub BuildReport_Using_Template(ByRef Rep As Telerik.Reporting.Report, ByVal Template As Integer, ByVal TemplateContentsTbl As DataTable, ByVal _ReportUID As String)
        If Not IsNothing(TemplateContentsTbl) Then
            ' Clearing first removes earlier template items and subtracts their heights, so
            ' building the same template twice does not stack the content or the height.
            ClearTemplate(Rep)
            ' Disposing the view at End Using leaves the table's rows intact; the filter compares
            ' the template column with the given number.
            Using dv As DataView = New DataView(TemplateContentsTbl, "template=" & Template, "", DataViewRowState.CurrentRows)
                ' Holds the sections found before any are added; if the report has several
                ' sections of one kind, the last one in Items is kept.
                Dim ReportSectionsClass As ReportSectionsClass = GetReportSections(Rep)
                For Each drv As DataRowView In dv
                    Select Case CInt(drv("ReportSection"))
                        Case ReportSections.PageHeader
                            If IsNothing(ReportSectionsClass.PageHeader) Then
                                ' A new section starts at 0 px and ends in "_Temp", so
                                ' ClearTemplate removes it whole rather than only its children.
                                ReportSectionsClass.PageHeader = New Telerik.Reporting.PageHeaderSection()
                                ReportSectionsClass.PageHeader.Height = New Telerik.Reporting.Drawing.Unit(0, Telerik.Reporting.Drawing.UnitType.Pixel)
                                ReportSectionsClass.PageHeader.Name = "PageHeader_Temp"
                                Rep.Items.Add(ReportSectionsClass.PageHeader)
                            Else
                                ' An existing section may be hidden, so it is shown because
                                ' content is being placed in it.
                                ReportSectionsClass.PageHeader.Visible = True
                            End If
                            ReportSectionsClass.PageHeader.Height += New Telerik.Reporting.Drawing.Unit(drv("Height"), Telerik.Reporting.Drawing.UnitType.Pixel)
                            ' Rep.Width is passed so that a text table's single column spans the
                            ' full report width.
                            SetContent(ReportSectionsClass.PageHeader, drv("ContentType"), drv("Height"), Rep.Width, drv("Text").ToString, drv("Image"))
                        Case ReportSections.PageFooter
                            If IsNothing(ReportSectionsClass.PageFooter) Then
                                ReportSectionsClass.PageFooter = New Telerik.Reporting.PageFooterSection()
                                ReportSectionsClass.PageFooter.Height = New Telerik.Reporting.Drawing.Unit(0, Telerik.Reporting.Drawing.UnitType.Pixel)
                                ReportSectionsClass.PageFooter.Name = "PageFooter_Temp"
                                Rep.Items.Add(ReportSectionsClass.PageFooter)
                            Else
                                ReportSectionsClass.PageFooter.Visible = True
                            End If
                            ReportSectionsClass.PageFooter.Height += New Telerik.Reporting.Drawing.Unit(drv("Height"), Telerik.Reporting.Drawing.UnitType.Pixel)
                            SetContent(ReportSectionsClass.PageFooter, drv("ContentType"), drv("Height"), Rep.Width, drv("Text").ToString, drv("Image"))
                        Case ReportSections.ReportHeader
                            If IsNothing(ReportSectionsClass.ReportHeader) Then
                                ReportSectionsClass.ReportHeader = New Telerik.Reporting.ReportHeaderSection()
                                ReportSectionsClass.ReportHeader.Height = New Telerik.Reporting.Drawing.Unit(0, Telerik.Reporting.Drawing.UnitType.Pixel)
                                ReportSectionsClass.ReportHeader.Name = "ReportHeader_Temp"
                                Rep.Items.Add(ReportSectionsClass.ReportHeader)
                            Else
                                ReportSectionsClass.ReportHeader.Visible = True
                            End If
                            ReportSectionsClass.ReportHeader.Height += New Telerik.Reporting.Drawing.Unit(drv("Height"), Telerik.Reporting.Drawing.UnitType.Pixel)
                            SetContent(ReportSectionsClass.ReportHeader, drv("ContentType"), drv("Height"), Rep.Width, drv("Text").ToString, drv("Image"))
                        Case ReportSections.ReportFooter
                            If IsNothing(ReportSectionsClass.ReportFooter) Then
                                ReportSectionsClass.ReportFooter = New Telerik.Reporting.ReportFooterSection()
                                ReportSectionsClass.ReportFooter.Height = New Telerik.Reporting.Drawing.Unit(0, Telerik.Reporting.Drawing.UnitType.Pixel)
                                ReportSectionsClass.ReportFooter.Name = "ReportFooter_Temp"
                                Rep.Items.Add(ReportSectionsClass.ReportFooter)
                            Else
                                ReportSectionsClass.ReportFooter.Visible = True
                            End If
                            ReportSectionsClass.ReportFooter.Height += New Telerik.Reporting.Drawing.Unit(drv("Height"), Telerik.Reporting.Drawing.UnitType.Pixel)
                            SetContent(ReportSectionsClass.ReportFooter, drv("ContentType"), drv("Height"), Rep.Width, drv("Text").ToString, drv("Image"))
                    End Select
                Next
                ReportSectionsClass = Nothing
            End Using
            ' Runs once after all rows are placed, so each original section now holding template
            ' items has its own items gathered into a panel.
            SetExistingContent(Rep)
        End If
    End Sub
    ''' <summary>
    ''' Height arrives in pixels. Image is the raw column value and may be DBNull, in which case the
    ''' picture box stays empty but still takes up its height.
    ''' </summary>
    Private Sub SetContent(ByRef RepItem As Telerik.Reporting.ReportItemBase, ByVal ContentType As ContentTypes, ByVal Height As Decimal, ByVal Width As Telerik.Reporting.Drawing.Unit, Optional ByVal Text As String = "", Optional ByVal Image As Object = Nothing)
        Select Case ContentType
            Case ContentTypes.Image
                Dim PictureItem As Telerik.Reporting.PictureBox = New Telerik.Reporting.PictureBox()
                With PictureItem
                    .Name = "Img_Temp"
                    .Height = New Telerik.Reporting.Drawing.Unit(Convert.ToDouble(Height), Telerik.Reporting.Drawing.UnitType.Pixel)
                    .Dock = System.Windows.Forms.DockStyle.Top
                    ' Stretch fills the docked width at the row's height, so the picture's aspect
                    ' ratio is not kept.
                    .Sizing = Telerik.Reporting.Drawing.ImageSizeMode.Stretch
                    If Not IsDBNull(Image) Then
                        .Value = GetImage(Image)
                    End If
                End With
                RepItem.Items.Add(PictureItem)
            Case ContentTypes.Text
                RepItem.Items.Add(CreateHtmlTable(Height, Text, Width))
        End Select
    End Sub
    ''' <summary>
    ''' Skips items that are themselves template-made, such as sections the builder created. For an
    ''' original item holding template children, its non-template children are collected into one
    ''' top-docked panel appended after the template items. ClearOriginalTemplate then drops those
    ''' children from the item, keeping only "_Temp" and "_PnlTemp" entries.
    ''' </summary>
    Private Sub SetExistingContent(ByRef Rep As Telerik.Reporting.Report)
        Dim objitems As Telerik.Reporting.ReportItemBase, Paneltoinsert As Telerik.Reporting.Panel, itmtomv As Telerik.Reporting.ReportItem
        For Each objitems In Rep.Items
            If Not objitems.Name.EndsWith("_Temp") Then
                If CheckIfHasTempCtl(objitems) Then
                    Paneltoinsert = New Telerik.Reporting.Panel()
                    With Paneltoinsert
                        ' "Pnl_PnlTemp" ends in "_PnlTemp" but not in "_Temp", so this loop leaves
                        ' it in place and ClearTemplate unpacks it instead of deleting it.
                        .Name = "Pnl_PnlTemp"
                        .Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(2, Telerik.Reporting.Drawing.UnitType.Pixel), New Telerik.Reporting.Drawing.Unit(0, Telerik.Reporting.Drawing.UnitType.Pixel))
                        .Dock = System.Windows.Forms.DockStyle.Top
                    End With
                    For Each itmtomv In objitems.Items
                        With itmtomv
                            If Not .Name.EndsWith("_Temp") Then
                                ' The moved item is removed from the section afterwards by
                                ' ClearOriginalTemplate, not here, so the collection being looped
                                ' over is not changed during the loop.
                                Paneltoinsert.Items.Add(itmtomv)
                            End If
                        End With
                    Next
                    objitems.Items.Add(Paneltoinsert)
                    ClearOriginalTemplate(objitems)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Checks direct children only and returns True on the first one whose name ends in "_Temp".
    ''' </summary>
    Private Function CheckIfHasTempCtl(ByVal ct As Telerik.Reporting.ReportItemBase) As Boolean
        Dim ctlitem As Telerik.Reporting.ReportItem
        For Each ctlitem In ct.Items
            With ctlitem
                If .Name.EndsWith("_Temp") Then
                    Return True
                End If
            End With
        Next
        Return False
    End Function
    ''' <summary>
    ''' Builds a one-by-one table: a column as wide as the report, a body row of Height pixels, one
    ''' column group, one row group and an HTML text box as the only cell. Alignment comes from the
    ''' first of these case-sensitive forms found, checked in the order center, right, left; with no
    ''' match the default stays. Example: "&lt;P align=right&gt;Total&lt;/P&gt;" gives Right, and
    ''' GetHtml turns the markup into &lt;P align="right"&gt;.
    ''' </summary>
    Private Function CreateHtmlTable(ByVal Height As Decimal, ByVal Text As String, ByVal Width As Telerik.Reporting.Drawing.Unit) As Telerik.Reporting.Table
        Dim oTable As New Telerik.Reporting.Table
        With oTable
            .Name = "tbl_Temp"
            .Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(2, Telerik.Reporting.Drawing.UnitType.Pixel), New Telerik.Reporting.Drawing.Unit(Convert.ToDouble(Height), Telerik.Reporting.Drawing.UnitType.Pixel))
            .Dock = System.Windows.Forms.DockStyle.Top
            .Body.Columns.Add(New Telerik.Reporting.TableBodyColumn(Width))
            .Body.Rows.Add(New Telerik.Reporting.TableBodyRow(New Telerik.Reporting.Drawing.Unit(Convert.ToDouble(Height), Telerik.Reporting.Drawing.UnitType.Pixel)))
            .ColumnGroups.Add(New Telerik.Reporting.TableGroup())

            Dim RowGroup As New Telerik.Reporting.TableGroup()
            RowGroup.Grouping.AddRange(New Telerik.Reporting.Data.Grouping() {New Telerik.Reporting.Data.Grouping("")})
            oTable.RowGroups.Add(RowGroup)


            Dim HtmlTextBoxItem As New Telerik.Reporting.HtmlTextBox()

            With HtmlTextBoxItem
                If Text.Contains("<P align=center") Then
                    .Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
                ElseIf Text.Contains("<P align=right") Then
                    .Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Right
                ElseIf Text.Contains("<P align=left") Then
                    .Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
                End If
                .Value = GetHtml(Text)
                ' At data binding the handler checks the box's value as XHTML and replaces it with
                ' "Invalid Html" when it fails.
                AddHandler .ItemDataBinding, AddressOf HtmlTextBox1_ItemDataBinding
            End With

            ' SetCellContent places the box in cell (0,0), and adding it to Items also makes it a
            ' child of the table.
            oTable.Body.SetCellContent(0, 0, HtmlTextBoxItem)
            oTable.Items.AddRange(New Telerik.Reporting.ReportItemBase() {HtmlTextBoxItem})
        End With
        Return oTable
    End Function
    ''' <summary>
    ''' Walks top-level items from last to first, so RemoveAt never shifts an index not yet visited.
    ''' Items named "_Temp" are removed whole. Otherwise each "_Temp" child's height is subtracted
    ''' from its section before removal, and each "_PnlTemp" panel's items move back into the
    ''' section. Example: a 30 px page header that gained 40 and 25 px items is at 95 px and returns
    ''' to 30.
    ''' </summary>
    Public Sub ClearTemplate(ByRef Rep As Telerik.Reporting.Report)
        Dim i As Integer, j As Integer, Item As Telerik.Reporting.ReportItemBase, Item2 As Telerik.Reporting.ReportItem
        For i = Rep.Items.Count - 1 To 0 Step -1
            Item = Rep.Items.Item(i)
            If Item.Name.EndsWith("_Temp") Then
                Rep.Items.RemoveAt(i)
            Else
                ' Items moved out of a panel are appended at indexes above j, and this loop runs
                ' downward, so they are not visited again.
                For j = Item.Items.Count - 1 To 0 Step -1
                    If Item.Items.Item(j).Name.EndsWith("_Temp") Then
                        ' Only the four section kinds have their height reduced; any other
                        ' top-level item loses its "_Temp" children with no height change.
                        If TypeOf Rep.Items.Item(i) Is Telerik.Reporting.ReportFooterSection Then
                            With DirectCast(Rep.Items.Item(i), Telerik.Reporting.ReportFooterSection)
                                .Height -= DirectCast(.Items(j), Telerik.Reporting.ReportItem).Height
                            End With
                        ElseIf TypeOf Rep.Items.Item(i) Is Telerik.Reporting.ReportHeaderSection Then
                            With DirectCast(Rep.Items.Item(i), Telerik.Reporting.ReportHeaderSection)
                                .Height -= DirectCast(.Items(j), Telerik.Reporting.ReportItem).Height
                            End With
                        ElseIf TypeOf Rep.Items.Item(i) Is Telerik.Reporting.PageFooterSection Then
                            With DirectCast(Rep.Items.Item(i), Telerik.Reporting.PageFooterSection)
                                .Height -= DirectCast(.Items(j), Telerik.Reporting.ReportItem).Height
                            End With
                        ElseIf TypeOf Rep.Items.Item(i) Is Telerik.Reporting.PageHeaderSection Then
                            With DirectCast(Rep.Items.Item(i), Telerik.Reporting.PageHeaderSection)
                                .Height -= DirectCast(.Items(j), Telerik.Reporting.ReportItem).Height
                            End With
                        End If
                        Item.Items.RemoveAt(j)
                    ElseIf Item.Items.Item(j).Name.EndsWith("_PnlTemp") Then
                        For Each Item2 In Item.Items.Item(j).Items
                            Item.Items.Add(Item2)
                        Next
                        Item.Items.RemoveAt(j)
                    End If
                Next
            End If
            Item = Nothing
        Next
    End Sub
    ''' <summary>
    ''' Runs backwards so removals do not shift unvisited indexes; anything not ending in "_Temp" or
    ''' "_PnlTemp" is dropped.
    ''' </summary>
    Private Sub ClearOriginalTemplate(ByRef RepItem As Telerik.Reporting.ReportItemBase)
        Dim x As Integer, y As Telerik.Reporting.ReportItemBase = RepItem
        For x = y.Items.Count - 1 To 0 Step -1
            If Not (y.Items(x).Name.EndsWith("_Temp") Or y.Items(x).Name.EndsWith("_PnlTemp")) Then
                y.Items.RemoveAt(x)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Puts quotes around unquoted attribute values inside tags, as XHTML requires, so the text can
    ''' pass the data-binding check. Example: &lt;P align=center class=x&gt; becomes &lt;P
    ''' align="center" class="x"&gt;, with the space closing the first value and the "&gt;" closing
    ''' the second.
    ''' </summary>
    Public Shared Function GetHtml(ByVal str As String) As String
        Dim newStr, cutStr As String    ' strings for internal work
        Dim i, index As Integer         ' indexes
        Dim getIt As Boolean            ' write the contents of the source string or not
        Dim inTag As Boolean            ' between "<" and ">"

        cutStr = str    ' assign the string to cut
        newStr = cutStr ' assign the string to return
        index = 0       ' initialize the index to change the insertion point for the quotes
        getIt = False   ' initialize getIt

        ' ... main loop
        For i = 0 To str.Length - 1
            ' A "<" always starts a new tag and ends any open value.
            If cutStr(i) = "<"c Then
                getIt = False
                inTag = True
            ElseIf inTag And Not getIt And cutStr(i) = "="c And Not (i + 1 < str.Length AndAlso cutStr(i + 1) = """"c) Then
                getIt = True
                ' index tracks where source character i now sits in newStr, shifted by the quotes
                ' already inserted; the quote goes after the "=". Example: <P align=center>Hi</P>
                ' becomes <P align="center">Hi</P>. A value already quoted, and an "=" in the text
                ' between tags, are left as they are.
                newStr = newStr.Insert(index + 1, """")
                index = index + 1
            ElseIf getIt And (cutStr(i) = ">"c Or Char.IsWhiteSpace(cutStr(i))) Then
                ' White space ends the value too, so each attribute gets its own quotes.
                getIt = False
                ' After white space the scan stays inside the tag, so the next "=" in the same tag
                ' opens a new quoted value; after ">" the tag is over.
                inTag = (cutStr(i) <> ">"c)
                newStr = newStr.Insert(index, """")
                index = index + 1
            ElseIf cutStr(i) = ">"c Then
                inTag = False
            End If
            index = index + 1
        Next
        ' Doubled quotes, as in align=""x"", collapse to one.
        newStr = newStr.Replace("""""", """")
        ' ... return the resulting string
        Return newStr
    End Function
    ''' <summary>
    ''' The stream covers the whole array and is not closed here, because an image read from a
    ''' stream needs that stream kept open for the image's lifetime. Bytes that are not an image
    ''' raise an exception.
    ''' </summary>
    Public Function GetImage(ByVal Image As Byte()) As Drawing.Image
        Dim mstream As New IO.MemoryStream(Image, 0, Image.Length)
        Return Drawing.Image.FromStream(mstream)
    End Function
    ''' <summary>
    ''' Holds at most one reference for each section kind; Nothing means the report has no section
    ''' of that kind.
    ''' </summary>
    Public Class ReportSectionsClass
        Public ReportHeader As Telerik.Reporting.ReportHeaderSection = Nothing
        Public ReportFooter As Telerik.Reporting.ReportFooterSection = Nothing
        Public PageHeader As Telerik.Reporting.PageHeaderSection = Nothing
        Public PageFooter As Telerik.Reporting.PageFooterSection = Nothing
    End Class
    Private Function GetReportSections(ByVal Rep As Telerik.Reporting.Report) As ReportSectionsClass
        Dim ReportSectionsClass As New ReportSectionsClass, Item As Telerik.Reporting.ReportItemBase
        For Each Item In Rep.Items
            If TypeOf Item Is Telerik.Reporting.PageFooterSection Then
                ReportSectionsClass.PageFooter = Item
            ElseIf TypeOf Item Is Telerik.Reporting.ReportFooterSection Then
                ReportSectionsClass.ReportFooter = Item
            ElseIf TypeOf Item Is Telerik.Reporting.PageHeaderSection Then
                ReportSectionsClass.PageHeader = Item
            ElseIf TypeOf Item Is Telerik.Reporting.ReportHeaderSection Then
                ReportSectionsClass.ReportHeader = Item
            End If
        Next
        Return ReportSectionsClass
    End Function
    ''' <summary>
    ''' The sender is late-bound, so IsValidXhtml and Value are looked up at run time on the text
    ''' box that raised the event.
    ''' </summary>
    Private Sub HtmlTextBox1_ItemDataBinding(ByVal sender As Object, ByVal e As EventArgs)
        Dim textBox As Object = sender
        If Not textBox.IsValidXhtml(textBox.value) Then
            textBox.Value = "Invalid Html"
        End If
    End Sub

    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region


End Class
