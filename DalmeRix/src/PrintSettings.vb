''' <summary>
''' The last custom paper setup of a report type (keys w, h, left, right, top and bottom, in
''' centimeters), kept through xmlSettings in "&lt;startup&gt;\temp\reports\&lt;report type&gt;_PrintSettings.xml".
''' FrmCustomPrintSetup writes it; the viewer's "Last Custom Size" entry reads it.
''' </summary>
Public NotInheritable Class PrintSettings

    Private Shared Function GetFileName(ByVal Rep As Telerik.Reporting.Report) As String
        Return Application.StartupPath & "\temp\reports\" & Rep.GetType.ToString & "_PrintSettings.xml"
    End Function

    ''' <summary>
    ''' The stored text, e.g. "21" for key "w", or "" when the report type has none yet.
    ''' </summary>
    Public Shared Function GetKeyValue(ByVal Rep As Telerik.Reporting.Report, ByVal KeyName As String) As String
        Return xmlSettings.ReadXML(GetFileName(Rep), KeyName)
    End Function

    Public Shared Sub SetKeyValue(ByVal Rep As Telerik.Reporting.Report, ByVal KeyName As String, ByVal KeyValue As String)
        ValidateTempFolderExistance("reports")
        xmlSettings.WriteXML(GetFileName(Rep), KeyName, KeyValue)
    End Sub

End Class
