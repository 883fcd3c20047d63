' Reads and writes rows of the SharedEmailsSentLogs table. Each row logs one outgoing email:
' sender, recipients, message, optional attachment bytes, attachment text and send status. Single
' rows go through LoadItem, SaveData, DeleteItem and the per-column properties. Sets of rows go
' through GetDataTable, which builds SQL from a column list, Criteria filters, sorting, grouping
' and row-number paging, and which also feeds GetListDataObj and the filter form of
' DeleteSomeItems. The insert, update and delete methods and the column setters take an optional
' SqlTransaction: given one, they borrow its connection and leave opening, committing and rolling
' back to the caller. A one-record cache, DataObj, is shared by LoadItem and the column
' properties.
Option Explicit On

Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports OptionalParameters


''' <summary>
''' Data access for one table; ConStr and LogError come from the base class. Each method opens and
''' closes its own connection or borrows the caller's, so disposing an instance only drops the
''' cached record.
''' </summary>
Public Class SharedEmailsSentLogs_DAO : Inherits ZallevexDAO_Base : Implements IDisposable


    ''' <summary>
    ''' One member per table column, turned into SQL names by GetColumnName. NoColumnName maps to an
    ''' empty name, so a Criteria can write its operation and value with no column name in front of
    ''' them.
    ''' </summary>
    Public Enum EnumColumns
        Serial
        Fromemail
        Toemail
        Scode
        Servernow
        Worker
        Movedate
        Msgtitle
        Msgbody
        Attachment
        Filename
        Sendstatus
        Rawdata
        NoColumnName
    End Enum

    ''' <summary>
    ''' Result of DeleteItem. A variable of this type left at its default holds Error_, the zero
    ''' member.
    ''' </summary>
    Public Enum EnumDeleteSharedEmailsSentLog
        Error_
        Success
    End Enum

    ''' <summary>
    ''' Plain record for one row. Strings start empty and numbers start at zero, so a column that is
    ''' NULL, or that was not selected in GetListDataObj, reads as empty or zero rather than
    ''' Nothing. Servernow then stays Date.MinValue and Attachment stays Nothing.
    ''' </summary>
    Public Class SharedEmailsSentLogInfo
        Public Serial As Integer
        Public Fromemail As String = ""
        Public Toemail As String = ""
        Public Scode As Integer
        Public Servernow As Date    'dbname: servernow, [datetime]
        Public Worker As Integer
        Public Movedate As Integer
        Public Msgtitle As String = ""
        Public Msgbody As String = ""
        Public Attachment() As Byte  'varbinary
        Public Filename As String = ""
        Public Sendstatus As Integer
        Public Rawdata As String = ""
    End Class

    ''' <summary>
    ''' One WHERE condition, consumed by Getfilters. DataType sets what KeyValue must hold: any
    ''' object for Txt (its ToString is bound as a parameter), a List(Of Integer) for ListOfInteger,
    ''' an integer for Int, a RangeInfo for RangeValues, and nothing used for No_DATA. ConditionType
    ''' is the connector written before the condition, and Position adds an opening or closing
    ''' bracket for grouping conditions.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns
        Public DataType As EnumDataType
        Public KeyValue As Object = New Object
        Public Operation As EnumOperation
        Public ConditionType As EnumCondition_And_Or
        Public Position As EnumConditionPosition
        Public ContainsType As EnumCondition_And_Or 'only if operation = contains

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The connector and the contains-search joiner default to And_, and brackets default to
        ''' none, so the four-argument form gives a plain AND condition with no grouping.
        ''' </summary>
        Public Sub New(ByVal Column As EnumColumns, ByVal DataType_ As EnumDataType, ByVal Value As Object, ByVal Operation_ As EnumOperation, Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_, Optional ByVal ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets, Optional ByVal ContainsSearchType As EnumCondition_And_Or = EnumCondition_And_Or.And_)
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
    ''' One ORDER BY entry for GetSortQuery. IsDesc adds desc; without it SQL Server sorts
    ''' ascending.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns
        Public IsDesc As Boolean = False
        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class

    ''' <summary>
    ''' Stored as plain integers in the Sendstatus column.
    ''' AddSharedEmailsSentLogs_WithExceptionHandling and UpdateSentEmailArchiveLog_Status take this
    ''' enum and write its number.
    ''' </summary>
    Public Enum EnumEmailSendStatus
        AttemptToSend = 0
        FailedToSend = 1
        SentSuccessfully = 2
    End Enum


    ''' <summary>
    ''' Single-record cache shared by LoadItem and every column property. LoadItem replaces it when
    ''' asked to, even with Nothing after a failed load. Getters use it only when its Serial
    ''' matches. Setters write into whatever record it holds, or create a blank one when it is
    ''' empty.
    ''' </summary>
    Private DataObj As SharedEmailsSentLogInfo = Nothing 'Optional

    ''' <summary>
    ''' The connection string and database name go to the base class, which provides the ConStr used
    ''' by every query here.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub

    ''' <summary>
    ''' Reads one row by Serial with SELECT * and copies each non-NULL column into a new record. A
    ''' missing row gives a blank record whose Serial stays 0, not Nothing. A database error is
    ''' logged and gives Nothing. When UpdateInternalObj is true, the result becomes the cache,
    ''' blank or Nothing included. Because getters compare the cached Serial with the one requested,
    ''' a blank record from a missing row is not reused for that key.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As SharedEmailsSentLogInfo
        Dim result As New SharedEmailsSentLogInfo
        Using Connect As New SqlConnection(ConStr)
            ' Only the fixed column name from GetColumnName is placed into the text; the key value
            ' is bound as @Serial.
            Using DBCmd As New SqlCommand("select * from [SharedEmailsSentLogs] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", Connect)
                DBCmd.Parameters.AddWithValue("@Serial", Serial)
                Try
                    Connect.Open()
                    Dim reader As SqlDataReader = DBCmd.ExecuteReader()
                    If reader.Read Then
                        ' Serial comes from the argument, not from the row, and is set only when a
                        ' row was found.
                        result.Serial = Serial
                        If Not IsDBNull(reader.Item(GetColumnName(EnumColumns.Fromemail))) Then result.Fromemail = reader.Item(GetColumnName(EnumColumns.Fromemail))
                        If Not IsDBNull(reader.Item(GetColumnName(EnumColumns.Toemail))) Then result.Toemail = reader.Item(GetColumnName(EnumColumns.Toemail))
                        If Not IsDBNull(reader.Item(GetColumnName(EnumColumns.Scode))) Then result.Scode = reader.Item(GetColumnName(EnumColumns.Scode))
                        If Not IsDBNull(reader.Item(GetColumnName(EnumColumns.Servernow))) Then result.Servernow = reader.Item(GetColumnName(EnumColumns.Servernow))
                        If Not IsDBNull(reader.Item(GetColumnName(EnumColumns.Worker))) Then result.Worker = reader.Item(GetColumnName(EnumColumns.Worker))
                        If Not IsDBNull(reader.Item(GetColumnName(EnumColumns.Movedate))) Then result.Movedate = reader.Item(GetColumnName(EnumColumns.Movedate))
                        If Not IsDBNull(reader.Item(GetColumnName(EnumColumns.Msgtitle))) Then result.Msgtitle = reader.Item(GetColumnName(EnumColumns.Msgtitle))
                        If Not IsDBNull(reader.Item(GetColumnName(EnumColumns.Msgbody))) Then result.Msgbody = reader.Item(GetColumnName(EnumColumns.Msgbody))
                        ' For varbinary, SqlClient returns a byte array, which is assigned as it
                        ' is.
                        If Not IsDBNull(reader.Item(GetColumnName(EnumColumns.Attachment))) Then result.Attachment = reader.Item(GetColumnName(EnumColumns.Attachment))
                        If Not IsDBNull(reader.Item(GetColumnName(EnumColumns.Filename))) Then result.Filename = reader.Item(GetColumnName(EnumColumns.Filename))
                        If Not IsDBNull(reader.Item(GetColumnName(EnumColumns.Sendstatus))) Then result.Sendstatus = reader.Item(GetColumnName(EnumColumns.Sendstatus))
                        If Not IsDBNull(reader.Item(GetColumnName(EnumColumns.Rawdata))) Then result.Rawdata = reader.Item(GetColumnName(EnumColumns.Rawdata))
                    End If
                    ' The reader is closed before the connection. If an exception is raised, the
                    ' Using blocks still dispose the command and the connection.
                    reader.Close()
                    reader = Nothing
                    Connect.Close()
                Catch ex As Exception
                    LogError(ex, " :: SharedEmailsSentLogs.LoadItem")
                    result = Nothing
                End Try
            End Using
        End Using
        If UpdateInternalObj Then
            DataObj = result
        End If
        Return result
    End Function

    ''' <summary>
    ''' Inserts when Serial is 0 and otherwise updates the row with that Serial, writing ten
    ''' columns. Servernow and Attachment are in neither statement; the attachment is written
    ''' afterwards through the Attachment property, as AddSharedEmailsSentLogs_WithExceptionHandling
    ''' does. Errors are not raised, even inside a caller's transaction. They come back in the
    ''' SaveResult with code 0, so callers must check its result before they go on.
    ''' </summary>
    Public Function SaveData(ByVal Serial As Integer, ByVal Fromemail As String, ByVal Toemail As String, ByVal Scode As Integer, ByVal Worker As Integer, ByVal Movedate As Integer, ByVal Msgtitle As String, ByVal Msgbody As String, ByVal Filename As String, ByVal Sendstatus As Integer, ByVal Rawdata As String, Optional ByRef DBTrans As SqlTransaction = Nothing) As SaveResult
        Dim SR As New SaveResult
        Dim Connect As SqlConnection = Nothing
        Dim InTrans As Boolean = False
        ' With a caller's transaction, the command runs on that transaction's connection, which
        ' the caller has already opened. This method then never opens, closes or disposes it.
        If IsNothing(DBTrans) Then
            Connect = New SqlConnection(ConStr)
        Else
            Connect = DBTrans.Connection
            InTrans = True
        End If

        Dim SQLStr As StringBuilder = New StringBuilder
        ' Example: SaveData(0, ...) runs the INSERT and reports the new identity. SaveData(42,
        ' ...) runs the UPDATE for row 42 and reports 42 on success; the number of affected rows
        ' is not checked.
        If Serial = 0 Then
            ' @@identity is read in the same batch and passed back through the output parameter
            ' @newcode, which is added below.
            SQLStr.Append("Insert Into SharedEmailsSentLogs ([").Append(GetColumnName(EnumColumns.Fromemail)).Append("],[").Append(GetColumnName(EnumColumns.Toemail)).Append("],[").Append(GetColumnName(EnumColumns.Scode)).Append("],[").Append(GetColumnName(EnumColumns.Worker)).Append("],[").Append(GetColumnName(EnumColumns.Movedate)).Append("],[").Append(GetColumnName(EnumColumns.Msgtitle)).Append("],[").Append(GetColumnName(EnumColumns.Msgbody)).Append("],[").Append(GetColumnName(EnumColumns.Filename)).Append("],[").Append(GetColumnName(EnumColumns.Sendstatus)).Append("],[").Append(GetColumnName(EnumColumns.Rawdata)).Append("]) Values (@Fromemail,@Toemail,@Scode,@Worker,@Movedate,@Msgtitle,@Msgbody,@Filename,@Sendstatus,@Rawdata) set @newcode=@@identity")
        Else
            SQLStr.Append("UPDATE SharedEmailsSentLogs SET [").Append(GetColumnName(EnumColumns.Fromemail)).Append("]= @Fromemail,[").Append(GetColumnName(EnumColumns.Toemail)).Append("]= @Toemail,[").Append(GetColumnName(EnumColumns.Scode)).Append("]= @Scode,[").Append(GetColumnName(EnumColumns.Worker)).Append("]= @Worker,[").Append(GetColumnName(EnumColumns.Movedate)).Append("]= @Movedate,[").Append(GetColumnName(EnumColumns.Msgtitle)).Append("]= @Msgtitle,[").Append(GetColumnName(EnumColumns.Msgbody)).Append("]= @Msgbody,[").Append(GetColumnName(EnumColumns.Filename)).Append("]= @Filename,[").Append(GetColumnName(EnumColumns.Sendstatus)).Append("]= @Sendstatus,[").Append(GetColumnName(EnumColumns.Rawdata)).Append("]= @Rawdata where Serial=@Serial")
        End If

        Using DBCmd As SqlCommand = New SqlCommand(SQLStr.ToString(), Connect)
            SQLStr = Nothing
            DBCmd.CommandType = CommandType.Text
            With DBCmd.Parameters
                ' Each parameter name is '@' plus the column name, so it matches the placeholders
                ' written above. @Serial is bound for both statements; only the UPDATE text refers
                ' to it.
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Fromemail), Fromemail)
                .AddWithValue("@" & GetColumnName(EnumColumns.Toemail), Toemail)
                .AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Worker), Worker)
                .AddWithValue("@" & GetColumnName(EnumColumns.Movedate), Movedate)
                .AddWithValue("@" & GetColumnName(EnumColumns.Msgtitle), Msgtitle)
                .AddWithValue("@" & GetColumnName(EnumColumns.Msgbody), Msgbody)
                .AddWithValue("@" & GetColumnName(EnumColumns.Filename), Filename)
                .AddWithValue("@" & GetColumnName(EnumColumns.Sendstatus), Sendstatus)
                .AddWithValue("@" & GetColumnName(EnumColumns.Rawdata), Rawdata)
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With
            ' A command on a connection that has a pending local transaction must have its
            ' Transaction set, or SqlClient refuses to run it.
            If InTrans Then DBCmd.Transaction = DBTrans

            Try
                If Not InTrans Then Connect.Open()
                DBCmd.ExecuteNonQuery()
                ' The output parameter becomes the new Serial, so the SaveResult carries the key
                ' of the inserted row.
                If Serial = 0 Then Serial = DBCmd.Parameters("@newcode").Value

                If Not InTrans Then
                    Connect.Close()
                End If
                ' Serial here is the new identity after an insert, or the given key after an
                ' update.
                SR.Finish(Serial, Result.Success, "")
            Catch ex As SqlException
                LogError(ex, " ::SharedEmailsSentLogs.SaveData")
                If ex.Number = 2601 Then ' duplicate key: the row was saved before
                    SR.Finish(0, Result.SavedBefore, "")
                Else
                    SR.Finish(0, Result.Error_, "")
                End If
            Catch ex As Exception
                LogError(ex, " ::SharedEmailsSentLogs.SaveData")
                SR.Finish(0, Result.Error_, "")
            Finally
                ' Only a connection this method created is disposed. A borrowed connection stays
                ' open for the rest of the caller's transaction.
                If Not InTrans Then Connect.Dispose()
            End Try

        End Using
        Return SR
    End Function

    ''' <summary>
    ''' Deletes the row with this Serial. Success means the statement ran, not that a row existed.
    ''' Outside a transaction, errors are logged and Error_ is returned. Inside one, the method
    ''' throws instead, and that exception is how DeleteSomeItems and UpdateDataTable learn of the
    ''' failure.
    ''' </summary>
    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteSharedEmailsSentLog
        Dim result As EnumDeleteSharedEmailsSentLog = Nothing
        Dim Connect As SqlConnection = Nothing
        Dim InTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Connect = New SqlConnection(ConStr)
        Else
            Connect = DBTrans.Connection
            InTrans = True
        End If

        Using DBCmd As SqlCommand = New SqlCommand("DELETE FROM SharedEmailsSentLogs WHERE Serial=@Serial", Connect)
            DBCmd.CommandType = CommandType.Text
            With DBCmd.Parameters
                .AddWithValue("@Serial", Serial)
            End With

            Try
                ' The borrowed connection is already open, so only the transaction is attached. A
                ' connection created here is opened instead.
                If InTrans Then
                    DBCmd.Transaction = DBTrans
                Else
                    Connect.Open()
                End If
                DBCmd.ExecuteNonQuery()
                If Not InTrans Then Connect.Close()
                result = EnumDeleteSharedEmailsSentLog.Success

            Catch ex As Exception
                LogError(ex, " ::SharedEmailsSentLogs.DeleteItem")
                If InTrans Then Throw New Exception ' this exception to inform the one who begin the transaction that an error happen and a roleback should be done
                result = EnumDeleteSharedEmailsSentLog.Error_
            Finally
                If Not InTrans Then Connect.Dispose()
            End Try
        End Using
        Return result
    End Function

    ''' <summary>
    ''' Deletes each Serial through DeleteItem inside one transaction, so with its own transaction
    ''' either all the rows go or none do. Without a caller's transaction it opens a connection,
    ''' begins a transaction and commits at the end. Because DBTrans is ByRef, a variable the caller
    ''' passed in is left holding that transaction. An empty list commits nothing and returns True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim result As Boolean = False
        Dim Connect As SqlConnection = Nothing
        Dim InTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Connect = New SqlConnection(ConStr)
        Else
            Connect = DBTrans.Connection
            InTrans = True
        End If
        Try
            If Not InTrans Then
                Connect.Open()
                ' Assigning to DBTrans makes every DeleteItem call below run inside this new
                ' transaction.
                DBTrans = Connect.BeginTransaction
            End If
            ' Each DeleteItem gets the same transaction, so a failed delete reaches the Catch
            ' below as an exception.
            For Each ser As Integer In Serials
                If DeleteItem(ser, DBTrans) <> EnumDeleteSharedEmailsSentLog.Success Then
                    Throw New Exception ' this exception to stop rolling and here the nested try handle it to don't pass it to the above try catch
                End If
            Next
            If Not InTrans Then
                DBTrans.Commit()
                Connect.Close()
            End If
            result = True
        Catch ex As Exception
            LogError(ex, " ::SharedEmailsSentLogs.DeleteSomeItems")
            result = False
            If InTrans Then Throw New Exception ' this exception to inform the one who begin the transaction that an error happen and a roleback should be done
            ' When this method owns the transaction, every delete done so far is rolled back and
            ' the connection is disposed. Inside a caller's transaction the line above has already
            ' thrown.
            If Not IsNothing(DBTrans) Then DBTrans.Rollback()
            Connect.Dispose()
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Finds the Serial of each row matching the filters through GetDataTable, then deletes those
    ''' rows with the list overload. No matching rows give an empty list and True. The select and
    ''' the deletes share a transaction only when the caller supplies one. Otherwise the select runs
    ''' on its own connection before the delete transaction begins.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim result As Boolean = False
        Dim Cols As New List(Of EnumColumns)
        Cols.Add(EnumColumns.Serial)
        Dim Serials As New List(Of Integer)
        ' Only Serial is selected. Without paging, GetDataTable returns a single result table at
        ' index 0.
        For Each row As DataRow In GetDataTable(Cols, Filters, , , , , , DBTrans).Tables(0).Rows
            Serials.Add(row.Item(GetColumnName(EnumColumns.Serial)))
        Next
        If DeleteSomeItems(Serials, DBTrans) Then result = True
        Return result
    End Function

    ''' <summary>
    ''' Builds and runs a SELECT on the table and returns the filled DataSet, with its tables
    ''' renamed d0, d1 and so on. Without paging there is one table. With RowNumber enabled, d0
    ''' holds the page and d1 holds RowsCount, the number of rows that pass the filters. On a
    ''' database error the DataSet comes back empty after logging, except inside a caller's
    ''' transaction, where the method throws.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), _
                Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, _
                Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, _
                Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet

        Dim SQLStr As New StringBuilder
        Dim PList As New List(Of SqlParameter)

        ' Paging is on only when a RangeInfo is given and its Enable is set.
        Dim IsRowNumber As Boolean = False
        If Not IsNothing(RowNumber) Then
            If RowNumber.Enable Then
                IsRowNumber = True
            End If
        End If

        ' A paged query wraps the select in a CTE named tbl so the outer select can filter on
        ' RowNumber. TOP then goes on the outer select instead of the inner one.
        If IsRowNumber Then
            SQLStr.Append("with tbl as (select ")
        Else
            SQLStr.Append("select ")
            If ResultsCount > 0 Then
                SQLStr.Append(" top ").Append(ResultsCount).Append(" ")
            End If
        End If

        ' Each column gets a trailing comma. In the paged form that comma separates the last
        ' column from Row_number(); otherwise it is removed below.
        For Each col As EnumColumns In Cols
            SQLStr.Append(GetColumnName(col)).Append(",")
        Next

        ' ROW_NUMBER needs an ORDER BY inside OVER. The sort list is reused with its leading '
        ' order by ' cut off. RandomResults affects the numbering only when the list has entries.
        If IsRowNumber Then
            SQLStr.Append("Row_number() over ( order by ")
            Dim SortQueriesExist = True
            If Not IsNothing(SortColumns) Then
                If SortColumns.Count > 0 Then
                    ' Example: SortColumns [Servernow desc] gives ' order by [Servernow] desc',
                    ' and the substring leaves '[Servernow] desc' inside OVER.
                    SQLStr.Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                Else
                    SortQueriesExist = False
                End If
            Else
                SortQueriesExist = False
            End If

            If Not SortQueriesExist Then
                ' EnumColumns has a Serial member, so this search finds it and the rows are
                ' numbered by serial.
                Dim ColsNames As String() = [Enum].GetNames(GetType(EnumColumns))
                For i As Integer = 0 To ColsNames.Length - 1
                    If ColsNames(i).ToLower = "serial" Then ' ensure if there is a column name serial >> the results will ordered by it as default
                        SQLStr.Append("serial")
                        SortQueriesExist = True
                        Exit For
                    End If
                Next
                If Not SortQueriesExist Then
                    SQLStr.Append(GetColumnName(Cols(0))) 'when ROW_NUMBER() OVER you need ORDER BY to work and it goes to an exception if you don't give a valid column
                End If
            End If

            SQLStr.Append(") as 'RowNumber'")

        Else

            ' Removes the trailing comma from the column loop; for example, 'select top 5
            ' Serial,Toemail,' becomes 'select top 5 Serial,Toemail'.
            SQLStr.Remove(SQLStr.Length - 1, 1)

        End If

        ' 'Serial<>0' is a fixed first condition, so each condition from Getfilters can begin with
        ' its own ' and ' or ' or ' connector.
        SQLStr.Append(" From [SharedEmailsSentLogs] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
        ' Getfilters returns the condition text and adds to PList the parameters that text refers
        ' to.
        SQLStr.Append(Getfilters(Filters, PList))

        ' GROUP BY uses the bare column names. SQL Server then accepts only selected columns that
        ' are grouped, so Cols should match GroupBy.
        If Not IsNothing(GroupBy) Then
            If GroupBy.Count > 0 Then
                SQLStr.Append(" Group by ")
                For Each col As EnumColumns In GroupBy
                    SQLStr.Append(GetColumnName(col)).Append(",")
                Next
                SQLStr.Remove(SQLStr.Length - 1, 1)
            End If
        End If

        ' An unpaged query ends with ORDER BY; a paged one is already ordered inside OVER.
        If Not IsRowNumber Then
            SQLStr.Append(GetSortQuery(SortColumns, RandomResults))
        Else

            SQLStr.Append(")select ")
            ' This copies the text up to ')select ' before TOP is added. The count query therefore
            ' reuses the same CTE and counts every filtered row, not just one page.
            Dim OverAllCountQuery As String = SQLStr.ToString

            If ResultsCount > 0 Then
                SQLStr.Append(" top ").Append(ResultsCount)
            End If

            SQLStr.Append(" * from tbl")

            ' BETWEEN includes both ends, so FromValue 11 and ToValue 20 return ten rows.
            If RowNumber.Enable Then SQLStr.Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))

            ' Example: Cols {Serial, Toemail}, no filters, RowNumber 11 to 20 and no count or sort
            ' give 'with tbl as (select Serial,Toemail,Row_number() over ( order by serial) as
            ' 'RowNumber' From [SharedEmailsSentLogs] where Serial<>0 )select * from tbl where
            ' RowNumber between 11 and 20;', followed by the same CTE text ending in 'select
            ' count(*) as RowsCount from tbl'.
            SQLStr.Append(";").Append(OverAllCountQuery).Append(" count(*) as RowsCount from tbl")
            OverAllCountQuery = Nothing

        End If


        Dim ds As New DataSet("D")

        Dim Connect As SqlConnection = Nothing
        ' With a caller's transaction, the query runs on that transaction's connection and is
        ' attached to the transaction below, as SqlClient requires.
        If IsNothing(DBTrans) Then
            Connect = New SqlConnection(ConStr)
        Else
            Connect = DBTrans.Connection
        End If

        Using DBCmd As New SqlCommand(SQLStr.ToString(), Connect)
            SQLStr = Nothing
            ' The parameters built by Getfilters are moved onto this command, and the list is then
            ' emptied.
            If PList.Count > 0 Then
                For Each prm As SqlParameter In PList
                    DBCmd.Parameters.Add(prm)
                Next
                PList.Clear()
            End If
            PList = Nothing

            If Not IsNothing(DBTrans) Then DBCmd.Transaction = DBTrans

            Using da As New SqlDataAdapter(DBCmd)
                Try
                    ' Fill opens a closed connection itself and closes it afterwards, so a
                    ' connection created here needs no explicit Open, and a borrowed open
                    ' connection is left open. Each result set of the batch becomes one table.
                    da.Fill(ds)
                    ' Fill names the tables Table, Table1 and so on; they are renamed d0, d1.
                    For i As Integer = 0 To ds.Tables.Count - 1
                        ds.Tables(i).TableName = "d" & i
                    Next
                Catch ex As Exception
                    LogError(ex, " ::SharedEmailsSentLogs.GetDataTable")
                    If Not IsNothing(DBTrans) Then Throw New Exception(ex.ToString) 'this exception to stop rolling and here the nested try handle it to don't pass it to the above try catch
                End Try
            End Using

        End Using

        Return ds
    End Function


    ''' <summary>
    ''' Writes the pending changes of a DataTable to the table. Added rows are inserted, Modified
    ''' rows are updated by PrimaryColumn, Deleted rows are removed through DeleteItem, and
    ''' Unchanged rows are skipped. The statement text is built once from Columns, whose names must
    ''' match the DataTable's column names. All rows run in one transaction, the method's own unless
    ''' the caller supplies one. On failure it rolls back its own transaction and returns False, or
    ''' throws inside the caller's. Row states are left as they are.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, _
                                Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim InsertQuery As New StringBuilder("Insert Into SharedEmailsSentLogs (")
        Dim UpdateQuery As New StringBuilder("Update SharedEmailsSentLogs set ")
        Dim ValuesQuery As New StringBuilder

        ' Example: Columns {Toemail, Sendstatus} with PrimaryColumn Serial give 'Insert Into
        ' SharedEmailsSentLogs ([Toemail],[Sendstatus]) values (@Toemail,@Sendstatus); set
        ' @newcode=@@identity' and 'Update SharedEmailsSentLogs set
        ' Toemail=@Toemail,Sendstatus=@Sendstatus where Serial=@Serial'.
        For Each col As EnumColumns In Columns
            InsertQuery.Append("[").Append(GetColumnName(col)).Append("]").Append(",")
            If ValuesQuery.Length <> 0 Then ValuesQuery.Append(",")
            ValuesQuery.Append("@").Append(GetColumnName(col))
            UpdateQuery.Append(GetColumnName(col)).Append("=@").Append(GetColumnName(col)).Append(",")
        Next
        InsertQuery.Remove(InsertQuery.Length - 1, 1)
        InsertQuery.Append(") values (").Append(ValuesQuery.ToString()).Append("); set @newcode=@@identity")
        ValuesQuery = Nothing


        UpdateQuery.Remove(UpdateQuery.Length - 1, 1)
        UpdateQuery.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))

        Dim Connect As SqlConnection = Nothing
        Dim InTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Connect = New SqlConnection(ConStr)
        Else
            Connect = DBTrans.Connection
            InTrans = True
        End If

        ' One command is reused for every row; only its text and parameters change from row to
        ' row.
        Using DBCmd As SqlCommand = New SqlCommand("", Connect)
            Try
                If Not InTrans Then
                    Connect.Open()
                    DBTrans = Connect.BeginTransaction()
                End If
                ' The transaction is set even on a borrowed connection, since a command on a
                ' connection with a pending transaction must name that transaction.
                DBCmd.Transaction = DBTrans

                For Each R As DataRow In Tablex.Rows
                    Select Case R.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If R.RowState = DataRowState.Added Then
                                DBCmd.CommandText = InsertQuery.ToString()
                            Else
                                DBCmd.CommandText = UpdateQuery.ToString()
                            End If
                            With DBCmd.Parameters
                                ' Parameters are cleared for each row because the two statements
                                ' need different extras: @newcode for an insert, the key for an
                                ' update.
                                .Clear()
                                For Each col As EnumColumns In Columns
                                    .AddWithValue("@" & GetColumnName(col), R.Item(GetColumnName(col)))
                                Next
                                If R.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    ' The WHERE key is bound from the row's current value of
                                    ' PrimaryColumn.
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), R.Item(GetColumnName(PrimaryColumn)))
                                End If
                            End With

                            DBCmd.ExecuteNonQuery()

                            If R.RowState = DataRowState.Added Then
                                ' The new identity is written into the row's Serial column
                                ' whatever PrimaryColumn is, so a table with added rows must have
                                ' a Serial column.
                                R.Item(GetColumnName(EnumColumns.Serial)) = DBCmd.Parameters("@newcode").Value
                            End If

                        Case DataRowState.Deleted
                            ' A Deleted row exposes only its Original version, and reading its
                            ' current value throws, so the key is read with
                            ' DataRowVersion.Original. Because DeleteItem gets the transaction, it
                            ' throws on failure and the Catch below handles it.
                            DeleteItem(R.Item(GetColumnName(PrimaryColumn), DataRowVersion.Original), DBTrans)
                    End Select
                Next
                If Not InTrans Then
                    DBTrans.Commit()
                    Connect.Close()
                End If
                Return True
            Catch ex As Exception
                LogError(ex, " ::SharedEmailsSentLogs.UpdateDataTable")
                If InTrans Then Throw New Exception ' this exception to inform the one who begin the transaction that an error happen and a roleback should be done
                ' Inside a caller's transaction the line above has already thrown, so only a
                ' transaction this method began is rolled back here, before its connection is
                ' disposed.
                If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                Connect.Dispose()
            End Try
        End Using
        Return False
    End Function

    ''' <summary>
    ''' Runs GetDataTable without a transaction and maps each row of the first result table to a
    ''' record. Only the fields named in Cols are filled; the others keep their defaults.
    ''' RandomResults is not offered and stays False. A paged call returns just the page, and the
    ''' count table is ignored. Any exception, including a failed cast, gives Nothing instead of a
    ''' partial list.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), _
                Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, _
                Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of SharedEmailsSentLogInfo)

        Dim ListOfRecords As New List(Of SharedEmailsSentLogInfo)

        Try
            ' After a failed query GetDataTable returns a DataSet with no tables, so Tables(0)
            ' throws here and the result ends as Nothing.
            For Each R As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows

                Dim Record As New SharedEmailsSentLogInfo
                For Each Col As EnumColumns In Cols
                    Select Case Col
                        Case EnumColumns.Serial
                            If Not IsDBNull(R.Item(GetColumnName(Col))) Then Record.Serial = CInt(R.Item(GetColumnName(Col)))
                        Case EnumColumns.Fromemail
                            If Not IsDBNull(R.Item(GetColumnName(Col))) Then Record.Fromemail = CStr(R.Item(GetColumnName(Col)))
                        Case EnumColumns.Toemail
                            If Not IsDBNull(R.Item(GetColumnName(Col))) Then Record.Toemail = CStr(R.Item(GetColumnName(Col)))
                        Case EnumColumns.Scode
                            If Not IsDBNull(R.Item(GetColumnName(Col))) Then Record.Scode = CInt(R.Item(GetColumnName(Col)))
                        Case EnumColumns.Servernow
                            If Not IsDBNull(R.Item(GetColumnName(Col))) Then Record.Servernow = CDate(R.Item(GetColumnName(Col)))
                        Case EnumColumns.Worker
                            If Not IsDBNull(R.Item(GetColumnName(Col))) Then Record.Worker = CInt(R.Item(GetColumnName(Col)))
                        Case EnumColumns.Movedate
                            If Not IsDBNull(R.Item(GetColumnName(Col))) Then Record.Movedate = CInt(R.Item(GetColumnName(Col)))
                        Case EnumColumns.Msgtitle
                            If Not IsDBNull(R.Item(GetColumnName(Col))) Then Record.Msgtitle = CStr(R.Item(GetColumnName(Col)))
                        Case EnumColumns.Msgbody
                            If Not IsDBNull(R.Item(GetColumnName(Col))) Then Record.Msgbody = CStr(R.Item(GetColumnName(Col)))
                        Case EnumColumns.Attachment
                            ' Assigned without conversion, because a varbinary value arrives as a
                            ' byte array.
                            If Not IsDBNull(R.Item(GetColumnName(Col))) Then Record.Attachment = R.Item(GetColumnName(Col))
                        Case EnumColumns.Filename
                            If Not IsDBNull(R.Item(GetColumnName(Col))) Then Record.Filename = CStr(R.Item(GetColumnName(Col)))
                        Case EnumColumns.Sendstatus
                            If Not IsDBNull(R.Item(GetColumnName(Col))) Then Record.Sendstatus = CInt(R.Item(GetColumnName(Col)))
                        Case EnumColumns.Rawdata
                            If Not IsDBNull(R.Item(GetColumnName(Col))) Then Record.Rawdata = CStr(R.Item(GetColumnName(Col)))
                    End Select
                Next
                ListOfRecords.Add(Record)
            Next
        Catch ex As Exception
            LogError(ex, " :: SharedEmailsSentLogs.GetListDataObj")
            ListOfRecords = Nothing
        End Try

        Return ListOfRecords
    End Function


    ''' <summary>
    ''' Builds a record from the arguments only, with no database access and no change to the cache.
    ''' </summary>
    Public Function GetObject(ByVal Serial As Integer, ByVal Fromemail As String, ByVal Toemail As String, ByVal Scode As Integer, ByVal Servernow As DateTime, ByVal Worker As Integer, ByVal Movedate As Integer, ByVal Msgtitle As String, ByVal Msgbody As String, ByVal Attachment() As Byte, ByVal Filename As String, ByVal Sendstatus As Integer, ByVal Rawdata As String) As SharedEmailsSentLogInfo
        Dim result As New SharedEmailsSentLogInfo
        With result
            .Serial = Serial
            .Fromemail = Fromemail
            .Toemail = Toemail
            .Scode = Scode
            .Servernow = Servernow
            .Worker = Worker
            .Movedate = Movedate
            .Msgtitle = Msgtitle
            .Msgbody = Msgbody
            .Attachment = Attachment
            .Filename = Filename
            .Sendstatus = Sendstatus
            .Rawdata = Rawdata
        End With
        Return result
    End Function


    ''' <summary>
    ''' Each column property reads or writes one field of the row keyed by Serial. Get returns the
    ''' cached record when it is the record of Serial, and loads that record otherwise. Set writes the column when UpdateDB is set and the cache when
    ''' UpdateInternalObj is set. Setting into an empty cache creates a blank record that holds only
    ''' this field. Being Default, dao(serial) reads Fromemail.
    ''' </summary>
    Default Public Property Fromemail(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Fromemail
            Else
                ' LoadItem runs with its default UpdateInternalObj, so a miss also moves the cache
                ' to this Serial.
                Return LoadItem(Serial).Fromemail
            End If
        End Get
        Set(Value As String)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Fromemail)
                Dim SQLStr As New StringBuilder("Update SharedEmailsSentLogs set ")
                ' The key is written into the SQL as an integer literal, while the new value is
                ' bound as a parameter of the column's name.
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Connect As SqlConnection = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Connect = New SqlConnection(ConStr)
                Else
                    Connect = DBTrans.Connection
                    InTrans = True
                End If

                Using DBCmd As SqlCommand = New SqlCommand(SQLStr.ToString(), Connect)
                    SQLStr = Nothing
                    DBCmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If InTrans Then
                            DBCmd.Transaction = DBTrans
                        Else
                            Connect.Open()
                        End If
                        DBCmd.ExecuteNonQuery()
                        If Not InTrans Then Connect.Close()
                    Catch ex As Exception
                        ' Inside a caller's transaction the error is thrown before it is logged,
                        ' so the caller can roll back. Outside one, it is logged and not raised,
                        ' and the cache below is still updated.
                        If InTrans Then Throw New Exception
                        LogError(ex, " ::SharedEmailsSentLogs.Fromemail")
                    Finally
                        If Not InTrans Then Connect.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' The cached record is changed whatever Serial it holds. A blank record created
                ' here keeps Serial 0, so getters for other keys still reload.
                If IsNothing(DataObj) Then DataObj = New SharedEmailsSentLogInfo
                DataObj.Fromemail = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Toemail accessor with the same cache and database steps as Fromemail.
    ''' AddSharedEmailsSentLogs_WithExceptionHandling stores its _ToEmails argument here unchanged
    ''' through SaveData.
    ''' </summary>
    Public Property Toemail(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Toemail
            Else
                Return LoadItem(Serial).Toemail
            End If
        End Get
        Set(Value As String)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Toemail)
                Dim SQLStr As New StringBuilder("Update SharedEmailsSentLogs set ")
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Connect As SqlConnection = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Connect = New SqlConnection(ConStr)
                Else
                    Connect = DBTrans.Connection
                    InTrans = True
                End If

                Using DBCmd As SqlCommand = New SqlCommand(SQLStr.ToString(), Connect)
                    SQLStr = Nothing
                    DBCmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If InTrans Then
                            DBCmd.Transaction = DBTrans
                        Else
                            Connect.Open()
                        End If
                        DBCmd.ExecuteNonQuery()
                        If Not InTrans Then Connect.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception
                        LogError(ex, " ::SharedEmailsSentLogs.Toemail")
                    Finally
                        If Not InTrans Then Connect.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If IsNothing(DataObj) Then DataObj = New SharedEmailsSentLogInfo
                DataObj.Toemail = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Scode accessor. The integer is stored and returned exactly as given, with no lookup or
    ''' check.
    ''' </summary>
    Public Property Scode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Scode
            Else
                Return LoadItem(Serial).Scode
            End If
        End Get
        Set(Value As Integer)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Scode)
                Dim SQLStr As New StringBuilder("Update SharedEmailsSentLogs set ")
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Connect As SqlConnection = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Connect = New SqlConnection(ConStr)
                Else
                    Connect = DBTrans.Connection
                    InTrans = True
                End If

                Using DBCmd As SqlCommand = New SqlCommand(SQLStr.ToString(), Connect)
                    SQLStr = Nothing
                    DBCmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If InTrans Then
                            DBCmd.Transaction = DBTrans
                        Else
                            Connect.Open()
                        End If
                        DBCmd.ExecuteNonQuery()
                        If Not InTrans Then Connect.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception
                        LogError(ex, " ::SharedEmailsSentLogs.Scode")
                    Finally
                        If Not InTrans Then Connect.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If IsNothing(DataObj) Then DataObj = New SharedEmailsSentLogInfo
                DataObj.Scode = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Apart from this setter, only UpdateDataTable writes Servernow, and only when the column is
    ''' listed; SaveData leaves it out. A NULL value reads back as Date.MinValue.
    ''' </summary>
    Public Property Servernow(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As DateTime
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Servernow
            Else
                Return LoadItem(Serial).Servernow
            End If
        End Get
        Set(Value As DateTime)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Servernow)
                Dim SQLStr As New StringBuilder("Update SharedEmailsSentLogs set ")
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Connect As SqlConnection = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Connect = New SqlConnection(ConStr)
                Else
                    Connect = DBTrans.Connection
                    InTrans = True
                End If

                Using DBCmd As SqlCommand = New SqlCommand(SQLStr.ToString(), Connect)
                    SQLStr = Nothing
                    DBCmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If InTrans Then
                            DBCmd.Transaction = DBTrans
                        Else
                            Connect.Open()
                        End If
                        DBCmd.ExecuteNonQuery()
                        If Not InTrans Then Connect.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception
                        LogError(ex, " ::SharedEmailsSentLogs.Servernow")
                    Finally
                        If Not InTrans Then Connect.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If IsNothing(DataObj) Then DataObj = New SharedEmailsSentLogInfo
                DataObj.Servernow = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Worker accessor. The integer is stored as given; a row whose Worker is NULL reads back as 0.
    ''' </summary>
    Public Property Worker(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Worker
            Else
                Return LoadItem(Serial).Worker
            End If
        End Get
        Set(Value As Integer)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Worker)
                Dim SQLStr As New StringBuilder("Update SharedEmailsSentLogs set ")
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Connect As SqlConnection = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Connect = New SqlConnection(ConStr)
                Else
                    Connect = DBTrans.Connection
                    InTrans = True
                End If

                Using DBCmd As SqlCommand = New SqlCommand(SQLStr.ToString(), Connect)
                    SQLStr = Nothing
                    DBCmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If InTrans Then
                            DBCmd.Transaction = DBTrans
                        Else
                            Connect.Open()
                        End If
                        DBCmd.ExecuteNonQuery()
                        If Not InTrans Then Connect.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception
                        LogError(ex, " ::SharedEmailsSentLogs.Worker")
                    Finally
                        If Not InTrans Then Connect.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If IsNothing(DataObj) Then DataObj = New SharedEmailsSentLogInfo
                DataObj.Worker = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Movedate is an integer column, not a date type, and is stored and read as the number given.
    ''' </summary>
    Public Property Movedate(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Movedate
            Else
                Return LoadItem(Serial).Movedate
            End If
        End Get
        Set(Value As Integer)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Movedate)
                Dim SQLStr As New StringBuilder("Update SharedEmailsSentLogs set ")
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Connect As SqlConnection = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Connect = New SqlConnection(ConStr)
                Else
                    Connect = DBTrans.Connection
                    InTrans = True
                End If

                Using DBCmd As SqlCommand = New SqlCommand(SQLStr.ToString(), Connect)
                    SQLStr = Nothing
                    DBCmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If InTrans Then
                            DBCmd.Transaction = DBTrans
                        Else
                            Connect.Open()
                        End If
                        DBCmd.ExecuteNonQuery()
                        If Not InTrans Then Connect.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception
                        LogError(ex, " ::SharedEmailsSentLogs.Movedate")
                    Finally
                        If Not InTrans Then Connect.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If IsNothing(DataObj) Then DataObj = New SharedEmailsSentLogInfo
                DataObj.Movedate = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Message title accessor. A NULL title reads back as an empty string.
    ''' </summary>
    Public Property Msgtitle(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Msgtitle
            Else
                Return LoadItem(Serial).Msgtitle
            End If
        End Get
        Set(Value As String)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Msgtitle)
                Dim SQLStr As New StringBuilder("Update SharedEmailsSentLogs set ")
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Connect As SqlConnection = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Connect = New SqlConnection(ConStr)
                Else
                    Connect = DBTrans.Connection
                    InTrans = True
                End If

                Using DBCmd As SqlCommand = New SqlCommand(SQLStr.ToString(), Connect)
                    SQLStr = Nothing
                    DBCmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If InTrans Then
                            DBCmd.Transaction = DBTrans
                        Else
                            Connect.Open()
                        End If
                        DBCmd.ExecuteNonQuery()
                        If Not InTrans Then Connect.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception
                        LogError(ex, " ::SharedEmailsSentLogs.Msgtitle")
                    Finally
                        If Not InTrans Then Connect.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If IsNothing(DataObj) Then DataObj = New SharedEmailsSentLogInfo
                DataObj.Msgtitle = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Message body accessor, following the same pattern; the whole string is bound as one
    ''' parameter.
    ''' </summary>
    Public Property Msgbody(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Msgbody
            Else
                Return LoadItem(Serial).Msgbody
            End If
        End Get
        Set(Value As String)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Msgbody)
                Dim SQLStr As New StringBuilder("Update SharedEmailsSentLogs set ")
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Connect As SqlConnection = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Connect = New SqlConnection(ConStr)
                Else
                    Connect = DBTrans.Connection
                    InTrans = True
                End If

                Using DBCmd As SqlCommand = New SqlCommand(SQLStr.ToString(), Connect)
                    SQLStr = Nothing
                    DBCmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If InTrans Then
                            DBCmd.Transaction = DBTrans
                        Else
                            Connect.Open()
                        End If
                        DBCmd.ExecuteNonQuery()
                        If Not InTrans Then Connect.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception
                        LogError(ex, " ::SharedEmailsSentLogs.Msgbody")
                    Finally
                        If Not InTrans Then Connect.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If IsNothing(DataObj) Then DataObj = New SharedEmailsSentLogInfo
                DataObj.Msgbody = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stores the whole byte array in the varbinary column.
    ''' AddSharedEmailsSentLogs_WithExceptionHandling calls this setter inside its transaction to
    ''' add the file after SaveData has inserted the row. The cached record holds the same array
    ''' reference, not a copy.
    ''' </summary>
    Public Property Attachment(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Byte()
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Attachment
            Else
                Return LoadItem(Serial).Attachment
            End If
        End Get
        Set(Value As Byte())
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Attachment)
                Dim SQLStr As New StringBuilder("Update SharedEmailsSentLogs set ")
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Connect As SqlConnection = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Connect = New SqlConnection(ConStr)
                Else
                    Connect = DBTrans.Connection
                    InTrans = True
                End If

                Using DBCmd As SqlCommand = New SqlCommand(SQLStr.ToString(), Connect)
                    SQLStr = Nothing
                    DBCmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If InTrans Then
                            DBCmd.Transaction = DBTrans
                        Else
                            Connect.Open()
                        End If
                        DBCmd.ExecuteNonQuery()
                        If Not InTrans Then Connect.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception
                        LogError(ex, " ::SharedEmailsSentLogs.Attachment")
                    Finally
                        If Not InTrans Then Connect.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If IsNothing(DataObj) Then DataObj = New SharedEmailsSentLogInfo
                DataObj.Attachment = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Filename holds only the name part of the attachment path, since
    ''' AddSharedEmailsSentLogs_WithExceptionHandling stores FileInfo.Name.
    ''' </summary>
    Public Property Filename(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Filename
            Else
                Return LoadItem(Serial).Filename
            End If
        End Get
        Set(Value As String)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Filename)
                Dim SQLStr As New StringBuilder("Update SharedEmailsSentLogs set ")
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Connect As SqlConnection = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Connect = New SqlConnection(ConStr)
                Else
                    Connect = DBTrans.Connection
                    InTrans = True
                End If

                Using DBCmd As SqlCommand = New SqlCommand(SQLStr.ToString(), Connect)
                    SQLStr = Nothing
                    DBCmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If InTrans Then
                            DBCmd.Transaction = DBTrans
                        Else
                            Connect.Open()
                        End If
                        DBCmd.ExecuteNonQuery()
                        If Not InTrans Then Connect.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception
                        LogError(ex, " ::SharedEmailsSentLogs.Filename")
                    Finally
                        If Not InTrans Then Connect.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If IsNothing(DataObj) Then DataObj = New SharedEmailsSentLogInfo
                DataObj.Filename = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds the integer of an EnumEmailSendStatus value. UpdateSentEmailArchiveLog_Status writes
    ''' through this setter without a transaction.
    ''' </summary>
    Public Property Sendstatus(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Sendstatus
            Else
                Return LoadItem(Serial).Sendstatus
            End If
        End Get
        Set(Value As Integer)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Sendstatus)
                Dim SQLStr As New StringBuilder("Update SharedEmailsSentLogs set ")
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Connect As SqlConnection = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Connect = New SqlConnection(ConStr)
                Else
                    Connect = DBTrans.Connection
                    InTrans = True
                End If

                Using DBCmd As SqlCommand = New SqlCommand(SQLStr.ToString(), Connect)
                    SQLStr = Nothing
                    DBCmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If InTrans Then
                            DBCmd.Transaction = DBTrans
                        Else
                            Connect.Open()
                        End If
                        DBCmd.ExecuteNonQuery()
                        If Not InTrans Then Connect.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception
                        LogError(ex, " ::SharedEmailsSentLogs.Sendstatus")
                    Finally
                        If Not InTrans Then Connect.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If IsNothing(DataObj) Then DataObj = New SharedEmailsSentLogInfo
                DataObj.Sendstatus = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Rawdata receives the text that AddSharedEmailsSentLogs_WithExceptionHandling extracts from
    ''' the attachment; no extraction happens in this accessor.
    ''' </summary>
    Public Property Rawdata(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Rawdata
            Else
                Return LoadItem(Serial).Rawdata
            End If
        End Get
        Set(Value As String)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Rawdata)
                Dim SQLStr As New StringBuilder("Update SharedEmailsSentLogs set ")
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Connect As SqlConnection = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Connect = New SqlConnection(ConStr)
                Else
                    Connect = DBTrans.Connection
                    InTrans = True
                End If

                Using DBCmd As SqlCommand = New SqlCommand(SQLStr.ToString(), Connect)
                    SQLStr = Nothing
                    DBCmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If InTrans Then
                            DBCmd.Transaction = DBTrans
                        Else
                            Connect.Open()
                        End If
                        DBCmd.ExecuteNonQuery()
                        If Not InTrans Then Connect.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception
                        LogError(ex, " ::SharedEmailsSentLogs.Rawdata")
                    Finally
                        If Not InTrans Then Connect.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If IsNothing(DataObj) Then DataObj = New SharedEmailsSentLogInfo
                DataObj.Rawdata = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Maps each member to its SQL column name, which here equals the member name. NoColumnName
    ''' gives an empty string. Case Else returns ToString, which for an integer cast outside the
    ''' enum is that number.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.Fromemail
                Return "Fromemail"
            Case EnumColumns.Toemail
                Return "Toemail"
            Case EnumColumns.Scode
                Return "Scode"
            Case EnumColumns.Servernow
                Return "Servernow"
            Case EnumColumns.Worker
                Return "Worker"
            Case EnumColumns.Movedate
                Return "Movedate"
            Case EnumColumns.Msgtitle
                Return "Msgtitle"
            Case EnumColumns.Msgbody
                Return "Msgbody"
            Case EnumColumns.Attachment
                Return "Attachment"
            Case EnumColumns.Filename
                Return "Filename"
            Case EnumColumns.Sendstatus
                Return "Sendstatus"
            Case EnumColumns.Rawdata
                Return "Rawdata"
            Case EnumColumns.NoColumnName
                Return ""
            Case Else
                Return Col.ToString
        End Select
    End Function

    ''' <summary>
    ''' Builds the ORDER BY clause from the list and adds newid() last when RandomResults is set;
    ''' newid() sorts by a new GUID per row, which shuffles rows that tie on the earlier keys.
    ''' Example: [Servernow desc, Serial] with RandomResults gives ' order by [Servernow]
    ''' desc,[Serial],newid()'. No columns and no randomness give an empty string, so the query has
    ''' no ORDER BY.
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim ResultQuery As New StringBuilder

        If Not IsNothing(SortCols) Then
            If SortCols.Count > 0 Then
                ResultQuery.Append(" order by ")
                For Each SortC As SortColumn In SortCols
                    ResultQuery.Append("[").Append(GetColumnName(SortC.Column)).Append("]").Append(IIf(SortC.IsDesc, " desc", "")).Append(",")
                Next
                ResultQuery.Remove(ResultQuery.Length - 1, 1)
            End If
        End If

        If RandomResults Then
            If ResultQuery.Length > 0 Then
                ResultQuery.Append(",").Append("newid()")
            Else
                ResultQuery.Append(" order by newid() ")
            End If
        End If

        Return ResultQuery.ToString()
    End Function

    ''' <summary>
    ''' Turns each Criteria into SQL text, in list order: connector, optional '(', column, operation
    ''' and value, optional ')'. Text values are bound as parameters named '@' plus the column and
    ''' added to PList. Integers, integer lists, ranges and other values are written into the text
    ''' itself. Nothing or an empty list gives an empty string.
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim SQLStr As New StringBuilder
        If Not IsNothing(Filters) Then
            With SQLStr
                Dim LegalCriteria As Boolean = True
                For Each Ct As Criteria In Filters
                    LegalCriteria = True
                    ' Only a RangeValues criterion with a RangeInfo can be turned off. When its
                    ' Enable is False, none of its pieces are written, not even the connector.
                    If Ct.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(Ct.KeyValue) Then LegalCriteria = CType(Ct.KeyValue, RangeInfo).Enable
                    If LegalCriteria Then
                        Select Case Ct.ConditionType
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            Case EnumCondition_And_Or.Empty_
                        End Select

                        Select Case Ct.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select

                        Select Case Ct.Operation
                            ' Contains is written as a function call: GetOperation's text, '(',
                            ' column, ', ', value, ')'. Example: Contains on Msgtitle with 'red
                            ' car' and ContainsType And_ gives GetOperation's text followed by
                            ' '(Msgtitle, @Msgtitle)', with @Msgtitle bound to 'red And car' by
                            ' GetSearchQuery.
                            Case EnumOperation.Contains
                                .Append(GetOperation(Ct.Operation)).Append("(")
                        End Select

                        Select Case Ct.ColName
                            ' A NoColumnName criterion writes no column, only its operation and
                            ' value.
                            Case EnumColumns.NoColumnName
                            Case Else
                                .Append(GetColumnName(Ct.ColName))
                        End Select

                        Select Case Ct.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            Case EnumOperation.NO_Operation
                            Case Else
                                .Append(GetOperation(Ct.Operation))
                        End Select

                        Select Case Ct.DataType
                            Case EnumDataType.Txt
                                Select Case Ct.Operation
                                    Case EnumOperation.Contains
                                        PList.Add(New SqlParameter("@" & GetColumnName(Ct.ColName), GetSearchQuery(Ct.KeyValue.ToString, Ct.ContainsType)))
                                    Case Else
                                        PList.Add(New SqlParameter("@" & GetColumnName(Ct.ColName), Ct.KeyValue.ToString))
                                End Select
                                .Append("@").Append(GetColumnName(Ct.ColName))
                            Case EnumDataType.ListOfInteger
                                ' GetSerialsStrFromList turns the list into SQL text, which is
                                ' written inline.
                                .Append(GetSerialsStrFromList(CType(Ct.KeyValue, List(Of Integer))))
                            Case EnumDataType.Int
                                ' The value goes through CInt, so a value that cannot convert
                                ' throws instead of reaching the SQL text.
                                .Append(CInt(Ct.KeyValue))
                            Case EnumDataType.RangeValues
                                If LegalCriteria Then
                                    With CType(Ct.KeyValue, RangeInfo)
                                        ' The two bounds are written joined by ' And ', after
                                        ' whatever operation text was placed before them.
                                        SQLStr.Append(.FromValue).Append(" And ").Append(.ToValue)
                                    End With
                                End If
                            Case EnumDataType.No_DATA
                                ' here SQLStr is not Appended because Ct.ColName parameters already has the value
                            Case Else
                                ' Any other data type writes KeyValue's string form directly into
                                ' the SQL.
                                .Append(Ct.KeyValue)
                        End Select

                        Select Case Ct.Operation
                            Case EnumOperation.Contains
                                .Append(")")
                        End Select

                        Select Case Ct.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select
                    End If
                Next

            End With
        End If
        Return SQLStr.ToString
    End Function

    ''' <summary>
    ''' Builds a search string from space-separated words for a Contains condition. Words are joined
    ''' by ' And ' or ' Or ' according to ContainsType, or by nothing for Empty_. Words from the one
    ''' that opens a double quote to the one that closes it are joined by ' near ' instead. Example:
    ''' '"fast red" car' with And_ splits into '"fast', 'red"' and 'car' and gives '"fast near red"
    ''' And car'.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim result As New StringBuilder

        Dim words As String() = Str.Split(New Char() {" "c})
        Dim i As Integer = 0
        Dim AddNear As Boolean = False
        With result
            While i < words.Length
                If i <> 0 Then
                    If AddNear Then
                        ' A word that is only a double quote gets no ' near ' on either side.
                        If Not words(i - 1) = """" And Not words(i) = """" Then
                            .Append(" near ")
                        End If
                    Else
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_ : .Append(" And ")
                            Case EnumCondition_And_Or.OR_ : .Append(" Or ")
                        End Select
                    End If
                End If
                ' Each word containing a double quote switches the near mode, so quotes pair up
                ' across words.
                If words(i).Contains("""") Then
                    If AddNear Then
                        AddNear = False
                    Else
                        AddNear = True
                    End If
                End If
                result.Append(words(i))
                i = i + 1
            End While
        End With
        Return result.ToString
    End Function

    ''' <summary>
    ''' Removes common English words, single letters and single digits, matched as whole words
    ''' without regard to case. It then collapses runs of whitespace and trims. Each match, with up
    ''' to one whitespace character on each side, becomes one space, which the second pass squeezes.
    ''' Example: 'The quick fox is here' loses 'The', 'is' and 'here' and returns 'quick fox'.
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        Dim pattern As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|" & _
        "been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|" & _
        "get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|" & _
        "many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|" & _
        "same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these| they|" & _
        "this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|" & _
        "while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)" & _
        "\b\s?"
        Dim tmp As String = Regex.Replace(s, pattern, " ", RegexOptions.IgnoreCase)
        tmp = Regex.Replace(tmp, "\s+", " ")
        Return tmp.Trim()
    End Function

#Region "IDisposable Support"
    ''' <summary>
    ''' Set after the first Dispose so that later calls do nothing.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only the cache is released, whatever the value of disposing.
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Logs one email as a new row. If an attachment path is given, it also stores the attachment's
    ''' file name, extracted text and bytes. Text is pulled from the file before any database work.
    ''' Then SaveData inserts the row and the Attachment setter writes the bytes, both in one
    ''' transaction that is committed only when both succeed. Returns the new Serial with success
    ''' True, or success False and 0 after rolling back and logging.
    ''' </summary>
    Public Function AddSharedEmailsSentLogs_WithExceptionHandling(ByVal _FromEmail As String, ByVal _ToEmails As String, ByVal _Scode As Integer, ByVal _Worker As Integer, ByVal _MoveDate As Integer, ByVal _MsgTitle As String, ByVal _MsgBody As String, ByVal _Attachment_FileName As String, ByVal _SendStatus As EnumEmailSendStatus) As OptionalInteger

        Using Connect As New System.Data.SqlClient.SqlConnection(ConStr)
            Dim DBTrans As SqlTransaction = Nothing
            Try
                Dim ExportedText As String = ""
                Dim StrFileName As String = ""

                ' A non-zero trimmed length converts to True, so any non-blank path counts as an
                ' attachment.
                If _Attachment_FileName.Trim.Length Then
                    ExportedText = Utilities.FileProcessors.PDF.ExtractText(_Attachment_FileName)
                    Dim FileNameInfo As New FileInfo(_Attachment_FileName)
                    ' Only the name and extension go into Filename, not the directory.
                    StrFileName = FileNameInfo.Name
                End If

                Connect.Open()
                ' The transaction begins only after the text extraction, so no transaction is open
                ' while the file is read.
                DBTrans = Connect.BeginTransaction

                ' Serial 0 makes SaveData insert. The extracted text goes to Rawdata, and the send
                ' status goes to Sendstatus as its integer.
                Dim SR As SaveResult = SaveData(0, _FromEmail, _ToEmails, _Scode, _Worker, _MoveDate, _MsgTitle, _MsgBody, StrFileName, _SendStatus, ExportedText, DBTrans)
                Dim NewCode As Integer
                Select Case SR.Result_
                    Case Result.Success
                        NewCode = SR.NewCode
                    Case Else
                        ' SaveData reports failures instead of throwing, so a result other than
                        ' Success is turned into an exception here to reach the rollback below. A
                        ' duplicate-key SavedBefore result counts as a failure too.
                        Throw New Exception("Internal DAO Error @ DalmeRix.AddSharedEmailsSentLogs_WithExceptionHandling.SaveData DAO , Returned: " & SR.ErrTxt)
                End Select
                SR = Nothing
                If _Attachment_FileName.Trim.Length > 0 Then
                    ' When the file is missing at this point, the row keeps no Attachment bytes.
                    If File.Exists(_Attachment_FileName) Then
                        ' The setter runs inside the same transaction, so it throws on failure and
                        ' the insert is rolled back with it. It also leaves the bytes in the
                        ' cache.
                        Attachment(NewCode, True, True, DBTrans) = Zallevex_Library_Variables_and_Routines.GetMemStreamFromFile(_Attachment_FileName).ToArray
                    End If
                End If

                DBTrans.Commit()
                Connect.Close()

                Return New OptionalInteger(True, NewCode)
            Catch ex As Exception
                ' DBTrans is still Nothing when the failure came before BeginTransaction, for
                ' example during text extraction or Open, so there is nothing to roll back.
                If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                ZallevexDAO_Base.LogError(ex, " :: @SharedEmailsSentLogs_DAO.AddSharedEmailsSentLogs_WithExceptionHandling")
                Return New OptionalInteger(False, 0)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Writes the status integer of row _ArchiveID through the Sendstatus setter, on its own
    ''' connection and without a transaction, and updates the cache. In that mode the setter logs
    ''' and handles database errors itself; this Catch covers anything raised outside that handling.
    ''' </summary>
    Public Function UpdateSentEmailArchiveLog_Status(ByVal _ArchiveID As Integer, ByVal _Status As EnumEmailSendStatus) As Boolean
        Try
            Me.Sendstatus(_ArchiveID) = CInt(_Status)

            Return True
        Catch ex As Exception
            ZallevexDAO_Base.LogError(ex, "SharedEmailsSentLogs_DAO.UpdateSentEmailArchiveLog_Status")
            Return False
        End Try
    End Function

End Class
