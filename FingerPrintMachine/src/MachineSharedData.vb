Imports DalmeRix.Zallevex_Library_Variables_and_Routines

Namespace Global.DalmeRix2013

    ''' <summary>
    ''' Builds the attendance table from the punches read off the terminal, in the layout the
    ''' Virdi program's DatabaseUtilities.GetAttendanceLog gives, plus Date_ (date and time of the
    ''' punch) as the grid's second sort key.
    ''' </summary>
    Public Class MachineSharedData

        ''' <summary>
        ''' InOutMode codes as they reach GetAttendanceTbl_DirectFromMachine. They start at 0 for
        ''' CheckIn, unlike DatabaseUtilities.EnumCheckType, where 1 is CheckIn.
        ''' </summary>
        Public Enum EnumInOutMode
            CheckIn = 0
            CheckOut = 1
            CheckOutForMission = 2
            CheckInForMission = 3
            OvertimeIn = 4
            OvertimeOut = 5
        End Enum

        ''' <summary>
        ''' The codes are not contiguous: 15 is Face, and any unlisted code such as 3 becomes
        ''' "Unknown".
        ''' </summary>
        Public Enum EnumVerifyMode
            Password = 0
            FingerPrint = 1
            Card = 2
            Face = 15
        End Enum

        ''' <summary>
        ''' Rows are made from this table's schema but never added to it, so it stays empty and only
        ''' supplies the column layout for NewRow.
        ''' </summary>
        Private SchemaTbl As DataTable = NewAttendanceTbl()

        ''' <summary>
        ''' SchemaTbl and ImportDataRowsToTable share this column order, and ItemArray copies rely
        ''' on it matching, so columns are added or reordered only here.
        ''' </summary>
        Private Shared Function NewAttendanceTbl() As DataTable
            Dim Tbl As New DataTable("TblX")
            With Tbl.Columns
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
                .Add("Date_", GetType(Date))
            End With
            Return Tbl
        End Function

        ''' <summary>
        ''' One punch as a detached row. DateStr is day/month/year and TimeStr hour:minute, both
        ''' without zero padding (d/M/yyyy, H:m).
        ''' </summary>
        Public Function GetAttendanceTbl_DirectFromMachine(ByVal Count As Integer, ByVal MachineNumber As Integer, ByVal TMachineNumber As Integer,
                                                           ByVal EnrollNumber As Integer, ByVal VerifyMode As Integer, ByVal InOutMode As Integer,
                                                           ByVal DateStr As String, ByVal TimeStr As String) As DataRow
            Dim Row As DataRow = SchemaTbl.NewRow
            Row.Item("Count_") = Count
            Row.Item("WorkerCode_") = EnrollNumber
            ' ParseExact throws on text that does not match, so one bad punch fails the whole call
            ' instead of leaving DBNull as DatabaseUtilities does.
            Dim DateV As Date = Date.ParseExact(DateStr, "d/M/yyyy", Globalization.CultureInfo.InvariantCulture)
            ' With no date part in the format, TimeV takes the current day; only its TimeOfDay is
            ' used further down.
            Dim TimeV As Date = Date.ParseExact(TimeStr, "H:m", Globalization.CultureInfo.InvariantCulture)
            Row.Item("DateX") = getdatex(DateV)
            ' The slash in the format is replaced by the current culture's date separator.
            Row.Item("DateX_Str") = DateV.ToString("dd/MM/yyyy")
            Row.Item("TimeX") = GetTimex(TimeV)
            Row.Item("TimeX_Str") = TimeV.ToString("hh:mm tt")
            ' Date_ is midnight of DateV plus the time of day. For example, "14:5" adds 14 h 05
            ' min, which gives the grid a single second sort key.
            Row.Item("Date_") = DateV.Add(TimeV.TimeOfDay)
            Row.Item("MachineNumber") = MachineNumber
            Select Case InOutMode
                Case EnumInOutMode.CheckIn
                    Row.Item("InOutMode_") = "Check In"
                Case EnumInOutMode.CheckOut
                    Row.Item("InOutMode_") = "Check Out"
                Case EnumInOutMode.CheckOutForMission
                    Row.Item("InOutMode_") = "Check Out For Mission"
                Case EnumInOutMode.CheckInForMission
                    Row.Item("InOutMode_") = "Check Back In After Mission"
                Case EnumInOutMode.OvertimeIn
                    Row.Item("InOutMode_") = "Overtime In"
                Case EnumInOutMode.OvertimeOut
                    Row.Item("InOutMode_") = "Overtime Out"
                ' Any code outside 0 to 5 falls through to "Unknown".
                Case Else
                    Row.Item("InOutMode_") = "Unknown"
            End Select
            Select Case VerifyMode
                Case EnumVerifyMode.Password
                    Row.Item("VerifyMode_") = "Password"
                Case EnumVerifyMode.FingerPrint
                    Row.Item("VerifyMode_") = "Finger Print"
                Case EnumVerifyMode.Card
                    Row.Item("VerifyMode_") = "Card"
                Case EnumVerifyMode.Face
                    Row.Item("VerifyMode_") = "Face"
                Case Else
                    Row.Item("VerifyMode_") = "Unknown"
            End Select
            Row.Item("TMachineNumber") = TMachineNumber
            Return Row
        End Function

        ''' <summary>
        ''' The rows are detached but tied to SchemaTbl, so their values are copied through
        ''' ItemArray into a fresh table rather than the rows being added themselves.
        ''' </summary>
        Public Function ImportDataRowsToTable(ByVal Rows As List(Of DataRow)) As DataTable
            Dim Tbl As DataTable = NewAttendanceTbl()
            For Each Row As DataRow In Rows
                Tbl.Rows.Add(Row.ItemArray)
            Next
            ' After AcceptChanges, callers see every row as Unchanged.
            Tbl.AcceptChanges()
            Return Tbl
        End Function

        ''' <summary>
        ''' A copy in the grid's order: by worker, then by date and time of the punch.
        ''' </summary>
        Public Function StyleAttendanceTblForGrid(ByVal Tbl As DataTable) As DataTable
            ' The empty filter keeps all current rows, and ToTable returns a new table, so Tbl
            ' keeps its own order. Worker 3 sorts before worker 7 whatever the punch time, and
            ' within one worker the earlier Date_ comes first.
            Dim Styled As DataTable = New DataView(Tbl, "", "WorkerCode_ ASC, Date_ ASC", DataViewRowState.CurrentRows).ToTable
            ' The copy carries the source's name, for example "TblX" from NewAttendanceTbl.
            Styled.TableName = Tbl.TableName
            Return Styled
        End Function

    End Class

End Namespace
