' Stand-in for Microsoft SQL Server (not served here): one client connection of the stand-in server
' (MS-TDS messages: PRELOGIN, LOGIN7, SQL batch, RPC, transaction manager request, attention).
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

''' <summary>
''' Handles one client connection, answering each message in full before reading the next, so unlike
''' SQL Server, where an attention request can cancel a batch that is still running, here it only
''' gets the acknowledging DONE.
''' </summary>
Public Class TdsSession
    Private Const PT_BATCH As Byte = 1, PT_RPC As Byte = 3, PT_ATTENTION As Byte = 6, PT_TRANSACTION As Byte = 14
    Private Const PT_LOGIN7 As Byte = 16, PT_PRELOGIN As Byte = 18

    Private ReadOnly Client As TcpClient
    Private ReadOnly Net As NetworkStream
    Private PacketSize As Integer = 4096
    Private Engine As SqlEngine
    Private TranDescriptor As Long
    Private Shared TranCounter As Long

    Public Sub New(c As TcpClient)
        Client = c
        Net = c.GetStream()
    End Sub

    Public Sub Run()
        Try
            Do
                Dim type As Byte = 0, status As Byte = 0
                Dim msg = ReadMessage(type, status)
                If msg Is Nothing Then Exit Do
                Dim w As New TdsWriter
                ' Status bit 8 = reset connection: the pool hands this connection to a new user.
                If (status And 8) <> 0 AndAlso Engine IsNot Nothing Then Engine.ResetSession()
                Select Case type
                    Case PT_PRELOGIN : Prelogin(w)
                    Case PT_LOGIN7
                        If Not Login(msg, w) Then Send(w) : Exit Do
                    Case PT_BATCH : Batch(msg, w)
                    Case PT_RPC : Rpc(msg, w)
                    Case PT_TRANSACTION : TransactionRequest(msg, w)
                    Case PT_ATTENTION : w.Done(TdsWriter.TOKEN_DONE, &H20, 0)
                    Case Else : Exit Do
                End Select
                Send(w)
            Loop
        Catch ex As IOException
        Catch ex As Exception
            Console.Error.WriteLine(ex.ToString())
        Finally
            If Engine IsNot Nothing Then Engine.Close()
            Client.Close()
        End Try
    End Sub

    Private Function ReadFully(buffer As Byte(), count As Integer) As Boolean
        Dim pos As Integer = 0
        While pos < count
            Dim n = Net.Read(buffer, pos, count - pos)
            If n <= 0 Then Return False
            pos += n
        End While
        Return True
    End Function

    ''' <summary>Reads packets up to the end-of-message bit and returns the joined payload.</summary>
    Private Function ReadMessage(ByRef type As Byte, ByRef status As Byte) As Byte()
        Dim data As New MemoryStream
        Dim header(7) As Byte
        Do
            If Not ReadFully(header, 8) Then Return Nothing
            type = header(0)
            status = status Or header(1)
            Dim length As Integer = (CInt(header(2)) << 8) Or header(3)
            Dim body(length - 9) As Byte
            If length > 8 AndAlso Not ReadFully(body, length - 8) Then Return Nothing
            data.Write(body, 0, body.Length)
            If (header(1) And 1) <> 0 Then Exit Do
        Loop
        Return data.ToArray()
    End Function

    Private Sub Send(w As TdsWriter)
        Dim data = w.Buf.ToArray()
        If data.Length = 0 Then Return
        Dim room = PacketSize - 8
        Dim pos As Integer = 0
        Dim id As Integer = 1
        Do
            Dim n = Math.Min(room, data.Length - pos)
            Dim last = pos + n >= data.Length
            Dim packet(n + 7) As Byte
            packet(0) = 4
            packet(1) = If(last, CByte(1), CByte(0))
            packet(2) = CByte((n + 8) >> 8) : packet(3) = CByte((n + 8) And &HFF)
            packet(4) = 0 : packet(5) = &H33
            packet(6) = CByte(id And &HFF)
            Array.Copy(data, pos, packet, 8, n)
            Net.Write(packet, 0, packet.Length)
            pos += n : id += 1
            If last Then Exit Do
        Loop
    End Sub

    ''' <summary>Requests from TDS 7.2 on start with ALL_HEADERS; its first DWORD is its own length.</summary>
    Private Shared Function SkipHeaders(msg As Byte()) As Integer
        If msg.Length < 4 Then Return 0
        Dim total = BitConverter.ToInt32(msg, 0)
        If total < 4 OrElse total > msg.Length Then Return 0
        Return total
    End Function

    ''' <summary>
    ''' The client's own PRELOGIN options are never read and every client gets this same reply,
    ''' whereas SQL Server bases its answer on what the client sent.
    ''' </summary>
    Private Sub Prelogin(w As TdsWriter)
        ' VERSION 11.0.3000, ENCRYPTION = 2 (not supported), INSTOPT = 0, MARS = 0.
        w.W.Write(New Byte() {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF,
                              11, 0, &HB, &HB8, 0, 0, 2, 0, 0})
    End Sub

    Private Shared Function LoginString(msg As Byte(), at As Integer) As String
        Dim offset As Integer = BitConverter.ToUInt16(msg, at)
        Dim length As Integer = BitConverter.ToUInt16(msg, at + 2)
        Return Encoding.Unicode.GetString(msg, offset, length * 2)
    End Function

    Private Function Login(msg As Byte(), w As TdsWriter) As Boolean
        Dim tdsVersion As UInteger = BitConverter.ToUInt32(msg, 4)
        Dim requestedSize As Integer = BitConverter.ToInt32(msg, 8)
        Dim user = LoginString(msg, 40)
        ' The password travels with each byte's nibbles swapped and then XORed with A5.
        Dim pwOffset As Integer = BitConverter.ToUInt16(msg, 44)
        Dim pwBytes(BitConverter.ToUInt16(msg, 46) * 2 - 1) As Byte
        For i As Integer = 0 To pwBytes.Length - 1
            Dim b As Integer = msg(pwOffset + i) Xor &HA5
            pwBytes(i) = CByte(((b << 4) And &HF0) Or (b >> 4))
        Next
        Dim pw = Encoding.Unicode.GetString(pwBytes)
        Dim database = LoginString(msg, 68)

        ' Only the one name and password pair is accepted, with no other logins or authentication
        ' kinds as in SQL Server.
        If user <> Program.Login OrElse pw <> Program.Password Then
            w.ErrorToken(18456, 14, "Login failed for user '" & user & "'.")
            w.Done(TdsWriter.TOKEN_DONE, 2, 0)
            Return False
        End If
        Engine = New SqlEngine()
        If requestedSize >= 512 AndAlso requestedSize <= 32767 Then PacketSize = requestedSize
        ' Any database name is accepted and echoed back, whereas SQL Server fails the login for a
        ' database it cannot open.
        If database = "" Then database = "master"
        ' A client asking for a TDS version below 7.2 still gets 7.4 acknowledged, while SQL
        ' Server acknowledges the version it will speak.
        If tdsVersion < &H72090002UI Then tdsVersion = &H74000004UI
        w.EnvChangeString(1, database, "master")
        w.EnvChangeBytes(7, TdsType.DefaultCollation, New Byte() {})
        w.LoginAck(tdsVersion)
        w.EnvChangeString(4, PacketSize.ToString(), "4096")
        w.Done(TdsWriter.TOKEN_DONE, 0, 0)
        Return True
    End Function

    Private Sub Batch(msg As Byte(), w As TdsWriter)
        Dim start = SkipHeaders(msg)
        Dim sql = Encoding.Unicode.GetString(msg, start, msg.Length - start)
        If Environment.GetEnvironmentVariable("TDS_TRACE") <> "" Then Console.Error.WriteLine("SQL " & sql)
        Dim results As New List(Of Object)
        Dim vars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Dim err = Engine.ExecuteBatch(sql, vars, results)
        WriteResults(w, results, TdsWriter.TOKEN_DONE)
        If err IsNot Nothing Then
            w.ErrorToken(err.Number, err.Severity, err.Message)
            w.Done(TdsWriter.TOKEN_DONE, 2, 0)
        Else
            w.Done(TdsWriter.TOKEN_DONE, 0, 0)
        End If
    End Sub

    Private Shared Sub WriteResults(w As TdsWriter, results As List(Of Object), doneToken As Byte)
        For Each r In results
            If TypeOf r Is ResultSet Then
                Dim rs = DirectCast(r, ResultSet)
                w.ColMetadata(rs)
                If rs.Browse Then w.TabNameAndColInfo(rs)
                For Each row In rs.Rows
                    w.Row(rs, row)
                Next
                w.Done(doneToken, &H11, rs.Rows.Count)
            Else
                w.Done(doneToken, &H11, CInt(r))
            End If
        Next
    End Sub

    Private Class RpcParam
        Public Name As String
        Public Output As Boolean
        Public Type As TdsType
        Public Value As Object
    End Class

    Private Sub Rpc(msg As Byte(), w As TdsWriter)
        Dim r As New BinaryReader(New MemoryStream(msg))
        r.BaseStream.Position = SkipHeaders(msg)
        Dim nameLen As Integer = r.ReadUInt16()
        Dim procName As String
        If nameLen = &HFFFF Then
            Dim id As Integer = r.ReadUInt16()
            ' Only procedure ID 10 is known; any other ID becomes a name that will not resolve,
            ' unlike SQL Server, which also serves its other built-in procedure IDs.
            procName = If(id = 10, "sp_executesql", "#" & id)
        Else
            procName = Encoding.Unicode.GetString(r.ReadBytes(nameLen * 2))
        End If
        r.ReadUInt16() ' option flags
        Dim prms As New List(Of RpcParam)
        While r.BaseStream.Position < r.BaseStream.Length
            Dim len As Integer = r.ReadByte()
            If len = &H80 OrElse len = &HFF Then Exit While ' a further RPC of the same batch: not used here
            Dim p As New RpcParam
            p.Name = Encoding.Unicode.GetString(r.ReadBytes(len * 2))
            p.Output = (r.ReadByte() And 1) <> 0
            p.Type = TdsType.Read(r)
            p.Value = p.Type.ReadValue(r)
            prms.Add(p)
        End While

        If Environment.GetEnvironmentVariable("TDS_TRACE") <> "" Then
            Console.Error.WriteLine("RPC " & procName & " " & String.Join(", ", prms.Select(Function(x) x.Name & "=" & TdsType.ToText(x.Value) & If(x.Output, " OUT", ""))))
        End If
        Dim vars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Dim results As New List(Of Object)
        Dim err As TdsError
        If procName.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            For i As Integer = 2 To prms.Count - 1
                vars(prms(i).Name) = prms(i).Value
            Next
            err = Engine.ExecuteBatch(CStr(prms(0).Value), vars, results)
        Else
            For Each p In prms
                vars(p.Name) = p.Value
            Next
            err = Engine.ExecuteProc(procName, vars, results)
        End If
        WriteResults(w, results, TdsWriter.TOKEN_DONEINPROC)
        If err IsNot Nothing Then
            w.ErrorToken(err.Number, err.Severity, err.Message)
            w.Done(TdsWriter.TOKEN_DONEPROC, 2, 0)
            Return
        End If
        ' The return status is always 0 here, whereas SQL Server sends the procedure's own RETURN
        ' value.
        w.ReturnStatus(0)
        For i As Integer = 0 To prms.Count - 1
            If prms(i).Output Then w.ReturnValue(i, prms(i).Name, prms(i).Type, vars(prms(i).Name))
        Next
        w.Done(TdsWriter.TOKEN_DONEPROC, 0, 0)
    End Sub

    Private Sub TransactionRequest(msg As Byte(), w As TdsWriter)
        Dim p = SkipHeaders(msg)
        Dim request As Integer = BitConverter.ToUInt16(msg, p)
        Try
            ' Only begin, commit and rollback are acted on; any other request type just gets a
            ' plain DONE, unlike SQL Server, which handles or rejects it.
            Select Case request
                Case 5 ' begin
                    Engine.BeginTran()
                    TranDescriptor = Interlocked.Increment(TranCounter)
                    w.EnvChangeBytes(8, BitConverter.GetBytes(TranDescriptor), New Byte() {})
                Case 7 ' commit
                    Engine.CommitTran()
                    w.EnvChangeBytes(9, New Byte() {}, BitConverter.GetBytes(TranDescriptor))
                Case 8 ' rollback
                    Engine.RollbackTran()
                    w.EnvChangeBytes(10, New Byte() {}, BitConverter.GetBytes(TranDescriptor))
            End Select
            w.Done(TdsWriter.TOKEN_DONE, 0, 0)
        Catch ex As Exception
            Dim err = SqlEngine.MapError(ex)
            w.ErrorToken(err.Number, err.Severity, err.Message)
            w.Done(TdsWriter.TOKEN_DONE, 2, 0)
        End Try
    End Sub
End Class
