''' <summary>
''' Base of the library's data dialogs (FrmSelect, FrmGetMultiLineMsg, FrmGridSelection,
''' FrmChangeFont ...): a title panel on top, Save and Cancel at the bottom, and an error provider.
''' Save runs SaveData and Cancel runs CancelData; derived forms override them. IfCancel is True
''' whenever the dialog shows, so only a save clears it.
''' </summary>
Public Class DalmeRix_AddBase
    Inherits System.Windows.Forms.Form

    Friend WithEvents TopPanel As System.Windows.Forms.Panel
    Friend WithEvents lbltitle As System.Windows.Forms.Label
    Friend WithEvents BottomPanel As System.Windows.Forms.Panel
    Friend WithEvents btnsave As System.Windows.Forms.Button
    Friend WithEvents btncancel As System.Windows.Forms.Button
    Friend WithEvents err1 As System.Windows.Forms.ErrorProvider

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.TopPanel = New System.Windows.Forms.Panel
        Me.lbltitle = New System.Windows.Forms.Label
        Me.BottomPanel = New System.Windows.Forms.Panel
        Me.btnsave = New System.Windows.Forms.Button
        Me.btncancel = New System.Windows.Forms.Button
        Me.err1 = New System.Windows.Forms.ErrorProvider
        CType(Me.err1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TopPanel.SuspendLayout()
        Me.BottomPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbltitle
        '
        Me.lbltitle.BackColor = System.Drawing.Color.Transparent
        Me.lbltitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbltitle.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lbltitle.ForeColor = System.Drawing.Color.White
        Me.lbltitle.Name = "lbltitle"
        Me.lbltitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TopPanel
        '
        Me.TopPanel.BackColor = System.Drawing.Color.Transparent
        Me.TopPanel.Controls.Add(Me.lbltitle)
        Me.TopPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopPanel.Name = "TopPanel"
        Me.TopPanel.Size = New System.Drawing.Size(300, 55)
        '
        'btnsave
        '
        Me.btnsave.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btnsave.Location = New System.Drawing.Point(40, 10)
        Me.btnsave.Name = "btnsave"
        Me.btnsave.Size = New System.Drawing.Size(100, 30)
        Me.btnsave.TabIndex = 100
        Me.btnsave.Text = "OK"
        Me.btnsave.UseVisualStyleBackColor = True
        '
        'btncancel
        '
        Me.btncancel.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.btncancel.Location = New System.Drawing.Point(160, 10)
        Me.btncancel.Name = "btncancel"
        Me.btncancel.Size = New System.Drawing.Size(100, 30)
        Me.btncancel.TabIndex = 101
        Me.btncancel.Text = "Cancel"
        Me.btncancel.UseVisualStyleBackColor = True
        '
        'BottomPanel
        '
        Me.BottomPanel.BackColor = System.Drawing.Color.Transparent
        Me.BottomPanel.Controls.Add(Me.btnsave)
        Me.BottomPanel.Controls.Add(Me.btncancel)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomPanel.Name = "BottomPanel"
        Me.BottomPanel.Size = New System.Drawing.Size(300, 50)
        '
        'err1
        '
        Me.err1.ContainerControl = Me
        '
        'DalmeRix_AddBase
        '
        Me.AcceptButton = Me.btnsave
        Me.CancelButton = Me.btncancel
        Me.BackColor = System.Drawing.Color.SteelBlue
        Me.ClientSize = New System.Drawing.Size(300, 200)
        Me.Controls.Add(Me.BottomPanel)
        Me.Controls.Add(Me.TopPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DalmeRix_AddBase"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        CType(Me.err1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TopPanel.ResumeLayout(False)
        Me.BottomPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

    Private Sub DalmeRix_AddBase_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Lang = Languages.Arabic Then
            btnsave.Text = "موافق" : btncancel.Text = "إلغاء"
        End If
    End Sub

    ''' <summary>
    ''' After the derived forms' Load handlers have hidden what they hide, the buttons still shown
    ''' are centred on the bottom panel (Save on the right in Arabic).
    ''' </summary>
    Private Sub DalmeRix_AddBase_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim Btns As New List(Of Button)
        If Lang = Languages.Arabic Then
            Btns.Add(btncancel) : Btns.Add(btnsave)
        Else
            Btns.Add(btnsave) : Btns.Add(btncancel)
        End If
        Btns.RemoveAll(Function(b) Not b.Visible)
        If Btns.Count = 0 Then Return
        ' W is the button width: at most 100, and smaller when the buttons plus 10-pixel gaps
        ' would not fit. With the 300-pixel panel and both buttons, W = Min(100, (300 - 30) \ 2 =
        ' 135) = 100.
        Dim W As Integer = Math.Min(100, (BottomPanel.ClientSize.Width - 10 * (Btns.Count + 1)) \ Btns.Count)
        ' x centres the row with 20 pixels between buttons. For two buttons, (300 - 200 - 20) \ 2
        ' = 40, which places them at 40 and 160, as designed. A lone button gets (300 - 100) \ 2 =
        ' 100.
        Dim x As Integer = (BottomPanel.ClientSize.Width - Btns.Count * W - (Btns.Count - 1) * 20) \ 2
        For Each b In Btns
            b.Width = W : b.Left = x : x += W + 20
        Next
    End Sub

    Private Sub DalmeRix_AddBase_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' VisibleChanged also fires when the form hides, but only showing sets the flag, so
        ' closing by the title bar keeps IfCancel True.
        If Visible Then IfCancel = True
    End Sub

    Private Sub btnsave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnsave.Click
        SaveData()
    End Sub

    Private Sub btncancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btncancel.Click
        CancelData()
    End Sub

    ''' <summary>
    ''' Overrides that do not call MyBase.SaveData must clear IfCancel and close the form
    ''' themselves.
    ''' </summary>
    Public Overridable Sub SaveData()
        IfCancel = False : Me.Close()
    End Sub

    Public Overridable Sub CancelData()
        IfCancel = True : Me.Close()
    End Sub
End Class
