''' <summary>
''' One-line text dialog shown by getmsg: the prompt in lblmsg, the entry in txt1. OK leaves the
''' trimmed text in UserStr and returns DialogResult.OK; Cancel returns DialogResult.Cancel.
''' </summary>
Public Class FrmGetMsg
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblmsg As System.Windows.Forms.Label
    Friend WithEvents txt1 As System.Windows.Forms.TextBox
    Friend WithEvents BtnOk As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button

    Public Sub New()
        Me.lblmsg = New System.Windows.Forms.Label
        Me.txt1 = New System.Windows.Forms.TextBox
        Me.BtnOk = New System.Windows.Forms.Button
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblmsg
        '
        Me.lblmsg.BackColor = System.Drawing.Color.Transparent
        Me.lblmsg.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblmsg.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblmsg.ForeColor = System.Drawing.Color.White
        Me.lblmsg.Name = "lblmsg"
        Me.lblmsg.Size = New System.Drawing.Size(400, 55)
        Me.lblmsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt1
        '
        Me.txt1.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txt1.Font = New System.Drawing.Font("Tahoma", 9.75!)
        Me.txt1.Location = New System.Drawing.Point(10, 62)
        Me.txt1.Name = "txt1"
        ' The vertical scroll bar appears only once ShowMultiLine turns on Multiline.
        Me.txt1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt1.Size = New System.Drawing.Size(380, 24)
        Me.txt1.TabIndex = 0
        '
        'BtnOk
        '
        Me.BtnOk.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        ' Clicking closes the modal form after BtnOk_Click has run, and the caller gets OK.
        Me.BtnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnOk.Location = New System.Drawing.Point(90, 98)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(100, 30)
        Me.BtnOk.TabIndex = 1
        Me.BtnOk.Text = "OK"
        Me.BtnOk.UseVisualStyleBackColor = True
        '
        'BtnCancel
        '
        Me.BtnCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(210, 98)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(100, 30)
        Me.BtnCancel.TabIndex = 2
        Me.BtnCancel.Text = "Cancel"
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'FrmGetMsg
        '
        Me.AcceptButton = Me.BtnOk
        Me.CancelButton = Me.BtnCancel
        Me.BackColor = System.Drawing.Color.SteelBlue
        Me.ClientSize = New System.Drawing.Size(400, 138)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnOk)
        Me.Controls.Add(Me.txt1)
        Me.Controls.Add(Me.lblmsg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmGetMsg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ''' <summary>
    ''' Same as FrmGetMultiLineMsg.ShowMultiLine: the box and the form grow by 150 pixels and
    ''' Enter makes a new line instead of accepting the dialog.
    ''' </summary>
    Public Sub ShowMultiLine()
        ' Multiline is set before the height changes, because a single-line TextBox keeps a height
        ' fixed by its font and would ignore the extra 150 pixels.
        txt1.Multiline = True
        txt1.Height += 150
        Me.Height += 150
        Me.AcceptButton = Nothing
    End Sub

    Private Sub FrmGetMsg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Lang = Languages.Arabic Then
            lblmsg.RightToLeft = Windows.Forms.RightToLeft.Yes
            txt1.RightToLeft = Windows.Forms.RightToLeft.Yes
            BtnOk.Text = "موافق" : BtnCancel.Text = "إلغاء"
            ' In Arabic the two buttons swap places, so OK sits on the right.
            BtnOk.Left = 210 : BtnCancel.Left = 90
        End If
        txt1.Select()
    End Sub

    Private Sub BtnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        ' Only the text is trimmed, so an entry of spaces alone still returns OK, with an empty
        ' UserStr.
        UserStr = txt1.Text.Trim : IfCancel = False
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        ' Escape reaches this handler through CancelButton. Closing from the title bar runs
        ' neither handler, so IfCancel then keeps whatever value it held.
        IfCancel = True
    End Sub
End Class
