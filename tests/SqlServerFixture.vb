Imports System.Data.SqlClient
Imports System.Diagnostics

' Starts the SQL Server stand-in (stubs/SqlServer) on a free port of 127.0.0.1 with the tEnter and
' SharedEmailsSentLogs scripts, for the test classes of the "SqlServer" collection.
Public Class SqlServerFixture
    Implements IDisposable
    Public Const Login As String = "tester"
    Public Const Password As String = "secret"
    Private ReadOnly Server As Process
    Private ReadOnly DbFile As String
    Public ReadOnly Port As Integer

    ''' <summary>
    ''' The server is started under mono with the database file, login, password and the two scripts
    ''' as arguments; the port is not chosen here but read back from the server's own output.
    ''' </summary>
    Public Sub New()
        Dim dir = AppDomain.CurrentDomain.BaseDirectory
        DbFile = Path.Combine(NewFolder("sql"), "test.db")
        Dim psi As New ProcessStartInfo("mono", String.Format("""{0}"" 0 ""{1}"" {2} {3} ""{4}"" ""{5}""",
            Path.Combine(dir, "SqlServer.exe"), DbFile, Login, Password, Path.Combine(dir, "tEnter.sql"), Path.Combine(dir, "Sql", "SharedEmailsSentLogs.sql")))
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        Server = Process.Start(psi)
        ' This blocks until the server writes its first line, and that line's second
        ' space-separated word becomes the port; for example, a second word of 50123 gives Port
        ' 50123. If the process ends before writing a line, ReadLine returns Nothing and the
        ' constructor throws.
        Port = CInt(Server.StandardOutput.ReadLine().Split(" "c)(1))
    End Sub

    Public ReadOnly Property ServerName As String
        Get
            Return "127.0.0.1," & Port
        End Get
    End Property

    Public Function ConnectionString(Optional database As String = "UNIS") As String
        Return "Server=" & ServerName & ";Database=" & database & ";User ID=" & Login & ";Password=" & Password
    End Function

    ''' <summary>
    ''' Each call opens and disposes its own connection, so calls share no transaction or session
    ''' state; the result is the affected row count.
    ''' </summary>
    Public Function Execute(sql As String) As Integer
        Using cn As New SqlConnection(ConnectionString()), cmd As New SqlCommand(sql, cn)
            cn.Open()
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    Public Function Scalar(sql As String) As Object
        Using cn As New SqlConnection(ConnectionString()), cmd As New SqlCommand(sql, cn)
            cn.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Pooled connections are cleared before the kill, so no pooled connection is left pointing
        ' at a server that is gone.
        SqlConnection.ClearAllPools()
        ' The HasExited check avoids calling Kill on a process that has already ended, which
        ' throws; WaitForExit then holds Dispose until the process is really gone.
        If Not Server.HasExited Then Server.Kill()
        Server.WaitForExit()
    End Sub
End Class

''' <summary>
''' xUnit creates one fixture for all classes marked Collection("SqlServer"), disposes it after the
''' last of them, and does not run those classes in parallel with one another.
''' </summary>
<CollectionDefinition("SqlServer")>
Public Class SqlServerCollection
    Implements ICollectionFixture(Of SqlServerFixture)
End Class
