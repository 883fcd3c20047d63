' Prepares a SqlDataAdapter to write a table back to a database whose key column is an identity.
' It takes the insert, delete and update commands generated by SqlCommandBuilder and gives unsaved
' new rows temporary negative keys. It also makes each insert return the server-assigned key into
' its row.
Imports System.Data.SqlClient
Public Class ZallevexCommandBuilder

    Sub New(ByRef Adaptx As SqlDataAdapter, ByRef TblData As DataTable, ByVal PrimaryColumnName As String)
        Dim Inscmd, Delcmd, Upcmd As SqlCommand
        Using DBcmd = New SqlCommandBuilder(Adaptx)
            Inscmd = DBcmd.GetInsertCommand()
            Delcmd = DBcmd.GetDeleteCommand()
            Upcmd = DBcmd.GetUpdateCommand()
        End Using
        Dim NewRowDefaultValue As Integer
        Dim LRetParam As SqlParameter
        NewRowDefaultValue = -1
        ' Added rows with no key get -1, -2 and so on. With two such rows the seed ends at -3, so
        ' keys generated later continue -3, -4, away from positive identities.
        For Each R As DataRow In TblData.Rows
            If R.RowState = DataRowState.Added AndAlso IsDBNull(R(PrimaryColumnName)) Then
                R(PrimaryColumnName) = NewRowDefaultValue
                NewRowDefaultValue -= 1
            End If
        Next

        With TblData
            .PrimaryKey = New DataColumn() {TblData.Columns(PrimaryColumnName)}
            With TblData.Columns(PrimaryColumnName)
                .AutoIncrement = True
                .AutoIncrementSeed = NewRowDefaultValue
                .AutoIncrementStep = -1
            End With
        End With

        'Add a return param for identity column on insert
        LRetParam = New SqlParameter("@newid", SqlDbType.Int, 4, PrimaryColumnName)
        LRetParam.Direction = ParameterDirection.Output
        Inscmd.Parameters.Add(LRetParam)
        With Inscmd
            ' After the insert, SCOPE_IDENTITY fills @newid. UpdatedRowSource then copies it into
            ' the key column, replacing the negative key.
            .CommandText &= " SELECT @newid=SCOPE_IDENTITY()"
            .UpdatedRowSource = UpdateRowSource.OutputParameters
        End With

        'Add the Insert, Delete and Update commands to the adapter
        Adaptx.InsertCommand = Inscmd
        Adaptx.DeleteCommand = Delcmd
        Adaptx.UpdateCommand = Upcmd
    End Sub
End Class
