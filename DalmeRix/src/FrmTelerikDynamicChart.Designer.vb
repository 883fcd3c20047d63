<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmTelerikDynamicChart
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
        Me.Chart1 = New Telerik.WinControls.UI.RadChartView()
        Me.PanelMainLeft = New System.Windows.Forms.Panel()
        Me.GroupChartSettings = New System.Windows.Forms.GroupBox()
        Me.chkpiechart = New System.Windows.Forms.RadioButton()
        Me.chklinechart = New System.Windows.Forms.RadioButton()
        Me.chkbarchart = New System.Windows.Forms.RadioButton()
        Me.LblSeperator001 = New System.Windows.Forms.Label()
        Me.BtnGenerate = New Telerik.WinControls.UI.RadButton()
        Me.LstColumns = New Telerik.WinControls.UI.RadListControl()
        Me.txtmainfield = New DalmeRix.ZallevexCTLS2.ComboX2()
        Me.lblMainTitleRows = New System.Windows.Forms.Label()
        Me.lbltitle = New System.Windows.Forms.Label()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelMainLeft.SuspendLayout()
        Me.GroupChartSettings.SuspendLayout()
        CType(Me.BtnGenerate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LstColumns, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Chart1
        '
        Me.Chart1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Chart1.Location = New System.Drawing.Point(252, 37)
        Me.Chart1.Name = "Chart1"
        Me.Chart1.SelectionMode = Telerik.WinControls.UI.ChartSelectionMode.SingleDataPoint
        Me.Chart1.ShowTrackBall = True
        Me.Chart1.Size = New System.Drawing.Size(505, 500)
        Me.Chart1.TabIndex = 0
        Me.Chart1.Text = "RadChartView1"
        '
        'PanelMainLeft
        '
        Me.PanelMainLeft.AutoScroll = True
        Me.PanelMainLeft.BackColor = System.Drawing.Color.WhiteSmoke
        Me.PanelMainLeft.Controls.Add(Me.GroupChartSettings)
        Me.PanelMainLeft.Controls.Add(Me.LblSeperator001)
        Me.PanelMainLeft.Controls.Add(Me.BtnGenerate)
        Me.PanelMainLeft.Controls.Add(Me.LstColumns)
        Me.PanelMainLeft.Controls.Add(Me.txtmainfield)
        Me.PanelMainLeft.Controls.Add(Me.lblMainTitleRows)
        Me.PanelMainLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelMainLeft.Location = New System.Drawing.Point(0, 0)
        Me.PanelMainLeft.Name = "PanelMainLeft"
        Me.PanelMainLeft.Padding = New System.Windows.Forms.Padding(10)
        Me.PanelMainLeft.Size = New System.Drawing.Size(252, 537)
        Me.PanelMainLeft.TabIndex = 1
        '
        'GroupChartSettings
        '
        Me.GroupChartSettings.Controls.Add(Me.chkpiechart)
        Me.GroupChartSettings.Controls.Add(Me.chklinechart)
        Me.GroupChartSettings.Controls.Add(Me.chkbarchart)
        Me.GroupChartSettings.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupChartSettings.Location = New System.Drawing.Point(10, 329)
        Me.GroupChartSettings.Name = "GroupChartSettings"
        Me.GroupChartSettings.Padding = New System.Windows.Forms.Padding(10)
        Me.GroupChartSettings.Size = New System.Drawing.Size(232, 183)
        Me.GroupChartSettings.TabIndex = 5
        Me.GroupChartSettings.TabStop = False
        Me.GroupChartSettings.Text = "Chart Settings"
        '
        'chkpiechart
        '
        Me.chkpiechart.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkpiechart.Location = New System.Drawing.Point(10, 67)
        Me.chkpiechart.Name = "chkpiechart"
        Me.chkpiechart.Size = New System.Drawing.Size(212, 22)
        Me.chkpiechart.TabIndex = 2
        Me.chkpiechart.TabStop = True
        Me.chkpiechart.Text = "Pie Chart"
        Me.chkpiechart.UseVisualStyleBackColor = True
        '
        'chklinechart
        '
        Me.chklinechart.Dock = System.Windows.Forms.DockStyle.Top
        Me.chklinechart.Location = New System.Drawing.Point(10, 45)
        Me.chklinechart.Name = "chklinechart"
        Me.chklinechart.Size = New System.Drawing.Size(212, 22)
        Me.chklinechart.TabIndex = 1
        Me.chklinechart.TabStop = True
        Me.chklinechart.Text = "Line Chart"
        Me.chklinechart.UseVisualStyleBackColor = True
        '
        'chkbarchart
        '
        Me.chkbarchart.Checked = True
        Me.chkbarchart.Dock = System.Windows.Forms.DockStyle.Top
        Me.chkbarchart.Location = New System.Drawing.Point(10, 23)
        Me.chkbarchart.Name = "chkbarchart"
        Me.chkbarchart.Size = New System.Drawing.Size(212, 22)
        Me.chkbarchart.TabIndex = 0
        Me.chkbarchart.TabStop = True
        Me.chkbarchart.Text = "Bar Chart"
        Me.chkbarchart.UseVisualStyleBackColor = True
        '
        'LblSeperator001
        '
        Me.LblSeperator001.Dock = System.Windows.Forms.DockStyle.Top
        Me.LblSeperator001.Location = New System.Drawing.Point(10, 321)
        Me.LblSeperator001.Name = "LblSeperator001"
        Me.LblSeperator001.Size = New System.Drawing.Size(232, 8)
        Me.LblSeperator001.TabIndex = 4
        '
        'BtnGenerate
        '
        Me.BtnGenerate.Dock = System.Windows.Forms.DockStyle.Top
        Me.BtnGenerate.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnGenerate.Location = New System.Drawing.Point(10, 287)
        Me.BtnGenerate.Name = "BtnGenerate"
        Me.BtnGenerate.Size = New System.Drawing.Size(232, 34)
        Me.BtnGenerate.TabIndex = 2
        Me.BtnGenerate.Text = "Build Chart"
        '
        'LstColumns
        '
        Me.LstColumns.CaseSensitiveSort = True
        Me.LstColumns.Dock = System.Windows.Forms.DockStyle.Top
        Me.LstColumns.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LstColumns.ItemHeight = 25
        Me.LstColumns.Location = New System.Drawing.Point(10, 47)
        Me.LstColumns.Name = "LstColumns"
        Me.LstColumns.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.LstColumns.Size = New System.Drawing.Size(232, 240)
        Me.LstColumns.TabIndex = 3
        Me.LstColumns.Text = "RadListControl1"
        '
        'txtmainfield
        '
        Me.txtmainfield.AllowSelectNone = True
        Me.txtmainfield.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtmainfield.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtmainfield.FormattingEnabled = True
        Me.txtmainfield.FreeEdit = False
        Me.txtmainfield.IsListLoaded = False
        Me.txtmainfield.Location = New System.Drawing.Point(10, 26)
        Me.txtmainfield.Name = "txtmainfield"
        Me.txtmainfield.Size = New System.Drawing.Size(232, 21)
        Me.txtmainfield.TabIndex = 0
        '
        'lblMainTitleRows
        '
        Me.lblMainTitleRows.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblMainTitleRows.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMainTitleRows.Location = New System.Drawing.Point(10, 10)
        Me.lblMainTitleRows.Name = "lblMainTitleRows"
        Me.lblMainTitleRows.Size = New System.Drawing.Size(232, 16)
        Me.lblMainTitleRows.TabIndex = 1
        Me.lblMainTitleRows.Text = "Main Title Field"
        '
        'lbltitle
        '
        Me.lbltitle.BackColor = System.Drawing.Color.White
        Me.lbltitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbltitle.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltitle.ForeColor = System.Drawing.Color.Blue
        Me.lbltitle.Location = New System.Drawing.Point(252, 0)
        Me.lbltitle.Name = "lbltitle"
        Me.lbltitle.Size = New System.Drawing.Size(505, 37)
        Me.lbltitle.TabIndex = 2
        Me.lbltitle.Text = "Report Title"
        Me.lbltitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FrmTelerikDynamicChart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(757, 537)
        Me.Controls.Add(Me.Chart1)
        Me.Controls.Add(Me.lbltitle)
        Me.Controls.Add(Me.PanelMainLeft)
        Me.DoubleBuffered = True
        Me.Name = "FrmTelerikDynamicChart"
        Me.Text = "Zallevex Dynamic Chart Engine"
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelMainLeft.ResumeLayout(False)
        Me.GroupChartSettings.ResumeLayout(False)
        CType(Me.BtnGenerate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LstColumns, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Chart1 As Telerik.WinControls.UI.RadChartView
    Friend WithEvents PanelMainLeft As System.Windows.Forms.Panel
    Friend WithEvents txtmainfield As DalmeRix.ZallevexCTLS2.ComboX2
    Friend WithEvents lblMainTitleRows As System.Windows.Forms.Label
    Friend WithEvents BtnGenerate As Telerik.WinControls.UI.RadButton
    Friend WithEvents lbltitle As System.Windows.Forms.Label
    Friend WithEvents LstColumns As Telerik.WinControls.UI.RadListControl
    Friend WithEvents LblSeperator001 As System.Windows.Forms.Label
    Friend WithEvents GroupChartSettings As System.Windows.Forms.GroupBox
    Friend WithEvents chkpiechart As System.Windows.Forms.RadioButton
    Friend WithEvents chklinechart As System.Windows.Forms.RadioButton
    Friend WithEvents chkbarchart As System.Windows.Forms.RadioButton
End Class
