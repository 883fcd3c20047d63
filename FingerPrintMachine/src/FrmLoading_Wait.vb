''' <summary>
''' Small "please wait" window shown while the terminal is read.
''' </summary>
Public Class FrmLoading_Wait
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The wait window that is open now, shared by every caller of the two static methods; it is
    ''' Nothing when no window is shown.
    ''' </summary>
    Private Shared Current As FrmLoading_Wait

    Sub New()
        Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ControlBox = False
        Me.ShowInTaskbar = False
        Me.TopMost = True
        Me.ClientSize = New Size(260, 70)
        Me.Text = "Loading"
        Me.Controls.Add(New Label With {.Text = "Please Wait . . .", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter,
                                        .Font = New Font("Tahoma", 10.0!, FontStyle.Bold)})
    End Sub

    Public Shared Sub ShowForm_Custom()
        ' Closing any earlier window first means repeated calls keep at most one tracked window.
        CloseForm_Custom()
        Current = New FrmLoading_Wait
        Current.Show()
        ' Refresh paints the label at once instead of waiting for the next message loop pass.
        Current.Refresh()
    End Sub

    Public Shared Sub CloseForm_Custom()
        If Current IsNot Nothing Then
            Current.Close()
            Current.Dispose()
            Current = Nothing
        End If
    End Sub
End Class
