' A small draggable dialog that collects one piece of text, optionally over several lines, and
' hands it back through the shared UserStr and IfCancel values. ShowMultiLine has to be called
' before the form is shown for the larger multiline layout to apply. SaveData stores the trimmed
' text and CancelData marks the dialog as cancelled; both close the form.
Option Strict On
Imports System.Drawing.Printing
Imports Telerik.WinControls

Public Class FrmGetMultiLineMsg
    Dim lastPosition As Point
    Private Sub FrmGetMultiLineMsg_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Screen coordinates are kept because the form itself moves, so client coordinates of
            ' the same mouse spot would shift under the cursor.
            lastPosition = PointToScreen(New Point(e.X, e.Y))
        End If
    End Sub
    Private Sub FrmGetMultiLineMsg_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Try
            If e.Button = Windows.Forms.MouseButtons.Left Then
                Dim currentPosition As Point = PointToScreen(New Point(e.X, e.Y))
                ' Only the change since the last event is applied, e.g. last (100,200) and current
                ' (110,195) move the form by (+10,-5).
                Dim deltaX As Integer = currentPosition.X - lastPosition.X, deltaY As Integer = currentPosition.Y - lastPosition.Y
                Me.Location = New Point((Me.Location.X + deltaX), (Me.Location.Y + deltaY))
                ' Resetting the reference point keeps each move incremental, so the form does not
                ' jump further on every event.
                lastPosition = currentPosition
            End If
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub
    Public Sub ShowMultiLine()
        txt1.Multiline = True
        txt1.Height += 150
        Me.Height += 150
        ' Clearing the default button lets Enter go to the multiline text box instead of
        ' confirming the dialog.
        Me.AcceptButton = Nothing
    End Sub
    Private Sub FrmGetMultiLineMsg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Only English switches to left-to-right; other languages keep the designer's layout and
        ' alignment.
        If Lang = Languages.English Then
            lbltitle.Text = "Please Enter Text Below" : lbltitle.RightToLeft = Windows.Forms.RightToLeft.No
            txt1.RightToLeft = Windows.Forms.RightToLeft.No : txt1.TextAlign = HorizontalAlignment.Left
        End If
        txt1.Select()
    End Sub
    Private Sub txt1_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Selecting everything on entry lets new typing replace the old text.
        txt1.SelectAll()
    End Sub
    Public Overrides Sub SaveData()
        UserStr = txt1.Text.Trim : Me.Close() : IfCancel = False
    End Sub
    Public Overrides Sub CancelData()
        IfCancel = True : Me.Close()
    End Sub

    Private Sub FrmGetMultiLineMsg_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        txt1.Focus()
    End Sub
End Class
