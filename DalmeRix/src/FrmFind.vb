''' <summary>
''' Find dialog. With Unlink set it only asks: OK leaves the typed text in UserStr (ZallevexGrid
''' F3 searches with it) and Cancel leaves UserStr empty. Otherwise OK selects the first item of
''' Listx (Typex 0) or combox (Typex 1) whose text contains the typed text, ignoring case.
''' </summary>
Public Class FrmFind
    Inherits System.Windows.Forms.Form

    Public Listx As System.Windows.Forms.ListBox
    Public combox As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' 0 searches Listx, 1 searches combox.
    ''' </summary>
    Public Typex As Integer = 0
    ''' <summary>
    ''' When True, OK only records the typed text and no search is done.
    ''' </summary>
    Public Unlink As Boolean = False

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
        Me.lblmsg.Size = New System.Drawing.Size(320, 40)
        Me.lblmsg.Text = "Find"
        Me.lblmsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt1
        '
        Me.txt1.Font = New System.Drawing.Font("Tahoma", 9.75!)
        Me.txt1.Location = New System.Drawing.Point(10, 46)
        Me.txt1.Name = "txt1"
        Me.txt1.Size = New System.Drawing.Size(300, 24)
        Me.txt1.TabIndex = 0
        '
        'BtnOk
        '
        Me.BtnOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnOk.Location = New System.Drawing.Point(50, 80)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(100, 30)
        Me.BtnOk.TabIndex = 1
        Me.BtnOk.Text = "Find"
        Me.BtnOk.UseVisualStyleBackColor = True
        '
        'BtnCancel
        '
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(170, 80)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(100, 30)
        Me.BtnCancel.TabIndex = 2
        Me.BtnCancel.Text = "Cancel"
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'FrmFind
        '
        Me.AcceptButton = Me.BtnOk
        Me.CancelButton = Me.BtnCancel
        Me.BackColor = System.Drawing.Color.SteelBlue
        Me.ClientSize = New System.Drawing.Size(320, 120)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnOk)
        Me.Controls.Add(Me.txt1)
        Me.Controls.Add(Me.lblmsg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmFind"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Private Sub FrmFind_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Lang = Languages.Arabic Then
            lblmsg.Text = "بحث" : BtnOk.Text = "بحث" : BtnCancel.Text = "إلغاء"
            txt1.RightToLeft = Windows.Forms.RightToLeft.Yes
            ' In Arabic the two buttons swap places, so Find sits on the right.
            BtnOk.Left = 170 : BtnCancel.Left = 50
        End If
    End Sub

    Private Sub FrmFind_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' The dialog is kept and shown again by FindX, so each showing starts with no answer.
        UserStr = ""
        txt1.Select()
    End Sub

    Private Sub BtnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnOk.Click
        ' UserStr is set before the Unlink check, so the caller gets the text in both modes. Empty
        ' text ends here with no search and no message.
        UserStr = txt1.Text
        If Unlink OrElse txt1.Text.Length = 0 Then Return

        ' GetItemText applies the control's DisplayMember, so the search sees the text the user
        ' sees rather than the item object.
        Dim Ctl As ListControl = Nothing
        Dim Items As IList = Nothing
        If Typex = 1 Then
            If Not IsNothing(combox) Then Ctl = combox : Items = combox.Items
        Else
            If Not IsNothing(Listx) Then Ctl = Listx : Items = Listx.Items
        End If
        ' If the control for the chosen Typex was never assigned, nothing is selected and no
        ' message is shown.
        If IsNothing(Items) Then Return

        For i As Integer = 0 To Items.Count - 1
            ' InStr returns a 1-based position, or 0 when the text is absent. For example, "abc"
            ' in "XABCY" gives 2 under CompareMethod.Text.
            If InStr(Ctl.GetItemText(Items(i)), txt1.Text, CompareMethod.Text) > 0 Then
                If Typex = 1 Then
                    ' The scan always starts at index 0, so repeating the same search selects the
                    ' same first match again.
                    combox.SelectedIndex = i
                Else
                    ' In the multi-select modes, setting SelectedIndex adds to the selection, so
                    ' the old selection is cleared first and only the match stays selected.
                    If Listx.SelectionMode <> SelectionMode.One Then Listx.ClearSelected()
                    Listx.SelectedIndex = i
                End If
                Return
            End If
        Next

        ' Languages other than Arabic and English get no not-found message.
        Select Case Lang
            Case Languages.Arabic
                Msg("لم يتم العثور على المقطع المطلوب", "", Nothing, False)
            Case Languages.English
                Msg("Text not Found!!", "", Nothing, False)
        End Select
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        ' Escape also reaches this handler through CancelButton.
        UserStr = ""
    End Sub
End Class
