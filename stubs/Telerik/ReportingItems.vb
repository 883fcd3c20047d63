' Stand-in for Telerik Reporting (not served here): only what this project's files call. The report model: reports, report books, sections and items.
Imports Telerik.Reporting.Drawing

Namespace Telerik.Reporting

    ''' <summary>What a viewer shows and the processor renders: a Report or a ReportBook.</summary>
    Public Interface IReportDocument
        Property DocumentName As String
    End Interface

    Public MustInherit Class ReportItemBase
        Private ReadOnly _items As ItemCollection

        Public Sub New()
            _items = New ItemCollection(Me)
        End Sub

        Public Property Name As String = ""
        Public Property Visible As Boolean = True
        Public Property Style As New Global.Telerik.Reporting.Drawing.Style

        Public ReadOnly Property Items As ItemCollection
            Get
                Return _items
            End Get
        End Property

        Public Property Parent As ReportItemBase

        ''' <summary>The report this item belongs to (a report is its own).</summary>
        Public ReadOnly Property Report As Global.Telerik.Reporting.Report
            Get
                Dim p As ReportItemBase = Me
                While p IsNot Nothing
                    If TypeOf p Is Global.Telerik.Reporting.Report Then Return CType(p, Global.Telerik.Reporting.Report)
                    p = p.Parent
                End While
                Return Nothing
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return Name
        End Function

        ''' <summary>Child items; adding one makes this item its parent (it is not taken out of its former parent).</summary>
        Public Class ItemCollection
            Inherits System.Collections.ObjectModel.Collection(Of ReportItemBase)

            Private ReadOnly _owner As ReportItemBase

            Friend Sub New(ByVal owner As ReportItemBase)
                _owner = owner
            End Sub

            Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ReportItemBase)
                item.Parent = _owner
                MyBase.InsertItem(index, item)
            End Sub

            Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As ReportItemBase)
                item.Parent = _owner
                MyBase.SetItem(index, item)
            End Sub

            Public Sub AddRange(ByVal items As ReportItemBase())
                For Each i As ReportItemBase In items
                    Add(i)
                Next
            End Sub

            ''' <summary>Items named so (case-insensitive), searching children too when recursive.</summary>
            Public Function Find(ByVal name As String, ByVal recursive As Boolean) As ReportItemBase()
                Dim found As New List(Of ReportItemBase)
                Collect(Me, Function(i) String.Equals(i.Name, name, StringComparison.OrdinalIgnoreCase), recursive, found)
                Return found.ToArray
            End Function

            ''' <summary>Items of the type (or a subtype), searching children too when recursive.</summary>
            Public Function Find(ByVal type As Type, ByVal recursive As Boolean) As ReportItemBase()
                Dim found As New List(Of ReportItemBase)
                Collect(Me, Function(i) type.IsInstanceOfType(i), recursive, found)
                Return found.ToArray
            End Function

            Private Shared Sub Collect(ByVal items As ItemCollection, ByVal match As Func(Of ReportItemBase, Boolean), ByVal recursive As Boolean, ByVal found As List(Of ReportItemBase))
                For Each i As ReportItemBase In items
                    If match(i) Then found.Add(i)
                    If recursive Then Collect(i.Items, match, True, found)
                Next
            End Sub
        End Class
    End Class

    Public MustInherit Class ReportSectionBase
        Inherits ReportItemBase

        Public Property Height As New Unit(0, UnitType.Cm)
    End Class

    Public Class ReportSection
        Inherits ReportSectionBase
    End Class

    Public Class DetailSection
        Inherits ReportSection
    End Class

    ''' <summary>
    ''' This stub prints a group header once before all detail lines, and a group footer once after
    ''' them, with field values from the first data row, and it ignores PrintOnEveryPage. Telerik
    ''' prints them for each group.
    ''' </summary>
    Public Class GroupHeaderSection
        Inherits ReportSection

        Public Property PrintOnEveryPage As Boolean
    End Class

    Public Class GroupFooterSection
        Inherits ReportSection

        Public Property PrintOnEveryPage As Boolean
    End Class

    ''' <summary>
    ''' In this stub, page headers and footers are laid out once per report, with the page footer
    ''' after the report footer and no page breaks taken into account. Telerik prints them on every
    ''' page.
    ''' </summary>
    Public Class PageHeaderSection
        Inherits ReportSection
    End Class

    Public Class PageFooterSection
        Inherits ReportSection
    End Class

    Public Class ReportHeaderSection
        Inherits ReportSection
    End Class

    Public Class ReportFooterSection
        Inherits ReportSection
    End Class

    Public MustInherit Class ReportItem
        Inherits ReportItemBase

        Public Property Size As SizeU
        Public Property Dock As System.Windows.Forms.DockStyle = System.Windows.Forms.DockStyle.None

        Public Property Height As Unit
            Get
                Return Size.Height
            End Get
            Set(ByVal value As Unit)
                Size = New SizeU(Size.Width, value)
            End Set
        End Property

        Public Property Width As Unit
            Get
                Return Size.Width
            End Get
            Set(ByVal value As Unit)
                Size = New SizeU(value, Size.Height)
            End Set
        End Property
    End Class

    ''' <summary>Value is plain text, or an expression such as "=Fields.Name" when it starts with "=".</summary>
    Public Class TextBox
        Inherits ReportItem

        Public Property Value As String = ""
    End Class

    Public Class HtmlTextBox
        Inherits ReportItem

        Public Property Value As String = ""

        ''' <summary>Raised for each rendered instance; sender is a Processing.HtmlTextBox whose Value the handler may change.</summary>
        Public Event ItemDataBinding As EventHandler

        Friend Sub RaiseItemDataBinding(ByVal processingItem As Processing.HtmlTextBox)
            RaiseEvent ItemDataBinding(processingItem, EventArgs.Empty)
        End Sub
    End Class

    Public Class PictureBox
        Inherits ReportItem

        ''' <summary>
        ''' No output of this stub draws a picture box, so Value and Sizing are never used; Telerik
        ''' renders the image.
        ''' </summary>
        Public Property Value As Object
        Public Property Sizing As ImageSizeMode = ImageSizeMode.Normal
    End Class

    Public Class Panel
        Inherits ReportItem
    End Class

    Public Class TableBodyColumn
        Public Property Width As Unit

        Public Sub New(ByVal width As Unit)
            Me.Width = width
        End Sub
    End Class

    Public Class TableBodyRow
        Public Property Height As Unit

        Public Sub New(ByVal height As Unit)
            Me.Height = height
        End Sub
    End Class

    Public Class TableGroup
        Public Property Grouping As New Data.GroupingCollection
    End Class

    Public Class TableBody
        Public Property Columns As New List(Of TableBodyColumn)
        Public Property Rows As New List(Of TableBodyRow)
        Private ReadOnly _cells As New Dictionary(Of String, ReportItem)

        ''' <summary>
        ''' Cell content stored here is never read, so this stub renders a table's cells only when
        ''' they are also in the table's Items. Telerik renders the body cells set this way.
        ''' </summary>
        Public Sub SetCellContent(ByVal rowIndex As Integer, ByVal columnIndex As Integer, ByVal item As ReportItem)
            _cells(rowIndex & "," & columnIndex) = item
        End Sub
    End Class

    ''' <summary>Its cell items are rendered from Items (as the callers add them there too).</summary>
    Public Class Table
        Inherits ReportItem

        Public Property Body As New TableBody
        Public Property ColumnGroups As New List(Of TableGroup)
        Public Property RowGroups As New List(Of TableGroup)
    End Class

    Public Class PageSettings
        Private _paperKind As System.Drawing.Printing.PaperKind = System.Drawing.Printing.PaperKind.A4

        Public Property PaperSize As New SizeU(New Unit(21, UnitType.Cm), New Unit(29.7, UnitType.Cm))
        Public Property Margins As New MarginsU(New Unit(1, UnitType.Inch), New Unit(1, UnitType.Inch), New Unit(1, UnitType.Inch), New Unit(1, UnitType.Inch))

        ''' <summary>Setting a known kind also sets PaperSize to it (in millimetres).</summary>
        Public Property PaperKind As System.Drawing.Printing.PaperKind
            Get
                Return _paperKind
            End Get
            Set(ByVal value As System.Drawing.Printing.PaperKind)
                _paperKind = value
                Dim w, h As Double
                Select Case value
                    Case System.Drawing.Printing.PaperKind.A3 : w = 297 : h = 420
                    Case System.Drawing.Printing.PaperKind.A3Rotated : w = 420 : h = 297
                    Case System.Drawing.Printing.PaperKind.A4 : w = 210 : h = 297
                    Case System.Drawing.Printing.PaperKind.A4Rotated : w = 297 : h = 210
                    Case System.Drawing.Printing.PaperKind.A5 : w = 148 : h = 210
                    Case System.Drawing.Printing.PaperKind.A5Rotated : w = 210 : h = 148
                    Case System.Drawing.Printing.PaperKind.Letter : w = 215.9 : h = 279.4
                    Case System.Drawing.Printing.PaperKind.LetterRotated : w = 279.4 : h = 215.9
                    Case System.Drawing.Printing.PaperKind.Legal : w = 215.9 : h = 355.6
                    Case Else : Return
                End Select
                PaperSize = New SizeU(New Unit(w, UnitType.Mm), New Unit(h, UnitType.Mm))
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A report: sections in Items, DataSource (DataTable, DataView or DataSet) with Filters and
    ''' Sorting applied when it is rendered.
    ''' </summary>
    Public Class Report
        Inherits ReportItemBase
        Implements IReportDocument

        Public Property DocumentName As String = "" Implements IReportDocument.DocumentName
        Public Property DataSource As Object
        Public Property Filters As New Data.FilterCollection
        Public Property Sorting As New Data.SortingCollection
        Public Property PageSettings As New Global.Telerik.Reporting.PageSettings
        Public Property Width As New Unit(6.5, UnitType.Inch)
        Public Property UnitOfMeasure As UnitType = UnitType.Inch
    End Class

    ''' <summary>Several reports shown and rendered one after another.</summary>
    Public Class ReportBook
        Implements IReportDocument

        Public Property DocumentName As String = "" Implements IReportDocument.DocumentName
        Public ReadOnly Property Reports As New List(Of Report)
    End Class

End Namespace
