' Stand-in for Telerik Reporting (not served here): only what this project's files call. Filters, sorting and grouping of report data.
Namespace Telerik.Reporting.Data

    Public Enum FilterOperator
        Equal
        NotEqual
        GreaterThan
        GreaterOrEqual
        LessThan
        LessOrEqual
        [Like]
    End Enum

    Public Enum SortDirection
        Asc
        Desc
    End Enum

    ''' <summary>Expression such as "=Fields.Amount", "=Amount" or "Amount"; Value is literal text, or an expression when it starts with "=".</summary>
    Public Class Filter
        Implements ICloneable

        Public Property Expression As String
        Public Property [Operator] As FilterOperator
        Public Property Value As String

        Public Sub New()
        End Sub

        Public Sub New(ByVal expression As String, ByVal [operator] As FilterOperator, ByVal value As String)
            Me.Expression = expression
            Me.Operator = [operator]
            Me.Value = value
        End Sub

        Public Function Clone() As Object Implements ICloneable.Clone
            Return New Filter(Expression, [Operator], Value)
        End Function
    End Class

    Public Class FilterCollection
        Inherits System.Collections.ObjectModel.Collection(Of Filter)

        Public Overloads Sub Add(ByVal expression As String, ByVal [operator] As FilterOperator, ByVal value As String)
            Add(New Filter(expression, [operator], value))
        End Sub
    End Class

    Public Class Sorting
        Public Property Expression As String
        Public Property Direction As SortDirection

        Public Sub New()
        End Sub

        Public Sub New(ByVal expression As String, ByVal direction As SortDirection)
            Me.Expression = expression
            Me.Direction = direction
        End Sub
    End Class

    Public Class SortingCollection
        Inherits System.Collections.ObjectModel.Collection(Of Sorting)

        Public Overloads Sub Add(ByVal expression As String, ByVal direction As SortDirection)
            Add(New Sorting(expression, direction))
        End Sub
    End Class

    Public Class Grouping
        Public Property Expression As String

        Public Sub New()
        End Sub

        Public Sub New(ByVal expression As String)
            Me.Expression = expression
        End Sub
    End Class

    Public Class GroupingCollection
        Inherits List(Of Grouping)
    End Class

    ''' <summary>Reads report expressions against data rows and applies filters and sorting to them.</summary>
    Friend Module ReportDataEngine

        ''' <summary>The column an expression names ("=Fields.X", "=Fields.[X]", "=X", "X"), or Nothing.</summary>
        Friend Function ColumnOf(ByVal expression As String, ByVal table As DataTable) As String
            If expression Is Nothing OrElse table Is Nothing Then Return Nothing
            Dim s As String = expression.Trim
            If s.StartsWith("=") Then s = s.Substring(1).Trim
            If s.StartsWith("Fields.", StringComparison.OrdinalIgnoreCase) Then s = s.Substring(7).Trim
            If s.StartsWith("[") AndAlso s.EndsWith("]") Then s = s.Substring(1, s.Length - 2)
            If table.Columns.Contains(s) Then Return table.Columns(s).ColumnName
            Return Nothing
        End Function

        ''' <summary>Value of a text item or filter value: plain text is itself; "=..." names a field or is a literal.</summary>
        Friend Function Evaluate(ByVal expression As String, ByVal row As DataRow) As Object
            If expression Is Nothing Then Return ""
            If Not expression.TrimStart.StartsWith("=") Then Return expression
            If row IsNot Nothing Then
                Dim col As String = ColumnOf(expression, row.Table)
                If col IsNot Nothing Then Return row(col)
            End If
            ' Anything after "=" that names no column comes back as literal text, with surrounding
            ' quotes stripped. Telerik evaluates it as an expression with operators and functions,
            ' which this stub does not.
            Dim s As String = expression.Trim.Substring(1).Trim
            If s.StartsWith("Fields.", StringComparison.OrdinalIgnoreCase) Then Return DBNull.Value
            If s.Length >= 2 AndAlso ((s.StartsWith("'") AndAlso s.EndsWith("'")) OrElse (s.StartsWith("""") AndAlso s.EndsWith(""""))) Then
                Return s.Substring(1, s.Length - 2)
            End If
            Return s
        End Function

        Private Function IsNull(ByVal v As Object) As Boolean
            Return v Is Nothing OrElse IsDBNull(v)
        End Function

        Private Function IsNumber(ByVal v As Object) As Boolean
            Return TypeOf v Is Byte OrElse TypeOf v Is SByte OrElse TypeOf v Is Short OrElse TypeOf v Is UShort OrElse _
                TypeOf v Is Integer OrElse TypeOf v Is UInteger OrElse TypeOf v Is Long OrElse TypeOf v Is ULong OrElse _
                TypeOf v Is Single OrElse TypeOf v Is Double OrElse TypeOf v Is Decimal
        End Function

        Private Function TryNumber(ByVal v As Object, ByRef d As Double) As Boolean
            If IsNumber(v) Then d = Convert.ToDouble(v) : Return True
            Dim s As String = Convert.ToString(v).Trim
            Return Double.TryParse(s, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture, d) OrElse _
                Double.TryParse(s, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, d)
        End Function

        Private Function TryDate(ByVal v As Object, ByRef d As Date) As Boolean
            If TypeOf v Is Date Then d = CDate(v) : Return True
            Dim s As String = Convert.ToString(v).Trim
            Return Date.TryParse(s, Globalization.CultureInfo.CurrentCulture, Globalization.DateTimeStyles.None, d) OrElse _
                Date.TryParse(s, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, d)
        End Function

        ''' <summary>Compares two values by the type of the first one (null first).</summary>
        Friend Function CompareValues(ByVal a As Object, ByVal b As Object) As Integer
            If IsNull(a) AndAlso IsNull(b) Then Return 0
            If IsNull(a) Then Return -1
            If IsNull(b) Then Return 1
            Dim da, db As Double
            If IsNumber(a) AndAlso TryNumber(b, db) Then Return Convert.ToDouble(a).CompareTo(db)
            If IsNumber(b) AndAlso TryNumber(a, da) Then Return da.CompareTo(Convert.ToDouble(b))
            Dim ta, tb As Date
            If TypeOf a Is Date AndAlso TryDate(b, tb) Then Return CDate(a).CompareTo(tb)
            If TypeOf b Is Date AndAlso TryDate(a, ta) Then Return ta.CompareTo(CDate(b))
            If TypeOf a Is Boolean AndAlso TypeOf b Is Boolean Then Return CBool(a).CompareTo(CBool(b))
            Return String.Compare(Convert.ToString(a), Convert.ToString(b), StringComparison.CurrentCultureIgnoreCase)
        End Function

        Private Function Matches(ByVal f As Filter, ByVal row As DataRow) As Boolean
            Dim left As Object = FieldValue(f.Expression, row)
            Dim right As Object = If(f.Value IsNot Nothing AndAlso f.Value.TrimStart.StartsWith("="), Evaluate(f.Value, row), f.Value)
            Select Case f.Operator
                Case FilterOperator.Like
                    Dim pattern As String = "^" & Text.RegularExpressions.Regex.Escape(Convert.ToString(right)).Replace("%", ".*").Replace("_", ".") & "$"
                    Return Text.RegularExpressions.Regex.IsMatch(If(IsNull(left), "", Convert.ToString(left)), pattern, Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.Singleline)
                Case FilterOperator.NotEqual
                    If IsNull(left) Then Return Not (IsNull(right) OrElse Convert.ToString(right).Length = 0)
                    Return CompareValues(left, right) <> 0
            End Select
            If IsNull(left) Then
                ' An empty value matches only an empty text.
                Return f.Operator = FilterOperator.Equal AndAlso (IsNull(right) OrElse Convert.ToString(right).Length = 0)
            End If
            Dim c As Integer = CompareValues(left, right)
            Select Case f.Operator
                Case FilterOperator.Equal : Return c = 0
                Case FilterOperator.GreaterThan : Return c > 0
                Case FilterOperator.GreaterOrEqual : Return c >= 0
                Case FilterOperator.LessThan : Return c < 0
                Case FilterOperator.LessOrEqual : Return c <= 0
            End Select
            Return True
        End Function

        ''' <summary>Value of a filter or sort expression: a column when it names one, else as Evaluate.</summary>
        Friend Function FieldValue(ByVal expression As String, ByVal row As DataRow) As Object
            Dim col As String = ColumnOf(expression, row.Table)
            If col IsNot Nothing Then Return row(col)
            Return Evaluate(expression, row)
        End Function

        ''' <summary>Rows of a DataTable, DataView or DataSet (first table), kept by every filter, in sorting order.</summary>
        Friend Function GetRows(ByVal dataSource As Object, ByVal filters As FilterCollection, ByVal sorting As SortingCollection) As List(Of DataRow)
            Dim rows As New List(Of DataRow)
            If TypeOf dataSource Is DataSet AndAlso CType(dataSource, DataSet).Tables.Count > 0 Then dataSource = CType(dataSource, DataSet).Tables(0)
            If TypeOf dataSource Is DataTable Then
                For Each r As DataRow In CType(dataSource, DataTable).Rows
                    If r.RowState <> DataRowState.Deleted Then rows.Add(r)
                Next
            ElseIf TypeOf dataSource Is DataView Then
                For Each drv As DataRowView In CType(dataSource, DataView)
                    rows.Add(drv.Row)
                Next
            End If
            If filters IsNot Nothing AndAlso filters.Count > 0 Then
                rows = rows.Where(Function(r) filters.All(Function(f) Matches(f, r))).ToList
            End If
            If sorting IsNot Nothing AndAlso sorting.Count > 0 Then
                Dim keys As List(Of Sorting) = sorting.ToList
                Dim indexed As List(Of KeyValuePair(Of Integer, DataRow)) = rows.Select(Function(r, i) New KeyValuePair(Of Integer, DataRow)(i, r)).ToList
                indexed.Sort(Function(x, y)
                                 For Each k As Sorting In keys
                                     Dim c As Integer = CompareValues(FieldValue(k.Expression, x.Value), FieldValue(k.Expression, y.Value))
                                     If c <> 0 Then Return If(k.Direction = SortDirection.Desc, -c, c)
                                 Next
                                 Return x.Key.CompareTo(y.Key)
                             End Function)
                rows = indexed.Select(Function(p) p.Value).ToList
            End If
            Return rows
        End Function
    End Module

End Namespace
