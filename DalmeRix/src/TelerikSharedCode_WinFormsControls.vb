' Helpers for Telerik WinForms controls. They build a conditional formatting rule for a grid
' column, save and restore which grid rows are expanded or selected across a rebind, read the
' selected key, text or amount from list and multi-column combo controls, fill list controls from
' DataTable or DataView rows, export a grid to an ExcelML file with a title row, translate grid
' texts into Arabic or English, detect edits in a property grid and filter panorama tiles by their
' text. RefreshGridUsingTheSameDataSource ties the row helpers together: it records row indexes,
' unbinds and rebinds the same DataView, then replays those indexes. Many helpers catch exceptions
' and pass the text to LogError, returning a fallback value where they return one. The panorama
' filter instead passes errors on to its caller.
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.UI.Localization
Imports Telerik.WinControls
Imports Telerik.WinControls.UI.Export.ExcelML
Imports Telerik.WinControls.UI.Export

Public Module TelerikSharedCode_WinFormsControls
    ''' <summary>
    ''' Builds a rule that recolours a column's cells when a cell equals the target. The expression
    ''' is the column name, an equals sign and the target text joined as they are, so for _ColName
    ''' "Balance" with defaults the rule is named "Condition_Balance" with expression "Balance=0". A
    ''' text target must carry its own quotes, e.g. "'Closed'", or the expression reads it as a
    ''' name. Integer.MinValue marks an omitted colour, so it cannot itself be passed as a colour
    ''' code. The rule is only built here and is not attached to any grid.
    ''' </summary>
    Public Function GetRadGridViewConditional_CellFormatting_EqualValueRule(ByVal _ColName As String, Optional ByVal _ForeColorCode_DefaultWhite As Integer = Integer.MinValue, Optional ByVal _TargetValueForCondition As String = "0", Optional ByVal _BackColorCode_DefaultNothing As Integer = Integer.MinValue) As Telerik.WinControls.UI.ExpressionFormattingObject
        ' False as the third argument keeps the formatting on the matching cell instead of
        ' applying it to the whole row.
        Dim EqualValueRule As New Telerik.WinControls.UI.ExpressionFormattingObject("Condition_" & _ColName, _ColName & "=" & _TargetValueForCondition, False)
        ' With no fore colour code the text turns white. Otherwise Color.FromArgb reads the code
        ' as a packed ARGB integer, so a code whose alpha byte is zero gives a transparent colour.
        If _ForeColorCode_DefaultWhite = Integer.MinValue Then EqualValueRule.CellForeColor = Color.White Else EqualValueRule.CellForeColor = Color.FromArgb(_ForeColorCode_DefaultWhite)
        ' The back colour is set only when a code is given, so by default the rule leaves the cell
        ' background as the grid draws it.
        If _BackColorCode_DefaultNothing <> Integer.MinValue Then EqualValueRule.CellBackColor = Color.FromArgb(_BackColorCode_DefaultNothing)

        Return EqualValueRule
    End Function

    ''' <summary>
    ''' Collects the Index of each expanded top-level row, in row order. Only Grd_.Rows is walked,
    ''' so expansion inside child templates is not recorded. Rows are identified by position, so
    ''' when the list is replayed through Set_ListOfExpandedRows_Indexes it marks the same rows only
    ''' if the data comes back in the same order.
    ''' </summary>
    Public Function Get_ListOfExpendedRows_Indexes(ByVal Grd_ As Telerik.WinControls.UI.RadGridView) As List(Of Integer)
        Dim List_ As New List(Of Integer)
        For Each R As GridViewRowInfo In Grd_.Rows
            If R.IsExpanded Then List_.Add(R.Index)
        Next
        Return List_
    End Function

    ''' <summary>
    ''' Expands every top-level row whose Index is in the list. Rows not listed keep their current
    ''' state, so nothing is collapsed. Contains is a linear search, so the cost grows with the
    ''' number of rows times the list length. A null list throws inside the Try and is only logged.
    ''' </summary>
    Public Sub Set_ListOfExpandedRows_Indexes(ByVal Grd_ As Telerik.WinControls.UI.RadGridView, ByVal ExpandedRowsIndexes_ As List(Of Integer))
        Try
            ' Layout is suspended for the loop and resumed in Finally, so an exception cannot
            ' leave the grid with layout switched off.
            Grd_.SuspendLayout()

            For Each R As GridViewRowInfo In Grd_.Rows
                If ExpandedRowsIndexes_.Contains(R.Index) Then R.IsExpanded = True
            Next

        Catch ex As Exception : LogError(ex.ToString & " :: @Dalmerix.TelerikSharedCode_WinFormsControls.Set_ListOfExpandedRows_Indexes")
        Finally
            Grd_.ResumeLayout()
        End Try
    End Sub

    ''' <summary>
    ''' Returns the Index of each selected top-level row in row order. An empty list means nothing
    ''' is selected, and RefreshGridUsingTheSameDataSource then skips the restore step.
    ''' </summary>
    Public Function Get_ListOfSelectedRows_Indexes(ByVal Grd_ As Telerik.WinControls.UI.RadGridView) As List(Of Integer)
        Dim List_ As New List(Of Integer)
        For Each R As GridViewRowInfo In Grd_.Rows
            If R.IsSelected Then List_.Add(R.Index)
        Next

        Return List_
    End Function

    ''' <summary>
    ''' Marks each listed row as selected without clearing rows that are already selected, so on a
    ''' grid that still has a selection the listed rows are added to it. Indexes with no matching
    ''' row are ignored.
    ''' </summary>
    Public Sub Set_ListOfSelectedRows_Indexes(ByVal Grd_ As Telerik.WinControls.UI.RadGridView, ByVal SelectedIndexes_ As List(Of Integer))
        Try
            Grd_.SuspendLayout()

            For Each R As GridViewRowInfo In Grd_.Rows
                If SelectedIndexes_.Contains(R.Index) Then
                    R.IsSelected = True

                    ' Each matched row is brought into view in turn, so with several matches the
                    ' last call wins and the view ends at the last match in row order.
                    R.EnsureVisible()
                End If
            Next

        Catch ex As Exception : LogError(ex.ToString & " :: @Dalmerix.TelerikSharedCode_WinFormsControls.Set_ListOfSelectedRows_Indexes")
        Finally
            ' Resumed in Finally, as in the expanded-row helper, whether or not the loop failed.
            Grd_.ResumeLayout()
        End Try
    End Sub


    ''' <summary>
    ''' Rebinds the grid to its current DataView while keeping the user's place. It records expanded
    ''' rows (only when RefreshInternalGridTemplates is True) and selected rows by index, unbinds,
    ''' lets pending messages run, rebinds the same view, redraws, then replays selection and
    ''' expansion. For example, with rows 2 and 5 selected and row 3 expanded, the lists are {2, 5}
    ''' and {3}; after the rebind the rows now at those positions are selected and expanded. One Try
    ''' covers the whole sequence, so a failure is logged and the grid stays wherever the steps
    ''' stopped.
    ''' </summary>
    Public Sub RefreshGridUsingTheSameDataSource(ByVal Grd_ As Telerik.WinControls.UI.RadGridView, Optional ByVal RefreshInternalGridTemplates As Boolean = True)
        Try
            Dim ExpandedRows_List As New List(Of Integer)
            Dim SelectedRows_List As New List(Of Integer)

            ' When RefreshInternalGridTemplates is False the expanded list stays empty, and the
            ' same flag is checked again before the restore, so expansion is neither read nor
            ' replayed.
            If RefreshInternalGridTemplates Then ExpandedRows_List = Get_ListOfExpendedRows_Indexes(Grd_)
            SelectedRows_List = Get_ListOfSelectedRows_Indexes(Grd_)

            ' DataSource is converted to DataView before anything is unbound. If the source is of
            ' another type the conversion throws, the catch logs it, and the grid keeps its
            ' existing binding untouched.
            Dim this_DataView_ As DataView = Grd_.DataSource

            ' Setting DataSource to Nothing clears the grid's rows, and Application.DoEvents then
            ' processes queued window messages before the rebind. Any other pending UI events also
            ' run at this point, so their handlers can fire partway through this method.
            Grd_.DataSource = Nothing : Application.DoEvents()
            ' The same DataView object is bound again, so its current RowFilter and Sort carry
            ' over to the rebuilt rows.
            Grd_.DataSource = this_DataView_
            Grd_.Refresh()

            ' Selection is replayed before expansion. Both steps use the indexes captured before
            ' the unbind, not keys, so they land on whatever rows now hold those positions.
            If SelectedRows_List.Count > 0 Then Set_ListOfSelectedRows_Indexes(Grd_, SelectedRows_List)
            If RefreshInternalGridTemplates AndAlso ExpandedRows_List.Count > 0 Then Set_ListOfExpandedRows_Indexes(Grd_, ExpandedRows_List)


        Catch ex As Exception : LogError(ex.ToString & " :: @Dalmerix.TelerikSharedCode_WinFormsControls.RefreshGridUsingTheSameDataSource")
        End Try

    End Sub

    ''--------------------------------------------------------------------------------------- RadListControl Functions ----------------------------------------------------------------------------------------------------
#Region " RadListControl Functions "
    ''' <summary>
    ''' Returns the selected item's Value as an Integer, or NoSelectionValue when no item is
    ''' selected. Val reads the leading number from the value's text, and the Integer return
    ''' converts that with rounding to even: "12" gives 12, "12abc" gives 12, "abc" gives 0 and
    ''' "2.5" gives 2. A number too large for Integer overflows, and the catch then returns
    ''' NoSelectionValue.
    ''' </summary>
    Public Function GetCodex(ByVal CTL As Telerik.WinControls.UI.RadListControl, Optional ByVal NoSelectionValue As Integer = 0) As Integer
        Try
            If (IsNothing(CTL.SelectedItem)) Then
                Return NoSelectionValue
            Else
                Return Val(CTL.SelectedItem.Value)
            End If

        Catch ex As Exception : LogError(ex.ToString & " :: TelerikWinFormsCodeModule.GetCodex ByVal CTL As Telerik.WinControls.UI.RadListControl, Optional ByVal NoSelectionValue As Integer = 0)")
            Return NoSelectionValue
        End Try
    End Function

    ''' <summary>
    ''' Returns the selected item's display Text. It returns NoSelectionText when nothing is
    ''' selected or when reading the item throws.
    ''' </summary>
    Public Function GetText(ByVal CTL As Telerik.WinControls.UI.RadListControl, Optional ByVal NoSelectionText As String = "", Optional ByVal FieldName As String = "name") As String
        Try
            If (IsNothing(CTL.SelectedItem)) Then
                Return NoSelectionText
            Else
                Return CTL.SelectedItem.Text
            End If

        Catch ex As Exception : LogError(ex.ToString & " :: TelerikWinFormsCodeModule.GetText ByVal CTL As Telerik.WinControls.UI.RadListControl, Optional ByVal NoSelectionValue As Integer = 0)")
            Return NoSelectionText
        End Try
    End Function

    ''' <summary>
    ''' Selects the first item whose value, read through Val and converted with CInt, equals
    ''' SelectionID, then stops. If no item matches, nothing changes. Items that are already
    ''' selected are not cleared by this method.
    ''' </summary>
    Public Sub LockOnKey(ByVal CTL As Telerik.WinControls.UI.RadListControl, ByVal SelectionID As Integer)
        Try
            For Each R As RadListDataItem In CTL.Items
                ' CInt rounds halves to even, so an item value of "3.5" matches SelectionID 4 and
                ' "2.5" matches 2.
                If CInt(Val(R.Value)) = SelectionID Then
                    R.Selected = True : Exit For
                End If
            Next

        Catch ex As Exception : LogError(ex.ToString & " :: TelerikWinFormsCodeModule.LockOnKey ByVal CTL As Telerik.WinControls.UI.RadListControl,  ByVal SelectionID As Integer)")
        End Try
    End Sub

    ''' <summary>
    ''' Clears every selection in the list. BeginUpdate holds back refreshes during the loop, and
    ''' EndUpdate sits in Finally so updates resume even after an exception.
    ''' </summary>
    Public Sub UnSelectAll(ByVal CTL As Telerik.WinControls.UI.RadListControl)
        Try
            CTL.BeginUpdate()
            ' A copy is walked, since each unselect removes the item from SelectedItems.
            For Each R As RadListDataItem In CTL.SelectedItems.ToList
                R.Selected = False
            Next

        Catch ex As Exception : LogError(ex.ToString & " :: TelerikWinFormsCodeModule.UnSelectAll ByVal CTL As Telerik.WinControls.UI.RadListControl)")
        Finally
            CTL.EndUpdate()
        End Try
    End Sub

#End Region

    ''--------------------------------------------------------------------------------------- RadMultiColumnCombo Functions -----------------------------------------------------------------------------------------------
#Region " RadMultiColumnCombo Function at different Return DataTypes "

    ''' <summary>
    ''' Reads FieldName (default "serial") from the data row behind the combo's selected row, found
    ''' in the editor grid's Rows at SelectedIndex. The bound item must be exactly a DataRow or a
    ''' DataRowView; Is compares exact types, so a subclass of DataRow takes the Else branch. There,
    ''' Return Nothing in an Integer function yields 0, not NoSelectionValue. A DBNull or
    ''' non-numeric field cannot convert to Integer, so the catch logs it and returns
    ''' NoSelectionValue.
    ''' </summary>
    Public Function GetCodex(ByVal CTL As Telerik.WinControls.UI.RadMultiColumnComboBox, Optional ByVal NoSelectionValue As Integer = 0, Optional ByVal FieldName As String = "serial") As Integer
        Try
            ' With no selected item, SelectedIndex is never read and the caller's default comes
            ' back straight away.
            If (IsNothing(CTL.SelectedItem)) Then Return NoSelectionValue
            If CTL.EditorControl.Rows.Item(CTL.SelectedIndex).DataBoundItem.[GetType]() Is GetType(System.Data.DataRow) Then
                Dim selectedrow As DataRow = CTL.EditorControl.Rows.Item(CTL.SelectedIndex).DataBoundItem
                Return selectedrow.Item(FieldName)

            ElseIf CTL.EditorControl.Rows.Item(CTL.SelectedIndex).DataBoundItem.[GetType]() Is GetType(System.Data.DataRowView) Then
                Dim selectedrow As DataRowView = CTL.EditorControl.Rows.Item(CTL.SelectedIndex).DataBoundItem
                Return selectedrow.Item(FieldName)

            Else : Return Nothing
            End If

        Catch ex As Exception : LogError(ex.ToString & " :: TelerikWinFormsCodeModule.GetCodex ByVal CTL As Telerik.WinControls.UI.RadMultiColumnComboBox, Optional ByVal NoSelectionValue As Integer = 0)")
            Return NoSelectionValue
        End Try
    End Function

    ''' <summary>
    ''' Same lookup as the Integer GetCodex, reading FieldName (default "name") as text. A bound
    ''' item of another type returns Nothing rather than NoSelectionText. A DBNull field cannot
    ''' convert to String, so it throws and the catch returns NoSelectionText.
    ''' </summary>
    Public Function GetText(ByVal CTL As Telerik.WinControls.UI.RadMultiColumnComboBox, Optional ByVal NoSelectionText As String = "", Optional ByVal FieldName As String = "name") As String
        Try
            If (IsNothing(CTL.SelectedItem)) Then Return NoSelectionText

            If CTL.EditorControl.Rows.Item(CTL.SelectedIndex).DataBoundItem.[GetType]() Is GetType(System.Data.DataRow) Then
                Dim selectedrow As DataRow = CTL.EditorControl.Rows.Item(CTL.SelectedIndex).DataBoundItem
                Return selectedrow.Item(FieldName)

            ElseIf CTL.EditorControl.Rows.Item(CTL.SelectedIndex).DataBoundItem.[GetType]() Is GetType(System.Data.DataRowView) Then
                Dim selectedrow As DataRowView = CTL.EditorControl.Rows.Item(CTL.SelectedIndex).DataBoundItem
                Return selectedrow.Item(FieldName)

            Else : Return Nothing
            End If

        Catch ex As Exception : LogError(ex.ToString & " :: TelerikWinFormsCodeModule.GetText ByVal CTL As Telerik.WinControls.UI.RadMultiColumnComboBox, Optional ByVal NoSelectionValue As Integer = 0)")
            Return NoSelectionText
        End Try
    End Function

    ''' <summary>
    ''' Same lookup again, reading FieldName (default "amount") as a Decimal. A bound item of
    ''' another type returns Nothing, which becomes 0 as a Decimal. A DBNull or non-numeric field
    ''' throws on conversion, and the catch returns NoSelectionAmount.
    ''' </summary>
    Public Function GetValue(ByVal CTL As Telerik.WinControls.UI.RadMultiColumnComboBox, Optional ByVal NoSelectionAmount As Decimal = 0, Optional ByVal FieldName As String = "amount") As Decimal
        Try
            If (IsNothing(CTL.SelectedItem)) Then Return NoSelectionAmount
            If CTL.EditorControl.Rows.Item(CTL.SelectedIndex).DataBoundItem.[GetType]() Is GetType(System.Data.DataRow) Then
                Dim selectedrow As DataRow = CTL.EditorControl.Rows.Item(CTL.SelectedIndex).DataBoundItem
                Return selectedrow.Item(FieldName)

            ElseIf CTL.EditorControl.Rows.Item(CTL.SelectedIndex).DataBoundItem.[GetType]() Is GetType(System.Data.DataRowView) Then
                Dim selectedrow As DataRowView = CTL.EditorControl.Rows.Item(CTL.SelectedIndex).DataBoundItem
                Return selectedrow.Item(FieldName)

            Else : Return Nothing
            End If

        Catch ex As Exception : LogError(ex.ToString & " :: TelerikWinFormsCodeModule.GetValue ByVal CTL As Telerik.WinControls.UI.RadMultiColumnComboBox, Optional ByVal NoSelectionValue As Integer = 0)")
            Return NoSelectionAmount
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Adds one item that shows _ItemText and carries _ItemValue as a string. For a RadListControl,
    ''' GetCodex and LockOnKey read the value back through Val, so a numeric key should be passed as
    ''' its digits. Selected is set on the item before it joins the list.
    ''' </summary>
    Public Sub AddRadItem(ByVal _Lst As Telerik.WinControls.UI.RadListControl, ByVal _ItemText As String, ByVal _ItemValue As String, Optional ByVal _ISSelected As Boolean = False)
        Dim ItemDetails As New Telerik.WinControls.UI.RadListDataItem(_ItemText)
        With ItemDetails
            .Value = _ItemValue : .Selected = _ISSelected
        End With
        _Lst.Items.Add(ItemDetails)
    End Sub

    ''' <summary>
    ''' Same steps as the RadListControl overload, applied to a drop-down list's Items.
    ''' </summary>
    Public Sub AddRadItem(ByVal _Lst As Telerik.WinControls.UI.RadDropDownList, ByVal _ItemText As String, ByVal _ItemValue As String, Optional ByVal _ISSelected As Boolean = False)
        Dim ItemDetails As New Telerik.WinControls.UI.RadListDataItem(_ItemText)
        With ItemDetails
            .Value = _ItemValue : .Selected = _ISSelected
        End With
        _Lst.Items.Add(ItemDetails)
    End Sub

#Region " Load Data To RadListControls"
    ''' <summary>
    ''' Fills a drop-down list from the rows of _TBl that pass _RowFilter, sorted by _NameCol. Each
    ''' item shows the name column and carries the ID column as its Value. Unless _AppendMode is
    ''' True, the existing items are cleared first. Next, an optional leading item goes on top, and
    ''' then the item whose value equals _SelectedCodex is selected. Errors such as a bad filter or
    ''' a missing column are logged, and items added before the error stay in the list.
    ''' </summary>
    Public Sub LoadData_Telerik(ByVal _CTL As Telerik.WinControls.UI.RadDropDownList, ByVal _TBl As DataTable, _
              Optional ByVal _RowFilter As String = "", Optional ByVal _FirstItemText As OptionalParameters.OptionalString = Nothing, Optional ByVal _FirstItemCodex As OptionalParameters.OptionalInteger = Nothing, _
              Optional ByVal _SelectedCodex As Integer = -1, Optional ByVal _AppendMode As Boolean = False, Optional ByVal _NameCol As String = "name", Optional ByVal _IDCol As String = "serial")
        With _CTL
            Try
                .BeginUpdate()
                ' In append mode the new rows go after the old items with no duplicate check, so
                ' the same key can appear twice.
                If _AppendMode = False Then .Items.Clear()

                Dim i As Integer = 0
                ' Select with an empty filter returns every row. The second argument sorts
                ' ascending by the name column, so rows named "Beta" and "Alpha" come out as
                ' Alpha, then Beta.
                For Each R As DataRow In _TBl.Select(_RowFilter, _NameCol)
                    .Items.Add(New Telerik.WinControls.UI.RadListDataItem(R(_NameCol), R(_IDCol)))
                Next

                ' The leading item is added only when both optional wrappers are given and both
                ' are Enabled; if just one is enabled, nothing is added. It is inserted at index 0
                ' after the sorted rows, so it stays first whatever the sort order.
                If Not IsNothing(_FirstItemText) AndAlso _FirstItemText.Enabled AndAlso Not IsNothing(_FirstItemCodex) AndAlso _FirstItemCodex.Enabled Then
                    .Items.Insert(0, New Telerik.WinControls.UI.RadListDataItem(_FirstItemText.Value, _FirstItemCodex.Value))
                End If

                ' -1 means no preselection, so a real key of -1 cannot be preselected through this
                ' parameter. The scan compares Val of each item's value and stops at the first
                ' hit. With a leading item whose codex equals _SelectedCodex, e.g. both 0, the
                ' leading item is chosen because it sits at index 0. In append mode the older
                ' items are scanned as well.
                If _SelectedCodex <> -1 Then
                    For i = 0 To .Items.Count - 1
                        If Val(.Items(i).Value) = _SelectedCodex Then
                            .Items(i).Selected = True
                            Exit For
                        End If
                    Next
                End If

            Catch ex As Exception
                LogError(ex.ToString & " :: @TelerikSharedCode.LoadData_Telerik :: _CTL As Telerik.WinControls.UI.RadDropDownList")
            Finally
                ' EndUpdate in Finally pairs with BeginUpdate, so the list resumes updating even
                ' when loading fails partway.
                .EndUpdate()
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Same steps as the drop-down overload, applied to a RadListControl. It clears unless
    ''' appending, adds the filtered rows sorted by the name column, inserts the optional leading
    ''' item, then selects the first item whose value matches _SelectedCodex.
    ''' </summary>
    Public Sub LoadData_Telerik(ByVal _CTL As Telerik.WinControls.UI.RadListControl, ByVal _TBl As DataTable, _
             Optional ByVal _RowFilter As String = "", Optional ByVal _FirstItemText As OptionalParameters.OptionalString = Nothing, Optional ByVal _FirstItemCodex As OptionalParameters.OptionalInteger = Nothing, _
             Optional ByVal _SelectedCodex As Integer = -1, Optional ByVal _AppendMode As Boolean = False, Optional ByVal _NameCol As String = "name", Optional ByVal _IDCol As String = "serial")
        With _CTL
            Try
                .BeginUpdate()
                If _AppendMode = False Then .Items.Clear()

                Dim i As Integer = 0
                For Each R As DataRow In _TBl.Select(_RowFilter, _NameCol)
                    .Items.Add(New Telerik.WinControls.UI.RadListDataItem(R(_NameCol), R(_IDCol)))
                Next

                If Not IsNothing(_FirstItemText) AndAlso _FirstItemText.Enabled AndAlso Not IsNothing(_FirstItemCodex) AndAlso _FirstItemCodex.Enabled Then
                    .Items.Insert(0, New Telerik.WinControls.UI.RadListDataItem(_FirstItemText.Value, _FirstItemCodex.Value))
                End If

                ' The loop breaks on the first match, so when keys repeat, the later copies stay
                ' unselected.
                If _SelectedCodex <> -1 Then
                    For i = 0 To .Items.Count - 1
                        If Val(.Items(i).Value) = _SelectedCodex Then
                            .Items(i).Selected = True
                            Exit For
                        End If
                    Next
                End If

            Catch ex As Exception
                LogError(ex.ToString & " :: @TelerikSharedCode.LoadData_Telerik :: _CTL As Telerik.WinControls.UI.RadListControl / DataTable")
            Finally
                .EndUpdate()
            End Try
        End With
    End Sub

    ''' <summary>
    ''' DataView overload. The view is first copied to a DataTable, so _RowFilter applies on top of
    ''' the view's own RowFilter. For example, a view filtered to active rows combined with
    ''' _RowFilter "kind = 2" yields only the active rows of kind 2.
    ''' </summary>
    Public Sub LoadData_Telerik(ByVal _CTL As Telerik.WinControls.UI.RadListControl, ByVal _Dview As DataView, _
            Optional ByVal _RowFilter As String = "", Optional ByVal _FirstItemText As OptionalParameters.OptionalString = Nothing, Optional ByVal _FirstItemCodex As OptionalParameters.OptionalInteger = Nothing, _
            Optional ByVal _SelectedCodex As Integer = -1, Optional ByVal _AppendMode As Boolean = False, Optional ByVal _NameCol As String = "name", Optional ByVal _IDCol As String = "serial")

        With _CTL
            Try
                .BeginUpdate()
                If _AppendMode = False Then .Items.Clear()

                Dim Tbl As DataTable = _Dview.ToTable() ' -- 31.12.2012 - To Support Column Names not just Index

                Dim i As Integer = 0
                ' No sort is passed to Select here. Items therefore follow the copied table's
                ' order, which ToTable takes from the view's current Sort, not from _NameCol.
                For Each R As DataRow In Tbl.Select(_RowFilter)
                    .Items.Add(New Telerik.WinControls.UI.RadListDataItem(R(_NameCol), R(_IDCol)))
                Next

                ' The leading item and the preselection below follow the same rules as in the
                ' DataTable overloads, including the -1 meaning no preselection.
                If Not IsNothing(_FirstItemText) AndAlso _FirstItemText.Enabled AndAlso Not IsNothing(_FirstItemCodex) AndAlso _FirstItemCodex.Enabled Then
                    .Items.Insert(0, New Telerik.WinControls.UI.RadListDataItem(_FirstItemText.Value, _FirstItemCodex.Value))
                End If

                If _SelectedCodex <> -1 Then
                    For i = 0 To .Items.Count - 1
                        If Val(.Items(i).Value) = _SelectedCodex Then
                            .Items(i).Selected = True
                            Exit For
                        End If
                    Next
                End If

            Catch ex As Exception
                LogError(ex.ToString & " :: @TelerikSharedCode.LoadData_Telerik :: _CTL As Telerik.WinControls.UI.RadListControl / DataView")
            Finally
                .EndUpdate()
            End Try
        End With
    End Sub
#End Region


    ''' <summary>
    ''' Exports a RadGridView to an ExcelML file and adds a title row to the first sheet's table.
    ''' The SheetTitle field carries the title from ExportRadGridToExcel to the table-created
    ''' handler, which runs during RunExport. Each call overwrites the field, so the handler always
    ''' sees the title of the export in progress.
    ''' </summary>
    Public Class RadGridToExcelExporter_Class

        ' -------------- 2014.03.01
        Private SheetTitle As String

        ''' <summary>
        ''' Returns True once RunExport finishes, or False after logging if anything throws. A new
        ''' ExportToExcelML is made for each call and the handlers are attached to it, so handlers
        ''' never pile up across calls.
        ''' </summary>
        Public Function ExportRadGridToExcel(ByVal _GRD As Telerik.WinControls.UI.RadGridView, ByVal _FileName As String,
                                             ByVal _SheetTitle As String
                                             ) As Boolean
            Dim ExcelMLExporter As New Telerik.WinControls.UI.Export.ExportToExcelML(_GRD)
            ' ExportVisualSettings copies the grid's look into the file. The cell-formatting
            ' handler then overrides the fill of the data cells.
            ExcelMLExporter.ExportVisualSettings = True
            ' The title is stored before RunExport because the table-created handler reads it
            ' while the export runs.
            SheetTitle = _SheetTitle
            Try
                AddHandler ExcelMLExporter.ExcelCellFormatting, AddressOf exporter_ExcelCellFormatting
                AddHandler ExcelMLExporter.ExcelTableCreated, AddressOf exporter_ExcelTableCreated
                ExcelMLExporter.RunExport(_FileName)

                Return True
            Catch ex As Exception
                LogError(ex.ToString & " :: @ Dalmerix.TelerikCode.ExportRadGridToExcel")
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Gives a white fill to each cell whose row and column indexes are both 0 or more. Cells
        ''' reported with an index of -1 keep the colours copied from the grid.
        ''' </summary>
        Private Sub exporter_ExcelCellFormatting(ByVal sender As Object, ByVal e As Telerik.WinControls.UI.Export.ExcelML.ExcelCellFormattingEventArgs)
            If (e.GridRowIndex > -1 And e.GridColumnIndex > -1) Then
                e.ExcelStyleElement.InteriorStyle.Color = Color.White
            End If
        End Sub

        ''' <summary>
        ''' Adds the title row only on sheet 0, so when an export spans several sheets the later
        ''' ones have no title row. AddCustomExcelRow adds a row of height 48 holding one value,
        ''' SheetTitle. The style it returns then centres the text both ways and paints white, bold,
        ''' 12-point text on a solid steel blue fill.
        ''' </summary>
        Private Sub exporter_ExcelTableCreated(ByVal sender As Object, ByVal e As Telerik.WinControls.UI.Export.ExcelML.ExcelTableCreatedEventArgs)
            If e.SheetIndex = 0 Then
                ' The sender is the exporter that raised the event, i.e. the one built in
                ' ExportRadGridToExcel.
                Dim exporter As ExportToExcelML = DirectCast(sender, ExportToExcelML)
                Dim customRowStyle As SingleStyleElement = exporter.AddCustomExcelRow(e.ExcelTableElement, 48, New Object() {SheetTitle})
                customRowStyle.AlignmentElement.HorizontalAlignment = HorizontalAlignmentType.Center
                customRowStyle.AlignmentElement.VerticalAlignment = VerticalAlignmentType.Center
                customRowStyle.InteriorStyle.Pattern = InteriorPatternType.Solid
                customRowStyle.InteriorStyle.Color = Color.SteelBlue
                customRowStyle.FontStyle.Color = Color.White
                customRowStyle.FontStyle.Bold = True
                customRowStyle.FontStyle.Size = 12
            End If
        End Sub
    End Class

    ''--------------------------------------------------------------------------------------- Telerik.WinForms Localizer --------------------------------------------------------------------------------------------------
#Region " Telerik.WinForms Localizer"

    ''' <summary>
    ''' Supplies RadGridView texts in Arabic or English according to the current Lang value. Each
    ''' Case matches one string id, either a RadGridStringId constant or a literal key. An inner
    ''' Select then picks the text for Lang. The class has an effect only once it is set as the
    ''' grid's current localization provider.
    ''' </summary>
    Public Class TelerikRadGridLocalizer_WinForms_Zallevex : Inherits RadGridLocalizationProvider
        Public Overrides Function GetLocalizedString(ByVal id As String) As String

            Select Case id
                'FILTER 
                Case "FilterFunctionsBetween"
                    Select Case Lang
                        Case Languages.Arabic : Return "فى ما بين"
                        Case Languages.English : Return "Between"
                    End Select
                ' The FilterFunction cases here and the FilterOperator cases below return the same
                ' pairs of texts, so a change of wording needs to be made in both sets.
                Case RadGridStringId.FilterFunctionContains
                    Select Case Lang
                        Case Languages.Arabic : Return "يحتوى على"
                        Case Languages.English : Return "Contains"
                    End Select
                Case RadGridStringId.FilterFunctionDoesNotContain
                    Select Case Lang
                        Case Languages.Arabic : Return "لا يحتوى على"
                        Case Languages.English : Return "Does not contain"
                    End Select
                Case RadGridStringId.FilterFunctionEndsWith
                    Select Case Lang
                        Case Languages.Arabic : Return "ينتهى بـ"
                        Case Languages.English : Return "Ends with"
                    End Select
                Case RadGridStringId.FilterFunctionEqualTo
                    Select Case Lang
                        Case Languages.Arabic : Return "يساوى"
                        Case Languages.English : Return "Equals"
                    End Select
                Case RadGridStringId.FilterFunctionGreaterThan
                    Select Case Lang
                        Case Languages.Arabic : Return "أكبر من"
                        Case Languages.English : Return "Greater than"
                    End Select
                Case RadGridStringId.FilterFunctionGreaterThanOrEqualTo
                    Select Case Lang
                        Case Languages.Arabic : Return "أكبر من او يساوى"
                        Case Languages.English : Return "Greater than or equal to"
                    End Select
                Case RadGridStringId.FilterFunctionIsEmpty
                    Select Case Lang
                        Case Languages.Arabic : Return "لا يحتوى على بيانات"
                        Case Languages.English : Return "Is empty"
                    End Select
                Case RadGridStringId.FilterFunctionIsNull
                    Select Case Lang
                        Case Languages.Arabic : Return "لم يتم استخدامه"
                        Case Languages.English : Return "Is null"
                    End Select
                Case RadGridStringId.FilterFunctionLessThan
                    Select Case Lang
                        Case Languages.Arabic : Return "أقل من"
                        Case Languages.English : Return "Less than"
                    End Select
                Case RadGridStringId.FilterFunctionLessThanOrEqualTo
                    Select Case Lang
                        Case Languages.Arabic : Return "أقل من او يساوى"
                        Case Languages.English : Return "Less than or equal to"
                    End Select
                Case RadGridStringId.FilterFunctionNoFilter
                    Select Case Lang
                        Case Languages.Arabic : Return "بدون أى تصفية"
                        Case Languages.English : Return "No filter"
                    End Select
                Case RadGridStringId.FilterFunctionNotBetween
                    Select Case Lang
                        Case Languages.Arabic : Return "ليس بين"
                        Case Languages.English : Return "Not between"
                    End Select
                Case RadGridStringId.FilterFunctionNotEqualTo
                    Select Case Lang
                        Case Languages.Arabic : Return "لا يساوى"
                        Case Languages.English : Return "Not equal to"
                    End Select
                Case RadGridStringId.FilterFunctionNotIsEmpty
                    Select Case Lang
                        Case Languages.Arabic : Return "ليس فارغ"
                        Case Languages.English : Return "Is not empty"
                    End Select
                Case RadGridStringId.FilterFunctionNotIsNull
                    Select Case Lang
                        Case Languages.Arabic : Return "تم استخدامه من قبل"
                        Case Languages.English : Return "Is not null"
                    End Select
                Case RadGridStringId.FilterFunctionStartsWith
                    Select Case Lang
                        Case Languages.Arabic : Return "يبدأ بــــ"
                        Case Languages.English : Return "Starts with"
                    End Select
                Case "FilterFunctionsCustom"
                    Select Case Lang
                        Case Languages.Arabic : Return "تفصيلى"
                        Case Languages.English : Return "Custom"
                    End Select
                Case RadGridStringId.FilterOperatorBetween
                    Select Case Lang
                        Case Languages.Arabic : Return "فى ما بين"
                        Case Languages.English : Return "Between"
                    End Select
                Case RadGridStringId.FilterOperatorContains
                    Select Case Lang
                        Case Languages.Arabic : Return "يحتوى على"
                        Case Languages.English : Return "Contains"
                    End Select
                Case RadGridStringId.FilterOperatorDoesNotContain
                    Select Case Lang
                        Case Languages.Arabic : Return "لا يحتوى على"
                        Case Languages.English : Return "Does not contain"
                    End Select
                Case RadGridStringId.FilterOperatorEndsWith
                    Select Case Lang
                        Case Languages.Arabic : Return "ينتهى بـ"
                        Case Languages.English : Return "Ends with"
                    End Select
                Case RadGridStringId.FilterOperatorEqualTo
                    Select Case Lang
                        Case Languages.Arabic : Return "يساوى"
                        Case Languages.English : Return "Equals"
                    End Select
                Case RadGridStringId.FilterOperatorGreaterThan
                    Select Case Lang
                        Case Languages.Arabic : Return "أكبر من"
                        Case Languages.English : Return "Greater than"
                    End Select
                Case RadGridStringId.FilterOperatorGreaterThanOrEqualTo
                    Select Case Lang
                        Case Languages.Arabic : Return "أكبر من او يساوى"
                        Case Languages.English : Return "Greater than or equal to"
                    End Select
                Case RadGridStringId.FilterOperatorIsEmpty
                    Select Case Lang
                        Case Languages.Arabic : Return "لا يحتوى على بيانات"
                        Case Languages.English : Return "Is empty"
                    End Select
                Case RadGridStringId.FilterOperatorIsNull
                    Select Case Lang
                        Case Languages.Arabic : Return "لم يتم استخدامه"
                        Case Languages.English : Return "Is null"
                    End Select
                Case RadGridStringId.FilterOperatorLessThan
                    Select Case Lang
                        Case Languages.Arabic : Return "أقل من"
                        Case Languages.English : Return "Less than"
                    End Select
                Case RadGridStringId.FilterOperatorLessThanOrEqualTo
                    Select Case Lang
                        Case Languages.Arabic : Return "أقل من او يساوى"
                        Case Languages.English : Return "Less than or equal to"
                    End Select
                Case RadGridStringId.FilterOperatorNoFilter
                    Select Case Lang
                        Case Languages.Arabic : Return "بدون أى تصفية"
                        Case Languages.English : Return "No filter"
                    End Select
                Case RadGridStringId.FilterOperatorNotBetween
                    Select Case Lang
                        Case Languages.Arabic : Return "ليس بين"
                        Case Languages.English : Return "Not between"
                    End Select
                Case RadGridStringId.FilterOperatorNotEqualTo
                    Select Case Lang
                        Case Languages.Arabic : Return "لا يساوى"
                        Case Languages.English : Return "Not equal to"
                    End Select
                Case RadGridStringId.FilterOperatorNotIsEmpty
                    Select Case Lang
                        Case Languages.Arabic : Return "ليس فارغ"
                        Case Languages.English : Return "Is not empty"
                    End Select
                Case RadGridStringId.FilterOperatorNotIsNull
                    Select Case Lang
                        Case Languages.Arabic : Return "تم استخدامه من قبل"
                        Case Languages.English : Return "Is not null"
                    End Select
                Case RadGridStringId.FilterOperatorStartsWith
                    Select Case Lang
                        Case Languages.Arabic : Return "يبدأ بــــ"
                        Case Languages.English : Return "Starts with"
                    End Select
                ' Like, NotLike, ContainedIn and NotContainedIn appear only as FilterOperator ids,
                ' so they have no FilterFunction counterpart in this list.
                Case RadGridStringId.FilterOperatorIsLike
                    Select Case Lang
                        Case Languages.Arabic : Return "مشابه لـ"
                        Case Languages.English : Return "Like"
                    End Select
                Case RadGridStringId.FilterOperatorNotIsLike
                    Select Case Lang
                        Case Languages.Arabic : Return "ليس مشابه لـ"
                        Case Languages.English : Return "NotLike"
                    End Select
                Case RadGridStringId.FilterOperatorIsContainedIn
                    Select Case Lang
                        Case Languages.Arabic : Return "محتوى داخل"
                        Case Languages.English : Return "ContainedIn"
                    End Select
                Case RadGridStringId.FilterOperatorNotIsContainedIn
                    Select Case Lang
                        Case Languages.Arabic : Return "ليس محتوى داخل"
                        Case Languages.English : Return "NotContainedIn"
                    End Select
                Case RadGridStringId.FilterOperatorCustom
                    Select Case Lang
                        Case Languages.Arabic : Return "تفصيلى"
                        Case Languages.English : Return "Custom"
                    End Select
                Case RadGridStringId.CustomFilterMenuItem
                    Select Case Lang
                        Case Languages.Arabic : Return "فلتر تفصيلى"
                        Case Languages.English : Return "Custom"
                    End Select

                ' Both languages keep the {0} placeholder, so the value the grid formats into the
                ' caption still appears.
                Case RadGridStringId.CustomFilterDialogCaption
                    Select Case Lang
                        Case Languages.Arabic : Return "شاشة فلتر تصفية[{0}]"
                        Case Languages.English : Return "RadGridView Filter Dialog [{0}]"
                    End Select
                Case RadGridStringId.CustomFilterDialogLabel
                    Select Case Lang
                        Case Languages.Arabic : Return "مشاهدة النتائج فى : "
                        Case Languages.English : Return "Show rows where:"
                    End Select
                Case RadGridStringId.CustomFilterDialogRbAnd
                    Select Case Lang
                        Case Languages.Arabic : Return "و أيضاً"
                        Case Languages.English : Return "And"
                    End Select
                Case RadGridStringId.CustomFilterDialogRbOr
                    Select Case Lang
                        Case Languages.Arabic : Return "أو"
                        Case Languages.English : Return "Or"
                    End Select
                Case RadGridStringId.CustomFilterDialogBtnOk
                    Select Case Lang
                        Case Languages.Arabic : Return "موافق"
                        Case Languages.English : Return "OK"
                    End Select
                Case RadGridStringId.CustomFilterDialogBtnCancel
                    Select Case Lang
                        Case Languages.Arabic : Return "إلغاء"
                        Case Languages.English : Return "Cancel"
                    End Select
                Case RadGridStringId.CustomFilterDialogCheckBoxNot
                    Select Case Lang
                        Case Languages.Arabic : Return "ليس"
                        Case Languages.English : Return "Not"
                    End Select
                Case RadGridStringId.CustomFilterDialogTrue
                    Select Case Lang
                        Case Languages.Arabic : Return "صحيح"
                        Case Languages.English : Return "True"
                    End Select
                Case RadGridStringId.CustomFilterDialogFalse
                    Select Case Lang
                        Case Languages.Arabic : Return "غير صحيح"
                        Case Languages.English : Return "False"
                    End Select

                Case RadGridStringId.FilterMenuAvailableFilters
                    Select Case Lang
                        Case Languages.Arabic : Return "الفلاتر المتاحة"
                        Case Languages.English : Return "Available Filters"
                    End Select
                Case RadGridStringId.FilterMenuSearchBoxText
                    Select Case Lang
                        Case Languages.Arabic : Return "بحث"
                        Case Languages.English : Return "Search..."
                    End Select
                Case RadGridStringId.FilterMenuClearFilters
                    Select Case Lang
                        Case Languages.Arabic : Return "إلغاء كل الفلاتر"
                        Case Languages.English : Return "Clear Filter"
                    End Select
                Case RadGridStringId.FilterMenuButtonOK
                    Select Case Lang
                        Case Languages.Arabic : Return "موافق"
                        Case Languages.English : Return "OK"
                    End Select
                Case RadGridStringId.FilterMenuButtonCancel
                    Select Case Lang
                        Case Languages.Arabic : Return "إلغاء"
                        Case Languages.English : Return "Cancel"
                    End Select
                Case RadGridStringId.FilterMenuSelectionAll
                    Select Case Lang
                        Case Languages.Arabic : Return "الكل"
                        Case Languages.English : Return "All"
                    End Select
                Case RadGridStringId.FilterMenuSelectionAllSearched
                    Select Case Lang
                        Case Languages.Arabic : Return "كل نتائج البحث"
                        Case Languages.English : Return "All Search Result"
                    End Select
                Case RadGridStringId.FilterMenuSelectionNull
                    Select Case Lang
                        Case Languages.Arabic : Return "غير مستخدم من قبل"
                        Case Languages.English : Return "Null"
                    End Select
                Case RadGridStringId.FilterMenuSelectionNotNull
                    Select Case Lang
                        Case Languages.Arabic : Return "تم إستخدامه من قبل"
                        Case Languages.English : Return "Not Null"
                    End Select
                ' These logical operator texts are separate ids from the custom filter dialog's
                ' And and Or choices above, so each set needs its own translation.
                Case RadGridStringId.FilterLogicalOperatorAnd
                    Select Case Lang
                        Case Languages.Arabic : Return "وأيضاً"
                        Case Languages.English : Return "AND"
                    End Select
                Case RadGridStringId.FilterLogicalOperatorOr
                    Select Case Lang
                        Case Languages.Arabic : Return "أو"
                        Case Languages.English : Return "OR"
                    End Select
                Case RadGridStringId.FilterCompositeNotOperator
                    Select Case Lang
                        Case Languages.Arabic : Return "ليس"
                        Case Languages.English : Return "NOT"
                    End Select

                    '*Context Menu *

                Case RadGridStringId.DeleteRowMenuItem
                    Select Case Lang
                        Case Languages.Arabic : Return "حذف"
                        Case Languages.English : Return "Delete Row"
                    End Select
                Case RadGridStringId.SortAscendingMenuItem
                    Select Case Lang
                        Case Languages.Arabic : Return "ترتيب تصاعدى"
                        Case Languages.English : Return "Sort Ascending"
                    End Select
                Case RadGridStringId.SortDescendingMenuItem
                    Select Case Lang
                        Case Languages.Arabic : Return "ترتيب تنازلى"
                        Case Languages.English : Return "Sort Descending"
                    End Select
                Case RadGridStringId.ClearSortingMenuItem
                    Select Case Lang
                        Case Languages.Arabic : Return "إلغاء الترتيب"
                        Case Languages.English : Return "Clear Sorting"
                    End Select
                Case RadGridStringId.ConditionalFormattingMenuItem
                    Select Case Lang
                        Case Languages.Arabic : Return "تنسيق بشروط خاصة"
                        Case Languages.English : Return "Conditional Formatting"
                    End Select
                Case RadGridStringId.GroupByThisColumnMenuItem
                    Select Case Lang
                        Case Languages.Arabic : Return "تكوين مجموعات بناء على هذا العامود"
                        Case Languages.English : Return "Group by this column"
                    End Select
                Case RadGridStringId.UngroupThisColumn
                    Select Case Lang
                        Case Languages.Arabic : Return "إلغاء المجموعات المكونة على هذا العامود"
                        Case Languages.English : Return "Ungroup this column"
                    End Select
                Case RadGridStringId.ColumnChooserMenuItem
                    Select Case Lang
                        Case Languages.Arabic : Return "إختيار الأعمدة"
                        Case Languages.English : Return "Column Chooser"
                    End Select
                Case RadGridStringId.HideMenuItem
                    Select Case Lang
                        Case Languages.Arabic : Return "إخفاء العامود"
                        Case Languages.English : Return "Hide Column"
                    End Select
                Case RadGridStringId.UnpinMenuItem
                    Select Case Lang
                        Case Languages.Arabic : Return "تثبيت العامود"
                        Case Languages.English : Return "Unpin Column"
                    End Select
                Case RadGridStringId.UnpinRowMenuItem
                    Select Case Lang
                        Case Languages.Arabic : Return "إلغاء تثبيت العامود"
                        Case Languages.English : Return "Unpin Row"
                    End Select
                Case RadGridStringId.PinMenuItem
                    Select Case Lang
                        Case Languages.Arabic : Return "مكان التثبيت"
                        Case Languages.English : Return "Pinned state"
                    End Select
                Case RadGridStringId.PinAtLeftMenuItem
                    Select Case Lang
                        Case Languages.Arabic : Return "تثبيت أقصى اليسار"
                        Case Languages.English : Return "Pin at left"
                    End Select
                Case RadGridStringId.PinAtRightMenuItem
                    Select Case Lang
                        Case Languages.Arabic : Return "تثبيت العامود أقصى اليمين"
                        Case Languages.English : Return "Pin at right"
                    End Select
                Case RadGridStringId.PinAtBottomMenuItem
                    Select Case Lang
                        Case Languages.Arabic : Return "تثبيت بالأسفل"
                        Case Languages.English : Return "Pin at bottom"
                    End Select
                Case RadGridStringId.PinAtTopMenuItem
                    Select Case Lang
                        Case Languages.Arabic : Return "تثبيت بالأعلى"
                        Case Languages.English : Return "Pin at top"
                    End Select
                Case RadGridStringId.BestFitMenuItem
                    Select Case Lang
                        Case Languages.Arabic : Return "ضبط الأعمدة بأفضل شكل"
                        Case Languages.English : Return "Best Fit"
                    End Select
                Case RadGridStringId.PasteMenuItem
                    Select Case Lang
                        Case Languages.Arabic : Return "لصق"
                        Case Languages.English : Return "Paste"
                    End Select
                Case RadGridStringId.EditMenuItem
                    Select Case Lang
                        Case Languages.Arabic : Return "تعديل"
                        Case Languages.English : Return "Edit"
                    End Select
                Case RadGridStringId.ClearValueMenuItem
                    Select Case Lang
                        Case Languages.Arabic : Return "حذف القيمة"
                        Case Languages.English : Return "Clear Value"
                    End Select
                Case RadGridStringId.CopyMenuItem
                    Select Case Lang
                        Case Languages.Arabic : Return "نسخ"
                        Case Languages.English : Return "Copy"
                    End Select
                ' Text for the grid's new-row line; it is returned only for this id and does not
                ' affect the filter texts above.
                Case RadGridStringId.AddNewRowString
                    Select Case Lang
                        Case Languages.Arabic : Return "إضغط هنا لإضافة صف جديد"
                        Case Languages.English : Return "Click here to add a new row"
                    End Select
                    ' Conditional Formatting 
                Case RadGridStringId.ConditionalFormattingCaption
                    ' The conditional formatting dialog ids start here. Their English texts repeat
                    ' the grid's built-in wording, so only the Arabic branch changes what users
                    ' see.
                    Select Case Lang
                        Case Languages.Arabic : Return "إدارة قواعد التنسيق المشروط"
                        Case Languages.English : Return "Conditional Formatting Rules Manager"
                    End Select
                Case RadGridStringId.ConditionalFormattingLblColumn
                    Select Case Lang
                        Case Languages.Arabic : Return "قم بتنسيق الخلايا ذات"
                        Case Languages.English : Return "Format only cells with"
                    End Select
                Case RadGridStringId.ConditionalFormattingLblName
                    Select Case Lang
                        Case Languages.Arabic : Return "إسم القاعدة"
                        Case Languages.English : Return "Rule name"
                    End Select
                Case RadGridStringId.ConditionalFormattingLblType
                    Select Case Lang
                        Case Languages.Arabic : Return "قيمة الخلية"
                        Case Languages.English : Return "Cell value"
                    End Select
                Case RadGridStringId.ConditionalFormattingLblValue1
                    Select Case Lang
                        Case Languages.Arabic : Return "قيمة 1"
                        Case Languages.English : Return "Value 1"
                    End Select
                Case RadGridStringId.ConditionalFormattingLblValue2
                    Select Case Lang
                        Case Languages.Arabic : Return "قيمة 2"
                        Case Languages.English : Return "Value 2"
                    End Select
                Case RadGridStringId.ConditionalFormattingGrpConditions
                    Select Case Lang
                        Case Languages.Arabic : Return "القواعد"
                        Case Languages.English : Return "Rules"
                    End Select
                Case RadGridStringId.ConditionalFormattingGrpProperties
                    Select Case Lang
                        Case Languages.Arabic : Return "إعدادات القاعدة"
                        Case Languages.English : Return "Rule Properties"
                    End Select
                Case RadGridStringId.ConditionalFormattingChkApplyToRow
                    Select Case Lang
                        Case Languages.Arabic : Return "تنفيذ التنسيق على الصف بأكمله"
                        Case Languages.English : Return "Apply this formatting to entire row"
                    End Select
                Case RadGridStringId.ConditionalFormattingChkApplyOnSelectedRows
                    Select Case Lang
                        Case Languages.Arabic : Return "تنفيذ هذة القاعدة فى حالة لإختيار الصف"
                        Case Languages.English : Return "Apply this formatting if the row is selected"
                    End Select
                Case RadGridStringId.ConditionalFormattingBtnAdd
                    Select Case Lang
                        Case Languages.Arabic : Return "إضافة قاعدة تنسيق جديدة"
                        Case Languages.English : Return "Add new rule"
                    End Select
                Case RadGridStringId.ConditionalFormattingBtnRemove
                    Select Case Lang
                        Case Languages.Arabic : Return "حذف"
                        Case Languages.English : Return "Remove"
                    End Select
                Case RadGridStringId.ConditionalFormattingBtnOK
                    Select Case Lang
                        Case Languages.Arabic : Return "موافق"
                        Case Languages.English : Return "OK"
                    End Select
                Case RadGridStringId.ConditionalFormattingBtnCancel
                    Select Case Lang
                        Case Languages.Arabic : Return "إلغاء"
                        Case Languages.English : Return "Cancel"
                    End Select
                Case RadGridStringId.ConditionalFormattingBtnApply
                    Select Case Lang
                        Case Languages.Arabic : Return "تطبيق"
                        Case Languages.English : Return "Apply"
                    End Select
                ' The following keys use English wording as the id itself, each with [Value1] or
                ' [Value2] markers. The Arabic texts keep the same markers, and each English
                ' branch returns its key unchanged.
                Case "Rule applies on:"
                    Select Case Lang
                        Case Languages.Arabic : Return "تطبيق القاعدة على"
                        Case Languages.English : Return "Rule applies to"
                    End Select
                Case "[Choose one]"
                    Select Case Lang
                        Case Languages.Arabic : Return "برجاء إختيار واحد"
                        Case Languages.English : Return "[Choose one]"
                    End Select
                Case "equals to [Value1]"
                    Select Case Lang
                        Case Languages.Arabic : Return "مساوى لـ [Value1]"
                        Case Languages.English : Return "equals to [Value1]"
                    End Select
                Case "is not equal to [Value1]"
                    Select Case Lang
                        Case Languages.Arabic : Return "غير مساوى لـ [Value1]"
                        Case Languages.English : Return "is not equal to [Value1]"
                    End Select
                Case "starts with [Value1]"
                    Select Case Lang
                        Case Languages.Arabic : Return "يبدأ بـ [Value1]"
                        Case Languages.English : Return "starts with [Value1]"
                    End Select
                Case "ends with [Value1]"
                    Select Case Lang
                        Case Languages.Arabic : Return "ينتهى بـ[Value1]"
                        Case Languages.English : Return "ends with [Value1]"
                    End Select
                Case "contains [Value1]"
                    Select Case Lang
                        Case Languages.Arabic : Return "يحتوى على [Value1]"
                        Case Languages.English : Return "contains [Value1]"
                    End Select
                Case "does not contain [Value1]"
                    Select Case Lang
                        Case Languages.Arabic : Return "لا يحتوى على [Value1]"
                        Case Languages.English : Return "does not contain [Value1]"
                    End Select
                Case "is greater than [Value1]"
                    Select Case Lang
                        Case Languages.Arabic : Return "أكبر من [Value1]"
                        Case Languages.English : Return "is greater than [Value1]"
                    End Select
                Case "is greater than or equal [Value1]"
                    Select Case Lang
                        Case Languages.Arabic : Return "أكبر من أو يساوى [Value1]"
                        Case Languages.English : Return "is greater than or equal [Value1]"
                    End Select
                Case "is less than [Value1]"
                    Select Case Lang
                        Case Languages.Arabic : Return "أقل من [Value1]"
                        Case Languages.English : Return "is less than [Value1]"
                    End Select
                Case "is less than or equal to [Value1]"
                    Select Case Lang
                        Case Languages.Arabic : Return "أقل من أو يساوى [Value1]"
                        Case Languages.English : Return "is less than or equal to [Value1]"
                    End Select
                Case "is between [Value1] and [Value2]"
                    Select Case Lang
                        Case Languages.Arabic : Return "فى ما بين [Value1] and [Value2]"
                        Case Languages.English : Return "is between [Value1] and [Value2]"
                    End Select
                Case "is not between [Value1] and [Value1]"
                    Select Case Lang
                        Case Languages.Arabic : Return "ليس فى ما بين [Value1] and [Value2]"
                        Case Languages.English : Return "is not between [Value1] and [Value1]"
                    End Select
                Case RadGridStringId.ConditionalFormattingLblFormat
                    Select Case Lang
                        Case Languages.Arabic : Return "تنسيق"
                        Case Languages.English : Return "Format"
                    End Select

                'CONTEXT MENU ITEMS
                ' ColumnChooser Form
                Case RadGridStringId.ColumnChooserFormCaption
                    Select Case Lang
                        Case Languages.Arabic : Return "إختيار الأعمدة"
                        Case Languages.English : Return "Column Chooser"
                    End Select
                ' vbLf splits the label text into lines: the English text has two breaks and the
                ' Arabic text has one.
                Case RadGridStringId.ColumnChooserFormMessage
                    Select Case Lang
                        Case Languages.Arabic : Return "أسحب رأس عامود من الجدول" & vbLf & " لإزالته من المشاهدة"
                        Case Languages.English : Return "Drag a column header from the" & vbLf & "grid here to remove it from" & vbLf & "the current view."
                    End Select

                    ' Grouping Panel 
                Case RadGridStringId.GroupingPanelDefaultMessage
                    Select Case Lang
                        Case Languages.Arabic : Return "إسحب عامود هنا لتكوين مجموعات بناء على قيم الخلايا به"
                        Case Languages.English : Return "Drag a column here to group by this column."
                    End Select
                Case RadGridStringId.GroupingPanelHeader
                    Select Case Lang
                        Case Languages.Arabic : Return "تجميع البيانات بـ :"
                        Case Languages.English : Return "Group by:"
                    End Select

                Case RadGridStringId.NoDataText
                    Select Case Lang
                        Case Languages.Arabic : Return "لا يوجد بيانات لعرضها"
                        Case Languages.English : Return "No data to display"
                    End Select

                Case RadGridStringId.CompositeFilterFormErrorCaption
                    Select Case Lang
                        Case Languages.Arabic : Return "خطأ بالتصفية"
                        Case Languages.English : Return "Filter Error"
                    End Select

                    ' Context Menu for Expression Column
                Case RadGridStringId.ExpressionMenuItem
                    Select Case Lang
                        Case Languages.Arabic : Return "التعبير"
                        Case Languages.English : Return "Expression"
                    End Select

                    ' Expression Form
                Case RadGridStringId.ExpressionFormTitle
                    Select Case Lang
                        Case Languages.Arabic : Return "بناء التعبيرات"
                        Case Languages.English : Return "Expression Builder"
                    End Select
                Case RadGridStringId.ExpressionFormFunctions
                    Select Case Lang
                        Case Languages.Arabic : Return "وظائف"
                        Case Languages.English : Return "Functions"
                    End Select
                Case RadGridStringId.ExpressionFormFunctionsText
                    Select Case Lang
                        Case Languages.Arabic : Return "نصوص"
                        Case Languages.English : Return "Text"
                    End Select
                Case RadGridStringId.ExpressionFormFunctionsAggregate
                    Select Case Lang
                        Case Languages.Arabic : Return "ملخص"
                        Case Languages.English : Return "Aggregate"
                    End Select
                Case RadGridStringId.ExpressionFormFunctionsDateTime
                    Select Case Lang
                        Case Languages.Arabic : Return "وقت / تاريخ"
                        Case Languages.English : Return "Date-Time"
                    End Select
                Case RadGridStringId.ExpressionFormFunctionsLogical
                    Select Case Lang
                        Case Languages.Arabic : Return "منطقى"
                        Case Languages.English : Return "Logical"
                    End Select
                Case RadGridStringId.ExpressionFormFunctionsMath
                    Select Case Lang
                        Case Languages.Arabic : Return "رياضى"
                        Case Languages.English : Return "Math"
                    End Select
                Case RadGridStringId.ExpressionFormFunctionsOther
                    Select Case Lang
                        Case Languages.Arabic : Return "أخرى"
                        Case Languages.English : Return "Other"
                    End Select
                Case RadGridStringId.ExpressionFormOperators
                    Select Case Lang
                        Case Languages.Arabic : Return "معاملات"
                        Case Languages.English : Return "Operators"
                    End Select
                Case RadGridStringId.ExpressionFormConstants
                    Select Case Lang
                        Case Languages.Arabic : Return "ثوابت"
                        Case Languages.English : Return "Constants"
                    End Select
                Case RadGridStringId.ExpressionFormFields
                    Select Case Lang
                        Case Languages.Arabic : Return "حقول"
                        Case Languages.English : Return "Fields"
                    End Select
                Case RadGridStringId.ExpressionFormDescription
                    Select Case Lang
                        Case Languages.Arabic : Return "وصف"
                        Case Languages.English : Return "Description"
                    End Select
                Case RadGridStringId.ExpressionFormResultPreview
                    Select Case Lang
                        Case Languages.Arabic : Return "مشاهدة النتائج"
                        Case Languages.English : Return "Result preview"
                    End Select

                ' For Plus, Minus, Multiply and Divide, the Arabic tooltip is the operator symbol
                ' itself rather than a word.
                Case RadGridStringId.ExpressionFormTooltipPlus
                    Select Case Lang
                        Case Languages.Arabic : Return "+"
                        Case Languages.English : Return "Plus"
                    End Select
                Case RadGridStringId.ExpressionFormTooltipMinus
                    Select Case Lang
                        Case Languages.Arabic : Return "-"
                        Case Languages.English : Return "Minus"
                    End Select
                Case RadGridStringId.ExpressionFormTooltipMultiply
                    Select Case Lang
                        Case Languages.Arabic : Return "×"
                        Case Languages.English : Return "Multiply"
                    End Select
                Case RadGridStringId.ExpressionFormTooltipDivide
                    Select Case Lang
                        Case Languages.Arabic : Return "/"
                        Case Languages.English : Return "Divide"
                    End Select
                Case RadGridStringId.ExpressionFormTooltipModulo
                    Select Case Lang
                        Case Languages.Arabic : Return "مودولو"
                        Case Languages.English : Return "Modulo"
                    End Select
                Case RadGridStringId.ExpressionFormTooltipEqual
                    Select Case Lang
                        Case Languages.Arabic : Return "يساوى"
                        Case Languages.English : Return "Equal"
                    End Select
                Case RadGridStringId.ExpressionFormTooltipNotEqual
                    Select Case Lang
                        Case Languages.Arabic : Return "لا يساوى"
                        Case Languages.English : Return "Not Equal"
                    End Select
                Case RadGridStringId.ExpressionFormTooltipLess
                    Select Case Lang
                        Case Languages.Arabic : Return "أقل"
                        Case Languages.English : Return "Less"
                    End Select
                Case RadGridStringId.ExpressionFormTooltipLessOrEqual
                    Select Case Lang
                        Case Languages.Arabic : Return "أقل من أو يساوى"
                        Case Languages.English : Return "Less Or Equal"
                    End Select
                Case RadGridStringId.ExpressionFormTooltipGreaterOrEqual
                    Select Case Lang
                        Case Languages.Arabic : Return "أكبر من او يساوى"
                        Case Languages.English : Return "Greater Or Equal"
                    End Select
                Case RadGridStringId.ExpressionFormTooltipGreater
                    Select Case Lang
                        Case Languages.Arabic : Return "أكبر من"
                        Case Languages.English : Return "Greater"
                    End Select
                Case RadGridStringId.ExpressionFormTooltipAnd
                    Select Case Lang
                        Case Languages.Arabic : Return " معامل منطقى ""و"""
                        Case Languages.English : Return "Logical ""AND"""
                    End Select
                Case RadGridStringId.ExpressionFormTooltipOr
                    Select Case Lang
                        Case Languages.Arabic : Return " معامل منطقى ""أو"""
                        Case Languages.English : Return "Logical ""OR"""
                    End Select
                Case RadGridStringId.ExpressionFormTooltipNot
                    Select Case Lang
                        Case Languages.Arabic : Return " معامل منطقى ""ليس"""
                        Case Languages.English : Return "Logical ""NOT"""
                    End Select
                ' These three button ids return an empty string in every language, so neither the
                ' base text nor a translation appears for them.
                Case RadGridStringId.ExpressionFormAndButton
                    Return String.Empty
                Case RadGridStringId.ExpressionFormOrButton
                    Return String.Empty
                Case RadGridStringId.ExpressionFormNotButton
                    Return String.Empty
                Case RadGridStringId.ExpressionFormOKButton
                    Select Case Lang
                        Case Languages.Arabic : Return "موافق"
                        Case Languages.English : Return "OK"
                    End Select
                Case RadGridStringId.ExpressionFormCancelButton
                    Select Case Lang
                        Case Languages.Arabic : Return "إلغاء"
                        Case Languages.English : Return "Cancel"
                    End Select
            End Select

            ' Any id not matched above ends here, and so does any Lang other than Arabic or
            ' English. The base provider then gives its built-in default text.
            Return MyBase.GetLocalizedString(id)
        End Function
    End Class
#End Region

#Region "Telerik RadPropertyGrid Shared Code_Zallevex"
    ''' <summary>
    ''' Helpers for a RadPropertyGrid whose SelectedObject is a RadPropertyStore.
    ''' </summary>
    Public Class TelerikRadPropertyGrid_WinForms_Zallevex
        ''' <summary>
        ''' Reports whether the grid holds changes. A non-empty Tag counts as a change by itself and
        ''' returns True at once. Otherwise, with a non-empty property store selected, the first
        ''' item whose IsModified is True makes the answer True. With no selection or an empty store
        ''' the answer is False.
        ''' </summary>
        Public Shared Function HasChanges(ByVal _RadPropertyGrd As Telerik.WinControls.UI.RadPropertyGrid) As Boolean
            Dim NewGridContent_HasBeenModified As Boolean = False

            ' Tag.ToString is reached only when Tag is not Nothing, because AndAlso stops at the
            ' first False.
            If Not IsNothing(_RadPropertyGrd.Tag) AndAlso _RadPropertyGrd.Tag.ToString.Length > 0 Then Return True

            ' GetAllPropertyValues_StoreItems converts SelectedObject to RadPropertyStore, so a
            ' selected object of another type throws InvalidCastException here and the call fails.
            If Not IsNothing(_RadPropertyGrd.SelectedObject) AndAlso GetAllPropertyValues_StoreItems(_RadPropertyGrd).Count > 0 Then
                Dim SavedFilterValue As String = "" ' -- 2013.08.07 

                ' When a filter exists, the first descriptor's value is saved and blanked, so the
                ' scan over Items runs without that filter text. Only descriptor 0 is touched.
                If _RadPropertyGrd.FilterDescriptors.Count > 0 Then ' -- 2013.08.07 - Save Prop and set blank filter 
                    SavedFilterValue = _RadPropertyGrd.FilterDescriptors(0).Value
                    _RadPropertyGrd.FilterDescriptors(0).Value = ""
                End If

                For Each this_itm As Telerik.WinControls.UI.PropertyGridItem In _RadPropertyGrd.Items
                    If this_itm.IsModified Then NewGridContent_HasBeenModified = True : Exit For
                Next

                ' The saved value is written back only when it was non-empty. An empty or missing
                ' saved value leaves the blanked value in place.
                If Not String.IsNullOrEmpty(SavedFilterValue) Then _RadPropertyGrd.FilterDescriptors(0).Value = SavedFilterValue '-- 2013.08.07 
            End If
            Return NewGridContent_HasBeenModified
        End Function

        ''' <summary>
        ''' Returns the selected object as a RadPropertyStore, or a new empty store when nothing is
        ''' selected, so HasChanges can read Count without a null check.
        ''' </summary>
        Public Shared Function GetAllPropertyValues_StoreItems(ByVal _RadPropertyGrid As Telerik.WinControls.UI.RadPropertyGrid) As Telerik.WinControls.UI.RadPropertyStore
            If IsNothing(_RadPropertyGrid.SelectedObject) Then Return New Telerik.WinControls.UI.RadPropertyStore
            Return _RadPropertyGrid.SelectedObject
        End Function

    End Class

#End Region

#Region "Start Panorama Tiles Search Module"
    ' -- 2015

    Public Class Panorama_SharedCode
        ''' <summary>
        ''' Shows only the tiles whose Text contains SearchString_ and collapses the rest, across
        ''' all groups. An empty search shows every tile and returns early; VB string equality
        ''' treats Nothing as "", so Nothing takes the same path. Contains is case-sensitive and
        ''' ordinal, so "Sales" does not match "sales". Collapsed tiles take no layout space.
        ''' Exceptions are rethrown to the caller rather than logged.
        ''' </summary>
        Public Shared Sub ApplySearchFilter_OnTiles_NoExceptionHandling(ByVal Panorama_ As Telerik.WinControls.UI.RadPanorama, ByVal SearchString_ As String)
            Try
                If SearchString_ = "" Then
                    For Each this_tileGroup_ As TileGroupElement In Panorama_.Groups

                        For Each this_tile_ As Telerik.WinControls.UI.RadTileElement In this_tileGroup_.Items
                            this_tile_.Visibility = Telerik.WinControls.ElementVisibility.Visible
                        Next
                    Next

                    Exit Sub
                End If

                For Each this_tileGroup_ As TileGroupElement In Panorama_.Groups

                    For Each this_tile_ As Telerik.WinControls.UI.RadTileElement In this_tileGroup_.Items

                        ' Every tile is set explicitly on each call, so tiles hidden by an earlier
                        ' search come back when they match the new text.
                        If this_tile_.Text.Contains(SearchString_) Then
                            this_tile_.Visibility = Telerik.WinControls.ElementVisibility.Visible
                        Else
                            this_tile_.Visibility = Telerik.WinControls.ElementVisibility.Collapsed
                        End If
                    Next
                Next

            Catch ex As Exception : Throw ex
            End Try
        End Sub
    End Class

#End Region

End Module
