Option Compare Text

#Region " IMPORTS "

Imports DalmeRix.Zallevex_Library_Variables_and_Routines

#End Region

''' <summary>
''' Attendance GridView For Virdi UNIS Fingerprint Scanners (tEnter Table)
''' </summary>
''' <remarks></remarks>
Public Class FrmGrid_Main

#Region " Variables "

    Dim VirdiDB As DatabaseUtilities = Nothing
    ''Attendance Table Read From The UNIS Database, 
    '' For Simplicity Filtering Is Handled By Client So We Don't always need to call the Server To get The Data.
    Dim AttendanceTbl As DataTable
    Dim FileName_Argument As String = ""

#End Region

#Region " Constructor "
    Public Sub New()
        ' Controls must exist before SuspendLayout and before the pickers are set.
        Me.InitializeComponent() 'Must Be Launched First!
        Try
            Me.SuspendLayout()
            FileName_Argument = Environment.GetCommandLineArgs(1)

            Dim FullPath = Application.StartupPath + "\" + FileName_Argument + ".xml"

            If My.Computer.FileSystem.FileExists(FullPath) Then
                My.Computer.FileSystem.DeleteFile(FullPath)
            End If
        Catch ex As Exception
            LogError(ex.ToString & ": :@FrmGrid_Main.New")
            If ex.ToString.Contains("array") Then
                MsgBox("Cannot Start Application" & vbNewLine & "No Arguments Passed!", MsgBoxStyle.Critical, "Error!")
                End
            Else
                MsgBox("Unexpected Error Occurd!", MsgBoxStyle.Critical, "")
            End If
        Finally
            Me.ResumeLayout()
        End Try

        Try
            Me.SuspendLayout()

            ' The default range runs from one month ago up to now.
            StartDate_DatePicker.Value = Date.Now.AddMonths(-1)
            EndDate_DatePicker.Value = Date.Now

            VirdiDB = New DatabaseUtilities(My.Settings.ServerName, My.Settings.DatabaseName, My.Settings.Login, My.Settings.Password)
            AttendanceTbl = VirdiDB.GetAttendanceLog()
            Styling_AndLinkingGridToDataSource(AttendanceTbl)
        Catch ex As Exception
            LogError(ex.ToString & ": :@FrmGrid_Main.New(Database)")
            MsgBox("Cannot Read Attendance Log From Database, Please Re-check The Server Name, Database Name, Login And Password Settings", MsgBoxStyle.Critical, "Error")
        Finally
            Me.ResumeLayout()
        End Try
    End Sub

#End Region


    Private Sub btnClearLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearLog.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            If MsgBox("Clearing Log Will Clear All The Data Inside The Attendance Log." & vbNewLine & "Do You Want To Continue?", MsgBoxStyle.YesNo, "Attenntion") = MsgBoxResult.Yes Then
                Dim DSX As New DataSet

                DSX.Tables.Add(AttendanceTbl.Copy)
                'Define Table Name From The Current System Date We Will Be Able To Distinguish Different Copies Of the Machine LOGX
                DSX.Tables(0).TableName = CStr(Date.Now)
                Dim FileName = DSX.Tables(0).TableName.Replace("/", "-")
                FileName = FileName.Replace(":", "-")

                ' The backup is written before the table is emptied.
                If Not IO.File.Exists(Application.StartupPath & "\Backups") Then
                    IO.Directory.CreateDirectory(Application.StartupPath & "\Backups")
                End If
                Dim fullpath As String = Application.StartupPath & "\Backups\" & FileName & ".xml"
                'Create File First
                IO.File.Create(fullpath).Dispose()
                'Write XML
                DSX.WriteXml(fullpath)

                VirdiDB.ClearTable()
            End If
        Catch x As UnauthorizedAccessException
            MsgBox("Cannot Clear Log -Unauthorized Access Attempt!-, Please Try Again Later", MsgBoxStyle.Critical, "Unauthorized Access")
        Catch ex As Exception
            LogError(ex.ToString & ": :@FrmGrid_Main.btnClearLog_Click")
            MsgBox("Unexpected Error Occurd!", MsgBoxStyle.Critical, "")
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub btnFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFilter.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim StartDate As Integer = getdatex(StartDate_DatePicker.Value)
            Dim EndDate As Integer = getdatex(EndDate_DatePicker.Value)

            ' The filter always runs on the full AttendanceTbl, not on the grid's current rows, so filters
            ' do not stack. Both bounds are inclusive.
            Dim View As New DataView(AttendanceTbl, "DateX >= " & StartDate & " AND DateX <= " & EndDate & "", "WorkerCode_ ASC", DataViewRowState.CurrentRows)
            grdAttendsLog.DataSource = View.ToTable
            grdAttendsLog.Refresh()
        Catch ex As Exception
            LogError(ex.ToString & ": :@FrmGrid_Main.btnFilter_Click")
            MsgBox("Error while Trying To Search For Requested Data!", MsgBoxStyle.Exclamation, "Search Error!")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub 'Search Button

    Private Sub BtnSaveSheet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSaveSheet.Click
        ''Create A New DataSet To Add The Back Up Table
        Dim Backup_DataSet As New DataSet
        Try
            ''Table Shown In The Grid
            Dim Old_Table As DataTable = CType(grdAttendsLog.DataSource, System.Data.DataTable)
            Backup_DataSet.Tables.Add(Old_Table.Copy())
            ''Set Table Name For Displaying It Correctly In The GridView Later
            Backup_DataSet.Tables(0).TableName = "TblX"

            ' The file always goes to the startup folder and replaces an earlier save with the same name.
            Dim sfn As String = FileName_Argument & ".xml"
            Backup_DataSet.WriteXml(Application.StartupPath & "\" & sfn)
            If IO.File.Exists(Application.StartupPath & "\" & sfn) Then
                MsgBox("Attendance Log Saved Successfully!")
            End If
        Catch ex As Exception
            LogError(ex.ToString & ": :@FrmGrid_Main.BtnSaveSheet_Click")
            MsgBox("Error Occurd While Trying To Save Attendance Log", MsgBoxStyle.Critical, "Error!")
        End Try
    End Sub 'Save Sheet

    Sub Styling_AndLinkingGridToDataSource(ByVal Tbl As DataTable)
        With grdAttendsLog
            'Create Columns For Me.Designer And Styling
            .TableElement.RowHeight = 25

            With .Columns
                .Add("Count_")
                With .Item(.Count - 1)
                    .FieldName = .Name
                    .TextAlignment = ContentAlignment.MiddleCenter
                    .Width = 30
                End With

                .Add("WorkerCode_", "Employee Serial")
                With .Item(.Count - 1)
                    .FieldName = .Name
                    .TextAlignment = ContentAlignment.MiddleCenter
                    .Width = 100
                End With

                .Add("VerifyMode_", "Verify Mode")
                With .Item(.Count - 1)
                    .FieldName = .Name
                    .TextAlignment = ContentAlignment.MiddleCenter
                    .Width = 50
                End With

                .Add("InOutMode_", "Type Of Operation")
                With .Item(.Count - 1)
                    .FieldName = .Name
                    .TextAlignment = ContentAlignment.MiddleCenter
                    .Width = 100
                End With
                .Add("DateX_Str", "Date Of Operation")
                With .Item(.Count - 1)
                    .FieldName = .Name
                    .TextAlignment = ContentAlignment.MiddleCenter
                    .Width = 100
                End With
                .Add("TimeX_Str", "Time Of Operation")
                With .Item(.Count - 1)
                    .FieldName = .Name
                    .TextAlignment = ContentAlignment.MiddleCenter
                    .Width = 100
                End With

            End With 'Columns
            'Add Sorting
            Dim SortByWorker As New Telerik.WinControls.Data.SortDescriptor
            SortByWorker.PropertyName = "WorkerCode_"
            SortByWorker.Direction = System.ComponentModel.ListSortDirection.Ascending
            Dim SortByDate As New Telerik.WinControls.Data.SortDescriptor
            SortByDate.PropertyName = "DateX"
            SortByDate.Direction = System.ComponentModel.ListSortDirection.Ascending
            ' Rows sort by WorkerCode_ first, then by DateX. The descriptors are added before
            ' DataSource is set.
            .MasterTemplate.SortDescriptors.AddRange(SortByWorker, SortByDate)
            .DataSource = Tbl
        End With 'grdAttendsLog
    End Sub

End Class 'CLASS
