Imports DataGridColumns
Imports System.Text

Public Module Data_Handling_Modules

    ''' <summary>
    ''' To return a new DataTable with two items; name and serial.
    ''' </summary>
    ''' <param name="TblName_">The name of the new DataTable</param>
    Public Function Create_NameSerial_New_DataTable(Optional ByVal TblName_ As String = "d") As DataTable
        ' The lower-case "name" and "serial" columns match the default field names used by the
        ' lookups below.
        Dim TBL As DataTable
        TBL = New DataTable(TblName_)

        With TBL.Columns
            .Add("name", GetType(String))
            .Add("serial", GetType(Integer))
        End With

        Return TBL
    End Function


    ''' <summary>
    ''' To get a specific data from a datatable using the serial field only.
    ''' </summary>
    ''' <param name="Target">The serial to be found within the table.</param>
    ''' <param name="TblData">The Datatable to get data from.</param>
    Public Function GetDataBySerial(ByVal Target As Integer, ByVal TblData As DataTable, ByVal RequestedFields As List(Of String), Optional ByVal SerialField As String = "serial") As ArrayList
        ' Returns the RequestedFields of the first matching row as strings, in list order. If no
        ' row matches, the list is empty. If an error occurs partway through, it is logged and the
        ' fields already added are returned.
        Dim DataArr As ArrayList = New ArrayList
        Try
            Dim Row As DataRow
            For Each Row In TblData.Rows
                If Row(SerialField) = Target Then
                    Dim S As String
                    For Each S In RequestedFields
                        DataArr.Add(Row(S).ToString)
                    Next
                    Return DataArr
                End If
            Next
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
        Return DataArr
    End Function

    ''' <summary>
    ''' Matches on the "serial" column and returns the first hit converted to String. A missing row,
    ''' a missing column, or a DBNull result that cannot convert all end in "".
    ''' </summary>
    Public Function GetDataBySerial(ByVal Target As Integer, ByVal TblData As DataTable, Optional ByVal RequestedResultField As String = "name") As String
        Try
            Dim Row As DataRow
            For Each Row In TblData.Rows
                If Row("serial") = Target Then
                    Return Row(RequestedResultField)
                End If
            Next
            Return ""
        Catch ex As Exception
            LogError(ex.ToString)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Same as above, with the serial column name supplied by the caller.
    ''' </summary>
    Public Function GetDataBySerial(ByVal Target As Integer, ByVal TblData As DataTable, ByVal SerialField As String, ByVal RequestedResultField As String) As String
        Try
            Dim Row As DataRow
            For Each Row In TblData.Rows
                If Row(SerialField) = Target Then
                    Return Row(RequestedResultField)
                End If
            Next
            Return ""
        Catch ex As Exception
            LogError(ex.ToString)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' The match is case-insensitive through ToLower. Not found, or an error such as a Nothing
    ''' ItemName, returns 0, so a real serial of 0 cannot be told apart from a miss.
    ''' </summary>
    Public Function GetSerialByName(ByVal ItemName As String, ByVal TblData As DataTable) As Integer
        Try
            Dim Row As DataRow
            For Each Row In TblData.Rows
                If Row("name").ToString.ToLower = ItemName.ToLower Then
                    Return Row("serial")
                End If
            Next
            Return 0
        Catch ex As Exception
            LogError(ex.ToString)
            Return 0
        End Try
    End Function

    Public Function GetSelectedDatarow(ByRef _GRD As DataGridView) As DataRow
        Try
            ' Uses only the first selected line. The grid must be bound so that its items are
            ' DataRowViews. No selection, or the new-row placeholder, ends in the catch and
            ' returns Nothing.
            Return CType(_GRD.Rows.Item(_GRD.SelectedRows(0).Index).DataBoundItem, DataRowView).Row
        Catch ex As Exception
            LogError(ex.ToString & " ::@dalmerix.Data_Handling_Modules. GetSelectedDatarow(ByRef _GRD As DataGridView)")
            Return Nothing
        End Try
    End Function

    Public Function GetDataRowByGridRowIndex(ByRef GridView As DataGridView, ByVal RowI As Integer) As DataRow
        Try
            ' Unlike GetSelectedDatarow, a failure here is not logged. A bad index or an unbound
            ' line simply gives Nothing.
            Return CType(GridView.Rows(RowI).DataBoundItem, DataRowView).Row
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Sub UpdateGridCurrentCellByUserSelect(ByVal G As DataGridView, ByVal SelectionOptions As DataView, ByVal GridNameField As String, ByVal GridValueField As String, Optional ByVal MsgTitle As String = "", Optional ByVal OptionsDataTableNameField As String = "name", Optional ByVal OptionsDataTableSerialField As String = "serial", Optional ByVal FirstItemName As String = "", Optional ByVal FirstItemSerial As Integer = 0)
        Try
            ' The current value field is passed as the preselected serial. Val turns non-numeric
            ' text into 0. The row is written only when the selection returns True: UserStr goes
            ' into the name field and Startx into the value field.
            If GetUserSelection(SelectionOptions, "", MsgTitle, False, CInt(Val(GetDataRowByGridRowIndex(G, G.CurrentRow.Index)(GridValueField))), FirstItemName, FirstItemSerial, 0, 0) Then
                GetDataRowByGridRowIndex(G, G.CurrentRow.Index)(GridNameField) = UserStr
                GetDataRowByGridRowIndex(G, G.CurrentRow.Index)(GridValueField) = Startx
            End If
        Catch ex As Exception
            LogError(ex.ToString & " :::::: dalmerix.Data_Handling_Modules.UpdateGridCurrentCellByUserSelect)")
            Connerror("")
        End Try
    End Sub

    Public Sub SearchInGrid(ByVal Grd As DataGridView)
        Using SW As New FrmSearchIn(Grd)
            SW.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' A method to check the Integer, Decimal, String and Boolean fields types within a Dataset. If these values are database null values, set them to zero or empty string or false, so no problems will occur during insert, update, filter and data saving processes. This method will not set any value if the field is already filled. The column to check should be defined as type=database null.
    ''' usage: put Nothing for any type that you don't want to set its column.
    ''' </summary>
    ''' <param name="DS">The Dataset to be scanned.</param>
    ''' <param name="IntegerColumns">The name of the column you want to check for Integer Value =database null. Make it Nothing if you don't want to set the value even if it is database null.</param>
    ''' <param name="DecimalColumns">The name of the column you want to check for Decimal Value =database null. Make it Nothing if you don't want to set the value even if it is database null.</param>
    ''' <param name="StringColumns">The column names you want to set if they are database null. Use Nothing if you don't want to set the value to empty even if it is database null.</param>
    ''' <param name="BooleanColumns">The column names you want to set if they are database null to False.</param>
    Public Sub FormatDatasetToAvoidNulls(ByRef DS As DataSet, ByVal IntegerColumns As OptionalParameters.OptionalInteger, ByVal DecimalColumns As OptionalParameters.OptionalDecimal, ByVal StringColumns As OptionalParameters.OptionalString, ByVal BooleanColumns As OptionalParameters.OptionalBoolean, ByVal CallAcceptChanges As Boolean)
        ' Tables are formatted without accepting changes, so AcceptChanges runs at most once, on
        ' the whole DataSet.
        Dim TBL As DataTable
        For Each TBL In DS.Tables
            FormatDataTableToAvoidNulls(TBL, IntegerColumns, DecimalColumns, StringColumns, BooleanColumns, False)
        Next
        If CallAcceptChanges = True Then
            DS.AcceptChanges()
        End If
    End Sub

    ''' <summary>
    ''' A method to check the Integer, Decimal, String and Boolean fields types within a Dataset. If these values are database null values, set them to zero or empty string or false, so no problems will occur during insert, update, filter and data saving processes. This method will not set any value if the field is already filled. The column to check should be defined as type=database null.
    ''' usage: put Nothing for any type that you don't want to set its column.
    ''' </summary>
    ''' <param name="IntegerColumns">The name of the column you want to check if it is null. Make it Nothing if you don't want to set the value even if it is database null.</param>
    ''' <param name="DecimalColumns">The name of the column you want to check if it is null. Make it Nothing if you don't want to set the value even if it is database null.</param>
    ''' <param name="StringColumns">The column names you want to set if they are database null. Make it Nothing if you don't want to set the value even if it is database null.</param>
    ''' <param name="BooleanColumns">The name of the column you want to check if it is null. Make it Nothing if you don't want to set the value even if it is database null.</param>
    Public Sub FormatDataTableToAvoidNulls(ByRef TBL As DataTable, ByVal IntegerColumns As OptionalParameters.OptionalInteger, ByVal DecimalColumns As OptionalParameters.OptionalDecimal, ByVal StringColumns As OptionalParameters.OptionalString, ByVal BooleanColumns As OptionalParameters.OptionalBoolean, ByVal CallAcceptChanges As Boolean)
        ' Defaults apply to every column whose type matches exactly, not to named columns. Int64
        ' or Double columns are never touched. Each argument is read for Enabled, so it must be an
        ' instance; New() leaves it disabled.
        Dim Row As DataRow
        Dim Col As DataColumn
        For Each Row In TBL.Rows
            ' Deleted rows are skipped because reading their current values throws.
            If Row.RowState <> DataRowState.Deleted Then
                For Each Col In TBL.Columns
                    If Col.DataType Is GetType(String) AndAlso StringColumns.Enabled Then
                        If IsDBNull(Row(Col.ColumnName)) Then Row(Col.ColumnName) = StringColumns.Value
                    ElseIf Col.DataType Is GetType(Integer) AndAlso IntegerColumns.Enabled Then
                        If IsDBNull(Row(Col.ColumnName)) Then Row(Col.ColumnName) = IntegerColumns.Value
                    ElseIf Col.DataType Is GetType(Decimal) AndAlso DecimalColumns.Enabled Then
                        If IsDBNull(Row(Col.ColumnName)) Then Row(Col.ColumnName) = DecimalColumns.Value
                    ElseIf Col.DataType Is GetType(Boolean) AndAlso BooleanColumns.Enabled Then
                        If IsDBNull(Row(Col.ColumnName)) Then Row(Col.ColumnName) = BooleanColumns.Value
                    End If
                Next
            End If
        Next
        ' Without AcceptChanges, the filled defaults leave rows Modified and they are saved as
        ' edits.
        If CallAcceptChanges = True Then
            TBL.AcceptChanges()
        End If
    End Sub

    ''' <summary>
    ''' Use this Function to get the total amount of values for a column in a grid considering its parent filter
    ''' </summary>
    ''' <param name="_TBL">The DataTable to search
    ''' </param>
    ''' <param name="_ColumnName">The column to be summed (Integer or Decimal)
    ''' </param>
    ''' <param name="_RowFilter">The filter for the searched records
    ''' </param>
    ''' <returns>"As a Decimal data type which is the summation of the rows values for the selected column
    ''' </returns>
    Public Function GetColumnTotal(ByVal _TBL As DataTable, ByVal _ColumnName As String, ByVal _RowFilter As String) As Decimal
        ' Compute returns DBNull when no row matches or every value is null, so the total is 0. An
        ' empty filter covers all rows. Column names with spaces need brackets.
        If IsDBNull(_TBL.Compute("sum(" & _ColumnName & ")", _RowFilter)) Then Return 0
        Return CDec(_TBL.Compute("sum(" & _ColumnName & ")", _RowFilter))
    End Function

    ''' <summary>
    ''' The destination is a column index, not a name. Each non-null day number is converted by
    ''' getdate and stored as a short date string in the current culture.
    ''' </summary>
    Public Sub ShapeDateColumns_WithinDataTable(ByVal _Tbl As DataTable, ByVal _SourceColName_Integer As String, ByVal _DestinationColName_Date As Integer, Optional ByVal _CallAcceptChanges As Boolean = True)
        Dim Row As DataRow
        For Each Row In _Tbl.Rows
            If Row.RowState <> DataRowState.Deleted AndAlso Not IsDBNull(Row(_SourceColName_Integer)) Then
                Row(_DestinationColName_Date) = getdate(CInt(Row(_SourceColName_Integer))).ToShortDateString
            End If
        Next
        ' With the default True, these display conversions are accepted and not treated as pending
        ' edits.
        If _CallAcceptChanges = True Then _Tbl.AcceptChanges()
    End Sub

    ''' <summary>
    ''' For each ListItem, MyValue names the source column and MyText names the destination column.
    ''' </summary>
    Public Sub ShapeDateColumns_WithinDataTable(ByVal _Tbl As DataTable, ByVal _Cols As List(Of ZallevexCTLS2.ListItem), Optional ByVal _CallAcceptChanges As Boolean = True)
        Dim Row As DataRow
        Dim Ct As ZallevexCTLS2.ListItem
        For Each Row In _Tbl.Rows
            If Row.RowState <> DataRowState.Deleted Then
                For Each Ct In _Cols
                    If Not IsDBNull(Row(Ct.MyValue)) Then
                        Row(Ct.MyText) = getdate(CInt(Row(Ct.MyValue))).ToShortDateString
                    End If
                Next
            End If
        Next
        If _CallAcceptChanges = True Then _Tbl.AcceptChanges()
    End Sub

    ''' <summary>
    ''' This function prepares special characters like [,%,'....etc to be used in search and filters. 
    ''' </summary>
    Public Function EscapeSpecialCharacters(ByVal Str_ As String) As String
        ' For LIKE patterns, [, ], % and * are wrapped in brackets and a quote is doubled. For
        ' example, "50%" becomes "50[%]" and "O'Neil" becomes "O''Neil". In an = comparison the
        ' brackets would match literally. Str_ must not be Nothing.
        Dim L As New System.Text.StringBuilder(Str_.Length)
        Dim Ch As Char
        For X As Integer = 0 To Str_.Length - 1
            Ch = Str_.Chars(X)
            Select Case Ch
                Case "]"c, "["c, "%"c, "*"c
                    L.Append("[" & Ch & "]")
                Case Chr(39) 'chr(39)=' 
                    L.Append("''")
                Case Else
                    L.Append(Ch)
            End Select

        Next
        Return L.ToString
    End Function

End Module

''' <summary>
''' This class provides extra optional parameters to functions and subs that are not provided. It can be used to send optional parameters to a method.
''' </summary>
Public Module OptionalParameters


    ''' <summary>
    ''' Pairs a value with an Enabled switch. The parameterless constructors leave Enabled False and
    ''' Value at its default.
    ''' </summary>
    Public Class OptionalInteger
        Public Enabled As Boolean
        Public Value As Integer
        Public Sub New(ByVal _Enabled As Boolean, ByVal _value As Integer)
            Enabled = _Enabled
            Value = _value
        End Sub
        Public Sub New()
            Enabled = False
        End Sub
    End Class
    Public Class OptionalDecimal
        Public Enabled As Boolean
        Public Value As Decimal
        Public Sub New(ByVal _Enabled As Boolean, ByVal _value As Decimal)
            Enabled = False
            Enabled = _Enabled
            Value = _value
        End Sub
        Public Sub New()
            Enabled = False : Enabled = False
        End Sub
    End Class
    Public Class OptionalString
        Public Enabled As Boolean
        Public Value As String

        Public Sub New(ByVal _Enabled As Boolean, ByVal _value As String)
            Enabled = False
            Enabled = _Enabled
            Value = _value
        End Sub
        Public Sub New()
            Enabled = False : Enabled = False
        End Sub
    End Class
    Public Class OptionalBoolean
        Public Enabled As Boolean
        Public Value As Boolean
        Public Sub New(ByVal _Enabled As Boolean, ByVal _value As Boolean)
            Enabled = False
            Enabled = _Enabled
            Value = _value
        End Sub
        Public Sub New()
            Enabled = False : Enabled = False
        End Sub
    End Class
End Module
