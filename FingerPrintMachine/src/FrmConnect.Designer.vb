Imports System.ComponentModel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmConnect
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmConnect))
        Me.lblIP = New System.Windows.Forms.Label()
        Me.lblPort = New System.Windows.Forms.Label()
        Me.txtPort = New System.Windows.Forms.TextBox()
        Me.btnConnect = New System.Windows.Forms.Button()
        Me.bPoxLogo = New System.Windows.Forms.PictureBox()
        Me.lblCommPassword = New System.Windows.Forms.Label()
        Me.txtCommPassword = New System.Windows.Forms.TextBox()
        Me.LnkLblAdd = New System.Windows.Forms.LinkLabel()
        Me.LnkLblClear = New System.Windows.Forms.LinkLabel()
        Me.ChckNoCommPass = New System.Windows.Forms.CheckBox()
        Me.txtIPAddress = New DalmeRix.ZallevexCTLS2.ComboX2()
        CType(Me.bPoxLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblIP
        '
        Me.lblIP.AutoSize = True
        Me.lblIP.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblIP.ForeColor = System.Drawing.Color.SteelBlue
        Me.lblIP.Location = New System.Drawing.Point(40, 105)
        Me.lblIP.Name = "lblIP"
        Me.lblIP.Size = New System.Drawing.Size(75, 13)
        Me.lblIP.TabIndex = 1
        Me.lblIP.Text = "IP Address*"
        '
        'lblPort
        '
        Me.lblPort.AutoSize = True
        Me.lblPort.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPort.ForeColor = System.Drawing.Color.SteelBlue
        Me.lblPort.Location = New System.Drawing.Point(251, 105)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(38, 13)
        Me.lblPort.TabIndex = 3
        Me.lblPort.Text = "Port*"
        '
        'txtPort
        '
        Me.txtPort.Location = New System.Drawing.Point(251, 125)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(129, 20)
        Me.txtPort.TabIndex = 2
        '
        'btnConnect
        '
        Me.btnConnect.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnConnect.ForeColor = System.Drawing.Color.SteelBlue
        Me.btnConnect.Location = New System.Drawing.Point(157, 241)
        Me.btnConnect.Name = "btnConnect"
        Me.btnConnect.Size = New System.Drawing.Size(118, 55)
        Me.btnConnect.TabIndex = 8
        Me.btnConnect.Text = "Connect"
        Me.btnConnect.UseVisualStyleBackColor = True
        '
        'bPoxLogo
        '
        Me.bPoxLogo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.bPoxLogo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.bPoxLogo.Image = CType(resources.GetObject("bPoxLogo.Image"), System.Drawing.Image)
        Me.bPoxLogo.Location = New System.Drawing.Point(97, 1)
        Me.bPoxLogo.Name = "bPoxLogo"
        Me.bPoxLogo.Size = New System.Drawing.Size(221, 77)
        Me.bPoxLogo.TabIndex = 10
        Me.bPoxLogo.TabStop = False
        '
        'lblCommPassword
        '
        Me.lblCommPassword.AutoSize = True
        Me.lblCommPassword.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCommPassword.ForeColor = System.Drawing.Color.SteelBlue
        Me.lblCommPassword.Location = New System.Drawing.Point(136, 174)
        Me.lblCommPassword.Name = "lblCommPassword"
        Me.lblCommPassword.Size = New System.Drawing.Size(152, 13)
        Me.lblCommPassword.TabIndex = 12
        Me.lblCommPassword.Text = "Communication Password"
        '
        'txtCommPassword
        '
        Me.txtCommPassword.Location = New System.Drawing.Point(139, 194)
        Me.txtCommPassword.Name = "txtCommPassword"
        Me.txtCommPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtCommPassword.Size = New System.Drawing.Size(152, 20)
        Me.txtCommPassword.TabIndex = 11
        '
        'LnkLblAdd
        '
        Me.LnkLblAdd.AutoSize = True
        Me.LnkLblAdd.Location = New System.Drawing.Point(41, 147)
        Me.LnkLblAdd.Name = "LnkLblAdd"
        Me.LnkLblAdd.Size = New System.Drawing.Size(26, 13)
        Me.LnkLblAdd.TabIndex = 15
        Me.LnkLblAdd.TabStop = True
        Me.LnkLblAdd.Text = "Add"
        '
        'LnkLblClear
        '
        Me.LnkLblClear.AutoSize = True
        Me.LnkLblClear.Location = New System.Drawing.Point(73, 147)
        Me.LnkLblClear.Name = "LnkLblClear"
        Me.LnkLblClear.Size = New System.Drawing.Size(32, 13)
        Me.LnkLblClear.TabIndex = 16
        Me.LnkLblClear.TabStop = True
        Me.LnkLblClear.Text = "Clear"
        '
        'ChckNoCommPass
        '
        Me.ChckNoCommPass.AutoSize = True
        Me.ChckNoCommPass.Checked = True
        Me.ChckNoCommPass.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChckNoCommPass.Location = New System.Drawing.Point(139, 217)
        Me.ChckNoCommPass.Name = "ChckNoCommPass"
        Me.ChckNoCommPass.Size = New System.Drawing.Size(88, 17)
        Me.ChckNoCommPass.TabIndex = 17
        Me.ChckNoCommPass.Text = "No Password"
        Me.ChckNoCommPass.UseVisualStyleBackColor = True
        '
        'txtIPAddress
        '
        Me.txtIPAddress.AllowSelectNone = True
        Me.txtIPAddress.FreeEdit = True
        Me.txtIPAddress.IsListLoaded = False
        Me.txtIPAddress.Location = New System.Drawing.Point(43, 124)
        Me.txtIPAddress.Name = "txtIPAddress"
        Me.txtIPAddress.Size = New System.Drawing.Size(129, 21)
        Me.txtIPAddress.TabIndex = 14
        '
        'FrmConnect
        '
        Me.AcceptButton = Me.btnConnect
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(420, 309)
        Me.Controls.Add(Me.ChckNoCommPass)
        Me.Controls.Add(Me.LnkLblClear)
        Me.Controls.Add(Me.LnkLblAdd)
        Me.Controls.Add(Me.txtIPAddress)
        Me.Controls.Add(Me.lblCommPassword)
        Me.Controls.Add(Me.txtCommPassword)
        Me.Controls.Add(Me.bPoxLogo)
        Me.Controls.Add(Me.btnConnect)
        Me.Controls.Add(Me.lblPort)
        Me.Controls.Add(Me.txtPort)
        Me.Controls.Add(Me.lblIP)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "FrmConnect"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.bPoxLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblIP As System.Windows.Forms.Label
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents btnConnect As System.Windows.Forms.Button
    Friend WithEvents bPoxLogo As System.Windows.Forms.PictureBox
    Friend WithEvents lblCommPassword As System.Windows.Forms.Label
    Friend WithEvents txtCommPassword As System.Windows.Forms.TextBox
    Friend WithEvents txtIPAddress As DalmeRix.ZallevexCTLS2.ComboX2
    Friend WithEvents LnkLblAdd As System.Windows.Forms.LinkLabel
    Friend WithEvents LnkLblClear As System.Windows.Forms.LinkLabel
    Friend WithEvents ChckNoCommPass As System.Windows.Forms.CheckBox

End Class
