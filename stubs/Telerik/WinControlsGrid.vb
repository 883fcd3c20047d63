' Stand-in for Telerik UI for WinForms (not served here): only what this project's files call.
Imports System.ComponentModel
Imports Telerik.WinControls.Data

Namespace Telerik.WinControls.Data

    Public Enum NotifyCollectionChangedAction
        Add
        Remove
        Replace
        Move
        Reset
        Batch
        ItemChanging
        ItemChanged
    End Enum

    Public Class SortDescriptor
        Public Property PropertyName As String = ""
        Public Property Direction As ListSortDirection = ListSortDirection.Ascending
        Public Sub New()
        End Sub
        Public Sub New(ByVal propertyName As String, ByVal direction As ListSortDirection)
            Me.PropertyName = propertyName : Me.Direction = direction
        End Sub
    End Class

    ''' <summary>The grid's sort order, first descriptor first; a change re-sorts the bound rows.</summary>
    Public Class SortDescriptorCollection : Inherits System.Collections.ObjectModel.Collection(Of SortDescriptor)
        Friend Event Changed As EventHandler

        Public Sub AddRange(ByVal ParamArray descriptors As SortDescriptor())
            For Each d As SortDescriptor In descriptors
                Items.Add(d)
            Next
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public Overloads Sub Add(ByVal propertyName As String, ByVal direction As ListSortDirection)
            Add(New SortDescriptor(propertyName, direction))
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As SortDescriptor)
            MyBase.InsertItem(index, item)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            MyBase.RemoveItem(index)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As SortDescriptor)
            MyBase.SetItem(index, item)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class GroupDescriptor
        Public Property PropertyName As String = ""
    End Class

    ''' <summary>Grouping is not drawn by this stand-in; the descriptors are only held.</summary>
    Public Class GroupDescriptorCollection : Inherits System.Collections.ObjectModel.Collection(Of GroupDescriptor)
        Public Overloads Function Contains(ByVal propertyName As String, ByVal caseSensitive As Boolean) As Boolean
            For Each g As GroupDescriptor In Me
                If String.Compare(g.PropertyName, propertyName, Not caseSensitive) = 0 Then Return True
            Next
            Return False
        End Function
    End Class

End Namespace

Namespace Telerik.WinControls.UI

    Public Enum GridViewAutoSizeColumnsMode
        None
        Fill
    End Enum

#Region " Columns "

    Public Class GridViewColumn : Inherits RadObject
        Public Shared ReadOnly IsVisibleProperty As RadProperty = RadProperty.Register("IsVisible", GetType(Boolean), GetType(GridViewColumn), New RadPropertyMetadata(True))

        ''' <summary>The WinForms column that shows this column.</summary>
        Friend ReadOnly Col As New DataGridViewTextBoxColumn With {.SortMode = DataGridViewColumnSortMode.Automatic}
        Friend Owner As GridViewColumnCollection

        Public Sub New()
        End Sub
        Public Sub New(ByVal fieldName As String)
            Name = fieldName : Me.FieldName = fieldName : HeaderText = fieldName
        End Sub

        Public Property Name As String
            Get
                Return Col.Name
            End Get
            Set(ByVal value As String)
                Col.Name = value
            End Set
        End Property

        Public Property FieldName As String
            Get
                Return Col.DataPropertyName
            End Get
            Set(ByVal value As String)
                Col.DataPropertyName = value
            End Set
        End Property

        Public Property HeaderText As String
            Get
                Return Col.HeaderText
            End Get
            Set(ByVal value As String)
                Col.HeaderText = value
            End Set
        End Property

        Public Property Width As Integer
            Get
                Return Col.Width
            End Get
            Set(ByVal value As Integer)
                Col.Width = value
            End Set
        End Property

        Public Property IsVisible As Boolean
            Get
                Return CBool(GetValue(IsVisibleProperty))
            End Get
            Set(ByVal value As Boolean)
                Col.Visible = value
                SetValue(IsVisibleProperty, value)
            End Set
        End Property

        Public Property TextAlignment As ContentAlignment
            Get
                Return CType(CInt(Col.DefaultCellStyle.Alignment), ContentAlignment)
            End Get
            Set(ByVal value As ContentAlignment)
                Col.DefaultCellStyle.Alignment = CType(CInt(value), DataGridViewContentAlignment)
            End Set
        End Property

        Public Property [ReadOnly] As Boolean
            Get
                Return Col.ReadOnly
            End Get
            Set(ByVal value As Boolean)
                Col.ReadOnly = value
            End Set
        End Property

        ''' <summary>Position in the grid's column collection, or -1 outside a grid.</summary>
        Public ReadOnly Property Index As Integer
            Get
                If Owner Is Nothing Then Return -1
                Return Owner.IndexOf(Me)
            End Get
        End Property

        ''' <summary>Widens or narrows the column to fit its header and cells.</summary>
        Public Sub BestFit()
            Dim g As DataGridView = Col.DataGridView
            If g Is Nothing Then Return
            ' Measured here: Mono's GetPreferredWidth does not measure the cells.
            Dim w As Integer = TextRenderer.MeasureText(If(Col.HeaderText, ""), g.Font).Width
            For Each r As DataGridViewRow In g.Rows
                w = Math.Max(w, TextRenderer.MeasureText(Convert.ToString(r.Cells(Col.Index).FormattedValue), g.Font).Width)
            Next
            Col.Width = w + 8
        End Sub

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    Public Class GridViewDataColumn : Inherits GridViewColumn
        Public Sub New()
        End Sub
        Public Sub New(ByVal fieldName As String)
            MyBase.New(fieldName)
        End Sub
        Public Sub New(ByVal uniqueName As String, ByVal fieldName As String)
            MyBase.New(fieldName)
            Name = uniqueName
        End Sub
    End Class

    Public Class GridViewTextBoxColumn : Inherits GridViewDataColumn
        Public Sub New()
        End Sub
        Public Sub New(ByVal fieldName As String)
            MyBase.New(fieldName)
        End Sub
        Public Sub New(ByVal uniqueName As String, ByVal fieldName As String)
            MyBase.New(uniqueName, fieldName)
        End Sub
    End Class

    ''' <summary>The grid's columns in their order; order is what Index and Move work on, and the
    ''' WinForms columns are shown in the same order.</summary>
    Public Class GridViewColumnCollection : Implements IEnumerable(Of GridViewColumn)
        Private ReadOnly List As New List(Of GridViewColumn)
        Private ReadOnly Grid As RadGridView

        Friend Sub New(ByVal grid As RadGridView)
            Me.Grid = grid
        End Sub

        Public Function Add(ByVal column As GridViewColumn) As GridViewColumn
            column.Owner = Me
            List.Add(column)
            Grid.BaseColumns.Add(column.Col)
            column.Col.DisplayIndex = List.Count - 1
            Return column
        End Function

        Public Function Add(ByVal name As String) As GridViewDataColumn
            Return DirectCast(Add(New GridViewTextBoxColumn(name)), GridViewDataColumn)
        End Function

        Public Function Add(ByVal name As String, ByVal headerText As String) As GridViewDataColumn
            Dim c As GridViewDataColumn = Add(name)
            c.HeaderText = headerText
            Return c
        End Function

        Public Sub AddRange(ByVal ParamArray columns As GridViewColumn())
            For Each c As GridViewColumn In columns
                Add(c)
            Next
        End Sub

        Public Sub Remove(ByVal column As GridViewColumn)
            If Not List.Remove(column) Then Return
            column.Owner = Nothing
            Grid.BaseColumns.Remove(column.Col)
            ApplyOrder()
        End Sub

        Public Sub RemoveAt(ByVal index As Integer)
            Remove(List(index))
        End Sub

        Public Sub Clear()
            For Each c As GridViewColumn In List
                c.Owner = Nothing
            Next
            List.Clear()
            Grid.BaseColumns.Clear()
        End Sub

        ''' <summary>Takes the column at oldIndex out and puts it back at newIndex.</summary>
        Public Sub Move(ByVal oldIndex As Integer, ByVal newIndex As Integer)
            Dim c As GridViewColumn = List(oldIndex)
            List.RemoveAt(oldIndex)
            List.Insert(newIndex, c)
            ApplyOrder()
        End Sub

        Private Sub ApplyOrder()
            For i As Integer = 0 To List.Count - 1
                List(i).Col.DisplayIndex = i
            Next
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As GridViewDataColumn
            Get
                Return DirectCast(List(index), GridViewDataColumn)
            End Get
        End Property

        ''' <summary>The column of that Name, or Nothing.</summary>
        Default Public ReadOnly Property Item(ByVal name As String) As GridViewDataColumn
            Get
                For Each c As GridViewColumn In List
                    If String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase) Then Return DirectCast(c, GridViewDataColumn)
                Next
                Return Nothing
            End Get
        End Property

        Public Function Contains(ByVal name As String) As Boolean
            Return Item(name) IsNot Nothing
        End Function

        Public Function IndexOf(ByVal column As GridViewColumn) As Integer
            Return List.IndexOf(column)
        End Function

        Public Function IndexOf(ByVal name As String) As Integer
            Dim c As GridViewColumn = Item(name)
            If c Is Nothing Then Return -1
            Return List.IndexOf(c)
        End Function

        Friend Function FindByBase(ByVal col As DataGridViewColumn) As GridViewColumn
            For Each c As GridViewColumn In List
                If c.Col Is col Then Return c
            Next
            Return Nothing
        End Function

        Public Function GetEnumerator() As IEnumerator(Of GridViewColumn) Implements IEnumerable(Of GridViewColumn).GetEnumerator
            Return List.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    ''' <summary>A conditional formatting rule: cells of a column matching Expression get the colours.</summary>
    Public Class ExpressionFormattingObject
        Public Property Name As String
        Public Property Expression As String
        Public Property ApplyToRow As Boolean
        Public Property CellForeColor As Color = Color.Empty
        Public Property CellBackColor As Color = Color.Empty
        Public Property Enabled As Boolean = True

        Public Sub New()
        End Sub
        Public Sub New(ByVal name As String, ByVal expression As String, ByVal applyToRow As Boolean)
            Me.Name = name : Me.Expression = expression : Me.ApplyToRow = applyToRow
        End Sub
    End Class

#End Region

#Region " Rows "

    ''' <summary>One data row of the grid, in the grid's (sorted) order.</summary>
    Public Class GridViewRowInfo
        Friend ReadOnly Grid As RadGridView
        Friend ReadOnly DgvRow As DataGridViewRow

        Friend Sub New(ByVal grid As RadGridView, ByVal row As DataGridViewRow)
            Me.Grid = grid : DgvRow = row
        End Sub

        Public ReadOnly Property Index As Integer
            Get
                Return DgvRow.Index
            End Get
        End Property

        ''' <summary>The DataRowView behind the row when the grid is bound to a table or view.</summary>
        Public ReadOnly Property DataBoundItem As Object
            Get
                Return DgvRow.DataBoundItem
            End Get
        End Property

        Public Property IsSelected As Boolean
            Get
                Return DgvRow.Selected
            End Get
            Set(ByVal value As Boolean)
                DgvRow.Selected = value
            End Set
        End Property

        Public Property IsCurrent As Boolean
            Get
                Return Grid.CurrentCell IsNot Nothing AndAlso Grid.CurrentCell.RowIndex = DgvRow.Index
            End Get
            Set(ByVal value As Boolean)
                If Not value Then
                    If IsCurrent Then Grid.CurrentCell = Nothing
                    Return
                End If
                ' Already current: nothing moves (an edit being committed stays undisturbed).
                If IsCurrent Then Return
                For Each c As GridViewColumn In Grid.Columns
                    If c.IsVisible Then
                        Grid.CurrentCell = DgvRow.Cells(c.Col.Index)
                        Exit For
                    End If
                Next
            End Set
        End Property

        ''' <summary>Rows have no child templates here; the flag is kept with the row.</summary>
        Public Property IsExpanded As Boolean
            Get
                Return Grid.ExpandedRows.Contains(DgvRow)
            End Get
            Set(ByVal value As Boolean)
                If value Then Grid.ExpandedRows.Add(DgvRow) Else Grid.ExpandedRows.Remove(DgvRow)
            End Set
        End Property

        Public Property IsVisible As Boolean
            Get
                Return DgvRow.Visible
            End Get
            Set(ByVal value As Boolean)
                DgvRow.Visible = value
            End Set
        End Property

        Public Property Height As Integer
            Get
                Return DgvRow.Height
            End Get
            Set(ByVal value As Integer)
                DgvRow.Height = value
            End Set
        End Property

        ''' <summary>Scrolls the grid so the row is in view.</summary>
        Public Sub EnsureVisible()
            If Grid.IsHandleCreated AndAlso DgvRow.Visible AndAlso Not DgvRow.Displayed Then Grid.FirstDisplayedScrollingRowIndex = DgvRow.Index
        End Sub
    End Class

    Public Class GridViewRowCollection : Implements IEnumerable(Of GridViewRowInfo)
        Private ReadOnly Grid As RadGridView
        Friend Sub New(ByVal grid As RadGridView)
            Me.Grid = grid
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Grid.BaseRows.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As GridViewRowInfo
            Get
                ' Each read builds a new GridViewRowInfo around the DataGridViewRow, so two reads
                ' of the same index give different objects. In Telerik, the row collection hands
                ' back the same row object, so reference comparisons and per-object state behave
                ' differently here.
                Return New GridViewRowInfo(Grid, Grid.BaseRows(index))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of GridViewRowInfo) Implements IEnumerable(Of GridViewRowInfo).GetEnumerator
            Dim l As New List(Of GridViewRowInfo)
            For Each r As DataGridViewRow In Grid.BaseRows
                l.Add(New GridViewRowInfo(Grid, r))
            Next
            Return l.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>A group of rows; this stand-in does not group, so the grid has none.</summary>
    Public Class DataGroup
        Private ReadOnly Rows As New List(Of GridViewRowInfo)
        Default Public ReadOnly Property Item(ByVal index As Integer) As GridViewRowInfo
            Get
                Return Rows(index)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return Rows.Count
            End Get
        End Property
    End Class

#End Region

#Region " Events "

    Public Class GridViewCollectionChangedEventArgs : Inherits EventArgs
        Public ReadOnly Property Action As NotifyCollectionChangedAction
        Public ReadOnly Property NewStartingIndex As Integer
        Public ReadOnly Property OldStartingIndex As Integer
        Public Sub New(ByVal action As NotifyCollectionChangedAction, ByVal newStartingIndex As Integer, ByVal oldStartingIndex As Integer)
            Me.Action = action : Me.NewStartingIndex = newStartingIndex : Me.OldStartingIndex = oldStartingIndex
        End Sub
    End Class
    Public Delegate Sub GridViewCollectionChangedEventHandler(ByVal sender As Object, ByVal e As GridViewCollectionChangedEventArgs)

    Public Class GridViewCellEventArgs : Inherits EventArgs
        Public ReadOnly Property Row As GridViewRowInfo
        Public ReadOnly Property Column As GridViewColumn
        Public ReadOnly Property RowIndex As Integer
        Public ReadOnly Property ColumnIndex As Integer
        Public Sub New(ByVal row As GridViewRowInfo, ByVal column As GridViewColumn)
            Me.Row = row : Me.Column = column
            RowIndex = If(row Is Nothing, -1, row.Index)
            ColumnIndex = If(column Is Nothing, -1, column.Index)
        End Sub
    End Class
    Public Delegate Sub GridViewCellEventHandler(ByVal sender As Object, ByVal e As GridViewCellEventArgs)

#End Region

#Region " Template and elements "

    ''' <summary>The grid's master level: its columns, sort order and the Allow* switches.</summary>
    Public Class GridViewTemplate : Implements ISupportInitialize
        Private ReadOnly Grid As RadGridView
        Private _AutoSizeColumnsMode As GridViewAutoSizeColumnsMode

        Public ReadOnly Property Columns As GridViewColumnCollection
        Public ReadOnly Property SortDescriptors As New SortDescriptorCollection
        Public ReadOnly Property GroupDescriptors As New GroupDescriptorCollection
        ''' <summary>
        ''' Only stored in this stub: the constructor turns AllowUserToAddRows off, so no new-row
        ''' line is ever shown, whatever this flag holds. In Telerik, True shows a row for adding
        ''' new records.
        ''' </summary>
        Public Property AllowAddNewRow As Boolean = True
        ''' <summary>
        ''' Only stored in this stub, with nothing reading it. In Telerik, True lets the user drag
        ''' rows to reorder them.
        ''' </summary>
        Public Property AllowRowReorder As Boolean

        Friend Sub New(ByVal grid As RadGridView)
            Me.Grid = grid
            Columns = New GridViewColumnCollection(grid)
            AddHandler SortDescriptors.Changed, Sub(s, e) grid.ApplySort()
        End Sub

        Public Property AllowEditRow As Boolean
            Get
                Return Not Grid.ReadOnly
            End Get
            Set(ByVal value As Boolean)
                Grid.ReadOnly = Not value
            End Set
        End Property

        Public Property AllowDeleteRow As Boolean
            Get
                Return Grid.AllowUserToDeleteRows
            End Get
            Set(ByVal value As Boolean)
                Grid.AllowUserToDeleteRows = value
            End Set
        End Property

        Public Property AllowColumnReorder As Boolean
            Get
                Return Grid.AllowUserToOrderColumns
            End Get
            Set(ByVal value As Boolean)
                Grid.AllowUserToOrderColumns = value
            End Set
        End Property

        Public Property AutoSizeColumnsMode As GridViewAutoSizeColumnsMode
            Get
                Return _AutoSizeColumnsMode
            End Get
            Set(ByVal value As GridViewAutoSizeColumnsMode)
                _AutoSizeColumnsMode = value
                Grid.BaseAutoSizeColumnsMode = If(value = GridViewAutoSizeColumnsMode.Fill, DataGridViewAutoSizeColumnsMode.Fill, DataGridViewAutoSizeColumnsMode.None)
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RadScrollBarElement
        Private ReadOnly Grid As RadGridView
        Friend Sub New(ByVal grid As RadGridView)
            Me.Grid = grid
        End Sub
        Public ReadOnly Property Visibility As ElementVisibility
            Get
                Return If(Grid.VScroll.Visible, ElementVisibility.Visible, ElementVisibility.Collapsed)
            End Get
        End Property
        Public ReadOnly Property Size As Size
            Get
                Return Grid.VScroll.Size
            End Get
        End Property
    End Class

    Public Class GridTableElement
        Private ReadOnly Grid As RadGridView
        Public ReadOnly Property VScrollBar As RadScrollBarElement
        Friend Sub New(ByVal grid As RadGridView)
            Me.Grid = grid
            VScrollBar = New RadScrollBarElement(grid)
        End Sub

        Public Property RowHeight As Integer
            Get
                Return Grid.RowTemplate.Height
            End Get
            Set(ByVal value As Integer)
                Grid.RowTemplate.Height = value
                For Each r As DataGridViewRow In Grid.BaseRows
                    r.Height = value
                Next
            End Set
        End Property

        Public ReadOnly Property RowHeaderColumnWidth As Integer
            Get
                Return If(Grid.RowHeadersVisible, Grid.RowHeadersWidth, 0)
            End Get
        End Property
    End Class

    Public Class RadGridViewElement
        Public ReadOnly Property TableElement As GridTableElement
        Friend Sub New(ByVal table As GridTableElement)
            TableElement = table
        End Sub
    End Class

#End Region

    ''' <summary>
    ''' A DataGridView showing DataSource (a DataTable or DataView) through the columns in Columns,
    ''' each bound by its FieldName, with the rows in MasterTemplate.SortDescriptors order.
    ''' </summary>
    Public Class RadGridView : Inherits DataGridView
        ''' <summary>
        ''' Unlike Telerik's RadGridView, which derives from RadControl and is not a DataGridView,
        ''' this stub is a WinForms DataGridView, so base DataGridView members inherited here behave
        ''' the WinForms way rather than the Telerik way.
        ''' </summary>
        Private _DataSource As Object
        Private _BoundView As DataView
        Friend ReadOnly ExpandedRows As New HashSet(Of DataGridViewRow)

        Public ReadOnly Property MasterTemplate As GridViewTemplate
        Public ReadOnly Property TableElement As GridTableElement
        Public ReadOnly Property GridViewElement As RadGridViewElement
        Public ReadOnly Property Groups As New List(Of DataGroup)
        ''' <summary>
        ''' Only the name is stored in this stub; unlike Telerik, where ThemeName applies that theme
        ''' to the control, setting it here changes nothing on screen.
        ''' </summary>
        Public Property ThemeName As String = ""
        ''' <summary>When True, binding a source to a grid that has no columns adds one per field.</summary>
        Public Shadows Property AutoGenerateColumns As Boolean = True

        Public Event RowsChanged As GridViewCollectionChangedEventHandler
        ''' <summary>
        ''' This stub declares the event but never raises it, because its GroupDescriptors are never
        ''' acted on. In Telerik, the grid raises GroupByChanged when the grouping changes.
        ''' </summary>
        Public Event GroupByChanged As GridViewCollectionChangedEventHandler
        Public Event ContextMenuOpening As ContextMenuOpeningEventHandler
        Public Shadows Event ColumnWidthChanged As ColumnWidthChangedEventHandler
        Public Shadows Event CellEndEdit As GridViewCellEventHandler

        Public Sub New()
            MyBase.AutoGenerateColumns = False
            AllowUserToAddRows = False
            SelectionMode = DataGridViewSelectionMode.FullRowSelect
            BindingContext = New BindingContext()
            MasterTemplate = New GridViewTemplate(Me)
            TableElement = New GridTableElement(Me)
            GridViewElement = New RadGridViewElement(TableElement)
        End Sub

        Friend ReadOnly Property BaseColumns As DataGridViewColumnCollection
            Get
                Return MyBase.Columns
            End Get
        End Property

        Friend ReadOnly Property BaseRows As DataGridViewRowCollection
            Get
                Return MyBase.Rows
            End Get
        End Property

        Friend Property BaseAutoSizeColumnsMode As DataGridViewAutoSizeColumnsMode
            Get
                Return MyBase.AutoSizeColumnsMode
            End Get
            Set(ByVal value As DataGridViewAutoSizeColumnsMode)
                MyBase.AutoSizeColumnsMode = value
            End Set
        End Property

        Friend ReadOnly Property VScroll As ScrollBar
            Get
                Return VerticalScrollBar
            End Get
        End Property

        ''' <summary>The view the rows come from: a copy of the source's rows and filter, sorted.</summary>
        Friend ReadOnly Property BoundView As DataView
            Get
                Return _BoundView
            End Get
        End Property

        Public Shadows ReadOnly Property Columns As GridViewColumnCollection
            Get
                Return MasterTemplate.Columns
            End Get
        End Property

        Public Shadows ReadOnly Property Rows As New GridViewRowCollection(Me)

        Public ReadOnly Property SortDescriptors As SortDescriptorCollection
            Get
                Return MasterTemplate.SortDescriptors
            End Get
        End Property

        Public ReadOnly Property GroupDescriptors As GroupDescriptorCollection
            Get
                Return MasterTemplate.GroupDescriptors
            End Get
        End Property

        Public Shadows ReadOnly Property CurrentRow As GridViewRowInfo
            Get
                If MyBase.CurrentRow Is Nothing Then Return Nothing
                Return New GridViewRowInfo(Me, MyBase.CurrentRow)
            End Get
        End Property

        Public Shadows Property DataSource As Object
            Get
                Return _DataSource
            End Get
            Set(ByVal value As Object)
                If _BoundView IsNot Nothing Then RemoveHandler _BoundView.ListChanged, AddressOf BoundView_ListChanged
                _DataSource = value
                ExpandedRows.Clear()
                Dim tbl As DataTable = Nothing
                If TypeOf value Is DataView Then
                    Dim dv As DataView = DirectCast(value, DataView)
                    tbl = dv.Table
                    _BoundView = New DataView(tbl, dv.RowFilter, dv.Sort, dv.RowStateFilter)
                ElseIf TypeOf value Is DataTable Then
                    tbl = DirectCast(value, DataTable)
                    _BoundView = New DataView(tbl)
                Else
                    _BoundView = Nothing
                End If

                If tbl IsNot Nothing AndAlso AutoGenerateColumns AndAlso Columns.Count = 0 Then
                    For Each dc As DataColumn In tbl.Columns
                        Columns.Add(dc.ColumnName)
                    Next
                End If

                If _BoundView IsNot Nothing Then
                    ApplySort()
                    MyBase.DataSource = _BoundView
                    AddHandler _BoundView.ListChanged, AddressOf BoundView_ListChanged
                Else
                    MyBase.DataSource = value
                End If
                RaiseEvent RowsChanged(Me, New GridViewCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset, -1, -1))
            End Set
        End Property

        ''' <summary>Sorts the bound view by the sort descriptors naming a field of the source; with
        ''' none, a DataView source keeps its own sort.</summary>
        Friend Sub ApplySort()
            If _BoundView Is Nothing Then Return
            Dim parts As New List(Of String)
            For Each d As SortDescriptor In MasterTemplate.SortDescriptors
                If d.PropertyName IsNot Nothing AndAlso _BoundView.Table.Columns.Contains(d.PropertyName) Then
                    parts.Add("[" & d.PropertyName & "]" & If(d.Direction = ListSortDirection.Descending, " DESC", " ASC"))
                End If
            Next
            If parts.Count > 0 Then
                _BoundView.Sort = String.Join(", ", parts)
            ElseIf TypeOf _DataSource Is DataView Then
                _BoundView.Sort = DirectCast(_DataSource, DataView).Sort
            Else
                _BoundView.Sort = ""
            End If
        End Sub

        Private Sub BoundView_ListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs)
            Dim a As NotifyCollectionChangedAction
            Select Case e.ListChangedType
                Case ListChangedType.ItemAdded : a = NotifyCollectionChangedAction.Add
                Case ListChangedType.ItemDeleted : a = NotifyCollectionChangedAction.Remove
                Case ListChangedType.ItemChanged : a = NotifyCollectionChangedAction.ItemChanged
                Case ListChangedType.ItemMoved : a = NotifyCollectionChangedAction.Move
                Case ListChangedType.Reset : a = NotifyCollectionChangedAction.Reset
                Case Else : Return
            End Select
            RaiseEvent RowsChanged(Me, New GridViewCollectionChangedEventArgs(a, e.NewIndex, e.OldIndex))
        End Sub

        Protected Overrides Sub OnColumnWidthChanged(ByVal e As DataGridViewColumnEventArgs)
            MyBase.OnColumnWidthChanged(e)
            Dim c As GridViewColumn = Columns.FindByBase(e.Column)
            If c IsNot Nothing Then RaiseEvent ColumnWidthChanged(Me, New ColumnWidthChangedEventArgs(c.Index))
        End Sub

        Protected Overrides Sub OnCellEndEdit(ByVal e As DataGridViewCellEventArgs)
            MyBase.OnCellEndEdit(e)
            Dim row As GridViewRowInfo = If(e.RowIndex >= 0, Rows(e.RowIndex), Nothing)
            Dim col As GridViewColumn = If(e.ColumnIndex >= 0, Columns.FindByBase(MyBase.Columns(e.ColumnIndex)), Nothing)
            RaiseEvent CellEndEdit(Me, New GridViewCellEventArgs(row, col))
        End Sub

        ''' <summary>A right click on a grid without its own ContextMenuStrip offers a menu that
        ''' ContextMenuOpening handlers fill or cancel.</summary>
        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If e.Button <> MouseButtons.Right OrElse ContextMenuStrip IsNot Nothing Then Return
            Dim menu As New RadContextMenu
            Dim args As New ContextMenuOpeningEventArgs(menu)
            RaiseEvent ContextMenuOpening(Me, args)
            If args.Cancel OrElse menu.Items.Count = 0 Then Return
            Dim strip As New ContextMenuStrip
            For Each i As RadItem In menu.Items
                If i.ToolItem IsNot Nothing Then strip.Items.Add(i.ToolItem)
            Next
            strip.Show(Me, e.Location)
        End Sub

        ''' <summary>An empty grid shows the localized "no data" text.</summary>
        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If MyBase.Rows.Count = 0 Then
                Dim txt As String = Localization.RadGridLocalizationProvider.CurrentProvider.GetLocalizedString(Localization.RadGridStringId.NoDataText)
                TextRenderer.DrawText(e.Graphics, txt, Font, New Point(10, ColumnHeadersHeight + 10), ForeColor)
            End If
        End Sub
    End Class

End Namespace
