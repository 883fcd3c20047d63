' Stand-in for Microsoft SQL Server (not served here): a small TDS server on 127.0.0.1 that hands the
' work to SQLite (Mono.Data.Sqlite); only what this project's files send through SqlClient.
'
' Usage: mono SqlServer.exe <port> <sqlite-db-file> <login> <password> [schema.sql ...]
'   <port>      TCP port on 127.0.0.1; 0 picks a free one.
'   When ready it prints one line "LISTENING <port>" on standard output, then serves until killed.
'   Each schema.sql is a T-SQL script: its CREATE TABLE, CREATE INDEX and
'   ALTER TABLE ... ADD [CONSTRAINT x] DEFAULT (...) FOR [col] statements are applied; tables already
'   in the database file are kept; other statements in the scripts are skipped.
'   Clients connect with "Server=127.0.0.1,<port>;Database=<any>;User ID=<login>;Password=<password>".
'   With the environment variable TDS_TRACE set, each SQL batch and RPC call is written to standard error.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program
    Public Login As String
    Public Password As String

    Function Main(args As String()) As Integer
        If args.Length < 4 Then
            Console.Error.WriteLine("usage: mono SqlServer.exe <port> <sqlite-db-file> <login> <password> [schema.sql ...]")
            Return 1
        End If
        Login = args(2)
        Password = args(3)
        SqlEngine.Init(args(1))
        For i As Integer = 4 To args.Length - 1
            SqlEngine.RunScript(File.ReadAllText(args(i)))
        Next

        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("LISTENING " & CType(listener.LocalEndpoint, IPEndPoint).Port)
        Console.Out.Flush()
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            client.NoDelay = True
            Dim session As New TdsSession(client)
            Dim t As New Thread(AddressOf session.Run)
            t.IsBackground = True
            t.Start()
        Loop
    End Function
End Module
