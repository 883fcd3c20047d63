Option Compare Text

#Region " IMPORTS "

Imports System.Xml
Imports DalmeRix.Zallevex_Library_Variables_and_Routines

#End Region

''' <summary>
''' Attendance Machine GridView For Fingerprint Scanners
''' </summary>
''' <remarks></remarks>
Public Class FrmGrid_Main

#Region " Variables "

    Dim MSharedData As New MachineSharedData
    Dim FingerPrintSharedData As New FingerPrintMachineSharedData
    Dim Binds As New BindingSource
    Dim ConStatus As BooleanCustomResult = Nothing
    ''Original DataTable Passed From The Callee Form To Here, 
    '' For Simplicity Filtering Is Handled By Client So We Don'r always need to call the Server/Computer list To get The Data.
    Dim AttendanceTbl As DataTable
    Dim FileName_Argument As String = ""
    Dim Is64Bit As Boolean = False

#End Region

#Region " Constructor "
    Public Sub New()
        ' Controls must exist before SuspendLayout and before the pickers are set.
        Me.InitializeComponent() 'Must Be Launched First!
        Try
            Me.SuspendLayout()
            ' This constructor blocks here until FrmConnect closes.
            With New FrmConnect
                .ShowDialog()
            End With
        Catch ex As Exception
            LogError(ex.ToString & ": :@FrmGrid_FrmMain.New")
            ' An error whose text contains "array" ends the whole process with End. Any other
            ' error returns with the form already built.
            If ex.ToString.Contains("array") Then
                MsgBox("Cannot Start Application" & vbNewLine & "No Arguments Passed!", MsgBoxStyle.Critical, "Error!")
                End
            Else
                MsgBox("Unexpected Error Occurd!", MsgBoxStyle.Critical, "")
            End If
            Return
        Finally
            Me.ResumeLayout()
        End Try
    End Sub

    ''' <summary>
    ''' Called From FrmConnect After Establishing Connection And Reading Attendance Data
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal tbl As DataTable, ByVal ConnectionStatus As BooleanCustomResult, ByVal FileName As String)
        MyBase.New()
        'We Need The Connection To Be Established In Order To be Able To Delete Attendance Data
        InitializeComponent() 'Must Be Launched First!
        FileName_Argument = FileName
        Try
            Me.SuspendLayout()

            ' The default range runs from one month ago up to now.
            StartDate_DatePicker.Value = Date.Now.AddMonths(-1)
            EndDate_DatePicker.Value = Date.Now

            ' AttendanceTbl keeps the table as passed in, not the styled copy. Filter and the clear-log
            ' backup both read it.
            AttendanceTbl = tbl
            If Not tbl Is Nothing Then
                Styling_AndLinkingGridToDataSource(MSharedData.StyleAttendanceTblForGrid(tbl))
                ' ConStatus is set only when a table is passed. Otherwise ClearLog and
                ' DisconnectMachine receive Nothing.
                ConStatus = ConnectionStatus
            End If
        Catch ex As Exception
            LogError(ex.ToString & ": :@FrmGrid.New(tbl)")
            MsgBox("Unexpected Error Occurd!", MsgBoxStyle.Critical, "")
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

                ' A DataTable can belong to only one DataSet, so a copy is added. Renaming it on
                ' the next line then leaves AttendanceTbl's name unchanged.
                DSX.Tables.Add(AttendanceTbl.Copy)
                'Define Table Name From The Current System Date We Will Be Able To Distinguish Different Copies Of the Machine LOGX
                DSX.Tables(0).TableName = CStr(Date.Now)
                Dim FileName = DSX.Tables(0).TableName.Replace("/", "-")
                FileName = FileName.Replace(":", "-")
                ' The backup file is written before the device log is cleared, so a failed
                ' backup leaves the log on the device.
                ' File.Exists is false for a folder, so CreateDirectory always runs. It leaves an
                ' existing Backups folder as it is.
                If Not IO.File.Exists(Application.StartupPath & "\Backups") Then
                    IO.Directory.CreateDirectory(Application.StartupPath & "\Backups")
                End If
                Dim fullpath As String = Application.StartupPath & "\Backups\" & FileName & ".xml"
                'Create File First
                IO.File.Create(fullpath).Dispose()
                'Write XML
                DSX.WriteXml(fullpath)

                Dim TmpConRes As BooleanCustomResult = FingerPrintSharedData.ClearLog(ConStatus, True)

                If Not TmpConRes.Result Then
                    MsgBox("Error Occurd while Trying to Clear Log, Please Make Sure The Machine Is Connected First", MsgBoxStyle.Critical, "Machine Is Not Connected")
                    Return
                End If
            End If
        Catch x As UnauthorizedAccessException
            MsgBox("Cannot Clear Log -Unauthorized Access Attempt!-, Please Try Again Later", MsgBoxStyle.Critical, "Unauthorized Access")
        Catch ex As Exception
            LogError(ex.ToString & ": :@FrmGrid.btnClearLog_Click")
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
            LogError(ex.ToString & ": :@FrmGrid.btnFilter_Click")
            MsgBox("Error while Trying To Search For Requested Data!", MsgBoxStyle.Exclamation, "Search Error!")
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub 'Search Button

    Private Sub BtnSaveSheet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSaveSheet.Click
        Dim SaveDialog As New SaveFileDialog
        ''Create A New DataSet To Add The Back Up Table
        Dim Backup_DataSet As New DataSet

        ' Sets the current file name filter string, which determines
        ' the choices that appear in the "Files of Type" box in the
        ' dialog box.
        SaveDialog.Filter = "XML Files(*.xml)|*.xml"

        ' Sets the default file extension to be ".xml".
        SaveDialog.DefaultExt = "xml"

        ' The dialog is never shown; only its FileName is used. The file always goes to the
        ' startup folder and replaces an earlier save with the same name.
        SaveDialog.FileName = FileName_Argument & ".xml"

        Try
            ''Original table
            Dim Old_Table As DataTable = CType(grdAttendsLog.DataSource, System.Data.DataTable)
            ''Add A Copy Of The Original table For The BackupDataSet.
            Backup_DataSet.Tables.Add(Old_Table.Copy())
            ''Set Table Name For Displaying It Correctly In The GridView Later
            Backup_DataSet.Tables(0).TableName = "TblX"
            Dim sfn As String = SaveDialog.FileName
            Backup_DataSet.WriteXml(Application.StartupPath & "\" & sfn)
            If IO.File.Exists(Application.StartupPath & "\" & sfn) Then
                MsgBox("Attendance Log Saved Successfully!")
            End If
        Catch ex As Exception
            LogError(ex.ToString & ": :@FrmGrid.BtnSaveSheet_Click")
            MsgBox("Error Occurd While Trying To Save Attendance Log", MsgBoxStyle.Critical, "Error!")
        End Try
    End Sub 'Save Sheet

    Sub Styling_AndLinkingGridToDataSource(ByVal Tbl As DataTable)
        With grdAttendsLog
            'Create Columns For Me.Designer And Styling
            .TableElement.RowHeight = 25

            With .Columns
                .Add("Count_")
                ' Item(Count - 1) is the column just added. Setting FieldName to its Name binds it
                ' to the data column of the same name.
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
            SortByDate.PropertyName = "Date_"
            SortByDate.Direction = System.ComponentModel.ListSortDirection.Ascending
            ' Rows sort by WorkerCode_ first, then by Date_. The descriptors are added before
            ' DataSource is set.
            .MasterTemplate.SortDescriptors.AddRange(SortByWorker, SortByDate)
            .DataSource = Tbl
        End With 'grdAttendsLog
    End Sub

    Private Sub FrmGrid_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only a user close asks the question and disconnects. Other close reasons skip both.
        If e.CloseReason = CloseReason.UserClosing Then ' X Close Is Used
            If MsgBox("Closing The Windows Will Close Connection With Machine, Close Anyway?", MsgBoxStyle.YesNo, "Close Connection?") = MsgBoxResult.Yes Then
                Dim DisconRes As BooleanCustomResult = FingerPrintSharedData.DisconnectMachine(ConStatus, True)
                ' A non-empty ErrorString is shown, but the form still closes.
                If DisconRes.ErrorString.Trim.Length > 0 Then MsgBox(DisconRes.ErrorString, MsgBoxStyle.Critical)
            Else
                ' Cancelling keeps both the form and the connection open.
                e.Cancel = True
            End If
        End If
    End Sub

End Class 'CLASS
