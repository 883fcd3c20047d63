<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmGridSelection
    Inherits DalmeRix_AddBase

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
        Me.components = New System.ComponentModel.Container()
        Me.List1 = New DalmeRix.ZallevexCTLS2.CheckedListX2()
        Me.Strip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CheckAllMnu = New System.Windows.Forms.ToolStripMenuItem()
        Me.UnCheckAllMnu = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.err1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TopPanel.SuspendLayout()
        Me.Strip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbltitle
        '
        Me.lbltitle.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.lbltitle.Size = New System.Drawing.Size(323, 56)
        Me.lbltitle.Text = "Please Select Columns"
        '
        'TopPanel
        '
        Me.TopPanel.Size = New System.Drawing.Size(323, 56)
        '
        'List1
        '
        Me.List1.ContextMenuStrip = Me.Strip1
        Me.List1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.List1.FormattingEnabled = True
        Me.List1.IntegralHeight = False
        Me.List1.Location = New System.Drawing.Point(0, 56)
        Me.List1.Name = "List1"
        Me.List1.Size = New System.Drawing.Size(323, 228)
        Me.List1.TabIndex = 17
        '
        'Strip1
        '
        Me.Strip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CheckAllMnu, Me.UnCheckAllMnu})
        Me.Strip1.Name = "Strip1"
        Me.Strip1.Size = New System.Drawing.Size(153, 70)
        '
        'CheckAllMnu
        '
        Me.CheckAllMnu.Name = "CheckAllMnu"
        Me.CheckAllMnu.Size = New System.Drawing.Size(152, 22)
        Me.CheckAllMnu.Text = "Check All"
        '
        'UnCheckAllMnu
        '
        Me.UnCheckAllMnu.Name = "UnCheckAllMnu"
        Me.UnCheckAllMnu.Size = New System.Drawing.Size(152, 22)
        Me.UnCheckAllMnu.Text = "Deny All"
        '
        'FrmGridSelection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(323, 331)
        Me.Controls.Add(Me.List1)
        Me.Name = "FrmGridSelection"
        Me.Tag = "dontsave"
        Me.Controls.SetChildIndex(Me.TopPanel, 0)
        Me.Controls.SetChildIndex(Me.List1, 0)
        CType(Me.err1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TopPanel.ResumeLayout(False)
        Me.Strip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents List1 As DalmeRix.ZallevexCTLS2.CheckedListX2
    Friend WithEvents Strip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CheckAllMnu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UnCheckAllMnu As System.Windows.Forms.ToolStripMenuItem
End Class
