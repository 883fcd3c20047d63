Option Compare Text
Option Explicit On

Imports DalmeRix2013
Imports DalmeRix.DateTime_Library
Imports DalmeRix.Printing_Library
Imports DalmeRix.Zallevex_Library_Variables_and_Routines
Imports DalmeRix.SQLConfiguration
Imports DalmeRix.MSExcel_Library
Public Class FingerPrintMachineSharedData
    Private SharedData As MachineSharedData = New MachineSharedData
    Private isConnected As Boolean = False
    Private Shared xCZKEM As New zkemkeeper.CZKEM
    Private MachineNumber As Integer
    Private newrecords As New List(Of DataRow)
    Public Enum EnumCommPasswords
        Password = 0
        NoPassword = 1
    End Enum

    ''' <summary>
    ''' Returns the live list rather than a copy, so callers see every row added so far.
    ''' </summary>
    Public ReadOnly Property GetAttendsList() As List(Of DataRow)
        Get
            Return newrecords
        End Get
    End Property

    Public Sub AddNewRecordsToList(rowx As DataRow)

        newrecords.Add(rowx)
    End Sub
    Dim Tbl As DataTable = Nothing
    ''' <summary>
    ''' Runs before the other steps; a non-numeric port or password makes CInt throw, which is
    ''' logged and reported as a failed connection.
    ''' </summary>
    Public Function ConnectStatus(IpAddress_ As String, Port_ As String, CommPassword_ As String, CommPasswordMode As EnumCommPasswords, AllowReceiveExceptionsInString As Boolean) As BooleanCustomResult
        Try

            Dim idwErrorCode As Integer
            ' Password (0) means a password is sent; NoPassword skips it.
            If CommPasswordMode = EnumCommPasswords.Password Then
                xCZKEM.SetCommPassword(CInt(CommPassword_))
            End If
            isConnected = xCZKEM.Connect_Net(IpAddress_, CInt(Port_))
            If isConnected = True Then
                MachineNumber = 1
                xCZKEM.RegEvent(MachineNumber, 65535)
                Return New BooleanCustomResult(True, "")
            Else
                xCZKEM.GetLastError(idwErrorCode)
                Return New BooleanCustomResult(False, "Error Occurd While Trying To Connect To Machine" & idwErrorCode.ToString)
            End If
        Catch ex As Exception
            LogError(ex.ToString & ": :@FingerPrintMachineSharedData.ConnectStatus")
            Dim idwErrorCode As Integer
            xCZKEM.GetLastError(idwErrorCode)
            ' When False, the error text is only the numeric SDK error code.
            If AllowReceiveExceptionsInString Then
                Return New BooleanCustomResult(False, "Cannot Connect To Finger Print Machine. Error Code = " & idwErrorCode.ToString)
            Else
                Return New BooleanCustomResult(False, idwErrorCode.ToString)
            End If
        End Try
    End Function
    Public Function GetAttendanceLog(ConnectionStatus As BooleanCustomResult, AllowReceiveExceptionsInString As Boolean) As DatatableCustomResult
        Try
            If ConnectionStatus.Result Then
                Dim iMachineNumber, idwTMachineNumber, idwEnrollNumber, idwEMachineNumber As Integer
                Dim idwVerifyMode, idwInOutMode As Integer
                Dim idwYear, idwMonth, idwDay, idwHour, idwMinute As Integer
                Dim counter As Integer = 0
                ' The device stays disabled after this read; only ClearLog and DisconnectMachine
                ' re-enable it.
                xCZKEM.EnableDevice(iMachineNumber, False)
                If xCZKEM.ReadGeneralLogData(xCZKEM.MachineNumber) Then '' for all users
                    newrecords.Clear()
                    If xCZKEM.IsTFTMachine(iMachineNumber) Then
                        ' Each loop pass yields one punch until the SDK returns False, and each
                        ' row is numbered from 0 by counter. Times are built without zero padding,
                        ' so hour 9 and minute 5 become "9:5".
                        While xCZKEM.SSR_GetGeneralLogData(idwTMachineNumber, idwEnrollNumber, idwVerifyMode, idwInOutMode, idwYear, idwMonth, idwDay, idwHour, idwMinute, 0, 0)
                            Dim rowx As DataRow = SharedData.GetAttendanceTbl_DirectFromMachine(counter, idwTMachineNumber, idwTMachineNumber, idwEnrollNumber, idwVerifyMode, idwInOutMode, idwDay & "/" & idwMonth & "/" & idwYear, idwHour & ":" & idwMinute)
                            AddNewRecordsToList(rowx)
                            counter += 1
                        End While
                    Else
                        While xCZKEM.GetGeneralLogData(iMachineNumber, idwTMachineNumber, idwEnrollNumber, idwEMachineNumber, idwVerifyMode, idwInOutMode, idwYear, idwMonth, idwDay, idwHour, idwMinute)
                            Dim rowx As DataRow = SharedData.GetAttendanceTbl_DirectFromMachine(counter, idwEMachineNumber, idwTMachineNumber, idwEnrollNumber, idwVerifyMode, idwInOutMode, idwDay & "/" & idwMonth & "/" & idwYear, idwHour & ":" & idwMinute)
                            AddNewRecordsToList(rowx)
                            counter += 1
                        End While
                    End If
                    ' newrecords is emptied when a read starts, so a second read on the same
                    ' instance returns only the rows read then.
                    Dim ResultTbl As DataTable = SharedData.ImportDataRowsToTable(newrecords)
                    Tbl = ResultTbl
                    Return New DatatableCustomResult(ResultTbl, "")
                Else
                    ' This message is only logged. The caller gets the SDK error code, or "No Data
                    ' Returns From Machine" when the code is 0.
                    Throw New DalmeRix.ZallevexException("Reading Data From Machine Failed!")
                End If
            Else
                ' This message is only logged. The caller gets the SDK error code, or "No Data
                ' Returns From Machine" when the code is 0.
                Throw New DalmeRix.ZallevexException("Machine is Not Connected!")
            End If
        Catch ex As Exception
            LogError(ex.ToString & ": :@fingerPrintMachineSharedData.getAttendanceLog")
            Dim idwErrorCode As Integer
            xCZKEM.GetLastError(idwErrorCode)
            If AllowReceiveExceptionsInString Then
                If idwErrorCode <> 0 Then
                    Return New DatatableCustomResult(Nothing, "Reading Data From Machine Failed, Error " & idwErrorCode.ToString)
                Else
                    Return New DatatableCustomResult(Nothing, "No Data Returns From Machine")
                End If
            Else
                If idwErrorCode <> 0 Then
                    Return New DatatableCustomResult(Nothing, idwErrorCode.ToString)
                Else
                    Return New DatatableCustomResult(Nothing, "No Data Returns From Machine")
                End If
            End If
        End Try

    End Function

    Public Function ClearLog(ConnectionStatus As BooleanCustomResult, AllowReceiveExceptionsInString As Boolean) As BooleanCustomResult
        Try
            If ConnectionStatus.Result Then
                ' Uses the SDK's own machine number, replacing the 1 set on connect.
                MachineNumber = xCZKEM.MachineNumber
                xCZKEM.EnableDevice(MachineNumber, False)
                ' The device is re-enabled on both the success and failure paths, so a failed
                ' clear does not leave the terminal disabled.
                If xCZKEM.ClearGLog(MachineNumber) Then
                    ' Called after a successful clear so the terminal's data reflects the emptied
                    ' log.
                    xCZKEM.RefreshData(MachineNumber)

                    xCZKEM.EnableDevice(MachineNumber, True)
                    Return New BooleanCustomResult(True, "")
                Else
                    Dim idwErrorCode As Integer
                    xCZKEM.GetLastError(idwErrorCode)
                    xCZKEM.EnableDevice(MachineNumber, True)
                    Return New BooleanCustomResult(False, "Error Occurd While Trying To Clear Log, Error: " & idwErrorCode.ToString)
                End If
            Else
                Return New BooleanCustomResult(False, "Machine Is Not Connected")
            End If
        Catch ex As Exception
            LogError(ex.ToString & ": :@FingerPrintMachineSharedDatae.ClearLog()")
            Dim idwErrorCode As Integer
            xCZKEM.GetLastError(idwErrorCode)
            If AllowReceiveExceptionsInString Then
                Return New BooleanCustomResult(False, "Error Occurd While Trying To Clear Log, Error: " & idwErrorCode.ToString)
            Else
                Return New BooleanCustomResult(False, idwErrorCode.ToString)
            End If
        End Try

    End Function

    Public Function DisconnectMachine(ConnectionStatus As BooleanCustomResult, AllowReceiveExceptionsInString As Boolean) As BooleanCustomResult
        Try
            ' Only the passed result is checked; the isConnected field is not used here.
            If ConnectionStatus.Result Then
                ' Re-enables the device before disconnecting so it is not left disabled by an
                ' earlier read or clear.
                xCZKEM.EnableDevice(0, True)
                xCZKEM.Disconnect()
                Return New BooleanCustomResult(True, "")
            Else
                Return New BooleanCustomResult(False, "Machine Is Not Connected!")
            End If
        Catch ex As Exception
            LogError(ex.ToString & ": :@FingerPrintMachineSharedData.DisconnectMachine")
            Dim idwErrorCode As Integer
            xCZKEM.GetLastError(idwErrorCode)
            If AllowReceiveExceptionsInString Then
                Return New BooleanCustomResult(False, "Error Occurd While Trying To Disconnect, Machine Might Be Already Disconnected!, Error: " & idwErrorCode.ToString)
            Else
                Return New BooleanCustomResult(False, idwErrorCode.ToString)
            End If

        End Try
    End Function

End Class

''' <summary>
''' Result of a connect, clear or disconnect step. ErrorString is empty on success.
''' </summary>
Public Class BooleanCustomResult
    Public Result As Boolean
    Public ErrorString As String = ""

    Public Sub New(Result_ As Boolean, ErrorString_ As String)
        Result = Result_
        ErrorString = ErrorString_
    End Sub
End Class

''' <summary>
''' Result of a log read. ResultTbl is Nothing whenever ErrorString carries a failure.
''' </summary>
Public Class DatatableCustomResult
    Public ResultTbl As DataTable = Nothing
    Public ErrorString As String = ""

    Public Sub New(ResultTbl_ As DataTable, ErrorString_ As String)
        ResultTbl = ResultTbl_
        ErrorString = ErrorString_
    End Sub
End Class
