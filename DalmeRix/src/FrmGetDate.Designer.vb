<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmGetDate
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents lbltitle As System.Windows.Forms.Label
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents BtnConfirm As System.Windows.Forms.Button
    Friend WithEvents txtto As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtfrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents LblToDate As System.Windows.Forms.Label
    Friend WithEvents LblFromDate As System.Windows.Forms.Label
    Private WithEvents BtnToday As Telerik.WinControls.UI.RadButton
    Private WithEvents BtnThisMonth As Telerik.WinControls.UI.RadButton
    Private WithEvents BtnTHisYear As Telerik.WinControls.UI.RadButton
    Private WithEvents BtnYesterday As Telerik.WinControls.UI.RadButton
    Private WithEvents BtnLastMonth As Telerik.WinControls.UI.RadButton
    Private WithEvents BtnLastYear As Telerik.WinControls.UI.RadButton
    Friend WithEvents PanelFilterByMonthYear As System.Windows.Forms.Panel
    Friend WithEvents txtquickMonth As DalmeRix.ZallevexCTLS2.ComboX2
    Friend WithEvents txtquickyear As DalmeRix.ZallevexCTLS2.ComboX2
    Friend WithEvents PanelSeperator As System.Windows.Forms.Panel
    Friend WithEvents btnallData As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
Private Sub InitializeComponent()
        Me.lbltitle = New System.Windows.Forms.Label
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.btnallData = New System.Windows.Forms.Button
        Me.BtnConfirm = New System.Windows.Forms.Button
        Me.txtto = New System.Windows.Forms.DateTimePicker
        Me.txtfrom = New System.Windows.Forms.DateTimePicker
        Me.LblToDate = New System.Windows.Forms.Label
        Me.LblFromDate = New System.Windows.Forms.Label
        Me.BtnToday = New Telerik.WinControls.UI.RadButton
        Me.BtnThisMonth = New Telerik.WinControls.UI.RadButton
        Me.BtnTHisYear = New Telerik.WinControls.UI.RadButton
        Me.BtnYesterday = New Telerik.WinControls.UI.RadButton
        Me.BtnLastMonth = New Telerik.WinControls.UI.RadButton
        Me.BtnLastYear = New Telerik.WinControls.UI.RadButton
        Me.PanelFilterByMonthYear = New System.Windows.Forms.Panel
        Me.txtquickyear = New DalmeRix.ZallevexCTLS2.ComboX2
        Me.txtquickMonth = New DalmeRix.ZallevexCTLS2.ComboX2
        Me.PanelSeperator = New System.Windows.Forms.Panel
        CType(Me.BtnToday, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BtnThisMonth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BtnTHisYear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BtnYesterday, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BtnLastMonth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BtnLastYear, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelFilterByMonthYear.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbltitle
        '
        Me.lbltitle.BackColor = System.Drawing.Color.Transparent
        Me.lbltitle.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lbltitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbltitle.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.lbltitle.ForeColor = System.Drawing.Color.White
        Me.lbltitle.Location = New System.Drawing.Point(0, 0)
        Me.lbltitle.Name = "lbltitle"
        Me.lbltitle.Size = New System.Drawing.Size(341, 41)
        Me.lbltitle.TabIndex = 0
        Me.lbltitle.Text = "رجاء إختيار الفترة"
        Me.lbltitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BtnCancel
        '
        Me.BtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCancel.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.BtnCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnCancel.Location = New System.Drawing.Point(9, 104)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(103, 34)
        Me.BtnCancel.TabIndex = 4
        Me.BtnCancel.Text = "إلغاء"
        Me.BtnCancel.UseVisualStyleBackColor = False
        '
        'btnallData
        '
        Me.btnallData.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnallData.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.btnallData.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.btnallData.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnallData.Location = New System.Drawing.Point(119, 104)
        Me.btnallData.Name = "btnallData"
        Me.btnallData.Size = New System.Drawing.Size(103, 34)
        Me.btnallData.TabIndex = 3
        Me.btnallData.Text = "كل البيانات"
        Me.btnallData.UseVisualStyleBackColor = False
        '
        'BtnConfirm
        '
        Me.BtnConfirm.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnConfirm.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.BtnConfirm.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.BtnConfirm.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnConfirm.Location = New System.Drawing.Point(229, 104)
        Me.BtnConfirm.Name = "BtnConfirm"
        Me.BtnConfirm.Size = New System.Drawing.Size(103, 34)
        Me.BtnConfirm.TabIndex = 2
        Me.BtnConfirm.Text = "تأكيد الإختيار"
        Me.BtnConfirm.UseVisualStyleBackColor = False
        '
        'txtto
        '
        Me.txtto.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtto.CalendarTitleBackColor = System.Drawing.SystemColors.Desktop
        Me.txtto.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtto.Location = New System.Drawing.Point(9, 72)
        Me.txtto.Name = "txtto"
        Me.txtto.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txtto.Size = New System.Drawing.Size(258, 21)
        Me.txtto.TabIndex = 1
        Me.txtto.Value = New Date(2004, 8, 2, 2, 41, 15, 736)
        '
        'txtfrom
        '
        Me.txtfrom.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtfrom.CalendarTitleBackColor = System.Drawing.SystemColors.Desktop
        Me.txtfrom.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtfrom.Location = New System.Drawing.Point(9, 44)
        Me.txtfrom.Name = "txtfrom"
        Me.txtfrom.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txtfrom.Size = New System.Drawing.Size(258, 21)
        Me.txtfrom.TabIndex = 0
        Me.txtfrom.Value = New Date(2004, 8, 2, 2, 41, 15, 786)
        '
        'LblToDate
        '
        Me.LblToDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblToDate.BackColor = System.Drawing.Color.Transparent
        Me.LblToDate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.LblToDate.ForeColor = System.Drawing.Color.White
        Me.LblToDate.Location = New System.Drawing.Point(273, 76)
        Me.LblToDate.Name = "LblToDate"
        Me.LblToDate.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.LblToDate.Size = New System.Drawing.Size(56, 16)
        Me.LblToDate.TabIndex = 8
        Me.LblToDate.Text = "إلى"
        Me.LblToDate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblFromDate
        '
        Me.LblFromDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblFromDate.BackColor = System.Drawing.Color.Transparent
        Me.LblFromDate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.LblFromDate.ForeColor = System.Drawing.Color.White
        Me.LblFromDate.Location = New System.Drawing.Point(273, 49)
        Me.LblFromDate.Name = "LblFromDate"
        Me.LblFromDate.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.LblFromDate.Size = New System.Drawing.Size(56, 16)
        Me.LblFromDate.TabIndex = 5
        Me.LblFromDate.Text = "من"
        Me.LblFromDate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BtnToday
        '
        Me.BtnToday.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnToday.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnToday.Location = New System.Drawing.Point(229, 144)
        Me.BtnToday.Name = "BtnToday"
        Me.BtnToday.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.BtnToday.RootElement.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.BtnToday.Size = New System.Drawing.Size(102, 29)
        Me.BtnToday.TabIndex = 5
        Me.BtnToday.Text = "اليوم الحالى"
        Me.BtnToday.ThemeName = "ControlDefault"
        '
        'BtnThisMonth
        '
        Me.BtnThisMonth.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnThisMonth.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnThisMonth.Location = New System.Drawing.Point(119, 144)
        Me.BtnThisMonth.Name = "BtnThisMonth"
        Me.BtnThisMonth.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.BtnThisMonth.RootElement.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.BtnThisMonth.Size = New System.Drawing.Size(102, 29)
        Me.BtnThisMonth.TabIndex = 6
        Me.BtnThisMonth.Text = "الشهر الحالى"
        Me.BtnThisMonth.ThemeName = "ControlDefault"
        '
        'BtnTHisYear
        '
        Me.BtnTHisYear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnTHisYear.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnTHisYear.Location = New System.Drawing.Point(10, 144)
        Me.BtnTHisYear.Name = "BtnTHisYear"
        Me.BtnTHisYear.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.BtnTHisYear.RootElement.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.BtnTHisYear.Size = New System.Drawing.Size(102, 29)
        Me.BtnTHisYear.TabIndex = 7
        Me.BtnTHisYear.Text = "العام الحالى"
        Me.BtnTHisYear.ThemeName = "ControlDefault"
        '
        'BtnYesterday
        '
        Me.BtnYesterday.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnYesterday.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnYesterday.Location = New System.Drawing.Point(229, 190)
        Me.BtnYesterday.Name = "BtnYesterday"
        Me.BtnYesterday.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.BtnYesterday.RootElement.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.BtnYesterday.Size = New System.Drawing.Size(102, 29)
        Me.BtnYesterday.TabIndex = 8
        Me.BtnYesterday.Text = "اليوم السابق"
        Me.BtnYesterday.ThemeName = "ControlDefault"
        '
        'BtnLastMonth
        '
        Me.BtnLastMonth.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnLastMonth.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnLastMonth.Location = New System.Drawing.Point(119, 190)
        Me.BtnLastMonth.Name = "BtnLastMonth"
        Me.BtnLastMonth.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.BtnLastMonth.RootElement.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.BtnLastMonth.Size = New System.Drawing.Size(102, 29)
        Me.BtnLastMonth.TabIndex = 9
        Me.BtnLastMonth.Text = "الشهر السابق"
        Me.BtnLastMonth.ThemeName = "ControlDefault"
        '
        'BtnLastYear
        '
        Me.BtnLastYear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnLastYear.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnLastYear.Location = New System.Drawing.Point(10, 190)
        Me.BtnLastYear.Name = "BtnLastYear"
        Me.BtnLastYear.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.BtnLastYear.RootElement.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.BtnLastYear.Size = New System.Drawing.Size(102, 29)
        Me.BtnLastYear.TabIndex = 10
        Me.BtnLastYear.Text = "العام السابق"
        Me.BtnLastYear.ThemeName = "ControlDefault"
        '
        'PanelFilterByMonthYear
        '
        Me.PanelFilterByMonthYear.Controls.Add(Me.txtquickyear)
        Me.PanelFilterByMonthYear.Controls.Add(Me.txtquickMonth)
        Me.PanelFilterByMonthYear.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelFilterByMonthYear.Location = New System.Drawing.Point(0, 228)
        Me.PanelFilterByMonthYear.Name = "PanelFilterByMonthYear"
        Me.PanelFilterByMonthYear.Size = New System.Drawing.Size(341, 51)
        Me.PanelFilterByMonthYear.TabIndex = 11
        '
        'txtquickyear
        '
        Me.txtquickyear.AllowSelectNone = True
        Me.txtquickyear.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtquickyear.FormattingEnabled = True
        Me.txtquickyear.FreeEdit = False
        Me.txtquickyear.IsListLoaded = False
        Me.txtquickyear.Location = New System.Drawing.Point(9, 15)
        Me.txtquickyear.Name = "txtquickyear"
        Me.txtquickyear.Size = New System.Drawing.Size(103, 21)
        Me.txtquickyear.TabIndex = 1
        '
        'txtquickMonth
        '
        Me.txtquickMonth.AllowSelectNone = True
        Me.txtquickMonth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtquickMonth.FormattingEnabled = True
        Me.txtquickMonth.FreeEdit = False
        Me.txtquickMonth.IsListLoaded = False
        Me.txtquickMonth.Location = New System.Drawing.Point(119, 15)
        Me.txtquickMonth.Name = "txtquickMonth"
        Me.txtquickMonth.Size = New System.Drawing.Size(212, 21)
        Me.txtquickMonth.TabIndex = 0
        '
        'PanelSeperator
        '
        Me.PanelSeperator.BackColor = System.Drawing.Color.SteelBlue
        Me.PanelSeperator.Location = New System.Drawing.Point(-33, 180)
        Me.PanelSeperator.Name = "PanelSeperator"
        Me.PanelSeperator.Size = New System.Drawing.Size(414, 1)
        Me.PanelSeperator.TabIndex = 12
        '
        'FrmGetDate
        '
        Me.AcceptButton = Me.BtnConfirm
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.SteelBlue
        Me.BackgroundImage = Global.DalmeRix.My.Resources.Resources.frame_back
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(341, 279)
        Me.ControlBox = False
        Me.Controls.Add(Me.PanelSeperator)
        Me.Controls.Add(Me.PanelFilterByMonthYear)
        Me.Controls.Add(Me.BtnLastYear)
        Me.Controls.Add(Me.BtnLastMonth)
        Me.Controls.Add(Me.BtnYesterday)
        Me.Controls.Add(Me.BtnTHisYear)
        Me.Controls.Add(Me.BtnThisMonth)
        Me.Controls.Add(Me.BtnToday)
        Me.Controls.Add(Me.LblToDate)
        Me.Controls.Add(Me.LblFromDate)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.btnallData)
        Me.Controls.Add(Me.lbltitle)
        Me.Controls.Add(Me.txtto)
        Me.Controls.Add(Me.txtfrom)
        Me.Controls.Add(Me.BtnConfirm)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "FrmGetDate"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        CType(Me.BtnToday, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BtnThisMonth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BtnTHisYear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BtnYesterday, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BtnLastMonth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BtnLastYear, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelFilterByMonthYear.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
