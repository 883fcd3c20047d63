<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSelect
    Inherits DalmeRix.DalmeRix_AddBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MultipleContentMnu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.muselectall = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuunselectall = New System.Windows.Forms.ToolStripMenuItem()
        Me.RadList1 = New Telerik.WinControls.UI.RadListControl()
        Me.MultipleContentMnu.SuspendLayout()
        CType(Me.RadList1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbltitle
        '
        Me.lbltitle.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.lbltitle.Tag = "-"
        Me.lbltitle.Text = "رجـاء إختيـار البيــان"
        '
        'MultipleContentMnu
        '
        Me.MultipleContentMnu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.muselectall, Me.mnuunselectall})
        Me.MultipleContentMnu.Name = "MultipleContentMnu"
        Me.MultipleContentMnu.Size = New System.Drawing.Size(150, 48)
        '
        'muselectall
        '
        Me.muselectall.Name = "muselectall"
        Me.muselectall.Size = New System.Drawing.Size(149, 22)
        Me.muselectall.Text = "إختيار الكل"
        '
        'mnuunselectall
        '
        Me.mnuunselectall.Name = "mnuunselectall"
        Me.mnuunselectall.Size = New System.Drawing.Size(149, 22)
        Me.mnuunselectall.Text = "إلغاء إختيار الكل"
        '
        'RadList1
        '
        Me.RadList1.CaseSensitiveSort = True
        Me.RadList1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RadList1.ItemHeight = 30
        Me.RadList1.Location = New System.Drawing.Point(0, 55)
        Me.RadList1.Name = "RadList1"
        Me.RadList1.Size = New System.Drawing.Size(512, 300)
        Me.RadList1.TabIndex = 16
        Me.RadList1.Text = "RadListControl1"
        '
        'FrmSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.SteelBlue
        Me.ClientSize = New System.Drawing.Size(512, 412)
        Me.Controls.Add(Me.RadList1)
        Me.Name = "FrmSelect"
        Me.TopMost = False
        Me.Controls.SetChildIndex(Me.RadList1, 0)
        Me.MultipleContentMnu.ResumeLayout(False)
        CType(Me.RadList1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MultipleContentMnu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents muselectall As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuunselectall As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RadList1 As Telerik.WinControls.UI.RadListControl

End Class
