<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDynamicFilterDataSource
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
        Me.LstCurrentFilters = New Telerik.WinControls.UI.RadListControl()
        Me.BtnAdd = New System.Windows.Forms.Button()
        Me.lblbetween = New Telerik.WinControls.UI.RadLabel()
        Me.BtnClose = New Telerik.WinControls.UI.RadButton()
        Me.btnreset = New Telerik.WinControls.UI.RadButton()
        Me.BtnApply = New Telerik.WinControls.UI.RadButton()
        Me.lbltitle = New System.Windows.Forms.Label()
        Me.btnremoveselected = New Telerik.WinControls.UI.RadButton()
        Me.chkapply = New System.Windows.Forms.CheckBox()
        Me.txtOperator = New DalmeRix.ZallevexCTLS2.ComboX2()
        Me.TxtColumn = New DalmeRix.ZallevexCTLS2.ComboX2()
        Me.txtvalue1 = New Telerik.WinControls.UI.RadDropDownList()
        Me.txtvalue2 = New Telerik.WinControls.UI.RadDropDownList()
        Me.Panel1 = New System.Windows.Forms.Panel()
        CType(Me.LstCurrentFilters, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lblbetween, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BtnClose, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnreset, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BtnApply, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnremoveselected, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtvalue1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtvalue2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LstCurrentFilters
        '
        Me.LstCurrentFilters.CaseSensitiveSort = True
        Me.LstCurrentFilters.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LstCurrentFilters.ItemHeight = 18
        Me.LstCurrentFilters.Location = New System.Drawing.Point(16, 130)
        Me.LstCurrentFilters.Name = "LstCurrentFilters"
        Me.LstCurrentFilters.Size = New System.Drawing.Size(548, 143)
        Me.LstCurrentFilters.TabIndex = 18
        '
        'BtnAdd
        '
        Me.BtnAdd.Location = New System.Drawing.Point(16, 68)
        Me.BtnAdd.Name = "BtnAdd"
        Me.BtnAdd.Size = New System.Drawing.Size(105, 48)
        Me.BtnAdd.TabIndex = 14
        Me.BtnAdd.Text = "إضافة"
        Me.BtnAdd.UseVisualStyleBackColor = True
        '
        'lblbetween
        '
        Me.lblbetween.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblbetween.Location = New System.Drawing.Point(147, 5)
        Me.lblbetween.Name = "lblbetween"
        Me.lblbetween.Size = New System.Drawing.Size(11, 18)
        Me.lblbetween.TabIndex = 13
        Me.lblbetween.Text = "-"
        Me.lblbetween.TextAlignment = System.Drawing.ContentAlignment.TopRight
        Me.lblbetween.Visible = False
        '
        'BtnClose
        '
        Me.BtnClose.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnClose.Location = New System.Drawing.Point(17, 279)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(75, 30)
        Me.BtnClose.TabIndex = 17
        Me.BtnClose.Text = "إخفاء"
        '
        'btnreset
        '
        Me.btnreset.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnreset.Location = New System.Drawing.Point(255, 279)
        Me.btnreset.Name = "btnreset"
        Me.btnreset.Size = New System.Drawing.Size(123, 30)
        Me.btnreset.TabIndex = 16
        Me.btnreset.Text = "إلغاء كل الخيارات"
        '
        'BtnApply
        '
        Me.BtnApply.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnApply.Location = New System.Drawing.Point(384, 279)
        Me.BtnApply.Name = "BtnApply"
        Me.BtnApply.Size = New System.Drawing.Size(180, 30)
        Me.BtnApply.TabIndex = 15
        Me.BtnApply.Text = "تطبيق"
        '
        'lbltitle
        '
        Me.lbltitle.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lbltitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbltitle.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltitle.ForeColor = System.Drawing.Color.SteelBlue
        Me.lbltitle.Location = New System.Drawing.Point(0, 0)
        Me.lbltitle.Name = "lbltitle"
        Me.lbltitle.Size = New System.Drawing.Size(581, 52)
        Me.lbltitle.TabIndex = 19
        Me.lbltitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnremoveselected
        '
        Me.btnremoveselected.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnremoveselected.Location = New System.Drawing.Point(98, 279)
        Me.btnremoveselected.Name = "btnremoveselected"
        Me.btnremoveselected.Size = New System.Drawing.Size(151, 30)
        Me.btnremoveselected.TabIndex = 20
        Me.btnremoveselected.Text = "إلغاء الشرط المختار"
        '
        'chkapply
        '
        Me.chkapply.Checked = True
        Me.chkapply.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkapply.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkapply.ForeColor = System.Drawing.Color.Maroon
        Me.chkapply.Location = New System.Drawing.Point(17, 44)
        Me.chkapply.Name = "chkapply"
        Me.chkapply.Size = New System.Drawing.Size(104, 17)
        Me.chkapply.TabIndex = 21
        Me.chkapply.Text = "تطبيق فورى"
        Me.chkapply.UseVisualStyleBackColor = True
        '
        'txtOperator
        '
        Me.txtOperator.AllowSelectNone = True
        Me.txtOperator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtOperator.FormattingEnabled = True
        Me.txtOperator.FreeEdit = False
        Me.txtOperator.IsListLoaded = False
        Me.txtOperator.Location = New System.Drawing.Point(443, 95)
        Me.txtOperator.Name = "txtOperator"
        Me.txtOperator.Size = New System.Drawing.Size(122, 21)
        Me.txtOperator.TabIndex = 10
        '
        'TxtColumn
        '
        Me.TxtColumn.AllowSelectNone = True
        Me.TxtColumn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TxtColumn.FormattingEnabled = True
        Me.TxtColumn.FreeEdit = False
        Me.TxtColumn.IsListLoaded = False
        Me.TxtColumn.Location = New System.Drawing.Point(131, 68)
        Me.TxtColumn.Name = "TxtColumn"
        Me.TxtColumn.Size = New System.Drawing.Size(434, 21)
        Me.TxtColumn.TabIndex = 9
        '
        'txtvalue1
        '
        Me.txtvalue1.AllowDrop = True
        Me.txtvalue1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.txtvalue1.DefaultItemsCountInDropDown = 10
        Me.txtvalue1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtvalue1.DropDownAnimationEnabled = True
        Me.txtvalue1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtvalue1.Location = New System.Drawing.Point(158, 5)
        Me.txtvalue1.MaxDropDownItems = 0
        Me.txtvalue1.Name = "txtvalue1"
        Me.txtvalue1.ShowImageInEditorArea = True
        Me.txtvalue1.Size = New System.Drawing.Size(146, 19)
        Me.txtvalue1.TabIndex = 22
        '
        'txtvalue2
        '
        Me.txtvalue2.AllowDrop = True
        Me.txtvalue2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.txtvalue2.DefaultItemsCountInDropDown = 10
        Me.txtvalue2.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtvalue2.DropDownAnimationEnabled = True
        Me.txtvalue2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtvalue2.Location = New System.Drawing.Point(5, 5)
        Me.txtvalue2.MaxDropDownItems = 0
        Me.txtvalue2.Name = "txtvalue2"
        Me.txtvalue2.ShowImageInEditorArea = True
        Me.txtvalue2.Size = New System.Drawing.Size(142, 19)
        Me.txtvalue2.TabIndex = 23
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.txtvalue1)
        Me.Panel1.Controls.Add(Me.lblbetween)
        Me.Panel1.Controls.Add(Me.txtvalue2)
        Me.Panel1.Location = New System.Drawing.Point(128, 91)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(5)
        Me.Panel1.Size = New System.Drawing.Size(309, 29)
        Me.Panel1.TabIndex = 24
        '
        'FrmDynamicFilterDataSource
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(581, 319)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtOperator)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.chkapply)
        Me.Controls.Add(Me.btnremoveselected)
        Me.Controls.Add(Me.lbltitle)
        Me.Controls.Add(Me.LstCurrentFilters)
        Me.Controls.Add(Me.BtnAdd)
        Me.Controls.Add(Me.TxtColumn)
        Me.Controls.Add(Me.BtnClose)
        Me.Controls.Add(Me.btnreset)
        Me.Controls.Add(Me.BtnApply)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmDynamicFilterDataSource"
        Me.Opacity = 0.9R
        Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        CType(Me.LstCurrentFilters, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lblbetween, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BtnClose, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnreset, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BtnApply, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnremoveselected, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtvalue1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtvalue2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LstCurrentFilters As Telerik.WinControls.UI.RadListControl
    Friend WithEvents BtnAdd As System.Windows.Forms.Button
    Friend WithEvents lblbetween As Telerik.WinControls.UI.RadLabel
    Friend WithEvents txtOperator As DalmeRix.ZallevexCTLS2.ComboX2
    Friend WithEvents TxtColumn As DalmeRix.ZallevexCTLS2.ComboX2
    Friend WithEvents BtnClose As Telerik.WinControls.UI.RadButton
    Friend WithEvents btnreset As Telerik.WinControls.UI.RadButton
    Friend WithEvents BtnApply As Telerik.WinControls.UI.RadButton
    Friend WithEvents lbltitle As System.Windows.Forms.Label
    Friend WithEvents btnremoveselected As Telerik.WinControls.UI.RadButton
    Friend WithEvents chkapply As System.Windows.Forms.CheckBox
    Friend WithEvents txtvalue1 As Telerik.WinControls.UI.RadDropDownList
    Friend WithEvents txtvalue2 As Telerik.WinControls.UI.RadDropDownList
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
