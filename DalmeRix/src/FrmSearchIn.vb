''' <summary>
''' Search window of SearchInGrid. Find looks for the typed text (contained, ignoring case) in the
''' visible cells of the grid, row by row from the cell after the current one, wrapping at the
''' end, and makes the first match the current cell. The window stays open for the next Find.
''' </summary>
Public Class FrmSearchIn
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The grid to search, set by the constructor; the window reads it and moves its current cell.
    ''' </summary>
    Private Grd As DataGridView

    Friend WithEvents lblmsg As System.Windows.Forms.Label
    Friend WithEvents txt1 As System.Windows.Forms.TextBox
    Friend WithEvents BtnFind As System.Windows.Forms.Button
    Friend WithEvents BtnClose As System.Windows.Forms.Button

    Public Sub New(ByVal _Grd As DataGridView)
        Grd = _Grd
        Me.lblmsg = New System.Windows.Forms.Label
        Me.txt1 = New System.Windows.Forms.TextBox
        Me.BtnFind = New System.Windows.Forms.Button
        Me.BtnClose = New System.Windows.Forms.Button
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
        Me.lblmsg.Text = "Search"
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
        'BtnFind
        '
        Me.BtnFind.Location = New System.Drawing.Point(50, 80)
        Me.BtnFind.Name = "BtnFind"
        Me.BtnFind.Size = New System.Drawing.Size(100, 30)
        Me.BtnFind.TabIndex = 1
        Me.BtnFind.Text = "Find"
        Me.BtnFind.UseVisualStyleBackColor = True
        '
        'BtnClose
        '
        Me.BtnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnClose.Location = New System.Drawing.Point(170, 80)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(100, 30)
        Me.BtnClose.TabIndex = 2
        Me.BtnClose.Text = "Close"
        Me.BtnClose.UseVisualStyleBackColor = True
        '
        'FrmSearchIn
        '
        Me.AcceptButton = Me.BtnFind
        Me.CancelButton = Me.BtnClose
        Me.BackColor = System.Drawing.Color.SteelBlue
        Me.ClientSize = New System.Drawing.Size(320, 120)
        Me.Controls.Add(Me.BtnClose)
        Me.Controls.Add(Me.BtnFind)
        Me.Controls.Add(Me.txt1)
        Me.Controls.Add(Me.lblmsg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSearchIn"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Private Sub FrmSearchIn_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Lang = Languages.Arabic Then
            lblmsg.Text = "بحث" : BtnFind.Text = "بحث" : BtnClose.Text = "إغلاق"
            txt1.RightToLeft = Windows.Forms.RightToLeft.Yes
            ' In Arabic the two buttons swap places, so Find sits on the right.
            BtnFind.Left = 170 : BtnClose.Left = 50
        End If
        txt1.Select()
    End Sub

    Private Sub BtnFind_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnFind.Click
        ' Empty text or an empty grid returns at once, with no not-found message.
        If txt1.Text.Length = 0 OrElse Grd.RowCount = 0 OrElse Grd.ColumnCount = 0 Then Return
        Dim Cols As Integer = Grd.ColumnCount
        ' Total counts every cell, including hidden ones, which the loop skips one by one.
        Dim Total As Integer = Grd.RowCount * Cols
        ' Cells are numbered row by row; the search starts after the current cell.
        Dim Start As Integer = 0
        ' With 4 columns and the current cell at row 2, column 3, Start = 2 * 4 + 3 + 1 = 12,
        ' which is row 3, column 0. The last cell gives Start = Total, and the Mod below turns
        ' that into 0.
        If Not IsNothing(Grd.CurrentCell) Then Start = Grd.CurrentCell.RowIndex * Cols + Grd.CurrentCell.ColumnIndex + 1
        For n As Integer = 0 To Total - 1
            ' Mod wraps past the end, and n stops at Total - 1, so each cell is checked once and
            ' the current cell comes last. A lone match in the current cell is therefore found
            ' again.
            Dim p As Integer = (Start + n) Mod Total
            ' The column is taken by index in the Cells collection, so the search follows column
            ' order rather than display order when the user has moved columns.
            Dim Cell As DataGridViewCell = Grd.Rows(p \ Cols).Cells(p Mod Cols)
            ' Visible is False for a cell in a hidden row or column. A Nothing FormattedValue is
            ' skipped before ToString is called.
            If Cell.Visible AndAlso Not IsNothing(Cell.FormattedValue) AndAlso InStr(Cell.FormattedValue.ToString, txt1.Text, CompareMethod.Text) > 0 Then
                ' Setting CurrentCell moves the selection to the match and scrolls the grid to it.
                Grd.CurrentCell = Cell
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
End Class
