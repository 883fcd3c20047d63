<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmChangeFont
    Inherits DalmeRix.DalmeRix_AddBase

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
        Me.btnminus = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.txtfont = New DalmeRix.ZallevexCTLS2.DecimalX
        Me.SuspendLayout()
        '
        'lbltitle
        '
        Me.lbltitle.ForeColor = System.Drawing.Color.Black
        Me.lbltitle.Size = New System.Drawing.Size(207, 55)
        Me.lbltitle.Text = "Edit Font Size"
        '
        'btnminus
        '
        Me.btnminus.Location = New System.Drawing.Point(34, 64)
        Me.btnminus.Name = "btnminus"
        Me.btnminus.Size = New System.Drawing.Size(35, 23)
        Me.btnminus.TabIndex = 0
        Me.btnminus.Text = "-"
        Me.btnminus.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(134, 64)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(35, 23)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "+"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'txtfont
        '
        Me.txtfont.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.txtfont.Location = New System.Drawing.Point(75, 65)
        Me.txtfont.MaxLength = 18
        Me.txtfont.MaxValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtfont.MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtfont.Name = "txtfont"
        Me.txtfont.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txtfont.Size = New System.Drawing.Size(53, 20)
        Me.txtfont.TabIndex = 1
        Me.txtfont.Text = "0.00"
        '
        'FrmChangeFont
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(207, 165)
        Me.Controls.Add(Me.txtfont)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.btnminus)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "FrmChangeFont"
        Me.Controls.SetChildIndex(Me.btnminus, 0)
        Me.Controls.SetChildIndex(Me.Button1, 0)
        Me.Controls.SetChildIndex(Me.txtfont, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnminus As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents txtfont As DalmeRix.ZallevexCTLS2.DecimalX
End Class
