' Reads attendance punches through a TEnter object, reshapes them into report columns, and can
' then delete exactly the rows it read from tEnter. The constructor builds one connection string,
' which both the TEnter object and ClearTable use, so reading and deleting go to the same
' database. GetAttendanceLog fills ReadKeys with the key values of every row it returned.
' ClearTable uses those keys, so it needs GetAttendanceLog to have run first; until then ReadKeys
' is Nothing.
Imports DalmeRix
Imports DalmeRix.Zallevex_Library_Variables_and_Routines

Public Class DatabaseUtilities
    Dim VirdiObj As TEnter
    Dim DatabaseName As String = ""
    Dim Login As String = ""
    Dim Password As String = ""
    Dim ServerName As String = ""
    Dim ConnectionString As String = ""
    ' Date, time, terminal, user and mode of each row the last GetAttendanceLog read; ClearTable
    ' deletes only these.
    Dim ReadKeys As DataTable = Nothing


    Public Enum EnumCheckType
        UnKnown = 0
        CheckIn = 1
        CheckOut = 2
        CheckOutForMission = 3
        CheckInForMission = 4
        Visitor = 5
    End Enum

    ''' <summary>
    ''' Integrated security is used only when login and password are both empty. If just one of them
    ''' is empty, the SQL-login form is still built, with that part left blank.
    ''' </summary>
    Sub New(ByVal ServerName_ As String, ByVal DatabaseName_ As String, ByVal Login_ As String, ByVal Password_ As String)
        DatabaseName = DatabaseName_
        ServerName = ServerName_
        Login = Login_
        Password = Password_
        If Login = String.Empty AndAlso Password = String.Empty Then
            ConnectionString = "Server= " + ServerName & "; Database= " & DatabaseName & "; Integrated Security=True;"
        Else
            ConnectionString = "Database=" + DatabaseName + ";User ID = " + Login + ";Password =" + Password + ";Server=" + ServerName + ""
        End If

        VirdiObj = New TEnter(ConnectionString, DatabaseName)
    End Sub

#Region "Attendance"

    ''' <summary>
    ''' Asks for these thirteen columns and returns the first table of the result set.
    ''' </summary>
    Private Function GetAttendanceFromUnisDB() As DataTable
        Dim ColumnList As New List(Of TEnter.EnumColumns)
        With ColumnList
            .Add(TEnter.EnumColumns.C_Date)
            .Add(TEnter.EnumColumns.C_Name)
            .Add(TEnter.EnumColumns.C_Property)
            .Add(TEnter.EnumColumns.C_Time)
            .Add(TEnter.EnumColumns.C_Unique)
            .Add(TEnter.EnumColumns.L_Device)
            .Add(TEnter.EnumColumns.L_Etc)
            .Add(TEnter.EnumColumns.L_JobCode)
            .Add(TEnter.EnumColumns.L_Mode)
            .Add(TEnter.EnumColumns.L_Result)
            .Add(TEnter.EnumColumns.L_TID)
            .Add(TEnter.EnumColumns.L_UID)
            .Add(TEnter.EnumColumns.L_UserType)
        End With

        Try
            Return VirdiObj.GetDataTable(ColumnList, Nothing, Nothing, 0, Nothing, False, Nothing, Nothing).Tables(0)
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Appends derived columns, fills them row by row, copies the raw key columns into ReadKeys,
    ''' then drops those raw columns from the returned table.
    ''' </summary>
    Public Function GetAttendanceLog() As DataTable
        Dim AttendanceTbl As DataTable
        AttendanceTbl = GetAttendanceFromUnisDB()
        With AttendanceTbl.Columns
            ' Count_ is a zero-based position that follows the order in which the rows were read.
            .Add("Count_", GetType(Integer))
            .Add("WorkerCode_", GetType(Integer))
            .Add("DateX", GetType(Integer))
            .Add("DateX_Str", GetType(String))
            .Add("TimeX", GetType(Integer))
            .Add("TimeX_Str", GetType(String))
            .Add("MachineNumber", GetType(String))
            .Add("InOutMode_", GetType(String))
            .Add("VerifyMode_", GetType(String))
            .Add("TMachineNumber", GetType(Integer))
        End With
        Dim [cDate] As Date = New Date()
        Dim cTime As Date = New Date()
        Dim Count As Integer = 0
        For Each Row As DataRow In AttendanceTbl.Rows
            Row.Item("Count_") = Count
            Row.Item("WorkerCode_") = Row.Item("L_UID")

            ' If C_Date is not an exact yyyyMMdd value, DateX and DateX_Str stay DBNull for that
            ' row. The same holds for C_Time and its two columns below.
            If Date.TryParseExact(Row.Item("C_Date"), "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, [cDate]) = True Then
                Row.Item("DateX") = getdatex([cDate])
                Row.Item("DateX_Str") = [cDate].ToString("dd/MM/yyyy")
            End If
            ' A value such as "143000" parses to 14:30:00, so TimeX_Str becomes "02:30 PM".
            If Date.TryParseExact(Row.Item("C_Time"), "Hmmss", Nothing, Globalization.DateTimeStyles.None, cTime) = True Then
                Row.Item("TimeX") = GetTimex(cTime)
                Row.Item("TimeX_Str") = cTime.ToString("hh:mm tt")
            End If
            Row.Item("MachineNumber") = Row.Item("L_TID")
            ' L_Mode is matched against the enum values 1 to 5. Zero and any other value give
            ' "Unknown".
            Select Case Row.Item("L_Mode")
                Case EnumCheckType.CheckIn
                    Row.Item("InOutMode_") = "Check In"
                Case EnumCheckType.CheckOut
                    Row.Item("InOutMode_") = "Check Out"
                Case EnumCheckType.CheckOutForMission
                    Row.Item("InOutMode_") = "Check Out For Mission"
                Case EnumCheckType.CheckInForMission
                    Row.Item("InOutMode_") = "Check Back In After Mission"
                Case EnumCheckType.Visitor
                    Row.Item("InOutMode_") = "Visitor"
                Case Else
                    Row.Item("InOutMode_") = "Unknown"
            End Select
            Row.Item("VerifyMode_") = "Finger Print"
            Row.Item("TMachineNumber") = 0

            Count += 1
        Next
        ' The snapshot must come before the columns are removed below. It keeps duplicate rows, so
        ' identical punches each get their own delete.
        ReadKeys = AttendanceTbl.DefaultView.ToTable(False, "C_Date", "C_Time", "L_TID", "L_UID", "L_Mode")
        With AttendanceTbl.Columns
            .Remove("L_UID")
            .Remove("C_Date")
            .Remove("C_Time")
            .Remove("L_TID")
            .Remove("L_Mode")
        End With
        ' Marks every filled-in row as unchanged, so callers see no pending edits.
        AttendanceTbl.AcceptChanges()
        Return AttendanceTbl
    End Function

#End Region

    ''' <summary>
    ''' Deletes from tEnter the rows the last GetAttendanceLog read, so punches written since then
    ''' stay. Call it only after the log from GetAttendanceLog has been stored.
    ''' </summary>
    Public Function ClearTable() As Boolean
        Dim Connection As New SqlClient.SqlConnection(ConnectionString)
        Connection.Open()
        ' A DELETE removes every tEnter row that matches all five values. This includes duplicates
        ' and rows with those same values that were written after the read.
        Dim sqlComm As New SqlClient.SqlCommand("DELETE FROM tEnter WHERE C_Date = @C_Date AND C_Time = @C_Time AND L_TID = @L_TID AND L_UID = @L_UID AND L_Mode = @L_Mode", Connection)
        Try
            For Each Row As DataRow In ReadKeys.Rows
                sqlComm.Parameters.Clear()
                For Each Col As DataColumn In ReadKeys.Columns
                    ' The parameter names come from the ReadKeys column names, so they line up
                    ' with the placeholders in the statement.
                    sqlComm.Parameters.AddWithValue("@" & Col.ColumnName, Row.Item(Col))
                Next
                ' The deletes are not wrapped in a transaction. If one throws, the deletes before
                ' it stay done, the exception propagates and the connection still closes. The
                ' function therefore returns True or throws, and never returns False.
                sqlComm.ExecuteNonQuery()
            Next
            Return True
        Catch ex As Exception
            Throw ex
        Finally
            Connection.Close()
        End Try
    End Function



End Class
