Imports System.Windows.Forms
''' <summary>
''' The form has no control box, so it is dragged by pressing on its own surface.
''' </summary>
Public Class FrmConfirm
    ' used To store the last position
    ' Of the window before starting to drag.
    Dim lastPosition As Point

    ' Begin dragging, store the last
    ' position of the window. 
    Private Sub FrmConfirm_MouseDown(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Save to current position
            lastPosition = Me.PointToScreen(New Point(e.X, e.Y))
        End If
    End Sub

    ' If the user moves the mouse, move the 
    ' window according to the mouse movement.
    Private Sub FrmConfirm_MouseMove(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Try
            ' Check whether we're dragging (Primary button pressed).
            If e.Button = Windows.Forms.MouseButtons.Left Then

                ' We start with moving the whole
                ' window to the current position.
                Dim currPos As Point = Me.PointToScreen(New Point(e.X, e.Y))
                ' Mouse at screen X 500, then 510, gives dx = 10: the form moves 10 pixels right.
                Dim dx As Integer = currPos.X - lastPosition.X
                Dim dy As Integer = currPos.Y - lastPosition.Y
                Me.Location = New Point(Me.Location.X + dx, Me.Location.Y + dy)

                ' Each move is measured from the previous mouse event, not from where the drag
                ' began.
                lastPosition = currPos
            End If
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub FrmConfirm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        BtnYes.Image = My.Resources.SmallCheckMark_Icon
        BtnNo.Image = My.Resources.SmallDelete

        Select Case Lang
            Case Languages.Arabic
                lblmsg.RightToLeft = Windows.Forms.RightToLeft.Yes
            Case Languages.English
                Dim Newfont As New Font("verdana", 9, FontStyle.Regular)
                lblmsg.Font = Newfont
                lblmsg.RightToLeft = RightToLeft.No
                ' English swaps the two buttons, so Yes moves to X 99 and No to X 217, mirroring
                ' the Arabic layout.
                Dim tmploc As Point = BtnYes.Location
                BtnYes.Location = BtnNo.Location
                BtnNo.Location = tmploc
        End Select

    End Sub

End Class
