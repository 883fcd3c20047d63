''' <summary>
''' Collects a list of column conditions picked by the user and turns them into one filter
''' expression of the kind DataView.RowFilter and DataTable.Select accept. AddFilter wraps each
''' condition in a FilterDetailsRow, which also builds a readable caption through GetOperatorName.
''' GetRowFilterStr then walks Filters in insertion order, quoting each value by its DataType, and
''' joins the clauses with "and". ClearAll starts a new empty list, so nothing is carried into the
''' next build.
''' </summary>
Public Module Shared_Dynamic_Filters_Code_Structure
    Public Class MainFilterStructure
        Public Enum EnumFilterOperators As Integer
            Equal = 0
            Not_Equal = 1
            GreaterThan = 2
            LessThan = 3
            Between = 4
            Contains = 5
            StartsWith = 6
        End Enum

        ''' <summary>
        ''' One condition. Description is built once, in the constructor, from the column title, the
        ''' operator name for the Lang current at that moment, and the values, so later edits to the
        ''' fields or a change of Lang leave it as it was. Value2 must not be Nothing, because the
        ''' constructor calls Value2.Trim, and an empty Value2 adds no " - " part.
        ''' </summary>
        Public Class FilterDetailsRow
            Public ColName As String
            Public OperatorType As EnumFilterOperators
            Public Value1 As String
            Public Value2 As String
            Public DataType As Type
            Public Description As String
            Public Sub New(ByVal _ColName As String, ByVal _ColTitle As String, ByVal _OperatorType As EnumFilterOperators, ByVal _Value1 As String, ByVal _Value2 As String, ByVal _DataType As Type)
                ColName = _ColName
                OperatorType = _OperatorType
                Value1 = _Value1
                Value2 = _Value2
                DataType = _DataType
                Description = _ColTitle & " " & GetOperatorName(_OperatorType) & " " & Value1 & IIf(Value2.Trim.Length > 0, " - " & Value2, "")
            End Sub

        End Class
        ''' <summary>
        ''' The order of this list is the order of the clauses in GetRowFilterStr.
        ''' </summary>
        Public Filters As List(Of FilterDetailsRow) = New List(Of FilterDetailsRow)

        Public Sub AddFilter(ByVal _ColName As String, ByVal _ColTitle As String, ByVal _OperatorType As EnumFilterOperators, ByVal _Value1 As String, ByVal _Value2 As String, ByVal _dataType As Type)
            Filters.Add(New FilterDetailsRow(_ColName, _ColTitle, _OperatorType, _Value1, _Value2, _dataType))
        End Sub

        ''' <summary>
        ''' Puts a new list in place instead of emptying the old one, so a caller still holding the
        ''' old list keeps its filters.
        ''' </summary>
        Public Sub ClearAll()
            Filters = New List(Of FilterDetailsRow)
        End Sub

        ''' <summary>
        ''' Example: an Integer filter serial Equal "5", then a String filter name StartsWith "ab",
        ''' gives "serial=5 and name like 'ab%'". An empty list gives "".
        ''' </summary>
        Public Function GetRowFilterStr() As String
            If Filters.Count = 0 Then Return ""
            Dim sb As New System.Text.StringBuilder
            With sb
                Dim Rw As FilterDetailsRow
                Dim additional As String
                For Each Rw In Filters
                    ' This is a reference test, so only the first element gets no leading " and ".
                    ' AddFilter always adds a new object, so this holds for rows added through it.
                    If Rw IsNot Filters(0) Then .Append(" and ")
                    additional = ""
                    ' String columns get single quotes, with any quote in the value doubled, so
                    ' "name='abc'" and "name='O''Neil'" but "serial=5". Date values,
                    ' typed in the user's culture, are written as #yyyy-MM-dd HH:mm:ss#, which the
                    ' expression parser reads in any culture. Other types are written bare.
                    ' DataType must not be Nothing.
                    Dim Value1 As String = Rw.Value1, Value2 As String = Rw.Value2
                    Select Case Rw.DataType.ToString
                        Case GetType(String).ToString
                            additional = "'"
                            Value1 = Value1.Replace("'", "''")
                            Value2 = Value2.Replace("'", "''")
                        Case GetType(Date).ToString
                            additional = "#"
                            Value1 = CDate(Value1).ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
                            If Value2.Length > 0 Then Value2 = CDate(Value2).ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
                    End Select

                    .Append(Rw.ColName)
                    ' GreaterThan and LessThan both include the bound (>= and <=), which matches
                    ' their captions. Between writes two clauses, so an Integer filter serial
                    ' Between 1 and 10 gives "serial>=1 and serial<=10". An Operator value with no
                    ' Case here appends only the column name.
                    Select Case Rw.OperatorType
                        Case EnumFilterOperators.Between
                            .Append(">=").Append(additional).Append(Value1).Append(additional)
                            .Append(" and ").Append(Rw.ColName).Append("<=").Append(additional).Append(Value2).Append(additional)
                        Case EnumFilterOperators.Equal
                            .Append("=").Append(additional).Append(Value1).Append(additional)
                        Case EnumFilterOperators.GreaterThan
                            .Append(">=").Append(additional).Append(Value1).Append(additional)
                        Case EnumFilterOperators.LessThan
                            .Append("<=").Append(additional).Append(Value1).Append(additional)
                        Case EnumFilterOperators.Not_Equal
                            .Append("<>").Append(additional).Append(Value1).Append(additional)
                        Case EnumFilterOperators.Contains
                            ' Contains and StartsWith always quote, whatever the DataType. Value1
                            ' is inserted with its quotes doubled; LIKE wildcards in it still act
                            ' as wildcards.
                            .Append(" like '%").Append(Rw.Value1.Replace("'", "''")).Append("%'")
                        Case EnumFilterOperators.StartsWith
                            .Append(" like '").Append(Rw.Value1.Replace("'", "''")).Append("%'")
                    End Select
                Next
            End With
            Return sb.ToString
        End Function

        ''' <summary>
        ''' Shared, so the FilterDetailsRow constructor can call it without a MainFilterStructure.
        ''' It returns "No Translation" when Lang is neither Arabic nor English, or when the
        ''' operator has no Case.
        ''' </summary>
        Public Shared Function GetOperatorName(ByVal _Op As EnumFilterOperators) As String
            Select Case Lang
                Case Languages.Arabic
                    Select Case _Op
                        Case EnumFilterOperators.Between : Return "بين"
                        Case EnumFilterOperators.Equal : Return "يساوى"
                        Case EnumFilterOperators.GreaterThan : Return "أكبر من أو يساوى"
                        Case EnumFilterOperators.LessThan : Return "أقل من او يساوى"
                        Case EnumFilterOperators.Not_Equal : Return "لا يساوى"
                        Case EnumFilterOperators.Contains : Return "يحتوى على"
                        Case EnumFilterOperators.StartsWith : Return "يبدأ بـ"
                    End Select
                Case Languages.English
                    Select Case _Op
                        Case EnumFilterOperators.Between : Return "between"
                        Case EnumFilterOperators.Equal : Return "equals "
                        Case EnumFilterOperators.GreaterThan : Return "Greater than or Equal"
                        Case EnumFilterOperators.LessThan : Return "Less than or Equal"
                        Case EnumFilterOperators.Not_Equal : Return "Not Equal"
                        Case EnumFilterOperators.Contains : Return "Contains"
                        Case EnumFilterOperators.StartsWith : Return "Starts With"

                    End Select
            End Select
            Return "No Translation"
        End Function

    End Class
End Module
