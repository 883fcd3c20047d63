<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmGetMultiLineMsg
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
        Me.PanelContent = New System.Windows.Forms.Panel
        Me.txt1 = New System.Windows.Forms.TextBox
        Me.PanelContent.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbltitle
        '
        Me.lbltitle.Size = New System.Drawing.Size(398, 55)
        Me.lbltitle.Text = "رجاء إدخال البيان"
        '
        'PanelContent
        '
        Me.PanelContent.BackColor = System.Drawing.Color.Transparent
        Me.PanelContent.Controls.Add(Me.txt1)
        Me.PanelContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelContent.Location = New System.Drawing.Point(0, 55)
        Me.PanelContent.Name = "PanelContent"
        Me.PanelContent.Padding = New System.Windows.Forms.Padding(8, 0, 8, 0)
        Me.PanelContent.Size = New System.Drawing.Size(398, 136)
        Me.PanelContent.TabIndex = 15
        '
        'txt1
        '
        Me.txt1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txt1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txt1.Location = New System.Drawing.Point(8, 0)
        Me.txt1.Multiline = True
        Me.txt1.Name = "txt1"
        Me.txt1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txt1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt1.Size = New System.Drawing.Size(382, 136)
        Me.txt1.TabIndex = 154
        '
        'FrmGetMultiLineMsg
        '
        Me.ClientSize = New System.Drawing.Size(398, 248)
        Me.Controls.Add(Me.PanelContent)
        Me.DoubleBuffered = True
        Me.Name = "FrmGetMultiLineMsg"
        Me.Controls.SetChildIndex(Me.PanelContent, 0)
        Me.PanelContent.ResumeLayout(False)
        Me.PanelContent.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelContent As System.Windows.Forms.Panel
    Friend WithEvents txt1 As System.Windows.Forms.TextBox
End Class
