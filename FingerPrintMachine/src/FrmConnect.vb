Option Compare Text
Imports DalmeRix
Imports DalmeRix.Softex_Language
Imports DalmeRix.Zallevex_Library_Variables_and_Routines
Imports DalmeRix.SoftexUI
Imports DalmeRix.Softex_Language.Language
Imports System.IO
Imports DalmeRix.SoftexGridLib.SoftexTableData


Public Class FrmConnect

    '---------------------------------------------------------------------------------------------------------------------------------------
    '****************************************************************************
    '                                       Form Level Variables
    '****************************************************************************
    Dim FingerPrintSharedData As New FingerPrintMachineSharedData
    Dim ConnectionStatus As BooleanCustomResult = Nothing
    Dim FileName_Argument As String = ""
    Dim IPTableName As String = "IPAddresses"
    Dim IPPath As String = Application.StartupPath + "/IPAddresses.xml"
    Dim CommPasswordMode As FingerPrintMachineSharedData.EnumCommPasswords = FingerPrintMachineSharedData.EnumCommPasswords.NoPassword
    '--------------------------------------------------------------------------------------------------------------------------------------

    Sub New()

        '---------------------------------------------------------------------------------------------------------
        '/////////////////////////////////////////////////////////////////////////////////////////////////////////
        '                                       Form Intial Setup ( Do Not Edit )
        '/////////////////////////////////////////////////////////////////////////////////////////////////////////
        'This call is required by the designer.
        InitializeComponent()
        Try
            Me.SuspendLayout()
            txtPort.Text = My.Settings.Port
            ' The argument is read before the saved IP addresses, so a bad IP file cannot skip it.
            FileName_Argument = Environment.GetCommandLineArgs(1)

            Dim FullPath = Application.StartupPath + "\" + FileName_Argument + ".xml"

            If My.Computer.FileSystem.FileExists(FullPath) Then
                My.Computer.FileSystem.DeleteFile(FullPath)
            End If

            'Load Saved IP Addresses into the dropdown box
            If System.IO.File.Exists(IPPath) Then
                Dim ds As New DataSet
                ds.ReadXml(IPPath)
                txtIPAddress.LoadData(ds.Tables(IPTableName).DefaultView)
                txtIPAddress.Text = My.Settings.IPAddress
            End If
        Catch Ex As Exception
            LogError(Ex.ToString + ": :@FrmGrid_FrmMain.New")
            If Ex.ToString.Contains("array") Then
                MsgBox("Cannot Start Application" & vbCrLf & "No Arguments Passed!", MsgBoxStyle.Critical, "Error!")
                End
            Else
                MsgBox("Unexpected Error Occurd!")
            End If
        Finally
            Me.ResumeLayout()
        End Try
        'Do Not Remove
        '---------------------------------------------------------------------------------------------------------

    End Sub

    Private Sub btnConnect_Click(sender As Object, e As EventArgs) Handles btnConnect.Click
        Try
            Try
                Call FrmLoading_Wait.ShowForm_Custom()
                Dim ConnectResult As BooleanCustomResult = FingerPrintSharedData.ConnectStatus(txtIPAddress.Text.Trim, txtPort.Text.Trim, txtCommPassword.Text.Trim, CommPasswordMode, True)
                If ConnectResult.Result = True Then
                    btnConnect.Text = "Disconnect"
                    Dim AttendanceLog As DatatableCustomResult = FingerPrintSharedData.GetAttendanceLog(ConnectResult, True)
                    If AttendanceLog.ErrorString.Trim.Length > 0 Then
                        ' Nothing is shown: the read left the device disabled, so disconnecting
                        ' re-enables it, and the button goes back to Connect.
                        Call FrmLoading_Wait.CloseForm_Custom()
                        FingerPrintSharedData.DisconnectMachine(ConnectResult, True)
                        btnConnect.Text = "Connect"
                        MsgBox(AttendanceLog.ErrorString)
                    Else
                        ConnectionStatus = ConnectResult
                        Dim FrmGrid_Main As New FrmGrid_Main(AttendanceLog.ResultTbl, ConnectionStatus, FileName_Argument)
                        Call FrmLoading_Wait.CloseForm_Custom()
                        Me.Hide()
                        FrmGrid_Main.ShowDialog()
                        Me.Show()
                        btnConnect.Text = "Connect"
                    End If
                    AttendanceLog = Nothing
                Else
                    Call FrmLoading_Wait.CloseForm_Custom()
                    MsgBox(ConnectResult.ErrorString + " Please Re-check Your IP-Address And/Or Port Number And/Or Communication Password" & vbCrLf & "Plese Recheck the If You're Connected to The Same Network Of the Machine!", MsgBoxStyle.Critical, "Error")
                End If
            Catch Ex As TypeInitializationException
                MsgBox(Ex.ToString)
            Catch Ex As Exception
                LogError(Ex.ToString + ": :@FrmConnect_Main.btnConnect_Click")
                MsgBox("Unexpected Error Occurd!", MsgBoxStyle.Critical, "")
            End Try

        Finally
            Call FrmLoading_Wait.CloseForm_Custom()
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub bPoxLogo_Click(sender As Object, e As EventArgs) Handles bPoxLogo.Click
        Process.Start("www.vendor.example")
    End Sub

    Private Sub LnkLblAdd_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LnkLblAdd.LinkClicked
        Me.SaveIPAddressToXML(True)

    End Sub

    Private Sub LnkLblClear_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LnkLblClear.LinkClicked
        Dim DataTableIP As DataTable
        'Clear Saved IP Addresses into the dropdown box
        If System.IO.File.Exists(IPPath) = True Then
            Dim DataSetIP As New DataSet
            DataSetIP.ReadXml(IPPath)
            DataTableIP = DataSetIP.Tables(IPTableName)
            If DataTableIP.Rows.Count > 0 Then
                Dim Res = MsgBox("Are you sure you want to clear the whole list of saved IP Addresses?", MsgBoxStyle.YesNo, "")
                If Res = MsgBoxResult.Yes Then
                    System.IO.File.Delete(IPPath)
                    txtIPAddress.ClearAll()
                End If
            End If
        Else
            txtIPAddress.ClearAll()
        End If
    End Sub

    Private Sub FrmConnect_Main_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then 'Application is closing IF user is closing
            My.Settings.IPAddress = txtIPAddress.Text.Trim
            My.Settings.Port = txtPort.Text.Trim
            Me.SaveIPAddressToXML(False)

            Application.Exit()
        End If
    End Sub

    Private Sub ChckNoCommPass_CheckedChanged(sender As Object, e As EventArgs) Handles ChckNoCommPass.CheckedChanged
        If ChckNoCommPass.Checked = True Then
            lblCommPassword.Enabled = False
            txtCommPassword.Enabled = False
            txtCommPassword.Text = ""
            CommPasswordMode = FingerPrintMachineSharedData.EnumCommPasswords.NoPassword
        Else
            lblCommPassword.Enabled = True
            txtCommPassword.Enabled = True
            CommPasswordMode = FingerPrintMachineSharedData.EnumCommPasswords.Password
        End If
    End Sub

    '****************************************************************************
    '                           Sub: SaveIPAddressToXML
    '   Params:    FromLnkLbl( Boolean): Needs to refresh list or not
    '   Returns:   Void
    '   Visibility:Public   
    '   Logic : 1)Load data from IPAddressXML File if exists                                 
    '           2) Check if Current IP is New             
    '           3) If IP is New Add it to the existing table otherwise do nothing  
    '           4) If Called From LnkLbl, Reload data from XML (refresh)       
    '   Remarks: 
    '       1) Design Is to save in XML to save Performance
    '****************************************************************************
    Public Sub SaveIPAddressToXML(ByVal FromLnkLbl As Boolean)
        Dim NewAddedSerial As Integer
        Dim DataSetIP As New DataSet
        Dim DataTableIP As New DataTable(IPTableName)
        Dim CheckIfExists As Boolean = False
        NewAddedSerial = 0
        If txtIPAddress.Text.Trim <> String.Empty Then 'if not empty
            If File.Exists(IPPath) = True Then
                DataSetIP.ReadXml(IPPath)
                DataTableIP = DataSetIP.Tables(IPTableName)
                For Each row As DataRow In DataTableIP.Rows
                    If row("Name") = txtIPAddress.Text.Trim Then
                        'Record Exists set flag and Exit do not insert
                        CheckIfExists = True
                    End If
                Next
                If CheckIfExists = False Then
                    'Record does not exist let's insert
                    Dim TmpRow As DataRow = DataTableIP.NewRow
                    TmpRow("Name") = txtIPAddress.Text.Trim
                    TmpRow("Serial") = DataTableIP.Rows.Count + 1
                    NewAddedSerial = TmpRow("Serial")
                    DataTableIP.Rows.Add(TmpRow)
                End If
            Else
                With DataTableIP.Columns
                    .Add("Serial", GetType(Integer))
                    .Add("Name", GetType(String))
                End With
                Dim TmpRow As DataRow = DataTableIP.NewRow
                TmpRow("Name") = txtIPAddress.Text.Trim
                TmpRow("Serial") = DataTableIP.Rows.Count + 1
                NewAddedSerial = TmpRow("Serial")
                DataTableIP.Rows.Add(TmpRow)
            End If
            'Save modification to the XML file
            DataSetIP.Tables.Clear()
            DataSetIP.Tables.Add(DataTableIP.Copy())
            DataSetIP.WriteXml(IPPath)
            If FromLnkLbl = True Then
                'refresh the list from the XML file
                txtIPAddress.LoadData(DataTableIP.DefaultView)
                txtIPAddress.LockOnKey(NewAddedSerial)
            End If
        End If
    End Sub

End Class
