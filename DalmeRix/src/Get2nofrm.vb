''' <summary>
''' Collects a numeric range from the user and, once both values pass the checks, stores them in
''' Startx and Endx and closes the form with an OK result. Dragging the message label with the left
''' button moves the whole form: the mouse-down handler records a screen point, and each move shifts
''' the form by the distance from that point. On load, the English layout sets label text,
''' left-to-right direction and control positions, while the Arabic one only sets the message text.
''' Typing in the start box copies its text into the end box.
''' </summary>
Public Class Get2nofrm
    Dim lastPosition As Point
    Dim LastImage As Image
    Private Sub lblmsg_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblmsg.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Screen coordinates are kept because the form moves during the drag, so
            ' label-relative points would shift along with it.
            lastPosition = PointToScreen(New Point(e.X, e.Y))
        End If
    End Sub
    Private Sub lblmsg_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lblmsg.MouseMove
        Try
            If e.Button = Windows.Forms.MouseButtons.Left Then
                Dim curPos As Point = PointToScreen(New Point(e.X, e.Y))
                ' Example: going from (100,200) to (105,198) moves the form 5 right and 2 up, then
                ' curPos becomes the new base so each move applies only its own step.
                Dim xDiff As Integer = curPos.X - lastPosition.X
                Dim yDiff As Integer = curPos.Y - lastPosition.Y
                Me.Location = New Point(Me.Location.X + xDiff, Me.Location.Y + yDiff)
                lastPosition = curPos
            End If
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub Get2nofrm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.BtnSave.Image = My.Resources.SmallCheckMark_Icon
        Me.BtnCancel.Image = My.Resources.SmallDelete
        txtfrom.Select()
        ' A Lang value matching neither case changes no text or layout.
        Select Case Lang
            Case Languages.English
                lblmsg.Text = "Please select Range"
                Label2.Text = "From"
                Label3.Text = "To"
                Me.RightToLeft = Windows.Forms.RightToLeft.No
                Label2.RightToLeft = Windows.Forms.RightToLeft.No
                Label3.RightToLeft = Windows.Forms.RightToLeft.No
                Label2.TextAlign = ContentAlignment.MiddleLeft
                Label3.TextAlign = ContentAlignment.MiddleLeft
                Label2.Left = 15
                Label3.Left = 180
                txtfrom.Left = 15
                txtto.Left = 180
                BtnSave.Left = 57
                BtnCancel.Left = 161
            Case Languages.Arabic
                lblmsg.Text = "رجاء إختيار المدى المطلوب"
        End Select
    End Sub

    Private Sub txtfrom_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtfrom.KeyUp
        txtfrom.Validate()
        ' Each key release overwrites the end box, so an end value typed earlier is lost whenever
        ' the start box is edited.
        txtto.Text = txtfrom.Text
    End Sub

    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        If Not IsNumeric(Me.txtfrom.Text) Then
            err1.SetError(Me.txtfrom, "Please enter starting value in numbers only")
            Me.txtfrom.Focus()
            Return
        End If
        ' Clearing the marker after a passed check removes one left by an earlier failed attempt.
        err1.SetError(Me.txtfrom, "")
        If Not IsNumeric(Me.txtto.Text) Then
            err1.SetError(Me.txtto, "Please enter ending value in numbers only")
            Me.txtto.Focus()
            Return
        End If
        err1.SetError(Me.txtto, "")
        ' Value rounds as CLng does, and Visual Basic rounds halves to even, so "2.5" gives 2 and
        ' "3.5" gives 4. The boxes' limits keep it within Integer.
        Startx = CInt(Me.txtfrom.Value)
        Endx = CInt(Me.txtto.Value)
        ' The button has no fixed result, so only a range that passed the checks closes as OK.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
