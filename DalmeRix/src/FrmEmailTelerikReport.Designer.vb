<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEmailTelerikReport
    Inherits System.Windows.Forms.Form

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
        Me.PanelBody = New System.Windows.Forms.Panel
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.txtbody = New System.Windows.Forms.TextBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.groupattach = New System.Windows.Forms.GroupBox
        Me.BtnSendViaOutlook = New System.Windows.Forms.Button
        Me.chkdoc = New System.Windows.Forms.RadioButton
        Me.btnviewattachment = New System.Windows.Forms.Button
        Me.chkexcel = New System.Windows.Forms.RadioButton
        Me.chkImage = New System.Windows.Forms.RadioButton
        Me.chkpdf = New System.Windows.Forms.RadioButton
        Me.btnselectUsers = New System.Windows.Forms.Button
        Me.txtto = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtsubject = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.closeimage = New System.Windows.Forms.PictureBox
        Me.saveimage = New System.Windows.Forms.PictureBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtemailpassword = New System.Windows.Forms.TextBox
        Me.txtemailusername = New System.Windows.Forms.TextBox
        Me.txtmailserver = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.PanelBody.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.groupattach.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.closeimage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.saveimage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelBody
        '
        Me.PanelBody.Controls.Add(Me.GroupBox2)
        Me.PanelBody.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelBody.Location = New System.Drawing.Point(10, 136)
        Me.PanelBody.Name = "PanelBody"
        Me.PanelBody.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.PanelBody.Size = New System.Drawing.Size(882, 393)
        Me.PanelBody.TabIndex = 1
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Panel2)
        Me.GroupBox2.Controls.Add(Me.Panel1)
        Me.GroupBox2.Controls.Add(Me.Panel3)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(0, 10)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(882, 383)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Send Information By Email"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.txtbody)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 119)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(5, 2, 5, 2)
        Me.Panel2.Size = New System.Drawing.Size(876, 214)
        Me.Panel2.TabIndex = 7
        '
        'txtbody
        '
        Me.txtbody.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtbody.Location = New System.Drawing.Point(5, 2)
        Me.txtbody.Multiline = True
        Me.txtbody.Name = "txtbody"
        Me.txtbody.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtbody.Size = New System.Drawing.Size(866, 210)
        Me.txtbody.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.groupattach)
        Me.Panel1.Controls.Add(Me.btnselectUsers)
        Me.Panel1.Controls.Add(Me.txtto)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.txtsubject)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(3, 16)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(876, 103)
        Me.Panel1.TabIndex = 0
        '
        'groupattach
        '
        Me.groupattach.Controls.Add(Me.BtnSendViaOutlook)
        Me.groupattach.Controls.Add(Me.chkdoc)
        Me.groupattach.Controls.Add(Me.btnviewattachment)
        Me.groupattach.Controls.Add(Me.chkexcel)
        Me.groupattach.Controls.Add(Me.chkImage)
        Me.groupattach.Controls.Add(Me.chkpdf)
        Me.groupattach.Location = New System.Drawing.Point(426, 3)
        Me.groupattach.Name = "groupattach"
        Me.groupattach.Size = New System.Drawing.Size(445, 71)
        Me.groupattach.TabIndex = 2
        Me.groupattach.TabStop = False
        Me.groupattach.Text = "Attachment Report Format"
        Me.groupattach.Visible = False
        '
        'BtnSendViaOutlook
        '
        Me.BtnSendViaOutlook.Location = New System.Drawing.Point(321, 19)
        Me.BtnSendViaOutlook.Name = "BtnSendViaOutlook"
        Me.BtnSendViaOutlook.Size = New System.Drawing.Size(118, 44)
        Me.BtnSendViaOutlook.TabIndex = 5
        Me.BtnSendViaOutlook.Text = "Send Via Outlook"
        Me.BtnSendViaOutlook.UseVisualStyleBackColor = True
        '
        'chkdoc
        '
        Me.chkdoc.AutoSize = True
        Me.chkdoc.Location = New System.Drawing.Point(8, 48)
        Me.chkdoc.Name = "chkdoc"
        Me.chkdoc.Size = New System.Drawing.Size(80, 17)
        Me.chkdoc.TabIndex = 4
        Me.chkdoc.Text = "Word / RTF"
        Me.chkdoc.UseVisualStyleBackColor = True
        '
        'btnviewattachment
        '
        Me.btnviewattachment.Location = New System.Drawing.Point(197, 19)
        Me.btnviewattachment.Name = "btnviewattachment"
        Me.btnviewattachment.Size = New System.Drawing.Size(118, 44)
        Me.btnviewattachment.TabIndex = 3
        Me.btnviewattachment.Text = "View Attachment"
        Me.btnviewattachment.UseVisualStyleBackColor = True
        '
        'chkexcel
        '
        Me.chkexcel.AutoSize = True
        Me.chkexcel.Location = New System.Drawing.Point(94, 48)
        Me.chkexcel.Name = "chkexcel"
        Me.chkexcel.Size = New System.Drawing.Size(67, 17)
        Me.chkexcel.TabIndex = 2
        Me.chkexcel.Text = "MS Excel"
        Me.chkexcel.UseVisualStyleBackColor = True
        '
        'chkImage
        '
        Me.chkImage.AutoSize = True
        Me.chkImage.Location = New System.Drawing.Point(94, 21)
        Me.chkImage.Name = "chkImage"
        Me.chkImage.Size = New System.Drawing.Size(55, 17)
        Me.chkImage.TabIndex = 1
        Me.chkImage.Text = "Image"
        Me.chkImage.UseVisualStyleBackColor = True
        '
        'chkpdf
        '
        Me.chkpdf.AutoSize = True
        Me.chkpdf.Checked = True
        Me.chkpdf.Location = New System.Drawing.Point(8, 21)
        Me.chkpdf.Name = "chkpdf"
        Me.chkpdf.Size = New System.Drawing.Size(44, 17)
        Me.chkpdf.TabIndex = 0
        Me.chkpdf.TabStop = True
        Me.chkpdf.Text = "PDF"
        Me.chkpdf.UseVisualStyleBackColor = True
        '
        'btnselectUsers
        '
        Me.btnselectUsers.BackgroundImage = Global.DalmeRix.My.Resources.Resources.users
        Me.btnselectUsers.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.btnselectUsers.Location = New System.Drawing.Point(367, 9)
        Me.btnselectUsers.Name = "btnselectUsers"
        Me.btnselectUsers.Size = New System.Drawing.Size(53, 49)
        Me.btnselectUsers.TabIndex = 1
        Me.btnselectUsers.UseVisualStyleBackColor = True
        '
        'txtto
        '
        Me.txtto.Location = New System.Drawing.Point(5, 35)
        Me.txtto.Name = "txtto"
        Me.txtto.Size = New System.Drawing.Size(356, 20)
        Me.txtto.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(5, 19)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(46, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Send To"
        '
        'txtsubject
        '
        Me.txtsubject.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtsubject.Location = New System.Drawing.Point(5, 77)
        Me.txtsubject.Name = "txtsubject"
        Me.txtsubject.Size = New System.Drawing.Size(866, 20)
        Me.txtsubject.TabIndex = 3
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(5, 61)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(70, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Email Subject"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.closeimage)
        Me.Panel3.Controls.Add(Me.saveimage)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(3, 333)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(876, 47)
        Me.Panel3.TabIndex = 8
        '
        'closeimage
        '
        Me.closeimage.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.closeimage.BackColor = System.Drawing.Color.Transparent
        Me.closeimage.Image = Global.DalmeRix.My.Resources.Resources.cancel
        Me.closeimage.Location = New System.Drawing.Point(701, 8)
        Me.closeimage.Name = "closeimage"
        Me.closeimage.Size = New System.Drawing.Size(82, 31)
        Me.closeimage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.closeimage.TabIndex = 69
        Me.closeimage.TabStop = False
        '
        'saveimage
        '
        Me.saveimage.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.saveimage.BackColor = System.Drawing.Color.Transparent
        Me.saveimage.Image = Global.DalmeRix.My.Resources.Resources.ok
        Me.saveimage.Location = New System.Drawing.Point(789, 8)
        Me.saveimage.Name = "saveimage"
        Me.saveimage.Size = New System.Drawing.Size(82, 31)
        Me.saveimage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.saveimage.TabIndex = 68
        Me.saveimage.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackgroundImage = Global.DalmeRix.My.Resources.Resources.EmailImg
        Me.GroupBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.GroupBox1.Controls.Add(Me.txtemailpassword)
        Me.GroupBox1.Controls.Add(Me.txtemailusername)
        Me.GroupBox1.Controls.Add(Me.txtmailserver)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(10, 10)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(882, 126)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Email Settings"
        '
        'txtemailpassword
        '
        Me.txtemailpassword.Location = New System.Drawing.Point(138, 100)
        Me.txtemailpassword.Name = "txtemailpassword"
        Me.txtemailpassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtemailpassword.Size = New System.Drawing.Size(285, 20)
        Me.txtemailpassword.TabIndex = 2
        '
        'txtemailusername
        '
        Me.txtemailusername.Location = New System.Drawing.Point(138, 63)
        Me.txtemailusername.Name = "txtemailusername"
        Me.txtemailusername.Size = New System.Drawing.Size(285, 20)
        Me.txtemailusername.TabIndex = 1
        '
        'txtmailserver
        '
        Me.txtmailserver.Location = New System.Drawing.Point(138, 26)
        Me.txtmailserver.Name = "txtmailserver"
        Me.txtmailserver.Size = New System.Drawing.Size(285, 20)
        Me.txtmailserver.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label1.Location = New System.Drawing.Point(138, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(90, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Mail Server Name"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label2.Location = New System.Drawing.Point(138, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(86, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Email User Name"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label3.Location = New System.Drawing.Point(138, 85)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Email Password"
        '
        'FrmEmailTelerikReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ClientSize = New System.Drawing.Size(902, 539)
        Me.Controls.Add(Me.PanelBody)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "FrmEmailTelerikReport"
        Me.Padding = New System.Windows.Forms.Padding(10)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Send Email"
        Me.PanelBody.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.groupattach.ResumeLayout(False)
        Me.groupattach.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.closeimage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.saveimage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PanelBody As System.Windows.Forms.Panel
    Friend WithEvents txtemailpassword As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtemailusername As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtmailserver As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtsubject As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents txtbody As System.Windows.Forms.TextBox
    Friend WithEvents txtto As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnselectUsers As System.Windows.Forms.Button
    Friend WithEvents groupattach As System.Windows.Forms.GroupBox
    Friend WithEvents chkexcel As System.Windows.Forms.RadioButton
    Friend WithEvents chkImage As System.Windows.Forms.RadioButton
    Friend WithEvents chkpdf As System.Windows.Forms.RadioButton
    Friend WithEvents btnviewattachment As System.Windows.Forms.Button
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents saveimage As System.Windows.Forms.PictureBox
    Friend WithEvents closeimage As System.Windows.Forms.PictureBox
    Friend WithEvents chkdoc As System.Windows.Forms.RadioButton
    Friend WithEvents BtnSendViaOutlook As System.Windows.Forms.Button
End Class
