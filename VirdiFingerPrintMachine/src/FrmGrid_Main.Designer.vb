<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmGrid_Main
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grdAttendsLog = New Telerik.WinControls.UI.RadGridView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.StartDate_DatePicker = New System.Windows.Forms.DateTimePicker()
        Me.EndDate_DatePicker = New System.Windows.Forms.DateTimePicker()
        Me.btnFilter = New System.Windows.Forms.Button()
        Me.lblToDate = New System.Windows.Forms.Label()
        Me.BtnSaveSheet = New System.Windows.Forms.Button()
        Me.lblFromDate = New System.Windows.Forms.Label()
        Me.btnClearLog = New System.Windows.Forms.Button()
        CType(Me.grdAttendsLog, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdAttendsLog.MasterTemplate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'grdAttendsLog
        '
        Me.grdAttendsLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdAttendsLog.Location = New System.Drawing.Point(0, 67)
        Me.grdAttendsLog.MasterTemplate.AllowAddNewRow = False
        Me.grdAttendsLog.MasterTemplate.AllowColumnReorder = False
        Me.grdAttendsLog.MasterTemplate.AllowDeleteRow = False
        Me.grdAttendsLog.MasterTemplate.AllowEditRow = False
        Me.grdAttendsLog.MasterTemplate.AllowRowReorder = True
        Me.grdAttendsLog.MasterTemplate.AutoSizeColumnsMode = Telerik.WinControls.UI.GridViewAutoSizeColumnsMode.Fill
        Me.grdAttendsLog.Name = "grdAttendsLog"
        Me.grdAttendsLog.Size = New System.Drawing.Size(799, 341)
        Me.grdAttendsLog.TabIndex = 0
        Me.grdAttendsLog.Text = "RadGridView1"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.StartDate_DatePicker)
        Me.Panel1.Controls.Add(Me.EndDate_DatePicker)
        Me.Panel1.Controls.Add(Me.btnFilter)
        Me.Panel1.Controls.Add(Me.lblToDate)
        Me.Panel1.Controls.Add(Me.BtnSaveSheet)
        Me.Panel1.Controls.Add(Me.lblFromDate)
        Me.Panel1.Controls.Add(Me.btnClearLog)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(799, 67)
        Me.Panel1.TabIndex = 1
        '
        'StartDate_DatePicker
        '
        Me.StartDate_DatePicker.CustomFormat = "dd/MM/yyyy"
        Me.StartDate_DatePicker.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.StartDate_DatePicker.Location = New System.Drawing.Point(73, 13)
        Me.StartDate_DatePicker.Name = "StartDate_DatePicker"
        Me.StartDate_DatePicker.Size = New System.Drawing.Size(145, 20)
        Me.StartDate_DatePicker.TabIndex = 9
        '
        'EndDate_DatePicker
        '
        Me.EndDate_DatePicker.CustomFormat = "dd/MM/yyyy"
        Me.EndDate_DatePicker.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.EndDate_DatePicker.Location = New System.Drawing.Point(73, 36)
        Me.EndDate_DatePicker.Name = "EndDate_DatePicker"
        Me.EndDate_DatePicker.Size = New System.Drawing.Size(145, 20)
        Me.EndDate_DatePicker.TabIndex = 8
        '
        'btnFilter
        '
        Me.btnFilter.Location = New System.Drawing.Point(224, 12)
        Me.btnFilter.Name = "btnFilter"
        Me.btnFilter.Size = New System.Drawing.Size(88, 46)
        Me.btnFilter.TabIndex = 4
        Me.btnFilter.Text = "Filter"
        Me.btnFilter.UseVisualStyleBackColor = True
        '
        'lblToDate
        '
        Me.lblToDate.AutoSize = True
        Me.lblToDate.Location = New System.Drawing.Point(12, 40)
        Me.lblToDate.Name = "lblToDate"
        Me.lblToDate.Size = New System.Drawing.Size(45, 13)
        Me.lblToDate.TabIndex = 7
        Me.lblToDate.Text = "To Date"
        '
        'BtnSaveSheet
        '
        Me.BtnSaveSheet.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnSaveSheet.Location = New System.Drawing.Point(535, 13)
        Me.BtnSaveSheet.Name = "BtnSaveSheet"
        Me.BtnSaveSheet.Size = New System.Drawing.Size(123, 44)
        Me.BtnSaveSheet.TabIndex = 5
        Me.BtnSaveSheet.Text = "&Save Attendance Log"
        Me.BtnSaveSheet.UseVisualStyleBackColor = True
        '
        'lblFromDate
        '
        Me.lblFromDate.AutoSize = True
        Me.lblFromDate.Location = New System.Drawing.Point(12, 17)
        Me.lblFromDate.Name = "lblFromDate"
        Me.lblFromDate.Size = New System.Drawing.Size(57, 13)
        Me.lblFromDate.TabIndex = 3
        Me.lblFromDate.Text = "From Date"
        '
        'btnClearLog
        '
        Me.btnClearLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClearLog.Location = New System.Drawing.Point(664, 13)
        Me.btnClearLog.Name = "btnClearLog"
        Me.btnClearLog.Size = New System.Drawing.Size(123, 44)
        Me.btnClearLog.TabIndex = 1
        Me.btnClearLog.Text = "Clear Attendance Log"
        Me.btnClearLog.UseVisualStyleBackColor = True
        '
        'FrmGrid_Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(799, 408)
        Me.Controls.Add(Me.grdAttendsLog)
        Me.Controls.Add(Me.Panel1)
        Me.DoubleBuffered = True
        Me.Name = "FrmGrid_Main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.grdAttendsLog.MasterTemplate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdAttendsLog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grdAttendsLog As Telerik.WinControls.UI.RadGridView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnClearLog As System.Windows.Forms.Button
    Friend WithEvents btnFilter As System.Windows.Forms.Button
    Friend WithEvents lblFromDate As System.Windows.Forms.Label
    Friend WithEvents BtnSaveSheet As System.Windows.Forms.Button
    Friend WithEvents lblToDate As System.Windows.Forms.Label
    Friend WithEvents StartDate_DatePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents EndDate_DatePicker As System.Windows.Forms.DateTimePicker
End Class
