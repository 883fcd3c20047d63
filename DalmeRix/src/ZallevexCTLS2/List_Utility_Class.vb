' Two list-box controls that fill themselves with ListItem text/value pairs, either from a SQL
' query or from a DataView, and turn the user's choice back into integer codes, quoted name lists
' or a small table. A SQL load records its query and column names, so F5 can re-run it later and
' put the selection back. ListX2 also has an advanced search: a DataTable is registered and the
' current items are snapshotted, F10 opens a filter dialog, ApplyFilterStructure rebuilds the list
' from the filtered view, and ResetListToDefaultValues brings the snapshot back. The cast-based
' methods expect each item to be a ListItem, whose value is stored as a string and read as an
' Integer code.
Imports System.Data.SqlClient
Imports System.Text

Namespace ZallevexCTLS2
Public Class ListX2
    Inherits ListBox
    ''' <summary>
    ''' Query text of the last SQL load that read all its rows; F5 re-runs it with LastName and
    ''' LastKey as the text and value columns.
    ''' </summary>
    Private LastSql As String
    Private LastName As String
    Private LastKey As String
    ''' <summary>
    ''' When False, F3 is not handled here and stays available to the form.
    ''' </summary>
    Public EnableF3Search As Boolean = True

#Region "Ver 2013.03 -- Adding Search Filter Capabilities"

    ''' <summary>
    ''' Snapshot of the items present when the advanced search was activated. It holds the same
    ''' ListItem objects, so later edits to those items show up in a reset.
    ''' </summary>
    Private OrgDataSource As List(Of Object)
    Private DynamicDataSource As System.Data.DataTable
    ''' <summary>
    ''' Filters built up in the search dialog; ApplyFilterStructure turns them into a RowFilter
    ''' string.
    ''' </summary>
    Private CurrentFilters As Shared_Dynamic_Filters_Code_Structure.MainFilterStructure
    Private ActiveColumns As List(Of ListItem)
    ''' <summary>
    ''' Column names that ApplyFilterStructure reads for each item's text and code. They can differ
    ''' from the columns used by SQL loads.
    ''' </summary>
    Private DisplayColumnName As String = "name"
    Private IDColumnName As String = "serial"

    ''' <summary>
    ''' Call this after the list has been filled: the snapshot taken here is what
    ''' ResetListToDefaultValues restores and what F10 requires. Each call starts with an empty
    ''' filter structure, which drops any earlier filters.
    ''' </summary>
    Public Sub ActivateAdvancedSearchDataSourceOnControl(ByVal _DataSource As System.Data.DataTable, ByVal _ActiveColmns_Title_ColName As List(Of ListItem), ByVal _DisplayColumnName As String, ByVal _IDColumnName As String)

        CurrentFilters = New Shared_Dynamic_Filters_Code_Structure.MainFilterStructure()
        SetCurrentContentAsDefault()
        ActiveColumns = _ActiveColmns_Title_ColName
        DisplayColumnName = _DisplayColumnName
        IDColumnName = _IDColumnName
        DynamicDataSource = _DataSource

    End Sub


    ''' <summary>
    ''' Does nothing unless the data source has been activated first. The dialog receives the table,
    ''' the column list, the shared filter structure and this control, and it is shown modally and
    ''' disposed once it closes.
    ''' </summary>
    Public Sub ActivateAdvancedSearch(ByVal _FormTitle As String)
        If Not IsNothing(DynamicDataSource) Then
            If Not IsNothing(ActiveColumns) Then
                If Not IsNothing(CurrentFilters) Then
                    Dim frmSearch = New FrmDynamicFilterDataSource(_FormTitle, DynamicDataSource, ActiveColumns, CurrentFilters, Me)
                    frmSearch.TopMost = True
                    frmSearch.ShowDialog()
                    frmSearch.Dispose()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Unlike the DataView overloads of LoadData, this filter is left on the table's DefaultView,
    ''' so anything else that reads that view afterwards sees the filtered rows. Items are rebuilt
    ''' through AddItem, so each code cell must convert to Integer.
    ''' </summary>
    Public Sub ApplyFilterStructure()
        DynamicDataSource.DefaultView.RowFilter = CurrentFilters.GetRowFilterStr

        Me.BeginUpdate()
        Me.Items.Clear()

        For Each row As System.Data.DataRowView In DynamicDataSource.DefaultView
            Me.AddItem(row(DisplayColumnName), row(IDColumnName))
        Next
        Me.EndUpdate()

    End Sub
    ''' <summary>
    ''' Copies references to the current items, not the items themselves, into the snapshot.
    ''' </summary>
    Private Sub SetCurrentContentAsDefault()
        OrgDataSource = New List(Of Object)
        For Each Currentitem In Me.Items
            OrgDataSource.Add(Currentitem)
        Next
    End Sub
    ''' <summary>
    ''' Rebuilds the items from the snapshot as new ListItem objects. Each stored string value goes
    ''' through AddItem's Integer parameter, so the values must be numeric. Before any activation
    ''' the snapshot is Nothing and the list is left as it is.
    ''' </summary>
    Public Sub ResetListToDefaultValues()
        If Not IsNothing(OrgDataSource) Then
            Me.Items.Clear()


            Me.BeginUpdate()
            For Each currentoitem In OrgDataSource
                Dim tmpitem As ListItem = currentoitem
                Me.AddItem(tmpitem.MyText, tmpitem.MyValue)
                tmpitem = Nothing
            Next
            Me.EndUpdate()

            Me.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Joins the descriptions of the active filters with " + ", for example two filters "A" and "B"
    ''' give "A + B". It returns an empty string when no structure exists or it holds no filters.
    ''' </summary>
    Public Function GetActiveFilters_UserDescription() As String
        If IsNothing(CurrentFilters) Then
            Return ""
        End If
        If CurrentFilters.Filters.Count = 0 Then
            Return ""
        End If
        Dim str As New StringBuilder("")
        With str
            For Each sinfilters As Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.FilterDetailsRow In CurrentFilters.Filters
                If .Length > 0 Then
                    .Append(" + ")
                End If
                .Append(sinfilters.Description)
            Next
            Return .ToString
        End With
    End Function

#End Region

    ''' <summary>
    ''' Both overrides pass straight to the base class, so the stock ListBox behaviour applies.
    ''' </summary>
    Protected Overrides Sub RefreshItem(ByVal index As Integer)
        MyBase.RefreshItem(index)
    End Sub
    Protected Overrides Sub SetItemsCore(ByVal items As System.Collections.IList)
        MyBase.SetItemsCore(items)
    End Sub
    ''' <summary>
    ''' Only the two multi-select modes are handled. In One or None mode the call does nothing,
    ''' which avoids the exception SetSelected raises in None mode.
    ''' </summary>
    Public Sub SelectAll()
        Try
            If Me.SelectionMode = Windows.Forms.SelectionMode.MultiSimple Or _
                        Me.SelectionMode = Windows.Forms.SelectionMode.MultiExtended Then
                For i = 0 To Me.Items.Count - 1
                    Me.SetSelected(i, True)
                Next
            End If
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Starts with "0", so the result is never empty even with nothing selected. Example: selected
    ''' items with codes 5 and 9 give "0,5,9". Only highlighted items count here, since this list
    ''' has no check boxes.
    ''' </summary>
    Public Function GetCheckedCodes() As String
        Dim s As New StringBuilder("0")
        For i = 0 To Me.Items.Count - 1
            If Me.GetSelected(i) Then
                s.Append(",")
                s.Append(CType(Me.Items(i), ListItem).MyValue)
            End If
        Next
        Return s.ToString
    End Function

    ''' <summary>
    ''' Builds a list of quoted names that begins with an empty literal, with each single quote
    ''' doubled. Example: one selected name O'Brien gives '','O''Brien'.
    ''' </summary>
    Public Function GetCheckedNames() As String
        Dim s As New StringBuilder("''")
        For i = 0 To Me.Items.Count - 1
            If Me.GetSelected(i) Then
                s.Append(",'")
                s.Append(Replace(CType(Me.Items(i), ListItem).MyText, "'", "''"))
                s.Append("'")
            End If
        Next
        Return s.ToString
    End Function


    ''' <summary>
    ''' Compares the new code as a string against the stored string value, and refreshes only when
    ''' the text or the code has changed. RefreshItems reloads the displayed text of every row. With
    ''' no selection, SelectedItem is Nothing; the exception that follows is caught and logged.
    ''' </summary>
    Public Sub UpdateCurrentItem(ByVal Itemname As String, ByVal Itemcode As Integer)

        Try
            Dim currentItem As ListItem = Me.SelectedItem
            If Itemname <> currentItem.MyText Or Itemcode.ToString <> currentItem.MyValue Then
                currentItem.MyText = Itemname
                currentItem.MyValue = Itemcode
                Me.BeginUpdate()
                Me.RefreshItems()
                Me.EndUpdate()
            End If


        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Acts only on keys that no earlier handler marked as handled. F5 reloads from the remembered
    ''' query and then puts the old index back; an index that no longer fits raises an error, which
    ''' is caught and logged.
    ''' </summary>
    Private Sub KeyHandler(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyUp

        If Not e.Handled Then
            Select Case e.KeyCode
                Case Keys.F3
                    If EnableF3Search = True Then
                        FindX(Me)
                        e.Handled = True
                    End If
                Case Keys.F5
                    If Len(LastSql) > 0 Then
                        Try
                            Dim idx As Integer = SelectedIndex
                            LoadData(LastSql, LastName, LastKey)
                            SelectedIndex = idx
                        Catch ex As Exception
                            LogError(ex.ToString)
                        End Try
                    End If

                ' F10 needs both the column list and the snapshot, and both come from
                ' ActivateAdvancedSearchDataSourceOnControl. Only the Arabic and English language
                ' values open the dialog, each with its own title.
                Case Keys.F10
                    ''''''''''''''''''''''''''
                    '~~~~ Advanced Search ~~~~

                    If Not IsNothing(ActiveColumns) Then
                        If Not IsNothing(OrgDataSource) Then
                            Select Case Lang
                                Case Languages.Arabic
                                    ActivateAdvancedSearch("بحث متقدم")
                                Case Languages.English
                                    ActivateAdvancedSearch("Advanced Search")
                            End Select

                        End If
                    End If


                    '~~~ Advanced Search Ends ~~~~
                    ''''''''''''''''''''''''''''''


                Case Else
                    e.Handled = False

            End Select
        Else

        End If


    End Sub

    Public Sub AddItem(ByVal ITemnameStr As String, Optional ByVal ItemCodex As Integer = 0)
        Me.Items.Add(New ListItem(ITemnameStr, ItemCodex))
    End Sub
    ''' <summary>
    ''' Loads through a reader on a connection that the Using block disposes. Rows whose first
    ''' column is DBNull are skipped. The text and key cells are converted to the ListItem's string
    ''' parameters.
    ''' </summary>
    Public Sub LoadData(ByVal sqlstr As String, Optional ByVal ITemName As String = "name", Optional ByVal ItemKey As String = "serial")

        Using CN As New SqlConnection(GetCnString)
            Try

                '''''' CACHING >>> Find the last seelected item !! 
                Dim lastI As Integer = SelectedIndex

                ' The index is captured before the clear, so a reload, including one started by
                ' F5, tries to keep the same position.
                Dim dr As SqlClient.SqlDataReader
                Dim cmd As SqlClient.SqlCommand
                ''''''''''''''''''''''' Added In Version 2013.02


                LastName = ITemName
                LastKey = ItemKey
                Me.BeginUpdate()
                Me.Items.Clear()

                cmd = New SqlClient.SqlCommand(sqlstr, CN)
                CN.Open()
                dr = cmd.ExecuteReader
                While dr.Read
                    If Not dr.IsDBNull(0) Then
                        Me.Items.Add(New ListItem(dr(ITemName), dr(ItemKey)))
                    End If

                End While
                dr.Close()
                ' Set only after every row has been read, so a query that fails is not the one F5
                ' will repeat.
                LastSql = sqlstr


                '''''' CACHING >>> Retrieve the last seelected item !! 
                Try
                    ' If the new list is shorter than the old index, setting it throws; the error
                    ' is logged and the list keeps no selection.
                    SelectedIndex = lastI
                Catch ex As Exception
                    LogError(ex.ToString)
                End Try
            Catch ex As Exception
                LogError(ex.ToString)
            Finally
                Me.EndUpdate()
            End Try
        End Using

    End Sub
    ''' <summary>
    ''' Reads the fixed columns "name" and "serial" from every row the view currently exposes,
    ''' keeping whatever filter and sort the view already has.
    ''' </summary>
    Public Sub LoadData(ByVal Dview As System.Data.DataView)

        '''<remarks>
        ''' Acceleration on Lists using DataView + No DS Loading. 
        ''' </remarks>
        Try
            Me.BeginUpdate()
            Me.Items.Clear()
            Me.Text = ""


            For Each dbrow As DataRowView In Dview
                AddItem(dbrow("name"), dbrow("serial"))
            Next


        Catch ex As Exception
            LogError(ex.ToString)
        Finally
            Me.EndUpdate()
        End Try
    End Sub
    Public Sub LoadData(ByVal Dview As System.Data.DataView, ByVal RowFilterStr As String)

        '''<remarks>
        ''' Acceleration on Lists using DataView + No DS Loading. 
        ''' </remarks>
        Dim tmpFilter As String = Dview.RowFilter
        Try
            Me.BeginUpdate()
            Me.Items.Clear()
            Me.Text = ""
            ' The caller's view is filtered only while the loop runs. Its previous RowFilter is
            ' put back afterwards, even when a row fails to load, so other users of the same view
            ' see it unchanged.
            Dview.RowFilter = RowFilterStr

            For Each dbrow As DataRowView In Dview
                AddItem(dbrow("name"), dbrow("serial"))
            Next

        Catch ex As Exception
            LogError(ex.ToString)
        Finally
            Dview.RowFilter = tmpFilter
            Me.EndUpdate()
        End Try
    End Sub
    ''' <summary>
    ''' Adds the fixed first entry and selects it before the filtered rows follow, so the list opens
    ''' on that entry. The view's filter is put back in Finally.
    ''' </summary>
    Public Sub LoadData(ByVal Dview As System.Data.DataView, ByVal RowFilterStr As String, ByVal FirstITemTxt As String, ByVal FirstItemCode As Integer)

        '''<remarks>
        ''' Acceleration on Lists using DataView + No DS Loading. 
        ''' </remarks>
        Dim tmpFilter As String = Dview.RowFilter
        Try
            Me.BeginUpdate()
            Me.Items.Clear()
            Me.Text = ""
            AddItem(FirstITemTxt, FirstItemCode)
            LockOnKey(FirstItemCode)


            Dview.RowFilter = RowFilterStr


            For Each dbrow As DataRowView In Dview
                AddItem(dbrow("name"), dbrow("serial"))
            Next

        Catch ex As Exception
            LogError(ex.ToString)
        Finally
            Dview.RowFilter = tmpFilter
            Me.EndUpdate()
        End Try
    End Sub
    ''' <summary>
    ''' The fixed first entry goes in before the query rows and is not subject to the DBNull check.
    ''' This overload does not try to restore the previous selection.
    ''' </summary>
    Public Sub LoadData(ByVal sqlstr As String, ByVal FirstItemStr As String, ByVal FirstSerial As Integer, Optional ByVal ITemName As String = "name", Optional ByVal ItemKey As String = "serial")
        Using CN As New SqlConnection(GetCnString)
            Try

                LastName = ITemName
                LastKey = ItemKey
                Me.BeginUpdate()
                Me.Items.Clear()
                Me.Items.Add(New ListItem(FirstItemStr, FirstSerial))

                Dim cmd As New SqlClient.SqlCommand(sqlstr, CN)
                CN.Open()
                Dim dr As SqlClient.SqlDataReader
                dr = cmd.ExecuteReader
                While dr.Read
                    If Not dr.IsDBNull(0) Then
                        Me.Items.Add(New ListItem(dr(ITemName), dr(ItemKey)))
                    End If

                End While
                dr.Close()

                LastSql = sqlstr
            Catch ex As Exception
                LogError(ex.ToString)
            Finally
                KillCn(CN)
                Me.EndUpdate()
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Same as the filtered DataView load, except that the caller names the text and code columns.
    ''' The view's previous filter is restored in Finally.
    ''' </summary>
    Public Sub LoadData(ByVal Dview As System.Data.DataView, ByVal RowFilterstr As String, ByVal FieldName As String, ByVal FieldSerial As String)

        '''<remarks>
        ''' Acceleration on Lists using DataView + No DS Loading. 
        ''' </remarks>
        Dim tmpFilter As String = Dview.RowFilter
        Try
            Me.BeginUpdate()
            Me.Items.Clear()
            Me.Text = ""

            Dview.RowFilter = RowFilterstr


            For Each dbrow As DataRowView In Dview
                AddItem(dbrow(FieldName), dbrow(FieldSerial))
            Next

        Catch ex As Exception
            LogError(ex.ToString)
        Finally
            Dview.RowFilter = tmpFilter
            Me.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Returns 0 when nothing is selected or the value cannot be converted, because the exception
    ''' is swallowed.
    ''' </summary>
    Public Function GetCodex() As Integer
        Dim x As Integer = 0
        Try
            x = CType(Me.SelectedItem, ListItem).MyValue
        Catch ex As Exception
            x = 0
        End Try
        Return x
    End Function

    ''' <summary>
    ''' An index out of range, or a value that cannot be converted, is logged and gives 0.
    ''' </summary>
    Public Function GetCodex(ByVal ItemIndex As Integer) As Integer
        Dim x As Integer = 0
        Try
            x = CType(Me.Items(ItemIndex), ListItem).MyValue
        Catch ex As Exception
            LogError(ex.ToString & " *** GetCodex(i)")
            x = 0
        End Try
        Return x
    End Function

    ''' <summary>
    ''' Clears the selection first, so a code that matches no item leaves nothing selected. The
    ''' string value is compared numerically with the code, so "7" matches 7, and the first match
    ''' wins when codes repeat.
    ''' </summary>
    Public Sub LockOnKey(ByVal codex As Integer)
        SelectedIndex = -1
        For i As Integer = 0 To Me.Items.Count - 1
            If CType(Items(i), ListItem).MyValue = codex Then
                SelectedIndex = i
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns the first index whose value equals the code, or -1 when none does.
    ''' </summary>
    Public Function GetItemIndexByCodex(ByVal Codex As Integer) As Integer
        For i As Integer = 0 To Me.Items.Count - 1
            If CType(Items(i), ListItem).MyValue = Codex Then
                Return i
            End If
        Next
        Return -1
    End Function
End Class
''' <summary>
''' Checked-box counterpart of ListX2, without advanced search. Most of its reading methods work on
''' checked state rather than selection.
''' </summary>
Public Class CheckedListX2
    Inherits CheckedListBox
    Private LastSql As String
    Private LastName As String
    Private LastKey As String

    Protected Overrides Sub RefreshItem(ByVal index As Integer)
        MyBase.RefreshItem(index)
    End Sub
    Protected Overrides Sub SetItemsCore(ByVal items As System.Collections.IList)
        MyBase.SetItemsCore(items)
    End Sub
    ''' <summary>
    ''' Writes the new text and code without comparing them to the old ones, and redraws only the
    ''' selected row. With no selection the null item makes it fail, and the error is logged.
    ''' </summary>
    Public Sub UpdateCurrentItem(ByVal Itemname As String, ByVal Itemcode As Integer)
        Try
            Dim currentItem As ListItem = Me.SelectedItem
            currentItem.MyText = Itemname
            currentItem.MyValue = Itemcode
            Me.RefreshItem(SelectedIndex)
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a new table holding only the checked items, text in a string column and code in an
    ''' integer column. AcceptChanges marks the rows Unchanged, not Added, so a data adapter update
    ''' given this table would insert nothing.
    ''' </summary>
    Public Function GetListTable(Optional ByVal tablename As String = "settings", Optional ByVal Namestr As String = "name", Optional ByVal SerialStr As String = "serial") As System.Data.DataTable
        Dim retTable As New System.Data.DataTable(tablename)
        With retTable.Columns
            .Add(Namestr, GetType(String))
            .Add(SerialStr, GetType(Integer))
        End With

        Dim ro As System.Data.DataRow
        For i = 0 To Me.Items.Count - 1
            If Me.GetItemChecked(i) = True Then
                ro = retTable.NewRow
                ro(Namestr) = Me.GetItemText(Me.Items(i))
                ro(SerialStr) = Me.GetCodex(i)
                retTable.Rows.Add(ro)
            End If
        Next
        retTable.AcceptChanges()
        Return retTable
    End Function

    ''' <summary>
    ''' Collects codes in item order for the checked items; highlighted but unchecked items are
    ''' ignored.
    ''' </summary>
    Public Function GetSelectedIntegerList() As List(Of Integer)
        Dim retL As New List(Of Integer)
        Try
            For i = 0 To Me.Items.Count - 1
                If Me.IsChecked(i) = True Then retL.Add(Me.GetCodex(i))
            Next

        Catch ex As Exception
            LogError(ex.ToString)
        End Try
        Return retL
    End Function
    Public Sub CheckAll()
        Me.BeginUpdate()
        For i = 0 To Me.Items.Count - 1
            Me.SetItemChecked(i, True)
        Next
        Me.EndUpdate()
    End Sub
    Public Sub UnCheckAll()
        Me.BeginUpdate()
        For i = 0 To Me.Items.Count - 1
            Me.SetItemChecked(i, False)
        Next
        Me.EndUpdate()
    End Sub

    Public Function GetCheckedCodes() As String
        ' Uses -999 rather than ListX2's 0 as the leading value. Example: checked codes 3 and 4
        ' give "-999,3,4"; with nothing checked the result is just "-999".
        Dim s As New StringBuilder("-999")
        For i = 0 To Me.Items.Count - 1
            If Me.IsChecked(i) Then
                s.Append(",")
                s.Append(GetCodex(i))
            End If
        Next
        Return s.ToString
    End Function

    Public Function GetCheckedNames() As String
        Dim s As New StringBuilder("''")
        For i = 0 To Me.Items.Count - 1
            If Me.IsChecked(i) Then
                s.Append(",'")
                ' ToString on a ListItem returns its text, so this quotes the display text.
                s.Append(Replace(Me.Items(i).ToString, "'", "''"))
                s.Append("'")
            End If
        Next
        Return s.ToString
    End Function


    ''' <summary>
    ''' Unlike ListX2 there is no switch for F3 and no F10 search; F5 reloads and restores the index
    ''' in the same way.
    ''' </summary>
    Private Sub KeyHandler(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyUp

        If Not e.Handled Then
            Select Case e.KeyCode
                Case Keys.F3
                    FindX(Me)
                    e.Handled = True
                Case Keys.F5
                    If Len(LastSql) > 0 Then
                        Try
                            Dim idx = Me.SelectedIndex
                            LoadData(LastSql, LastName, LastKey)
                            Me.SelectedIndex = idx
                        Catch ex As Exception
                            LogError(ex.ToString)
                        End Try
                    End If
                Case Else
                    e.Handled = False

            End Select
        Else

        End If
    End Sub

    Public Sub AddItem(ByVal ITemnameStr As String, Optional ByVal ItemCodex As Integer = 0)
        '----- Add Special values and Items -----
        Me.Items.Add(New ListItem(ITemnameStr, ItemCodex))
    End Sub
    ''' <summary>
    ''' This reader loop does not skip DBNull rows: ToString turns a null text into an empty string,
    ''' while the key cell must still convert. The previous selection is not restored.
    ''' </summary>
    Public Sub LoadData(ByVal sqlstr As String, Optional ByVal ITemName As String = "name", Optional ByVal ItemKey As String = "serial")

        Using CN As New SqlConnection(GetCnString)
            Try
                LastName = ITemName
                LastKey = ItemKey
                Me.BeginUpdate()
                Me.Items.Clear()

                Dim cmd As New SqlClient.SqlCommand(sqlstr, CN)
                CN.Open()
                Dim dr As SqlClient.SqlDataReader
                dr = cmd.ExecuteReader
                While dr.Read
                    Me.Items.Add(New ListItem(dr(ITemName).ToString, dr(ItemKey)))
                End While
                dr.Close()
                LastSql = sqlstr
            Catch ex As Exception
                LogError(ex.ToString)
            Finally
                Me.EndUpdate()
            End Try
        End Using
    End Sub
    Public Sub LoadData(ByVal Dview As System.Data.DataView)

        '''<remarks>
        ''' Acceleration on CheckedLists using DataView + No DS Loading. 
        ''' </remarks>

        Try
            Me.BeginUpdate()
            Me.Items.Clear()
            Me.Text = ""

            For Each Vrow As DataRowView In Dview
                Me.AddItem(Vrow("name").ToString, Vrow("serial"))
            Next

        Catch ex As Exception
            LogError(ex.ToString)
        Finally
            Me.EndUpdate()
        End Try
    End Sub
    ''' <summary>
    ''' Filters the caller's view only while the loop runs and restores the old RowFilter in
    ''' Finally, even if a row fails.
    ''' </summary>
    Public Sub LoadData(ByVal Dview As System.Data.DataView, ByVal RowFilterStr As String)

        '''<remarks>
        ''' Acceleration on Lists using DataView + No DS Loading. 
        ''' </remarks>
        Dim tmpFilter As String = Dview.RowFilter
        Try
            Me.BeginUpdate()
            Me.Items.Clear()
            Me.Text = ""
            Dview.RowFilter = RowFilterStr

            For Each dbrow As DataRowView In Dview
                AddItem(dbrow("name"), dbrow("serial"))
            Next

        Catch ex As Exception
            LogError(ex.ToString)
        Finally
            Dview.RowFilter = tmpFilter
            Me.EndUpdate()
        End Try
    End Sub
    ''' <summary>
    ''' After a logged error the function ends without a Return, so it gives the Integer default, 0.
    ''' </summary>
    Public Function GetCodex(ByVal ListCode As Integer) As Integer
        Try
            Return CType(Items(ListCode), ListItem).MyValue
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Function
    ''' <summary>
    ''' Wraps GetItemChecked so that a bad index is logged and reads as unchecked.
    ''' </summary>
    Public Function IsChecked(ByVal listcode As Integer) As Boolean
        Dim x As Boolean = False
        Try
            x = Me.GetItemChecked(listcode)

        Catch ex As Exception
            LogError(ex.ToString)
        End Try
        Return x
    End Function
    ''' <summary>
    ''' Unlike ListX2, no match leaves the current selection as it was.
    ''' </summary>
    Public Sub LockOnKey(ByVal codex As Integer)
        For i As Integer = 0 To Me.Items.Count - 1
            If CType(Me.Items(i), ListItem).MyValue = codex Then
                Me.SelectedIndex = i
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns the first index whose value equals the code, or -1 when none does.
    ''' </summary>
    Public Function GetItemIndexByCodex(ByVal Codex As Integer) As Integer
        For i As Integer = 0 To Me.Items.Count - 1
            If CType(Me.Items(i), ListItem).MyValue = Codex Then
                Return i
            End If
        Next
        Return -1
    End Function

End Class
''' <summary>
''' Text/value pair stored in both list types; integer codes passed in are kept as strings.
''' </summary>
Public Class ListItem
    Private _strText As String
    Private _strValue As String
    Public Sub New(ByVal strText As String, ByVal strValue As String)
        MyBase.New()
        _strText = strText
        _strValue = strValue
    End Sub
    Public Property MyText() As String
        Get
            Return _strText
        End Get
        Set(ByVal Value As String)
            _strText = Value
        End Set
    End Property
    Public Property MyValue() As String
        Get
            Return _strValue
        End Get
        Set(ByVal Value As String)
            _strValue = Value
        End Set
    End Property
    ''' <summary>
    ''' The list boxes display items through ToString, so each row shows MyText.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return MyText

    End Function
End Class
End Namespace
