Option Strict Off
Imports System.Data.SqlClient
Imports System.Xml
Imports System.IO

Public Class DifferentialCache
    Implements IDisposable

    Private TblName As String
    Private ConStr As String
    Private LastKey As String


    Private _EncryptionMethod As EnumEncryptionMethod = EnumEncryptionMethod.No_Encryption

    Public Enum EnumEncryptionMethod
        No_Encryption = 0
        ZallevexDatasetEncryptor = 1
    End Enum


    Public Property EncryptionMethod() As EnumEncryptionMethod
        Get
            Return _EncryptionMethod
        End Get
        Set(ByVal value As EnumEncryptionMethod)
            _EncryptionMethod = value
        End Set
    End Property

    '******************************** Log Section ********************************** 

    Public Shared EnableLogging As Boolean = False
    Private OverrideDBName As String = ""
    Private disposedValue As Boolean = False        ' To detect redundant calls

    Private ReadOnly Property KeysFile() As String
        Get
            ' Each database name has its own keys file. Tables share that file and are told
            ' apart by KeyName. For example, table Items with name B uses keysfile-B.xml, key
            ' diffCacheItems and data file DiffItems-B.dat.
            If OverrideDBName.Trim.Length = 0 Then
                Return Application.StartupPath & "\keysfile.xml"
            Else
                Return Application.StartupPath & "\keysfile-" & OverrideDBName & ".xml"
            End If

        End Get
    End Property

    Public Sub New(ByVal _TableName As String, ByVal _ConnectionString As String, ByVal _ParallelDBName As String)
        Me.New(_TableName, _ConnectionString)
        OverrideDBName = _ParallelDBName
        ' The key was read above from the plain keys file; this database's own keys file holds it.
        LastKey = If(File.Exists(KeysFile), xmlSettings.ReadXML(KeysFile, KeyName), "")
    End Sub

    Public Sub New(ByVal TableName As String, ByVal ConnectionString As String)
        TblName = TableName
        ConStr = ConnectionString
        If File.Exists(KeysFile) Then
            Try
                LastKey = xmlSettings.ReadXML(KeysFile, KeyName)
                If LastKey.Length = 0 Then LastKey = ""
            Catch ex As Exception
                LogError(ex.ToString)
            End Try
        Else
            LastKey = ""
        End If
    End Sub

    Private ReadOnly Property KeyName() As String
        Get
            ' Key names must differ between tables that share a keys file.
            Return "diffCache" & TblName
        End Get
    End Property

    Public Property KeyValue() As String
        Get
            Return LastKey
        End Get
        Set(ByVal value As String)
            xmlSettings.WriteXML(KeysFile, KeyName, value)
        End Set
    End Property

    Private ReadOnly Property GetDataFileName() As String
        Get
            If OverrideDBName.Trim.Length = 0 Then
                Return Application.StartupPath & "\Diff" & TblName & ".dat"
            Else
                Return Application.StartupPath & "\Diff" & TblName & "-" & OverrideDBName & ".dat"
            End If

        End Get
    End Property

    ''' <summary>
    ''' Returns the merged copy and rewrites the disk file on every call, as XML with schema or
    ''' encrypted, depending on EncryptionMethod.
    ''' </summary>
    Public Function GetDataTable(Optional ByVal MustReload As Boolean = False) As DataTable

        Dim Tablex As New DataTable
        Try
            'Either forced to reload or there is no Last Key
            If (MustReload Or LastKey.Length = 0) Then
                LastKey = ""
                Dim DS As DataSet = GetDataFromServer()
                If DS.Tables.Count > 0 Then
                    Tablex = DS.Tables(0)
                    If DS.Tables(0).Rows.Count() = 0 Then File.Delete(GetDataFileName)
                End If
                DS = Nothing
            Else
                'Loads Cache from file
                Tablex = GetDataTableFromFile()
                Dim CountColumnsFromFileOrByForce As Integer = 0
                ' A missing or unreadable file, or an empty copy, forces a full reload. Count
                ' stays 0, so the column check on the server result is skipped.
                If Tablex.TableName = "error" Or Tablex.Rows.Count = 0 Then
                    LastKey = ""
                Else
                    CountColumnsFromFileOrByForce = Tablex.Columns.Count
                End If

                Dim DS As DataSet = GetDataFromServer(CountColumnsFromFileOrByForce)
                ' After a full reload the server result replaces the copy. Otherwise,
                ' deletions are applied before updates.
                If Tablex.Rows.Count() = 0 Or LastKey.Length = 0 Then
                    Tablex = DS.Tables(0)
                Else
                    'Delete
                    If Not IsNothing(DS.Tables(1)) Then
                        If DS.Tables(1).Rows.Count > 0 Then DeleteRows(Tablex, DS.Tables(1))
                    End If
                    'Updates
                    If Not IsNothing(DS.Tables(0)) Then
                        If DS.Tables(0).Rows.Count > 0 Then UpdateRows(Tablex, DS.Tables(0))
                    End If
                End If
                DS = Nothing

            End If

            Tablex.TableName = TblName
            ' AcceptChanges removes rows that DeleteRows marked as deleted and resets all row
            ' states. The saved file and the returned table then hold only current rows.
            Tablex.AcceptChanges()
            '================ Serialize each time ================
            Select Case EncryptionMethod
                Case EnumEncryptionMethod.No_Encryption
                    Tablex.WriteXml(GetDataFileName, XmlWriteMode.WriteSchema, True)
                Case EnumEncryptionMethod.ZallevexDatasetEncryptor
                    ' The encryptor is given the DataSet that owns the table. DataSet is
                    ' Nothing for a table that is not held in one.
                    ZallevexEncryptor.EncryptDataSetToFile(Tablex.DataSet, GetDataFileName)
            End Select

        Catch ex As Exception
            LogError(ex.ToString & " :: @DifferentialCache.GetDataTable")
            ' The fetch already stored the server's new key; the key this request was built from
            ' is stored again, so the next load asks for the same changes.
            KeyValue = LastKey
            ' On any failure the last disk copy is returned. If there is none, an empty table
            ' named "error" is returned.
            Tablex = GetDataTableFromFile()
        End Try

        Return Tablex
    End Function

    ''' <summary>
    ''' Adds the updated rows and deletes deleted rows to the current datatable of the local cache, then
    ''' saves it to file depending on the specified encryption method.
    ''' Then updates the Last Update Key
    '''  </summary>
    ''' <param name="UpdatedTbl">Updated Table</param>
    ''' <param name="NewServerKey">The server key attached to the updated table</param>
    ''' <param name="DeletedTbl">Deleted Table</param>
    ''' <returns>The latest datatable of the cached items</returns>
    Public Function GetDataTable_Without_GetDataFromServer(ByVal UpdatedTbl As DataTable, ByVal DeletedTbl As DataTable, ByVal NewServerKey As String) As DataTable

        Dim Tablex As New DataTable
        Try
            Tablex = GetDataTableFromFile()
            If Tablex.TableName = "error" OrElse Tablex.Rows.Count = 0 Then
                ' With no usable cache, the updated rows become the whole copy.
                Tablex = UpdatedTbl
            Else
                'Delete
                If Not IsNothing(DeletedTbl) Then
                    If DeletedTbl.Rows.Count > 0 Then DeleteRows(Tablex, DeletedTbl)
                End If
                'Updates
                If Not IsNothing(UpdatedTbl) Then
                    If UpdatedTbl.Rows.Count > 0 Then UpdateRows(Tablex, UpdatedTbl)
                End If
            End If
            Tablex.TableName = TblName
            Tablex.AcceptChanges()
            'Serialize each time
            Select Case EncryptionMethod
                Case EnumEncryptionMethod.No_Encryption
                    Tablex.WriteXml(GetDataFileName, XmlWriteMode.WriteSchema, True)
                Case EnumEncryptionMethod.ZallevexDatasetEncryptor
                    ZallevexEncryptor.EncryptDataSetToFile(Tablex.DataSet, GetDataFileName)
            End Select
            ' The key is stored only after the merged file has been written. If merging or
            ' saving throws, the key is not advanced and the next load asks for the same
            ' changes again.
            KeyValue = NewServerKey
        Catch ex As Exception
            LogError(ex.ToString & " :: @DifferentialCache.GetDataTable")
            Tablex = GetDataTableFromFile()
        End Try

        Return Tablex

    End Function

    ''' <summary>
    ''' Returns Dataset with Two tables, 1st is updates, 2nd is deletes
    ''' </summary>
    ''' <param name="Count"></param>
    ''' <returns></returns>
    Public Function GetDataFromServer(Optional ByVal Count As Integer = 0) As DataSet
        '@count is to discover the columns count in the offline version, if less than online, then reload all rows.
        If EnableLogging Then LogError("Load from Server : " & GetDataFileName & " , Key Value : " & LastKey)
        Dim Dsx As New DataSet("D")
        Using Con As New SqlConnection(ConStr)
            Using cmd = New SqlCommand("DifferentialCache", Con)
                cmd.CommandType = CommandType.StoredProcedure
                With cmd.Parameters
                    ' The procedure returns its time in this output. It becomes the key for
                    ' the next differential request.
                    .Add("@servertime", SqlDbType.Int).Direction = ParameterDirection.Output
                    .AddWithValue("@tablename", TblName)
                    If LastKey.Length = 0 Then
                        .AddWithValue("@getallrows", 1)
                    Else
                        ' The stored key must be integer text. The conversion runs before the
                        ' Try below, so a bad key throws to the caller.
                        .AddWithValue("@lastkey", CType(LastKey, Integer))
                        .AddWithValue("@getallrows", 0)
                    End If
                End With
                Using da As New SqlDataAdapter(cmd)
                    Try
                        da.Fill(Dsx)
                        ' The setter only writes the key to the keys file. LastKey in memory
                        ' keeps the key this request was built from, and only a new instance
                        ' reads the stored value back.
                        KeyValue = CInt(cmd.Parameters("@servertime").Value)
                        If Count > 0 Then
                            If Dsx.Tables.Count > 0 Then
                                ' The server returned more columns than the cached copy holds,
                                ' so merging would lose the new columns. LastKey is cleared
                                ' and all rows are fetched again. The nested call passes Count
                                ' 0, so it never repeats this check.
                                If Dsx.Tables(0).Columns.Count > Count Then
                                    LastKey = ""
                                    Dsx = GetDataFromServer()
                                End If
                            End If
                        End If

                    Catch ex As Exception
                        LogError(ex.ToString & " :: @DifferentialCache.GetDataFromServer")
                        ' On failure the DataSet holds only the disk copy, as its first table.
                        Dsx.Tables.Clear()
                        Dsx.Tables.Add(GetDataTableFromFile)
                    End Try
                End Using
            End Using
        End Using
        Return Dsx
    End Function

    Public Function GetDataTableFromFile() As DataTable
        'If Table File exists, load it, else create new instance
        If EnableLogging Then LogError("Load from File : " & GetDataFileName)
        Dim Tablex As DataTable = Nothing
        Try

            If File.Exists(GetDataFileName) = True Then
                Select Case EncryptionMethod
                    Case EnumEncryptionMethod.No_Encryption
                        Tablex = New DataTable
                        Tablex.ReadXml(GetDataFileName)
                    Case EnumEncryptionMethod.ZallevexDatasetEncryptor
                        Tablex = ZallevexEncryptor.DecryptDataSetFromFile(GetDataFileName).Tables(0)
                End Select
            Else
                LogError("XML File Not Found: " & GetDataFileName & " : Managed Log")
                Tablex = New DataTable("error")
            End If
        Catch ex As Exception
            LogError(ex.ToString & " :: @DifferentialCache.GetDataTableFromFile")
            Tablex = New DataTable("error")
        End Try

        Return Tablex
    End Function

    ''' <summary>
    ''' Deletes the specified Rows in parameter DeletedTbl from Tablex
    ''' </summary>
    ''' <param name="Tablex">The DataTable that will suffer the Deleted rows</param>
    ''' <param name="DeletedTbl"></param>
    ''' <remarks></remarks>
    Private Sub DeleteRows(ByRef Tablex As DataTable, ByVal DeletedTbl As DataTable)
        ' Every row of DeletedTbl must have a "serial" column. Matched rows are only marked as
        ' deleted here. They leave the table on AcceptChanges.
        Dim DV As New DataView(Tablex)
        ' GetIndexOfSerialInDV needs the view sorted by serial.
        DV.Sort = "serial"
        Dim index As Integer
        For Each drowDelete As DataRow In DeletedTbl.Rows
            index = GetIndexOfSerialInDV(drowDelete("serial"), DV)
            If index >= 0 AndAlso DV(index)("serial") = drowDelete("serial") Then DV(index).Delete()
        Next

    End Sub

    ''' <summary>
    ''' Updates or Add rows from UpdatedTbl
    ''' </summary>
    ''' <param name="Tablex">Source DataTable</param>
    ''' <param name="UpdatedTbl">Updated Bunch of Rows</param>
    ''' <remarks></remarks>
    Private Sub UpdateRows(ByRef Tablex As DataTable, ByVal UpdatedTbl As DataTable)
        'ne9esser el Columns ma bein el available w ma bein el ray7 3ala served nefsi.
        Dim index As Integer
        'note3mil trim 3al QueryView men el serial
        'el serial dayman bazedo.. ye3ne 3al tol this.

        If Tablex.Columns.Count > UpdatedTbl.Columns.Count Then
            With Tablex.Columns
                ' Columns are walked from the last to the first, so RemoveAt does not shift
                ' the indexes still to be visited. This drops cached columns that the update
                ' no longer sends.
                For i As Integer = .Count - 1 To 0 Step -1
                    If Not UpdatedTbl.Columns.Contains(.Item(i).ColumnName) Then Tablex.Columns.RemoveAt(i)
                Next
            End With

        End If

        Dim NewRow As DataRow = Nothing
        Dim DV As New DataView(Tablex)
        ' GetIndexOfSerialInDV needs the view sorted by serial. DV.Count - 1 is then the row
        ' with the highest serial. Callers only get here when Tablex has rows.
        DV.Sort = "serial"

        For Each drow As DataRow In UpdatedTbl.Rows
            ' A serial above the highest cached one cannot be in the copy, so it is appended
            ' without a search. For example, a cached maximum of 120 and an incoming 121 add a
            ' new row.
            If drow("serial") > DV(DV.Count - 1)("serial") Then
                NewRow = Tablex.NewRow
                For Each dc As DataColumn In UpdatedTbl.Columns
                    NewRow(dc.ColumnName) = drow(dc.ColumnName)
                Next
                Tablex.Rows.Add(NewRow)
            Else
                ' A serial that is not found is treated as a new row and appended.
                index = GetIndexOfSerialInDV(CInt(drow("serial")), DV)
                If index >= 0 AndAlso DV(index)("serial") = drow("serial") Then
                    For Each dc As DataColumn In UpdatedTbl.Columns
                        DV(index)(dc.ColumnName) = drow(dc.ColumnName)
                    Next
                Else
                    NewRow = Tablex.NewRow
                    For Each dc As DataColumn In UpdatedTbl.Columns
                        NewRow(dc.ColumnName) = drow(dc.ColumnName)
                    Next
                    Tablex.Rows.Add(NewRow)
                End If
            End If

        Next
    End Sub

    ''' <summary>
    ''' Search about Serial in View
    ''' </summary>
    ''' <param name="Serial"></param>
    ''' <param name="DV"></param>
    ''' <returns></returns>
    ''' <remarks>Searching of any field of dataview</remarks>
    Private Function GetIndexOfSerialInDV(ByVal Serial As Integer, ByVal DV As DataView) As Integer
        'el tabla 8+ndha el index values men awel el ba3d b-1 sa8ayer.
        Dim Low As Integer = 0         'Starting index
        Dim High As Integer = DV.Count - 1      'Last index (length - 1)
        Dim Done As Boolean = False     'BinarySearch result
        Dim MiddleIndex As Integer      'Middle of low and high index
        ' This is a binary search on the view sorted by serial. Low and High move to
        ' MiddleIndex rather than past it, so the range shrinks without skipping a row. When
        ' the view has fewer than two rows the loop never runs and 0 is returned.
        Do While Done = False And Low < High
            ' Once at most three rows remain (High - Low <= 2), they are scanned in order. If
            ' the serial is not among them, 0 is returned.
            If Low + 3 > High Then
                For i As Integer = Low To High
                    If DV(i).Item("serial") = Serial Then
                        Return i
                    End If
                Next
                Return 0
            Else

                ' For example, Low 0 and High 9 give 0 + Ceiling(9 / 2) = 5.
                MiddleIndex = CInt(Low + Math.Ceiling((High - Low) / 2))
                Try
                    With DV(MiddleIndex)
                        Select Case CInt(.Item("serial"))
                            Case Is > Serial
                                High = MiddleIndex
                            Case Is < Serial
                                Low = MiddleIndex
                            Case Is = Serial
                                Done = True
                        End Select
                    End With
                Catch ex As Exception
                    ' Any failure reading the middle row returns -1 instead of an index.
                    Return -1
                End Try
            End If
        Loop
        Return MiddleIndex
    End Function

    ''' <summary>
    ''' Only the data file is removed. On the next GetDataTable the file is missing, so LastKey
    ''' is cleared and all rows are fetched.
    ''' </summary>
    Public Sub ClearCacheOnDisk()
        If File.Exists(GetDataFileName) Then File.Delete(GetDataFileName)
    End Sub

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
