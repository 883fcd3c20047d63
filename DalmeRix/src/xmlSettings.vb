' Stores and reads single string settings in an XML file by key name. WriteXML keeps each key in
' its own DataSet table named "Key" plus the key, with one column named after the key and one row,
' and saves the file with an inline schema. ReadXML finds the value by scanning for the first
' element named after the key. Both log errors instead of throwing.
Imports System.Xml

Public Module xmlSettings


    ''' <summary>
    ''' Returns the text of the first node named KeyName in document order, e.g. the &lt;Port&gt;
    ''' element inside the &lt;KeyPort&gt; table written by WriteXML; a missing file, a missing key
    ''' or a read error each give an empty string.
    ''' </summary>
    Public Function ReadXML(ByVal FileName As String, ByVal KeyName As String) As String
        Dim value As String = "" 'avoid a return nothing
        If System.IO.File.Exists(FileName) Then
            Try
                Using reader As New XmlTextReader(FileName)
                    ' Clearing the resolver stops the reader from fetching external DTDs or
                    ' entities.
                    reader.XmlResolver = Nothing
                    While reader.Read
                        'Well, here we just search for that node's name
                        If reader.Name = KeyName Then
                            value = reader.ReadString
                            Exit While
                        End If
                    End While
                    reader.Close()
                End Using
            Catch ex As Exception
                LogError(ex.ToString)
                Return ""
            End Try
        Else
            LogError("XML File Not Found: " & FileName)
        End If
        Return value
    End Function


    Public Sub WriteXML(ByVal FileName As String, ByVal KeyName As String, ByVal KeyValue As String)
        'suppose we don't know if we've made "Settings.xml" or not

        'Create a data set that will hold xml databa
        Dim ds As New DataSet("Settings")

        Try
            ' The file is rewritten whole from the DataSet each time, and WriteSchema stores the
            ' table layout inline so the next ReadXml rebuilds the same Key tables.
            If System.IO.File.Exists(FileName) Then
                'load the file (dataset) with existing data
                ds.ReadXml(FileName)
            End If


            ' An existing key table has its rows cleared before one new row is added, so each key
            ' holds exactly one value.
            If IsNothing(ds.Tables("Key" & KeyName)) Then


                Dim keyTable As New DataTable("Key" & KeyName)
                With keyTable
                    .Columns.Add(KeyName, GetType(String))

                    Dim keyRow As DataRow = .NewRow
                    keyRow(KeyName) = KeyValue
                    .Rows.Add(keyRow)
                    .AcceptChanges()
                End With

                ds.Tables.Add(keyTable)
            Else
                With ds.Tables("Key" & KeyName)
                    .Rows.Clear()
                    Dim keyRow As DataRow = .NewRow
                    keyRow(KeyName) = KeyValue
                    .Rows.Add(keyRow)
                    .AcceptChanges()
                End With

            End If
            'then save them
            ds.WriteXml(FileName, XmlWriteMode.WriteSchema)
        Catch ex As Exception
            LogError("DalmeRix: WriteXML : Details= " & ex.ToString)
        End Try
    End Sub

End Module
