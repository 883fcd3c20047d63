' Exception type that carries no message or data of its own.
Imports System.Data.SqlClient

Public Class SilentException : Inherits Exception
    Public Sub New()
        MyBase.New()
    End Sub
End Class
