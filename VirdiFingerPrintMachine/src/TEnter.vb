' Builds parameterised select statements for the tEnter table from column, filter, sort and
' grouping choices, runs them and returns the result sets in a DataSet. GetDataTable writes the
' SQL text in one StringBuilder: GetColumnName gives the columns, Getfilters gives the where terms
' and fills the shared parameter list, and GetSortQuery gives the order. When a row range is
' enabled, the query becomes a CTE numbered with Row_number plus a second statement that counts
' all filtered rows. The nested Criteria and SortColumn classes describe filters and ordering, and
' tEnterInfo holds one row's values. GetSearchQuery and StripNoiseWords prepare free text for
' search.
Imports System.Data.SqlClient
Imports System.Text
Imports System.Text.RegularExpressions
''' <summary>
''' Dispose here only sets a flag, so a caller can wrap an instance in Using without anything being
''' released; GetDataTable opens and releases its own connections per call.
''' </summary>
Public Class TEnter
  Inherits ZallevexDAO
    Implements IDisposable

    ''' <summary>
    ''' Set by the first Dispose(Boolean) call and read only there, so repeated Dispose calls do
    ''' nothing more.
    ''' </summary>
    Private disposedValue As Boolean = False ' To detect redundant calls

    ''' <summary>
    ''' Both arguments are handed unchanged to the base constructor; GetDataTable later reads ConStr
    ''' when it builds its own connection.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.new(_ConStr, _DBName)

    End Sub
    ''' <summary>
    ''' Cols should hold at least one column, since the select list and the row number fallback use
    ''' it. Without an enabled row range the DataSet holds one table, d0. With one it holds d0, the
    ''' requested page, and d1, a single RowsCount row. When DBTrans is given, its connection and
    ''' transaction run the query and the connection is left open.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria),
         Optional ByVal RowNumber As RangeInfo = Nothing,
          Optional ByVal ResultsCount As Integer = 0,
          Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False,
          Optional ByVal GroupBy As List(Of EnumColumns) = Nothing,
          Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet
        Dim sb As StringBuilder
        sb = New StringBuilder
        Dim Prms As List(Of SqlParameter)
        Prms = New List(Of SqlParameter)
        Dim RowNumberEnable As Boolean
        RowNumberEnable = False

        ' A RowNumber of Nothing, or one with Enable False, takes the plain select path.
        If Not IsNothing(RowNumber) Then
            If RowNumber.Enable = True Then
                RowNumberEnable = True
            End If
        End If
        With sb
            If RowNumberEnable Then
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' In the row range path top is not written here; it is added to the outer select
                ' over tbl.
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount).Append(" ")
                End If
            End If
            For Each col As EnumColumns In Cols
                ' Each column is followed by a comma. The row range path keeps the last comma
                ' before Row_number, and the plain path removes it further down.
                .Append(GetColumnName(col)).Append(",")
            Next
            If RowNumberEnable Then
                .Append("Row_number() over ( order by ")
                Dim OrderAdded As Boolean
                OrderAdded = True

                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text that starts with " order by ", and Substring
                        ' drops that prefix so only the column list goes inside over(). For
                        ' example, a single descending L_UID gives " order by [L_UID] desc", and
                        ' "[L_UID] desc" is what gets appended. With RandomResults it also carries
                        ' ",newid()".
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        OrderAdded = False
                    End If
                Else
                    OrderAdded = False
                End If
                If OrderAdded Then
                Else
                    ' Fallback order for Row_number: a member named serial in EnumColumns, matched
                    ' without regard to case, if one exists, and otherwise the first requested
                    ' column.
                    Dim ColNames() As String
                    ColNames = System.Enum.GetNames(GetType(EnumColumns))

                    For i As Integer = 0 To ColNames.Length - 1
                        If ColNames(i).ToLower = "serial" Then
                            .Append("serial")
                            OrderAdded = True
                            Exit For
                        End If
                    Next
                    If Not OrderAdded Then
                        .Append(GetColumnName(Cols(0)))
                    End If
                End If


                ' The alias RowNumber is what the outer select filters and orders by.
                .Append(") as 'RowNumber'")
            Else
                ' Drops the trailing comma left by the column loop.
                .Remove(sb.Length - 1, 1)
            End If


            ' The always-true 0 = 0 lets every filter term begin with " and " or " or " without a
            ' special case for the first one.
            .Append(" From [tEnter] where 0 = 0 ")
            ' Getfilters adds one SqlParameter to Prms for each placeholder it writes, so the text
            ' and Prms must be built together before the command is made.
            .Append(Getfilters(Filters, Prms))

            If Not IsNothing(GroupBy) Then
                If GroupBy.Count > 0 Then
                    .Append(" Group by ")
                    For Each col As EnumColumns In GroupBy
                        .Append(GetColumnName(col)).Append(",")
                    Next
                    ' Removes the trailing comma after the last group column.
                    .Remove(sb.Length - 1, 1)
                End If
            End If


            If RowNumberEnable = False Then
                ' Returns an empty string when there are no sort columns and RandomResults is
                ' False, so no order by is written.
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                ' s captures "with tbl as (...)select " before top, the range, the order or the ";"
                ' are added. The count statement reuses that prefix, so it sees the same CTE without
                ' the row range or top. For example, FromValue 11 and ToValue 20 return rows 11 to
                ' 20, since between is inclusive, and d1 still counts every filtered row.
                .Append(")select ")
                Dim s As String

                s = sb.ToString

                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount)
                End If

                .Append(" * from tbl")

                If RowNumber.Enable Then
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                .Append(" order by RowNumber")
                .Append(";").Append(s).Append(" count(*) as RowsCount from tbl")
                s = Nothing

            End If

        End With
        Dim ds As DataSet
        ds = New DataSet("D")
        Dim con As SqlConnection
        con = Nothing
        ' Sharing the transaction's connection is needed for the command to run inside that
        ' transaction.
        If Not IsNothing(DBTrans) Then
            con = DBTrans.Connection
        Else
            con = New SqlConnection(ConStr)
        End If


        ' The SQL text is fixed once it is passed to the command, so the builder is no longer
        ' needed.
        Using cmd As New SqlCommand(sb.ToString, con)
            sb = Nothing
            If Prms.Count > 0 Then
                For Each p As SqlParameter In Prms
                    ' Parameters are moved from the list into the command; their names match the @
                    ' placeholders that Getfilters wrote into the text.
                    cmd.Parameters.Add(p)
                Next
                Prms.Clear()
            End If
            Prms = Nothing


            If Not IsNothing(DBTrans) Then
                ' SqlClient refuses to run a command on a connection with a pending local
                ' transaction unless the command is enlisted in it.
                cmd.Transaction = DBTrans
            End If
            Using da As New SqlDataAdapter(cmd)
                Try
                    ' Fill opens a closed connection itself and closes it again afterwards, so no
                    ' Open call is needed here.
                    da.Fill(ds)
                    For i As Integer = 0 To ds.Tables.Count - 1
                        ' Fill names the tables Table, Table1 and so on; they are renamed d0, d1
                        ' in statement order.
                        ds.Tables(i).TableName = "d" & i
                    Next

                Catch ex As Exception
                    ' Errors are rethrown, with or without a transaction, wrapped in a plain
                    ' Exception that carries ex.ToString as its message.
                    LogError(ex, " ::TEnter.GetDataTable")
                    Throw New Exception(ex.ToString)
                Finally
                    ' A connection made here is released here; a transaction's stays open.
                    If IsNothing(DBTrans) Then con.Dispose()
                End Try
            End Using

        End Using
        Return ds
    End Function
    ''' <summary>
    ''' One tEnter row, with fields named like its columns. C_Date and C_Time are Object, so they
    ''' can hold DBNull or whatever type the reader gives, and the strings start as "" rather than
    ''' Nothing.
    ''' </summary>
    Public Class tEnterInfo

        Public C_Date As Object
        Public C_Time As Object
        Public L_TID As Int32
        Public L_UID As Int32
        Public C_Name As String = ""
        Public C_Unique As String = ""
        Public C_Office As String = ""
        Public C_Post As String = ""
        Public C_Card As String = ""
        Public L_UserType As Int32
        Public L_Mode As Int32
        Public L_MatchingType As Int32
        Public L_Result As Int32
        Public L_IsPicture As Int32
        Public L_JobCode As Int32
        Public L_Etc As Int32
        Public L_Trans As Int32
        Public L_NvrChannel1 As Int32
        Public L_NvrChannel2 As Int32
        Public L_NvrChannel3 As Int32
        Public L_NvrChannel4 As Int32
        Public L_Device As Int32
        Public L_OverCount As Int32
        Public C_Property As String = ""

    End Class
    ''' <summary>
    ''' One where term for Getfilters. ConditionType joins it to the text before it, Position can
    ''' open or close a bracket around it, and ContainsType matters only for Contains filters with
    ''' Txt data.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns = Nothing
        Public DataType As EnumDataType = Nothing
        ''' <summary>
        ''' How KeyValue is read depends on DataType: a RangeInfo for RangeValues, DBNull or a
        ''' number for Int, a list for ListOfInteger, and ToString for Txt.
        ''' </summary>
        Public KeyValue As Object = New Object
        Public Operation As EnumOperation = Nothing
        Public ConditionType As EnumCondition_And_Or = Nothing
        Public Position As EnumConditionPosition = Nothing
        Public ContainsType As EnumCondition_And_Or

        Public Sub New()
        End Sub

        ''' <summary>
        ''' By default a term is joined with and, has no brackets, and joins Contains words with
        ''' And.
        ''' </summary>
        Public Sub New(ByVal Column As EnumColumns, ByVal DataType_ As EnumDataType, ByVal Value As Object, ByVal Operation_ As EnumOperation,
                       Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_,
                       Optional ByVal ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets,
                       Optional ByVal ContainsSearchType As EnumCondition_And_Or = EnumCondition_And_Or.And_)
            ColName = Column
            DataType = DataType_
            KeyValue = Value
            Operation = Operation_
            ConditionType = CondType
            Position = ConditionPosition
            ContainsType = ContainsSearchType
        End Sub
    End Class
    ''' <summary>
    ''' One order by entry; GetSortQuery wraps the column name in brackets and adds " desc" when
    ''' IsDesc is True.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns = Nothing
        Public IsDesc As Boolean = False

        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class
    ''' <summary>
    ''' NoColumnName maps to an empty name, so a Criteria can leave out column text, for example a
    ''' bracket-only or free-form term.
    ''' </summary>
    Public Enum EnumColumns
        C_Date
        C_Time
        L_TID
        L_UID
        C_Name
        C_Unique
        C_Office
        C_Post
        C_Card
        L_UserType
        L_Mode
        L_MatchingType
        L_Result
        L_IsPicture
        L_JobCode
        L_Etc
        L_Trans
        L_NvrChannel1
        L_NvrChannel2
        L_NvrChannel3
        L_NvrChannel4
        L_Device
        L_OverCount
        C_Property
        NoColumnName
    End Enum
    Public Enum EnumDeleteTEnter
        Error_ = 0
        Success = 1
    End Enum
    ''' <summary>
    ''' Copies each argument into a new tEnterInfo field of the same name, with no checking or
    ''' conversion.
    ''' </summary>
    Public Function GetObject(ByVal C_Date As Object _
                                , ByVal C_Time As Object _
                                , ByVal L_TID As Int32 _
                                , ByVal L_UID As Int32 _
                                , ByVal C_Name As String _
                                , ByVal C_Unique As String _
                                , ByVal C_Office As String _
                                , ByVal C_Post As String _
                                , ByVal C_Card As String _
                                , ByVal L_UserType As Int32 _
                                , ByVal L_Mode As Int32 _
                                , ByVal L_MatchingType As Int32 _
                                , ByVal L_Result As Int32 _
                                , ByVal L_IsPicture As Int32 _
                                , ByVal L_JobCode As Int32 _
                                , ByVal L_Etc As Int32 _
                                , ByVal L_Trans As Int32 _
                                , ByVal L_NvrChannel1 As Int32 _
                                , ByVal L_NvrChannel2 As Int32 _
                                , ByVal L_NvrChannel3 As Int32 _
                                , ByVal L_NvrChannel4 As Int32 _
                                , ByVal L_Device As Int32 _
                                , ByVal L_OverCount As Int32 _
                                , ByVal C_Property As String _
                                ) As tEnterInfo

        Dim tEnterInfo As New tEnterInfo
        With tEnterInfo
            .C_Date = C_Date
            .C_Time = C_Time
            .L_TID = L_TID
            .L_UID = L_UID
            .C_Name = C_Name
            .C_Unique = C_Unique
            .C_Office = C_Office
            .C_Post = C_Post
            .C_Card = C_Card
            .L_UserType = L_UserType
            .L_Mode = L_Mode
            .L_MatchingType = L_MatchingType
            .L_Result = L_Result
            .L_IsPicture = L_IsPicture
            .L_JobCode = L_JobCode
            .L_Etc = L_Etc
            .L_Trans = L_Trans
            .L_NvrChannel1 = L_NvrChannel1
            .L_NvrChannel2 = L_NvrChannel2
            .L_NvrChannel3 = L_NvrChannel3
            .L_NvrChannel4 = L_NvrChannel4
            .L_Device = L_Device
            .L_OverCount = L_OverCount
            .C_Property = C_Property
        End With
        Return tEnterInfo

    End Function
    ''' <summary>
    ''' Each named member returns its own name, and NoColumnName returns "". Any other value, such
    ''' as CType(99, EnumColumns), falls to Case Else and gives "99".
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.C_Date
                Return "C_Date"
            Case EnumColumns.C_Time
                Return "C_Time"
            Case EnumColumns.L_TID
                Return "L_TID"
            Case EnumColumns.L_UID
                Return "L_UID"
            Case EnumColumns.C_Name
                Return "C_Name"
            Case EnumColumns.C_Unique
                Return "C_Unique"
            Case EnumColumns.C_Office
                Return "C_Office"
            Case EnumColumns.C_Post
                Return "C_Post"
            Case EnumColumns.C_Card
                Return "C_Card"
            Case EnumColumns.L_UserType
                Return "L_UserType"
            Case EnumColumns.L_Mode
                Return "L_Mode"
            Case EnumColumns.L_MatchingType
                Return "L_MatchingType"
            Case EnumColumns.L_Result
                Return "L_Result"
            Case EnumColumns.L_IsPicture
                Return "L_IsPicture"
            Case EnumColumns.L_JobCode
                Return "L_JobCode"
            Case EnumColumns.L_Etc
                Return "L_Etc"
            Case EnumColumns.L_Trans
                Return "L_Trans"
            Case EnumColumns.L_NvrChannel1
                Return "L_NvrChannel1"
            Case EnumColumns.L_NvrChannel2
                Return "L_NvrChannel2"
            Case EnumColumns.L_NvrChannel3
                Return "L_NvrChannel3"
            Case EnumColumns.L_NvrChannel4
                Return "L_NvrChannel4"
            Case EnumColumns.L_Device
                Return "L_Device"
            Case EnumColumns.L_OverCount
                Return "L_OverCount"
            Case EnumColumns.C_Property
                Return "C_Property"
            Case EnumColumns.NoColumnName
                Return ""
            Case Else
                Return Col.ToString
        End Select
    End Function

    ''' <summary>
    ''' Builds the order by clause, or "" when there is nothing to sort by. For example, C_Date
    ''' descending then L_UID, with RandomResults True, gives " order by [C_Date]
    ''' desc,[L_UID],newid()". Empty SortCols with RandomResults True gives " order by newid() ".
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim sb As New StringBuilder
        With sb

            If Not IsNothing(SortCols) Then

                If SortCols.Count > 0 Then
                    .Append(" order by ")
                    For Each sortCol As SortColumn In SortCols
                        .Append("[").Append(GetColumnName(sortCol.Column)).Append("]").Append(IIf(sortCol.IsDesc, " desc", "")).Append(",")
                    Next
                    .Remove(sb.Length - 1, 1)

                End If

            End If

            If RandomResults Then
                ' A non-empty builder means an order by list was already written, so newid() is
                ' added as one more key.
                If sb.Length > 0 Then
                    .Append(",").Append("newid()")
                Else

                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return sb.ToString
    End Function
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim sb As StringBuilder
        sb = New StringBuilder

        If Not IsNothing(Filters) Then
            Dim s As String
            Dim PNames As List(Of String)
            ' PNames lives for one call only, so parameter names are unique within one query.
            PNames = New List(Of String)
            s = "               'Column name to be filtered"
            Dim ok As Boolean
            With sb
                ok = True
                For Each f As Criteria In Filters
                    ok = True
                    ' A RangeValues term whose RangeInfo is not enabled is skipped as a whole,
                    ' including its joiner and brackets.
                    If f.DataType = EnumDataType.RangeValues Then
                        If Not IsNothing(f.KeyValue) Then
                            ok = CType(f.KeyValue, RangeInfo).Enable
                        End If
                    End If
                    If ok Then
                        Select Case f.ConditionType
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            Case EnumCondition_And_Or.Empty_
                        End Select

                        Select Case f.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select
                        Select Case f.Operation
                            Case EnumOperation.Contains
                                ' Contains wraps the column and value as its arguments, so the
                                ' operation name comes first and the closing ")" is written after
                                ' the value.
                                .Append(GetOperation(f.Operation)).Append("(")
                        End Select
                        Select Case f.ColName
                            Case EnumColumns.NoColumnName
                            Case Else
                                .Append(GetColumnName(f.ColName))
                        End Select
                        Select Case f.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            Case EnumOperation.NO_Operation
                            Case Else
                                .Append(GetOperation(f.Operation))
                        End Select
                        Select Case f.DataType
                            Case EnumDataType.Txt
                                s = GetSqlParameterName(PNames, GetColumnName(f.ColName))
                                Select Case f.Operation
                                    Case EnumOperation.Contains
                                        ' Contains text is first reshaped by GetSearchQuery into a
                                        ' search condition of words joined by And, Or or near.
                                        PList.Add(New SqlParameter("@" & s, GetSearchQuery(f.KeyValue.ToString, f.ContainsType)))
                                    Case Else
                                        PList.Add(New SqlParameter("@" & s, f.KeyValue.ToString))
                                End Select
                                .Append("@").Append(s)
                            Case EnumDataType.ListOfInteger
                                ' The list is written into the SQL text as returned by
                                ' GetSerialsStrFromList, with no parameter added.
                                .Append(GetSerialsStrFromList(f.KeyValue))
                            Case EnumDataType.Int
                                ' DBNull is written as the literal null, and any other value as
                                ' the digits of CInt(KeyValue), with no parameter added.
                                If IsDBNull(f.KeyValue) Then
                                    .Append("null")
                                Else
                                    .Append(CInt(f.KeyValue))
                                End If

                            Case EnumDataType.RangeValues
                                If ok Then
                                    With CType(f.KeyValue, RangeInfo)
                                        ' Two parameters, named with _From and _To suffixes and
                                        ' joined by " And ", form the two bounds. For an L_UID
                                        ' range this writes @L_UID_From And @L_UID_To.
                                        s = GetSqlParameterName(PNames, GetColumnName(f.ColName) & "_From")
                                        PList.Add(New SqlParameter("@" & s, .FromValue))
                                        sb.Append("@").Append(s).Append(" And ")
                                        s = GetSqlParameterName(PNames, GetColumnName(f.ColName) & "_To")
                                        PList.Add(New SqlParameter("@" & s, .ToValue))
                                        sb.Append("@").Append(s)
                                    End With
                                End If

                            Case EnumDataType.No_DATA
                            Case Else
                                ' Other data types pass KeyValue as the parameter value unchanged,
                                ' so its .NET type decides the SQL type.
                                s = GetSqlParameterName(PNames, GetColumnName(f.ColName))
                                PList.Add(New SqlParameter("@" & s, f.KeyValue))
                                .Append("@").Append(s)
                        End Select
                        Select Case f.Operation
                            Case EnumOperation.Contains
                                .Append(")")
                        End Select
                        Select Case f.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select
                    End If
                Next

            End With

        End If
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Returns ColName if it is unused, otherwise retries with "1" appended until a free name is
    ''' found, and records the result in ParamsNames. Three requests for C_Name return C_Name,
    ''' C_Name1 and C_Name11.
    ''' </summary>
    Public Function GetSqlParameterName(ByRef ParamsNames As List(Of String), ByVal ColName As String) As String
        Dim s As String
        s = ColName
        If ParamsNames.Contains(ColName) Then
            s = GetSqlParameterName(ParamsNames, ColName & "1")
        Else
            ParamsNames.Add(ColName)
        End If
        Return s
    End Function
    ''' <summary>
    ''' Splits on runs of spaces. Outside quotes, words are joined with And or Or according to
    ''' ContainsType; Empty_ adds no joiner, so the words run together. Inside a quoted phrase they
    ''' are joined with near. For example, red "big dog" with And_ gives red And "big near dog".
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim sb As New StringBuilder
        Dim SearchKeyWords() As String
        ' Only the space character separates words; tabs or line breaks stay inside a token.
        SearchKeyWords = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Integer
        i = 0
        Dim InDoubleQ As Boolean
        InDoubleQ = False
        With sb
            While i < SearchKeyWords.Length
                If i <> 0 Then
                    If InDoubleQ Then
                        ' No near is added next to a token that is a lone quote character, so the
                        ' quote sticks to its neighbour instead of being joined as a word.
                        If Not (SearchKeyWords(i - 1) = ControlChars.Quote Or SearchKeyWords(i) = ControlChars.Quote) Then
                            .Append(" near ")
                        End If
                    Else
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_
                                .Append(" And ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" Or ")
                        End Select

                    End If
                End If
                ' A token flips the phrase state only when it holds an odd number of quotes, so
                ' a quoted single word such as "red" opens and closes its phrase.
                If (SearchKeyWords(i).Length - SearchKeyWords(i).Replace(ControlChars.Quote, "").Length) Mod 2 = 1 Then
                    If InDoubleQ Then
                        InDoubleQ = False
                    Else
                        InDoubleQ = True
                    End If
                End If
                sb.Append(SearchKeyWords(i))
                i = i + 1
            End While


        End With
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Each listed word or single digit, with at most one whitespace character on each side, is
    ''' replaced by a space, ignoring case. Runs of whitespace are then collapsed and the ends
    ''' trimmed. For example, "The big dog" gives "big dog", and "Room 5" gives "Room".
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        Dim NoiseWords As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these| they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        Dim cleansed As String = Regex.Replace(s, NoiseWords, " ", RegexOptions.IgnoreCase)
        cleansed = Regex.Replace(cleansed, "\s+", " ")
        Return cleansed.Trim()
    End Function

#Region "IDisposable Support"
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The instance holds no resources, so the disposing branch has nothing to release and only
        ' the flag changes.
        If Not Me.disposedValue Then
            If disposing Then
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
