' Adds optional behaviour to a RadGridView: keeping one named column stretched to fill the spare
' width, reselecting a row after rows change, best-fitting edited columns, and adding an "Edit
' Font Size" item that opens FrmChangeFont. AddEventsToGrid stores the options in fields and
' subscribes only the handlers asked for. Those handlers then call SetFillColumn or act on the
' stored Grid. Each instance holds one fill column name, one stored grid and one scroll-bar state,
' so grids wired through the same instance share them.
Imports Telerik.WinControls.UI
Imports System.Windows.Forms
Imports System.Data
Imports System.Collections.Generic
Imports DalmeRix.EnumCollection
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports Telerik.WinControls
Imports Telerik.WinControls.Data

Public Class RadGridViewEvents
    Implements IDisposable
    Private Grid As RadGridView = Nothing
    Private AddResizeOnRowsChanged As Boolean = False
    Private SelectRowOnAction As Boolean = False
    Private ShowDefaultContextMenu As Boolean = False
    Private BestFitTag As String = "BestFit"
    Private MinfillColumnWidth As Integer = 150
    Private ColName As String
    ''' <summary>
    ''' Last seen ElementVisibility of the vertical scroll bar, stored as an Integer, so RowsChanged
    ''' can tell when the bar appears or disappears.
    ''' </summary>
    Private VScrollBarVisibility As Integer
    ''' <summary>
    ''' The row index set by this grid's last RowsChanged.
    ''' </summary>
    Private NewIndex As Integer
    ''' <summary>
    ''' Gives col the width left over after the other visible, ungrouped columns, the row header and
    ''' a visible vertical scroll bar, but never less than MinfillColumnWidth. Each other column
    ''' takes off its width minus 1, and each group descriptor takes off 21 net (22 off, 1 back).
    ''' Example: grid 800 wide, other columns 200 and 150, one group, row header 20, scroll bar 17:
    ''' 800-199-149=452, then 431, then 411, then 394, so col gets 394. Any result of 150 or less
    ''' gives 150.
    ''' </summary>
    Public Sub SetFillColumn(ByVal Grid As RadGridView, ByVal col As GridViewColumn)
        Dim FillWidth As Integer
        FillWidth = Grid.Width
        For Each c As GridViewDataColumn In Grid.Columns
            If c.IsVisible And Not Grid.GroupDescriptors.Contains(c.Name, False) Then
                If col.Name <> c.Name Then
                    FillWidth = FillWidth - c.Width + 1
                End If
            End If
        Next
        FillWidth = FillWidth - _
                ((Grid.GroupDescriptors.Count) * 22) _
                 - Grid.TableElement.RowHeaderColumnWidth + (1 * Grid.GroupDescriptors.Count)
        If Grid.GridViewElement.TableElement.VScrollBar.Visibility = ElementVisibility.Visible Then
            FillWidth = FillWidth - Grid.GridViewElement.TableElement.VScrollBar.Size.Width
        End If
        If FillWidth > MinfillColumnWidth Then
            col.Width = FillWidth
        Else
            col.Width = MinfillColumnWidth
        End If

    End Sub
    ''' <summary>
    ''' Makes the first row current. With grouping active it uses the first row of the first group
    ''' instead of Rows(0).
    ''' </summary>
    Public Sub SelectFirstGridRow(ByVal Grid_ As RadGridView)
        With Grid_
            If .Rows.Count > 0 Then

                If .GroupDescriptors.Count > 0 Then
                    .Groups(0)(0).IsCurrent = True
                Else
                    .Rows(0).IsCurrent = True
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' The Grid field is set only by the options whose handlers read it: rows changed, font menu,
    ''' default menu, column visibility, column width and best fit. The resize and group-by handlers
    ''' work from sender instead. Visibility handlers are attached only to the columns present at
    ''' this call, so columns added later do not cause a refit.
    ''' </summary>
    Public Sub AddEventsToGrid(ByVal Grid_ As RadGridView, _
        Optional ByVal FillColName_ As String = "", _
        Optional ByVal AddResize As Boolean = False, _
        Optional ByVal AddResizeOnGroupByChanged As Boolean = False, _
        Optional ByVal AddSelectionOnRowsChanged As Boolean = False, _
        Optional ByVal AddResizeOnRowsChanged_ As Boolean = False, _
        Optional ByVal AddResizeOnColumnViewchanged As Boolean = False, _
        Optional ByVal ShowDefaultContextMenu_ As Boolean = False, _
        Optional ByVal ShowFontMenu_ As Boolean = True, _
        Optional ByVal BestFitcolumns As Boolean = False, _
        Optional ByVal BestFitTag_ As String = "BestFit", _
        Optional ByVal AddResizeOnColumnWidthChanged As Boolean = False, _
        Optional ByVal MinfillColumnWidth_ As Integer = 150)
        Dim strip As ContextMenuStrip
        ColName = FillColName_
        AddResizeOnRowsChanged = AddResizeOnRowsChanged_
        SelectRowOnAction = AddSelectionOnRowsChanged
        ShowDefaultContextMenu = ShowDefaultContextMenu_
        MinfillColumnWidth = MinfillColumnWidth_
        If AddResize Then
            AddHandler Grid_.Resize, AddressOf RadGridView_Resize
        End If
        If AddResizeOnGroupByChanged Then
            AddHandler Grid_.GroupByChanged, AddressOf RadGridView_GroupByChanged
        End If
        If AddResizeOnRowsChanged_ Or AddSelectionOnRowsChanged Then
            Grid = Grid_
            AddHandler Grid_.RowsChanged, AddressOf RadGridView_RowsChanged
        End If
        If ShowFontMenu_ Then
            Grid = Grid_
            If IsNothing(Grid_.ContextMenuStrip) Then
                ' When the default menu is wanted and the grid has no strip, no strip is built. In
                ' that case the font item is added to the Telerik menu in
                ' RadGridView_ContextMenuOpening instead.
                If Not ShowDefaultContextMenu_ Then
                    strip = New ContextMenuStrip
                    strip.Items.Add(New ToolStripMenuItem("Edit Font Size", Nothing, AddressOf FontStrip_Click))
                    Grid_.ContextMenuStrip = strip
                End If
            Else
                Grid_.ContextMenuStrip.Items.Add(New ToolStripMenuItem("Edit Font Size", Nothing, AddressOf FontStrip_Click))
            End If
        End If
        ' Always attached, so the built-in menu is cancelled unless ShowDefaultContextMenu_ is
        ' True. The default menu then gets the font item, whose handler reads Grid.
        If ShowDefaultContextMenu_ Then Grid = Grid_
        AddHandler Grid_.ContextMenuOpening, AddressOf RadGridView_ContextMenuOpening

        If AddResizeOnColumnViewchanged Then
            Grid = Grid_
            For Each col As GridViewDataColumn In Grid_.Columns
                AddHandler col.RadPropertyChanged, AddressOf Column_RadPropertyChanged
            Next
        End If

        If AddResizeOnColumnWidthChanged Then
            Grid = Grid_
            AddHandler Grid_.ColumnWidthChanged, AddressOf RadGridView_ColumnWidthChanged
        End If

        If BestFitcolumns Then
            Grid = Grid_
            BestFitTag = BestFitTag_
            AddHandler Grid_.CellEndEdit, AddressOf RadGridView_CellEndEdit
        End If
    End Sub
    ''' <summary>
    ''' Best-fits the edited column. If BestFitTag is blank, every column is fitted. Otherwise only
    ''' columns whose Tag text contains BestFitTag are fitted. Negative row or column indexes are
    ''' ignored.
    ''' </summary>
    Private Sub RadGridView_CellEndEdit(ByVal sender As Object, ByVal e As GridViewCellEventArgs)
        If e.RowIndex > -1 AndAlso e.ColumnIndex > -1 Then

            With Grid
                Dim obj As Object
                If BestFitTag.Trim.Length > 0 Then
                    obj = .Columns(e.ColumnIndex).GetValue(ColumnProperties.TagProperty)
                    If Not IsDBNull(obj) AndAlso obj IsNot Nothing Then
                        If obj.ToString.Contains(BestFitTag) Then
                            .Columns(e.ColumnIndex).BestFit()
                        End If
                    End If
                Else
                    .Columns(e.ColumnIndex).BestFit()
                End If
            End With
        End If
    End Sub
    ''' <summary>
    ''' Refits the fill column when another column's width changes. The index check leaves out
    ''' changes to the fill column itself, including the width that SetFillColumn sets.
    ''' </summary>
    Private Sub RadGridView_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs)
        With Grid

            If .Columns.Contains(ColName) Then
                If .Columns(ColName).Index <> e.ColumnIndex Then
                    SetFillColumn(Grid, .Columns(ColName))
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Opens the font dialog modally on the stored Grid and disposes it on close. By then the font
    ''' changes are already on the grid.
    ''' </summary>
    Private Sub FontStrip_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Using frm As New FrmChangeFont(Grid)
            frm.ShowDialog()
        End Using

    End Sub
    ''' <summary>
    ''' Cancels the grid's built-in menu unless the default menu was asked for. In that case a new
    ''' font item is added to the menu each time it opens.
    ''' </summary>
    Private Sub RadGridView_ContextMenuOpening(ByVal sender As Object, ByVal e As ContextMenuOpeningEventArgs)
        If Not ShowDefaultContextMenu Then
            e.Cancel = True
        Else
            Dim newItem1 As New Telerik.WinControls.UI.RadMenuItem()
            newItem1.Text = "Edit Font Size"
            AddHandler newItem1.Click, AddressOf FontStrip_Click
            e.ContextMenu.Items.Add(newItem1)
        End If
    End Sub
    Private Sub RadGridView_GroupByChanged(ByVal sender As Object, ByVal e As GridViewCollectionChangedEventArgs)
        With DirectCast(sender, RadGridView)
            If .Columns.Contains(ColName) Then
                SetFillColumn(DirectCast(sender, RadGridView), .Columns(ColName))
            End If
        End With
    End Sub
    Private Sub RadGridView_Resize(ByVal sender As Object, ByVal e As EventArgs)
        With DirectCast(sender, RadGridView)
            If .Columns.Contains(ColName) Then
                SetFillColumn(DirectCast(sender, RadGridView), .Columns(ColName))
            End If
        End With
        ' Records the scroll-bar state after refitting, as the baseline that RowsChanged compares
        ' against.
        VScrollBarVisibility = DirectCast(sender, RadGridView).GridViewElement.TableElement.VScrollBar.Visibility

    End Sub
    ''' <summary>
    ''' Only visibility changes refit the fill column; other property changes on a column are
    ''' ignored.
    ''' </summary>
    Private Sub Column_RadPropertyChanged(ByVal sender As Object, ByVal e As RadPropertyChangedEventArgs)
        If e.Property.Name = "IsVisible" Then
            If Grid.Columns.Contains(ColName) Then
                SetFillColumn(Grid, Grid.Columns(ColName))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reselection: an added or changed row becomes current by its starting index, and a removal
    ''' moves to the first row, or to the first row of the first group when grouped. Other actions,
    ''' or a removal that leaves no rows, keep the previous NewIndex, and the bounds check below
    ''' skips an index past the end. Refit: the fill column is recomputed only when the vertical
    ''' scroll bar has appeared or vanished since the last record, because that changes the spare
    ''' width.
    ''' </summary>
    Private Sub RadGridView_RowsChanged(ByVal sender As Object, ByVal e As GridViewCollectionChangedEventArgs)
        If SelectRowOnAction Then
            Select Case e.Action
                Case Telerik.WinControls.Data.NotifyCollectionChangedAction.Add
                    NewIndex = e.NewStartingIndex
                Case Telerik.WinControls.Data.NotifyCollectionChangedAction.Remove
                    With Grid
                        If .Rows.Count > 0 Then

                            If .GroupDescriptors.Count > 0 Then
                                NewIndex = .Groups(0)(0).Index
                            Else
                                NewIndex = 0
                            End If
                        End If
                    End With
                Case Telerik.WinControls.Data.NotifyCollectionChangedAction.ItemChanged
                    NewIndex = e.NewStartingIndex
            End Select
            If NewIndex < Grid.Rows.Count Then
                Grid.Rows(NewIndex).IsCurrent = True
            End If
        End If
        If AddResizeOnRowsChanged Then
            If Grid.GridViewElement.TableElement.VScrollBar.Visibility <> VScrollBarVisibility Then
                If Grid.Columns.Contains(ColName) Then
                    SetFillColumn(Grid, Grid.Columns(ColName))
                End If
            End If
            VScrollBarVisibility = Grid.GridViewElement.TableElement.VScrollBar.Visibility
        End If

    End Sub
    Private disposedValue As Boolean
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "

    ''' <summary>
    ''' Runs Dispose(True) and suppresses finalization, following the usual IDisposable pattern.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region


End Class
