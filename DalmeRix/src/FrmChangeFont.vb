' Edits the font size of a RadGridView handed in by the caller, changing the grid's Font live
' rather than on save. The spin box starts at the grid's current size and is limited to 1 through
' 50. The minus and plus buttons step it by one and apply it at once, while a typed value is
' applied when Enter is pressed. Each apply keeps the grid's font family, sets the size in points
' and logs any failure instead of throwing.
Imports Telerik.WinControls
Imports Telerik.WinControls.Data
Imports Telerik.WinControls.UI
Imports Telerik.Reporting
Imports Telerik.ReportViewer.WinForms
Imports System.Drawing.Printing
Public Class FrmChangeFont
    Private Grid As RadGridView
    Public Sub New(ByRef Grid_ As RadGridView)
        Me.InitializeComponent()
        Grid = Grid_
    End Sub

    Private Sub FrmChangeFont_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Cursor = Cursors.WaitCursor
        ' No save step is needed because every change is already on the grid, so the save button
        ' stays hidden.
        Me.btnsave.Visible = False
        Me.txtfont.MinValue = 1
        Me.txtfont.MaxValue = 50
        Me.txtfont.Text = Grid.Font.Size
        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub btnminus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnminus.Click
        Me.Cursor = Cursors.WaitCursor
        Me.txtfont.Text = Me.txtfont.Value - 1
        Try
            Grid.Font = New Font(Grid.Font.FontFamily, Me.txtfont.Value, System.Drawing.GraphicsUnit.Point)
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
        Me.Cursor = Cursors.Arrow


    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Cursor = Cursors.WaitCursor
        Me.txtfont.Text = Me.txtfont.Value + 1
        Try
            Grid.Font = New Font(Grid.Font.FontFamily, Me.txtfont.Value, System.Drawing.GraphicsUnit.Point)
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
        Me.Cursor = Cursors.Arrow

    End Sub

    Private Sub txtfont_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtfont.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                Try
                    Grid.Font = New Font(Grid.Font.FontFamily, Me.txtfont.Value, System.Drawing.GraphicsUnit.Point)
                Catch ex As Exception
                    LogError(ex.ToString)
                End Try
        End Select
    End Sub
End Class
