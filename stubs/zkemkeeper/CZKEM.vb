' Stand-in for the ZK terminal SDK zkemkeeper (not served here): only what this project's files call.
' A terminal is a plain text file <ip>_<port>.txt in the folder named by the environment variable
' ZK_TERMINALS_DIR (default: the current folder). An optional first line "password=NNN" holds the
' comm password; every other line is one punch: enroll number,verify mode,in/out mode,yyyy-MM-dd HH:mm[:ss]
Namespace zkemkeeper

    Public Class CZKEM
        ' Error codes given by GetLastError.
        Public Const ErrNone As Integer = 0
        Public Const ErrNoDevice As Integer = -201
        Public Const ErrWrongPassword As Integer = -202
        Public Const ErrNotConnected As Integer = -203

        Private CommPassword As Integer = 0
        Private TerminalFile As String = Nothing
        Private LastError As Integer = ErrNone
        Private Punches As New List(Of String())
        Private ReadIndex As Integer = 0
        Private Enabled As Boolean = True

        Public Property MachineNumber As Integer = 1

        Private Shared Function TerminalsDir() As String
            Dim dir = Environment.GetEnvironmentVariable("ZK_TERMINALS_DIR")
            If String.IsNullOrEmpty(dir) Then dir = Directory.GetCurrentDirectory()
            Return dir
        End Function

        Private Shared Function PasswordLine(ByVal lines As String()) As String
            If lines.Length > 0 AndAlso lines(0).Trim.StartsWith("password=", StringComparison.OrdinalIgnoreCase) Then Return lines(0).Trim
            Return Nothing
        End Function

        Private Function Connected() As Boolean
            If TerminalFile Is Nothing Then
                LastError = ErrNotConnected
                Return False
            End If
            LastError = ErrNone
            Return True
        End Function

        Public Function SetCommPassword(ByVal CommKey As Integer) As Boolean
            CommPassword = CommKey
            Return True
        End Function

        Public Function Connect_Net(ByVal IPAdd As String, ByVal Portl As Integer) As Boolean
            Dim file = Path.Combine(TerminalsDir(), IPAdd & "_" & Portl & ".txt")
            If Not IO.File.Exists(file) Then
                LastError = ErrNoDevice
                Return False
            End If
            Dim pw = PasswordLine(IO.File.ReadAllLines(file))
            Dim terminalPassword As Integer = If(pw Is Nothing, 0, CInt(pw.Substring("password=".Length)))
            If terminalPassword <> CommPassword Then
                LastError = ErrWrongPassword
                Return False
            End If
            TerminalFile = file
            LastError = ErrNone
            Return True
        End Function

        Public Function RegEvent(ByVal dwMachineNumber As Integer, ByVal EventMask As Integer) As Boolean
            ' The machine number and event mask are ignored here and no real-time events are ever
            ' raised; the SDK's RegEvent registers the terminal to raise the events picked by the
            ' mask.
            Return Connected()
        End Function

        Public Sub GetLastError(ByRef dwErrorCode As Integer)
            dwErrorCode = LastError
        End Sub

        Public Function EnableDevice(ByVal dwMachineNumber As Integer, ByVal bFlag As Boolean) As Boolean
            If Not Connected() Then Return False
            Enabled = bFlag
            Return True
        End Function

        ' Loads the terminal's punches; the Get...LogData calls then walk them.
        Public Function ReadGeneralLogData(ByVal dwMachineNumber As Integer) As Boolean
            If Not Connected() Then Return False
            Punches.Clear()
            ReadIndex = 0
            For Each line In IO.File.ReadAllLines(TerminalFile)
                If line.Trim.Length = 0 OrElse line.Trim.StartsWith("password=", StringComparison.OrdinalIgnoreCase) Then Continue For
                Punches.Add(line.Split(","c).Select(Function(s) s.Trim).ToArray)
            Next
            Return True
        End Function

        Public Function IsTFTMachine(ByVal dwMachineNumber As Integer) As Boolean
            ' This stub always returns True whatever the device, whereas the SDK's IsTFTMachine
            ' reports whether the connected terminal is a TFT (colour-screen) model.
            Return True
        End Function

        Private Function NextPunch(ByRef enroll As Integer, ByRef verify As Integer, ByRef inout As Integer, ByRef time As DateTime) As Boolean
            If Not Connected() OrElse ReadIndex >= Punches.Count Then Return False
            Dim p = Punches(ReadIndex)
            ReadIndex += 1
            enroll = CInt(p(0))
            verify = CInt(p(1))
            inout = CInt(p(2))
            time = DateTime.ParseExact(p(3), {"yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm", "yyyy-MM-dd H:m:s", "yyyy-MM-dd H:m"}, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None)
            Return True
        End Function

        Public Function SSR_GetGeneralLogData(ByRef dwMachineNumber As Integer, ByRef dwEnrollNumber As Integer, ByRef dwVerifyMode As Integer, ByRef dwInOutMode As Integer,
                                              ByRef dwYear As Integer, ByRef dwMonth As Integer, ByRef dwDay As Integer, ByRef dwHour As Integer, ByRef dwMinute As Integer,
                                              ByRef dwSecond As Integer, ByRef dwWorkCode As Integer) As Boolean
            Dim t As DateTime
            If Not NextPunch(dwEnrollNumber, dwVerifyMode, dwInOutMode, t) Then Return False
            dwMachineNumber = MachineNumber
            dwYear = t.Year : dwMonth = t.Month : dwDay = t.Day
            dwHour = t.Hour : dwMinute = t.Minute : dwSecond = t.Second
            ' The work code is always 0 in this stub; the SDK returns the work code recorded with
            ' each punch.
            dwWorkCode = 0
            Return True
        End Function

        Public Function GetGeneralLogData(ByVal dwMachineNumber As Integer, ByRef dwTMachineNumber As Integer, ByRef dwEnrollNumber As Integer, ByRef dwEMachineNumber As Integer,
                                          ByRef dwVerifyMode As Integer, ByRef dwInOutMode As Integer,
                                          ByRef dwYear As Integer, ByRef dwMonth As Integer, ByRef dwDay As Integer, ByRef dwHour As Integer, ByRef dwMinute As Integer) As Boolean
            Dim t As DateTime
            If Not NextPunch(dwEnrollNumber, dwVerifyMode, dwInOutMode, t) Then Return False
            dwTMachineNumber = MachineNumber
            dwEMachineNumber = MachineNumber
            dwYear = t.Year : dwMonth = t.Month : dwDay = t.Day
            dwHour = t.Hour : dwMinute = t.Minute
            Return True
        End Function

        ' Empties the punches and keeps the password line.
        Public Function ClearGLog(ByVal dwMachineNumber As Integer) As Boolean
            If Not Connected() Then Return False
            Dim pw = PasswordLine(IO.File.ReadAllLines(TerminalFile))
            IO.File.WriteAllText(TerminalFile, If(pw Is Nothing, "", pw & Environment.NewLine))
            Punches.Clear()
            ReadIndex = 0
            Return True
        End Function

        Public Function RefreshData(ByVal dwMachineNumber As Integer) As Boolean
            Return Connected()
        End Function

        Public Sub Disconnect()
            TerminalFile = Nothing
            Punches.Clear()
            ReadIndex = 0
        End Sub
    End Class

End Namespace
