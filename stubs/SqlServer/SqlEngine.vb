' Stand-in for Microsoft SQL Server (not served here): runs the T-SQL the project's files send on
' SQLite (rewritten where the dialects differ), the stored procedure DifferentialCache, and the
' T-SQL CREATE TABLE scripts given at start.
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Public Class ResultSet
    Public Columns As New List(Of ColInfo)
    Public Rows As New List(Of Object())
    Public Browse As Boolean
End Class

Public Class ColInfo
    Public Name As String
    Public Type As TdsType
    ' Always sent nullable: SqlClient reads a non-nullable int/float/datetime column as the fixed-length type.
    Public Nullable As Boolean = True
    Public Identity As Boolean
    Public BaseTable As String = ""
    Public BaseColumn As String = ""
    Public IsKey As Boolean
    Public Hidden As Boolean
End Class

Public Class TdsError
    Inherits Exception
    Public Number As Integer
    Public Severity As Integer
    Public Sub New(number_ As Integer, severity_ As Integer, message As String)
        MyBase.New(message)
        Number = number_ : Severity = severity_
    End Sub
End Class

''' <summary>One client session's SQLite connection and session options.</summary>
Public Class SqlEngine
    Private Const RX As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline
    Private Shared ConnString As String

    Private ReadOnly Con As SqliteConnection
    Private FmtOnly As Boolean
    Private Browse As Boolean
    Private InTran As Boolean

    Public Shared Sub Init(dbFile As String)
        SqliteFunction.RegisterFunction(GetType(ContainsFunction))
        SqliteFunction.RegisterFunction(GetType(NewIdFunction))
        SqliteFunction.RegisterFunction(GetType(GetDateFunction))
        SqliteFunction.RegisterFunction(GetType(IsNullFunction))
        ConnString = "Data Source=" & dbFile & ";Version=3;"
        Using c = OpenConnection()
            Exec(c, "PRAGMA journal_mode=WAL")
            ' Change keys for DifferentialCache: triggers on tables with an identity column add rows here.
            Exec(c, "CREATE TABLE IF NOT EXISTS __DiffChanges (ChangeKey INTEGER PRIMARY KEY AUTOINCREMENT, TableName TEXT, Serial INTEGER, Deleted INTEGER)")
        End Using
    End Sub

    Private Shared Function OpenConnection() As SqliteConnection
        Dim c As New SqliteConnection(ConnString)
        c.Open()
        Exec(c, "PRAGMA busy_timeout=20000")
        Return c
    End Function

    Private Shared Sub Exec(c As SqliteConnection, sql As String)
        Using cmd = c.CreateCommand()
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Sub New()
        Con = OpenConnection()
    End Sub

    Public Sub Close()
        Con.Dispose()
    End Sub

    Public Sub ResetSession()
        FmtOnly = False
        Browse = False
        RollbackTran()
    End Sub

    Public Sub BeginTran()
        ' BEGIN TRAN is not counted as in SQL Server. A second one on the same connection fails in
        ' SQLite, and one COMMIT or ROLLBACK ends the whole transaction.
        Exec(Con, "BEGIN IMMEDIATE")
        InTran = True
    End Sub

    Public Sub CommitTran()
        If InTran Then Exec(Con, "COMMIT")
        InTran = False
    End Sub

    Public Sub RollbackTran()
        If InTran Then Exec(Con, "ROLLBACK")
        InTran = False
    End Sub

#Region "Batches"

    ''' <summary>Runs each statement of a batch; result sets and row counts go into results. Stops at
    ''' the first error and returns it.</summary>
    Public Function ExecuteBatch(sql As String, vars As Dictionary(Of String, Object), results As List(Of Object)) As TdsError
        ' Any error ends the batch here. In SQL Server, many statement-level errors, such as a
        ' duplicate key, end only their statement and the batch goes on.
        Try
            For Each stmt In SplitStatements(sql)
                RunStatement(stmt.Trim(), vars, results)
            Next
            Return Nothing
        Catch ex As Exception
            Return MapError(ex)
        End Try
    End Function

    Private Sub RunStatement(s As String, vars As Dictionary(Of String, Object), results As List(Of Object))
        If s.Length = 0 Then Return
        Dim m = Regex.Match(s, "^set\s+(fmtonly|no_browsetable)\s+(on|off)\b\s*(.*)$", RX)
        If m.Success Then
            Dim onOff = m.Groups(2).Value.ToLowerInvariant() = "on"
            If m.Groups(1).Value.ToLowerInvariant() = "fmtonly" Then FmtOnly = onOff Else Browse = onOff
            RunStatement(m.Groups(3).Value.Trim(), vars, results)
            Return
        End If
        ' set @x = expr / select @x = expr: a variable (or output parameter) gets the value.
        m = Regex.Match(s, "^(?:set|select)\s+(@\w+)\s*=\s*(.*)$", RX)
        If m.Success Then
            If FmtOnly Then Return
            Dim rs = Query("select " & Rewrite(m.Groups(2).Value), vars)
            vars(m.Groups(1).Value) = If(rs.Rows.Count > 0, rs.Rows(rs.Rows.Count - 1)(0), DBNull.Value)
            Return
        End If
        ' Options such as NOCOUNT are accepted and ignored, so row counts are still reported after
        ' SET NOCOUNT ON, where SQL Server would leave them out.
        If Regex.IsMatch(s, "^set\s", RX) Then Return ' other session options
        m = Regex.Match(s, "^declare\s+(@\w+)", RX)
        If m.Success Then
            If Not vars.ContainsKey(m.Groups(1).Value) Then vars(m.Groups(1).Value) = DBNull.Value
            Return
        End If
        If Regex.IsMatch(s, "^begin\s+tran", RX) Then BeginTran() : Return
        If Regex.IsMatch(s, "^commit(\s+tran\w*)?$", RX) Then CommitTran() : Return
        If Regex.IsMatch(s, "^rollback(\s+tran\w*)?$", RX) Then RollbackTran() : Return
        If Regex.IsMatch(s, "^create\s+table\b", RX) Then
            If Not FmtOnly Then CreateTable(Con, s, Nothing)
            Return
        End If
        If Regex.IsMatch(s, "^create\s+(unique\s+)?((non)?clustered\s+)?index\b", RX) Then
            If Not FmtOnly Then CreateIndex(Con, s)
            Return
        End If
        m = Regex.Match(s, "^truncate\s+table\s+(.+)$", RX)
        ' The DELETE this becomes fires the change triggers and keeps the AUTOINCREMENT counter,
        ' so identity values do not restart. SQL Server's TRUNCATE TABLE fires no DELETE triggers
        ' and resets the identity seed.
        If m.Success Then s = "delete from " & m.Groups(1).Value

        Dim sqlText = Rewrite(s)
        Dim isQuery = Regex.IsMatch(sqlText, "^\s*(select|with)\b", RX)
        If FmtOnly AndAlso Not isQuery Then Return
        Using cmd = MakeCommand(sqlText, vars)
            Using r = cmd.ExecuteReader()
                If r.FieldCount > 0 Then
                    results.Add(ReadResultSet(r, Browse, FmtOnly))
                ElseIf Regex.IsMatch(sqlText, "^\s*(insert|update|delete)\b", RX) Then
                    results.Add(r.RecordsAffected)
                End If
            End Using
        End Using
    End Sub

    Private Function Query(sql As String, vars As Dictionary(Of String, Object)) As ResultSet
        Using cmd = MakeCommand(sql, vars)
            Using r = cmd.ExecuteReader()
                Return ReadResultSet(r, False, False)
            End Using
        End Using
    End Function

    Private Function MakeCommand(sqlText As String, vars As Dictionary(Of String, Object)) As SqliteCommand
        Dim cmd = Con.CreateCommand()
        cmd.CommandText = sqlText
        For Each name In ParamNames(sqlText)
            If Not vars.ContainsKey(name) Then Throw New TdsError(137, 15, "Must declare the scalar variable """ & name & """.")
            cmd.Parameters.Add(New SqliteParameter(name, ToSqlite(vars(name))))
        Next
        Return cmd
    End Function

    Public Shared Function DateText(d As DateTime) As String
        d = New DateTime(((d.Ticks + 5000) \ 10000) * 10000) ' nearest millisecond (datetime values come back in 1/300 s)
        Return d.ToString(If(d.Millisecond = 0, "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm:ss.fff"), CultureInfo.InvariantCulture)
    End Function

    Private Shared Function ToSqlite(v As Object) As Object
        If TdsType.IsNull(v) Then Return DBNull.Value
        If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
        If TypeOf v Is Byte OrElse TypeOf v Is Short OrElse TypeOf v Is Integer OrElse TypeOf v Is Long Then Return Convert.ToInt64(v)
        If TypeOf v Is Single OrElse TypeOf v Is Double OrElse TypeOf v Is Decimal Then Return Convert.ToDouble(v)
        If TypeOf v Is DateTime Then Return DateText(CType(v, DateTime))
        If TypeOf v Is String OrElse TypeOf v Is Byte() Then Return v
        Return Convert.ToString(v, CultureInfo.InvariantCulture)
    End Function

    Private Function ReadResultSet(r As SqliteDataReader, browse_ As Boolean, fmtOnly_ As Boolean) As ResultSet
        Dim rs As New ResultSet With {.Browse = browse_}
        Dim n = r.FieldCount
        Dim schema = r.GetSchemaTable()
        If Not fmtOnly_ Then
            While r.Read()
                Dim values(n - 1) As Object
                For i As Integer = 0 To n - 1
                    values(i) = r.GetValue(i)
                Next
                rs.Rows.Add(values)
            End While
        End If
        Dim keys As New Dictionary(Of String, Dictionary(Of String, String))(StringComparer.OrdinalIgnoreCase)
        For i As Integer = 0 To n - 1
            Dim sr = schema.Rows(i)
            Dim c As New ColInfo
            c.Name = r.GetName(i)
            c.BaseTable = If(IsDBNull(sr("BaseTableName")), "", CStr(sr("BaseTableName")))
            c.BaseColumn = If(IsDBNull(sr("BaseColumnName")), "", CStr(sr("BaseColumnName")))
            If c.BaseTable <> "" Then
                ' Key = the table's primary key (as SQL Server's browse mode gives); an identity column
                ' is the INTEGER PRIMARY KEY made from an IDENTITY column.
                If Not keys.ContainsKey(c.BaseTable) Then keys(c.BaseTable) = PrimaryKey(c.BaseTable)
                Dim pk = keys(c.BaseTable)
                c.IsKey = pk.ContainsKey(c.BaseColumn)
                c.Identity = c.IsKey AndAlso pk(c.BaseColumn).Equals("integer", StringComparison.OrdinalIgnoreCase)
            End If
            c.Type = TypeFor(r.GetDataTypeName(i), rs.Rows, i)
            rs.Columns.Add(c)
        Next
        Return rs
    End Function

    ''' <summary>Primary key columns of a table with their declared types.</summary>
    Private Function PrimaryKey(table As String) As Dictionary(Of String, String)
        Dim pk As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Using cmd = Con.CreateCommand()
            cmd.CommandText = "PRAGMA table_info([" & table & "])"
            Using r = cmd.ExecuteReader()
                While r.Read()
                    If Convert.ToInt64(r("pk")) > 0 Then pk(CStr(r("name"))) = CStr(r("type"))
                End While
            End Using
        End Using
        Return pk
    End Function

    ''' <summary>TDS type of a result column from its declared SQLite type, or from its values when it
    ''' is an expression.</summary>
    Private Shared Function TypeFor(declared As String, rows As List(Of Object()), i As Integer) As TdsType
        Dim d = If(declared, "").ToLowerInvariant().Trim()
        Dim baseName = d
        Dim args() As String = {}
        Dim p = d.IndexOf("("c)
        If p >= 0 Then
            baseName = d.Substring(0, p).Trim()
            args = d.Substring(p + 1).TrimEnd(")"c).Split(","c)
        End If
        Dim size1 As Integer = -1, size2 As Integer = 0
        If args.Length > 0 Then Integer.TryParse(args(0).Trim(), size1)
        If args.Length > 1 Then Integer.TryParse(args(1).Trim(), size2)
        Dim t As TdsType
        Select Case baseName
            Case "int", "integer", "int4", "mediumint" : t = New TdsType(TdsType.INTN, 4)
            Case "bigint", "int8" : t = New TdsType(TdsType.INTN, 8)
            Case "smallint" : t = New TdsType(TdsType.INTN, 2)
            Case "tinyint" : t = New TdsType(TdsType.INTN, 1)
            Case "bit", "bool", "boolean" : t = New TdsType(TdsType.BITN, 1)
            Case "float", "double", "double precision" : t = New TdsType(TdsType.FLTN, 8)
            Case "real" : t = New TdsType(TdsType.FLTN, 4)
            Case "decimal", "numeric" : t = New TdsType(TdsType.DECIMALN, 17, CByte(If(size1 > 0, size1, 18)), CByte(size2))
            ' money and smallmoney go out as decimal(19,4) and decimal(10,4), not as SQL Server's
            ' money types.
            Case "money" : t = New TdsType(TdsType.DECIMALN, 17, 19, 4)
            Case "smallmoney" : t = New TdsType(TdsType.DECIMALN, 17, 10, 4)
            ' All date and time types go out as the 8-byte datetime type, so date, datetime2 and
            ' smalldatetime columns reach the client as datetime.
            Case "datetime", "datetime2", "smalldatetime", "date", "timestamp" : t = New TdsType(TdsType.DATETIMN, 8)
            Case "varbinary", "binary", "image", "blob" : t = New TdsType(TdsType.BIGVARBIN, If(size1 > 0 AndAlso size1 <= 8000, size1, TdsType.PLP))
            Case "text", "ntext", "xml" : t = New TdsType(TdsType.NVARCHAR, TdsType.PLP)
            Case "" : t = TypeFromValues(rows, i)
            ' char and varchar columns also go out as nvarchar here. SQL Server would send them as
            ' non-Unicode types.
            Case Else : t = New TdsType(TdsType.NVARCHAR, If(size1 > 0 AndAlso size1 <= 4000, size1 * 2, If(size1 = -1 AndAlso p < 0, 8000, TdsType.PLP)))
        End Select
        ' SQLite does not enforce lengths: a longer value turns the column into a "max" one.
        If (t.Code = TdsType.NVARCHAR OrElse t.Code = TdsType.BIGVARBIN) AndAlso t.Size <> TdsType.PLP Then
            For Each row In rows
                Dim v = row(i)
                If TdsType.IsNull(v) Then Continue For
                Dim length = If(t.Code = TdsType.NVARCHAR, TdsType.ToText(v).Length * 2, If(TypeOf v Is Byte(), CType(v, Byte()).Length, TdsType.ToText(v).Length))
                If length > t.Size Then t.Size = TdsType.PLP : Exit For
            Next
        End If
        Return t
    End Function

    ''' <summary>
    ''' An expression column's type is guessed from the values it returned, where SQL Server reports
    ''' the expression's own type. With no non-null values, as under FMTONLY, the column is int.
    ''' </summary>
    Private Shared Function TypeFromValues(rows As List(Of Object()), i As Integer) As TdsType
        Dim hasText = False, hasBytes = False, hasReal = False, hasLong = False, hasInt = False, hasDate = False, hasBool = False
        For Each row In rows
            Dim v = row(i)
            If TdsType.IsNull(v) Then Continue For
            If TypeOf v Is String Then
                hasText = True
            ElseIf TypeOf v Is Byte() Then
                hasBytes = True
            ElseIf TypeOf v Is Double OrElse TypeOf v Is Single OrElse TypeOf v Is Decimal Then
                hasReal = True
            ElseIf TypeOf v Is DateTime Then
                hasDate = True
            ElseIf TypeOf v Is Boolean Then
                hasBool = True
            Else
                Dim n = Convert.ToInt64(v)
                If n > Integer.MaxValue OrElse n < Integer.MinValue Then hasLong = True Else hasInt = True
            End If
        Next
        If hasText Then Return New TdsType(TdsType.NVARCHAR, 8000)
        If hasBytes Then Return New TdsType(TdsType.BIGVARBIN, TdsType.PLP)
        If hasReal Then Return New TdsType(TdsType.FLTN, 8)
        If hasLong Then Return New TdsType(TdsType.INTN, 8)
        If hasInt Then Return New TdsType(TdsType.INTN, 4)
        If hasDate Then Return New TdsType(TdsType.DATETIMN, 8)
        If hasBool Then Return New TdsType(TdsType.BITN, 1)
        Return New TdsType(TdsType.INTN, 4)
    End Function

    ''' <summary>
    ''' Only a few SQLite messages map to the SQL Server numbers 208, 207, 2601, 515 and 102. Any
    ''' other error comes out as 50000 with SQLite's own text instead of SQL Server's own number.
    ''' </summary>
    Public Shared Function MapError(ex As Exception) As TdsError
        If TypeOf ex Is TdsError Then Return DirectCast(ex, TdsError)
        Dim msg = ex.Message
        Dim m = Regex.Match(msg, "no such table: (\S+)")
        If m.Success Then Return New TdsError(208, 16, "Invalid object name '" & m.Groups(1).Value & "'.")
        m = Regex.Match(msg, "no such column: (\S+)")
        If m.Success Then Return New TdsError(207, 16, "Invalid column name '" & m.Groups(1).Value & "'.")
        m = Regex.Match(msg, "UNIQUE constraint failed: ([\w.]+)")
        If m.Success Then
            Dim table = m.Groups(1).Value.Split("."c)(0)
            Return New TdsError(2601, 14, "Cannot insert duplicate key row in object 'dbo." & table & "' with unique index '" & m.Groups(1).Value & "'.")
        End If
        m = Regex.Match(msg, "NOT NULL constraint failed: (\w+)\.(\w+)")
        If m.Success Then Return New TdsError(515, 16, "Cannot insert the value NULL into column '" & m.Groups(2).Value & "', table '" & m.Groups(1).Value & "'; column does not allow nulls. INSERT fails.")
        m = Regex.Match(msg, "near ""([^""]*)"": syntax error")
        If m.Success Then Return New TdsError(102, 15, "Incorrect syntax near '" & m.Groups(1).Value & "'.")
        If msg.Contains("syntax error") OrElse msg.Contains("incomplete input") Then Return New TdsError(102, 15, "Incorrect syntax near the end of the statement.")
        Return New TdsError(50000, 16, msg.Replace(vbLf, " "))
    End Function

#End Region

#Region "T-SQL to SQLite"

    ''' <summary>Index just past a quoted part ('...', "...", [...]) that starts at i.</summary>
    Private Shared Function SkipQuoted(s As String, i As Integer) As Integer
        Dim close As Char = If(s(i) = "["c, "]"c, s(i))
        i += 1
        While i < s.Length
            If s(i) = close Then
                If i + 1 < s.Length AndAlso s(i + 1) = close Then
                    i += 2
                    Continue While
                End If
                Return i + 1
            End If
            i += 1
        End While
        Return i
    End Function

    ''' <summary>Splits a batch at ";" and before "set @x =" / "select @x =" / "SET FMTONLY" that follow
    ''' a statement without a ";" (as in "insert ... values (...) set @newcode=@@identity").</summary>
    Public Shared Function SplitStatements(sql As String) As List(Of String)
        Dim list As New List(Of String)
        Dim start = 0, depth = 0, i = 0
        While i < sql.Length
            Dim ch = sql(i)
            If ch = "'"c OrElse ch = """"c OrElse ch = "["c Then
                i = SkipQuoted(sql, i)
                Continue While
            End If
            If ch = "-"c AndAlso i + 1 < sql.Length AndAlso sql(i + 1) = "-"c Then
                Dim eol = sql.IndexOf(vbLf, i)
                i = If(eol < 0, sql.Length, eol)
                Continue While
            End If
            If ch = "/"c AndAlso i + 1 < sql.Length AndAlso sql(i + 1) = "*"c Then
                Dim e = sql.IndexOf("*/", i + 2)
                i = If(e < 0, sql.Length, e + 2)
                Continue While
            End If
            If ch = "("c Then depth += 1
            If ch = ")"c Then depth -= 1
            If depth = 0 Then
                If ch = ";"c Then
                    list.Add(sql.Substring(start, i - start))
                    start = i + 1
                ElseIf (ch = "s"c OrElse ch = "S"c) AndAlso sql.Substring(start, i - start).Trim() <> "" AndAlso
                       Not (Char.IsLetterOrDigit(sql(i - 1)) OrElse sql(i - 1) = "_"c OrElse sql(i - 1) = "@"c) AndAlso
                       Regex.IsMatch(sql.Substring(i), "^((set|select)\s+@\w+\s*=|set\s+(fmtonly|no_browsetable)\s)", RegexOptions.IgnoreCase) Then
                    list.Add(sql.Substring(start, i - start))
                    start = i
                End If
            End If
            i += 1
        End While
        list.Add(sql.Substring(start))
        Return list
    End Function

    ''' <summary>The @names a statement uses (outside quotes), as written.</summary>
    Private Shared Function ParamNames(sql As String) As List(Of String)
        Dim names As New List(Of String)
        Dim i = 0
        While i < sql.Length
            Dim ch = sql(i)
            If ch = "'"c OrElse ch = """"c OrElse ch = "["c Then
                i = SkipQuoted(sql, i)
                Continue While
            End If
            If ch = "@"c Then
                Dim j = i + 1
                While j < sql.Length AndAlso (Char.IsLetterOrDigit(sql(j)) OrElse sql(j) = "_"c OrElse sql(j) = "@"c)
                    j += 1
                End While
                Dim name = sql.Substring(i, j - i)
                If Not name.StartsWith("@@") AndAlso name.Length > 1 AndAlso Not names.Contains(name) Then names.Add(name)
                i = j
                Continue While
            End If
            i += 1
        End While
        Return names
    End Function

    Private Shared Function Rewrite(s As String) As String
        s = Regex.Replace(s, "\[dbo\]\.|\bdbo\.", "", RegexOptions.IgnoreCase)
        ' Both names become last_insert_rowid(), so the difference SQL Server keeps between
        ' @@IDENTITY and SCOPE_IDENTITY() across scopes is not kept.
        s = Regex.Replace(s, "@@identity\b|\bscope_identity\s*\(\s*\)", "last_insert_rowid()", RegexOptions.IgnoreCase)
        s = Regex.Replace(s, "(?<![\w'])N'", "'")
        Return RewriteTop(s)
    End Function

    ''' <summary>"select [distinct] top n ..." becomes "select [distinct] ... limit n" at the end of that
    ''' select (the end of the statement, or its closing bracket when it is a subquery).</summary>
    Private Shared Function RewriteTop(s As String) As String
        Do
            ' Only a literal number is rewritten. TOP with a variable, PERCENT or WITH TIES is
            ' left as it is.
            Dim m = Regex.Match(s, "\bselect\s+(distinct\s+)?top\s*\(?\s*(\d+)\s*\)?\s", RegexOptions.IgnoreCase)
            If Not m.Success Then Return s
            Dim depth = 0
            Dim i = m.Index + m.Length
            Dim endPos = s.Length
            While i < s.Length
                Dim ch = s(i)
                If ch = "'"c OrElse ch = """"c OrElse ch = "["c Then
                    i = SkipQuoted(s, i)
                    Continue While
                End If
                If ch = "("c Then depth += 1
                If ch = ")"c Then
                    If depth = 0 Then endPos = i : Exit While
                    depth -= 1
                End If
                i += 1
            End While
            Dim body = s.Substring(m.Index + m.Length, endPos - m.Index - m.Length).TrimEnd()
            s = s.Substring(0, m.Index) & "select " & m.Groups(1).Value & body & " limit " & m.Groups(2).Value & " " & s.Substring(endPos)
        Loop
    End Function

#End Region

#Region "Stored procedure DifferentialCache"

    ''' <summary>DifferentialCache @tablename, @getallrows, @lastkey, @servertime OUTPUT: result set 0 is
    ''' all rows (or the rows changed since @lastkey), result set 1 the serials deleted since then;
    ''' @servertime is the newest change key.</summary>
    Public Function ExecuteProc(name As String, vars As Dictionary(Of String, Object), results As List(Of Object)) As TdsError
        Try
            Dim proc = LastNamePart(name)
            ' Any other name fails with error 2812, the error SQL Server gives for a procedure
            ' that does not exist.
            If Not proc.Equals("DifferentialCache", StringComparison.OrdinalIgnoreCase) Then
                Throw New TdsError(2812, 16, "Could not find stored procedure '" & proc & "'.")
            End If
            Dim table = LastNamePart(CStr(vars("@tablename")))
            Dim getAll = vars.ContainsKey("@getallrows") AndAlso Not TdsType.IsNull(vars("@getallrows")) AndAlso Convert.ToInt64(vars("@getallrows")) <> 0
            Dim lastKey As Long = 0
            If vars.ContainsKey("@lastkey") AndAlso Not TdsType.IsNull(vars("@lastkey")) Then lastKey = Convert.ToInt64(vars("@lastkey"))

            Dim keyColumn As String = Nothing
            Dim found = False
            Using cmd = Con.CreateCommand()
                cmd.CommandText = "PRAGMA table_info([" & table & "])"
                Using r = cmd.ExecuteReader()
                    While r.Read()
                        found = True
                        If Convert.ToInt64(r("pk")) = 1 Then keyColumn = CStr(r("name"))
                    End While
                End Using
            End Using
            If Not found Then Throw New TdsError(208, 16, "Invalid object name '" & table & "'.")

            Dim p As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {{"@t", table}, {"@k", lastKey}}
            vars("@servertime") = Query("select ifnull(max(ChangeKey), 0) from __DiffChanges", p).Rows(0)(0)
            Dim changed = "select * from [" & table & "]"
            If Not getAll AndAlso keyColumn IsNot Nothing Then
                changed &= " where [" & keyColumn & "] in (select Serial from __DiffChanges where TableName = @t collate nocase and Deleted = 0 and ChangeKey > @k)"
            End If
            results.Add(Query(changed, p))
            results.Add(Query("select Serial as serial from __DiffChanges where TableName = @t collate nocase and Deleted = 1 and ChangeKey > @k" & If(getAll, " and 0 = 1", ""), p))
            Return Nothing
        Catch ex As Exception
            Return MapError(ex)
        End Try
    End Function

#End Region

#Region "Schema scripts"

    ''' <summary>Last part of a (multi-part) name without brackets: "[dbo].[T]" gives "T".</summary>
    Private Shared Function LastNamePart(name As String) As String
        Dim parts = Regex.Matches(name, "\[([^\]]*)\]|""([^""]*)""|([^.\s\[\]""]+)")
        Dim last = parts(parts.Count - 1)
        For g As Integer = 1 To 3
            If last.Groups(g).Success Then Return last.Groups(g).Value
        Next
        Return name
    End Function

    Private Const NamePattern As String = "((?:\[[^\]]+\]|[\w#]+)(?:\s*\.\s*(?:\[[^\]]+\]|\w+))*)"

    ''' <summary>Applies the CREATE TABLE, CREATE INDEX and ALTER TABLE ... DEFAULT ... FOR statements of a
    ''' T-SQL script.</summary>
    Public Shared Sub RunScript(script As String)
        Dim statements As New List(Of String)
        For Each piece In Regex.Split(script, "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
            Dim ms = Regex.Matches(piece, "\b(create\s+table|create\s+(?:unique\s+)?(?:(?:non)?clustered\s+)?index|alter\s+table)\b", RegexOptions.IgnoreCase)
            For k As Integer = 0 To ms.Count - 1
                Dim stop_ = If(k + 1 < ms.Count, ms(k + 1).Index, piece.Length)
                statements.Add(piece.Substring(ms(k).Index, stop_ - ms(k).Index).Trim().TrimEnd(";"c))
            Next
        Next
        ' Defaults given afterwards with ALTER TABLE go into the column definitions.
        Dim defaults As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each s In statements
            Dim m = Regex.Match(s, "^alter\s+table\s+" & NamePattern & "\s+(?:with\s+\w+\s+)?add\s+(?:constraint\s+(?:\[[^\]]+\]|\w+)\s+)?default\s*", RX)
            If Not m.Success Then Continue For
            Dim pos = m.Index + m.Length
            Dim expr = TakeExpression(s, pos)
            Dim f = Regex.Match(s.Substring(pos + expr.Length), "^\s*for\s+(\[[^\]]+\]|\w+)", RX)
            If f.Success Then defaults(LastNamePart(m.Groups(1).Value) & "." & LastNamePart(f.Groups(1).Value)) = expr
        Next
        Using c = OpenConnection()
            For Each s In statements
                If Regex.IsMatch(s, "^create\s+table", RX) Then CreateTable(c, s, defaults)
            Next
            For Each s In statements
                If Regex.IsMatch(s, "^create\s+(unique\s+)?((non)?clustered\s+)?index", RX) Then CreateIndex(c, s)
            Next
        End Using
    End Sub

    ''' <summary>The expression starting at pos: a bracketed group, a quoted string or one word.</summary>
    Private Shared Function TakeExpression(s As String, pos As Integer) As String
        If pos >= s.Length Then Return ""
        If s(pos) = "("c Then
            Dim depth = 0, i = pos
            While i < s.Length
                If s(i) = "'"c Then i = SkipQuoted(s, i) : Continue While
                If s(i) = "("c Then depth += 1
                If s(i) = ")"c Then
                    depth -= 1
                    If depth = 0 Then Return s.Substring(pos, i - pos + 1)
                End If
                i += 1
            End While
            Return s.Substring(pos)
        End If
        If s(pos) = "'"c Then Return s.Substring(pos, SkipQuoted(s, pos) - pos)
        Dim m = Regex.Match(s.Substring(pos), "^N?'[^']*'|^[^\s,]+")
        Return m.Value
    End Function

    Private Shared Function SplitTopLevel(body As String) As List(Of String)
        Dim items As New List(Of String)
        Dim depth = 0, start = 0, i = 0
        While i < body.Length
            Dim ch = body(i)
            If ch = "'"c OrElse ch = "["c OrElse ch = """"c Then i = SkipQuoted(body, i) : Continue While
            If ch = "("c Then depth += 1
            If ch = ")"c Then depth -= 1
            If ch = ","c AndAlso depth = 0 Then items.Add(body.Substring(start, i - start)) : start = i + 1
            i += 1
        End While
        items.Add(body.Substring(start))
        Return items
    End Function

    Private Shared Function ColumnList(text As String) As String
        Dim cols As New List(Of String)
        For Each part In text.Split(","c)
            If part.Trim() = "" Then Continue For
            cols.Add("[" & LastNamePart(Regex.Replace(part.Trim(), "\s+(asc|desc)$", "", RegexOptions.IgnoreCase)) & "]")
        Next
        Return String.Join(", ", cols)
    End Function

    Private Shared Function ConvertDefault(expr As String) As String
        expr = Regex.Replace(expr, "\bgetdate\s*\(\s*\)|\bsysdatetime\s*\(\s*\)|\bcurrent_timestamp\b", "datetime('now','localtime')", RegexOptions.IgnoreCase)
        expr = Regex.Replace(expr, "\bnewid\s*\(\s*\)", "lower(hex(randomblob(16)))", RegexOptions.IgnoreCase)
        Return Regex.Replace(expr, "(?<![\w'])N'", "'")
    End Function

    ''' <summary>Creates the SQLite table for a T-SQL CREATE TABLE (IF NOT EXISTS). An IDENTITY column
    ''' becomes INTEGER PRIMARY KEY AUTOINCREMENT, and triggers record its changes for DifferentialCache.</summary>
    Private Shared Sub CreateTable(c As SqliteConnection, stmt As String, defaults As Dictionary(Of String, String))
        Dim m = Regex.Match(stmt, "create\s+table\s+" & NamePattern & "\s*\(", RX)
        If Not m.Success Then Throw New TdsError(102, 15, "Incorrect syntax near 'table'.")
        Dim table = LastNamePart(m.Groups(1).Value)
        Dim open = m.Index + m.Length - 1
        Dim body = TakeExpression(stmt, open)
        body = body.Substring(1, body.Length - 2)
        Dim identity As String = Nothing
        Dim defs As New List(Of String)
        For Each item In SplitTopLevel(body)
            Dim it = item.Trim()
            If it = "" Then Continue For
            Dim cm = Regex.Match(it, "^(?:constraint\s+(?:\[[^\]]+\]|\w+)\s+)?(primary\s+key|unique|foreign\s+key|check)\b(.*)$", RX)
            If cm.Success Then
                Dim kind = cm.Groups(1).Value.ToLowerInvariant()
                ' Only PRIMARY KEY and UNIQUE constraints are carried over. FOREIGN KEY and CHECK
                ' constraints are dropped, so nothing enforces them as SQL Server would.
                If kind.StartsWith("primary") OrElse kind = "unique" Then
                    Dim cols = ColumnList(Regex.Match(cm.Groups(2).Value, "\(([^)]*)\)").Groups(1).Value)
                    If kind.StartsWith("primary") AndAlso identity IsNot Nothing AndAlso cols.Equals("[" & identity & "]", StringComparison.OrdinalIgnoreCase) Then Continue For
                    defs.Add(If(kind = "unique", "UNIQUE (", "PRIMARY KEY (") & cols & ")")
                End If
                Continue For
            End If
            Dim colM = Regex.Match(it, "^(\[[^\]]+\]|""[^""]+""|\w+)\s+(\[[^\]]+\]|\w+)(?:\s*\(([^)]*)\))?(.*)$", RX)
            Dim col = LastNamePart(colM.Groups(1).Value)
            Dim typ = LastNamePart(colM.Groups(2).Value).ToLowerInvariant()
            Dim args = colM.Groups(3).Value.Trim().ToLowerInvariant()
            Dim rest = colM.Groups(4).Value
            ' The seed and increment of IDENTITY(seed, increment) are not used, so values start at
            ' 1 and step by 1. The column also becomes the primary key even when the T-SQL table
            ' declared none.
            If Regex.IsMatch(rest, "\bidentity\b", RegexOptions.IgnoreCase) Then
                identity = col
                defs.Add("[" & col & "] INTEGER PRIMARY KEY AUTOINCREMENT")
                Continue For
            End If
            Dim d As New StringBuilder("[" & col & "] " & typ)
            If args <> "" Then d.Append("(" & If(args = "max", "-1", args) & ")")
            If Regex.IsMatch(rest, "\bnot\s+null\b", RegexOptions.IgnoreCase) Then d.Append(" NOT NULL")
            If Regex.IsMatch(rest, "\bprimary\s+key\b", RegexOptions.IgnoreCase) Then
                d.Append(" PRIMARY KEY")
            ElseIf Regex.IsMatch(rest, "\bunique\b", RegexOptions.IgnoreCase) Then
                d.Append(" UNIQUE")
            End If
            Dim def As String = Nothing
            Dim dm = Regex.Match(rest, "\bdefault\b\s*", RegexOptions.IgnoreCase)
            If dm.Success Then def = TakeExpression(rest, dm.Index + dm.Length)
            If defaults IsNot Nothing AndAlso defaults.ContainsKey(table & "." & col) Then def = defaults(table & "." & col)
            If Not String.IsNullOrEmpty(def) Then d.Append(" DEFAULT (" & ConvertDefault(def) & ")")
            defs.Add(d.ToString())
        Next
        ' An existing table is kept unchanged, where SQL Server's CREATE TABLE fails when the name
        ' is already taken.
        Exec(c, "CREATE TABLE IF NOT EXISTS [" & table & "] (" & String.Join(", ", defs) & ")")
        If identity IsNot Nothing Then
            For Each ev In {"INSERT", "UPDATE", "DELETE"}
                Dim rowRef = If(ev = "DELETE", "old", "new")
                Exec(c, "CREATE TRIGGER IF NOT EXISTS [__diff_" & table & "_" & ev & "] AFTER " & ev & " ON [" & table & "] BEGIN " &
                        "DELETE FROM __DiffChanges WHERE TableName = '" & table & "' AND Serial = " & rowRef & ".[" & identity & "]; " &
                        "INSERT INTO __DiffChanges (TableName, Serial, Deleted) VALUES ('" & table & "', " & rowRef & ".[" & identity & "], " & If(ev = "DELETE", "1", "0") & "); END")
            Next
        End If
    End Sub

    Private Shared Sub CreateIndex(c As SqliteConnection, stmt As String)
        Dim m = Regex.Match(stmt, "^\s*create\s+(unique\s+)?(?:(?:non)?clustered\s+)?index\s+(\[[^\]]+\]|\w+)\s+on\s+" & NamePattern & "\s*\(([^)]*)\)", RX)
        If Not m.Success Then Throw New TdsError(102, 15, "Incorrect syntax near 'index'.")
        ' SQLite index names are shared by the whole database, while in SQL Server they are per
        ' table, so a second table's index with the same name is skipped by IF NOT EXISTS.
        ' CLUSTERED, INCLUDE and WHERE parts are dropped.
        Exec(c, "CREATE " & If(m.Groups(1).Success, "UNIQUE ", "") & "INDEX IF NOT EXISTS [" & LastNamePart(m.Groups(2).Value) & "] ON [" &
                LastNamePart(m.Groups(3).Value) & "] (" & ColumnList(m.Groups(4).Value) & ")")
    End Sub

#End Region
End Class

#Region "SQL functions"

''' <summary>CONTAINS(column, search): words joined by And / Or, phrases in quotes with near between
''' their words; a word matches as a whole word, case-insensitively.</summary>
<SqliteFunction(Name:="contains", Arguments:=2, FuncType:=FunctionType.Scalar)>
Public Class ContainsFunction
    Inherits SqliteFunction

    Public Overrides Function Invoke(args As Object()) As Object
        ' Unlike SQL Server full-text search, no full-text index is needed, NEAR only asks that
        ' both words occur anywhere, and there is no stemming. A prefix term such as "abc*" looks
        ' for a literal asterisk.
        If TdsType.IsNull(args(0)) OrElse TdsType.IsNull(args(1)) Then Return 0
        Dim text = TdsType.ToText(args(0))
        For Each orPart In Regex.Split(CStr(args(1)), "\s+or\s+(?=(?:[^""]*""[^""]*"")*[^""]*$)", RegexOptions.IgnoreCase)
            Dim all = True
            For Each andPart In Regex.Split(orPart, "\s+and\s+(?=(?:[^""]*""[^""]*"")*[^""]*$)", RegexOptions.IgnoreCase)
                For Each word In Regex.Split(andPart.Replace("""", " "), "\s+near\s+|\s+", RegexOptions.IgnoreCase)
                    If word = "" Then Continue For
                    If Not Regex.IsMatch(text, "(?<!\w)" & Regex.Escape(word) & "(?!\w)", RegexOptions.IgnoreCase) Then all = False
                Next
            Next
            If all Then Return 1
        Next
        Return 0
    End Function
End Class

<SqliteFunction(Name:="newid", Arguments:=0, FuncType:=FunctionType.Scalar)>
Public Class NewIdFunction
    Inherits SqliteFunction

    Public Overrides Function Invoke(args As Object()) As Object
        ' Returns text rather than a uniqueidentifier value.
        Return Guid.NewGuid().ToString().ToUpperInvariant()
    End Function
End Class

<SqliteFunction(Name:="getdate", Arguments:=0, FuncType:=FunctionType.Scalar)>
Public Class GetDateFunction
    Inherits SqliteFunction

    Public Overrides Function Invoke(args As Object()) As Object
        ' Returns the local time as text to the millisecond, where SQL Server's GETDATE returns a
        ' datetime value.
        Return SqlEngine.DateText(DateTime.Now)
    End Function
End Class

<SqliteFunction(Name:="isnull", Arguments:=2, FuncType:=FunctionType.Scalar)>
Public Class IsNullFunction
    Inherits SqliteFunction

    Public Overrides Function Invoke(args As Object()) As Object
        ' The result keeps the type of whichever argument is returned. SQL Server's ISNULL
        ' converts the replacement to the type of the first argument.
        Return If(TdsType.IsNull(args(0)), args(1), args(0))
    End Function
End Class

#End Region
