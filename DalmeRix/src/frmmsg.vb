''' <summary>
''' Message window shown by Msg: the text in lblmsg and one OK button that closes it. The caller
''' sets Text, lblmsg and, for errors, the red background.
''' </summary>
Public Class frmmsg
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblmsg As System.Windows.Forms.Label
    Friend WithEvents BtnOk As System.Windows.Forms.Button

    ''' <summary>
    ''' Builds the controls in code, and SuspendLayout defers layout until ResumeLayout at the end,
    ''' once every property is set.
    ''' </summary>
    Public Sub New()
        Me.lblmsg = New System.Windows.Forms.Label
        Me.BtnOk = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblmsg
        '
        Me.lblmsg.BackColor = System.Drawing.Color.Transparent
        ' Docked to the top at 140 pixels high, the label fills the width and leaves the strip
        ' below it, in the 190-pixel client area, for the button.
        Me.lblmsg.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblmsg.Font = New System.Drawing.Font("Arial", 12.75!, System.Drawing.FontStyle.Bold)
        Me.lblmsg.ForeColor = System.Drawing.Color.White
        Me.lblmsg.Name = "lblmsg"
        Me.lblmsg.Size = New System.Drawing.Size(425, 140)
        Me.lblmsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BtnOk
        '
        Me.BtnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        ' 158 centres the 108-pixel button in the 425-pixel client width: (425 - 108) / 2 = 158.5,
        ' rounded down.
        Me.BtnOk.Location = New System.Drawing.Point(158, 148)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(108, 36)
        Me.BtnOk.TabIndex = 0
        Me.BtnOk.Text = "OK"
        Me.BtnOk.UseVisualStyleBackColor = True
        '
        'frmmsg
        '
        Me.AcceptButton = Me.BtnOk
        ' Enter and Esc both click BtnOk, so either key closes the window with DialogResult.OK.
        Me.CancelButton = Me.BtnOk
        Me.BackColor = System.Drawing.Color.SteelBlue
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(425, 190)
        Me.Controls.Add(Me.BtnOk)
        Me.Controls.Add(Me.lblmsg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmmsg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        ' TopMost keeps the message above other windows, and ShowInTaskbar False leaves it off the
        ' taskbar.
        Me.TopMost = True
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Runs on each show and reads the shared Lang setting; only Arabic changes the button text, so
    ''' other languages keep "OK".
    ''' </summary>
    Private Sub frmmsg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Lang = Languages.Arabic Then
            lblmsg.RightToLeft = Windows.Forms.RightToLeft.Yes
            BtnOk.Text = "موافق"
        Else
            lblmsg.RightToLeft = Windows.Forms.RightToLeft.No
        End If
    End Sub
End Class
