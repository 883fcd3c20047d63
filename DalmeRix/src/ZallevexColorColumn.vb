' Draws a DataGrid text column in fixed foreground and background colours, set by a constructor,
' in place of the brushes the grid passes in. For each cell, Paint builds its own brushes and
' switches to the grid's selection colours on selected rows. It then hands them to the base text
' drawing and releases them afterwards.
Imports System.Windows.Forms.DataGridTextBoxColumn
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Public Class ZallevexColorColumn
    Inherits DataGridTextBoxColumn

    ''' <summary>
    ''' Both constructors overwrite these defaults, so Black on White is never actually used.
    ''' </summary>
    Private forecolor As System.Drawing.Color = System.Drawing.Color.Black
    Private Backcolor As System.Drawing.Color = System.Drawing.Color.White
    Public Sub New(Forecolorx As Color, BackColorx As Color)
        forecolor = Forecolorx
        Backcolor = BackColorx
    End Sub
    Public Sub New()
        forecolor = System.Drawing.Color.Navy
        Backcolor = System.Drawing.Color.Silver
    End Sub

    Protected Overrides Sub Paint(g As Graphics, bounds As Rectangle, source As CurrencyManager, rownum As System.Int32, backbrush As Brush, forebrush As Brush, aligntoright As Boolean)
        Dim GivenBack As Brush = backbrush, GivenFore As Brush = forebrush
        Try
            Dim cellval As Object = Me.GetColumnValueAtRow(source, rownum)
            backbrush = New SolidBrush(Backcolor)
            forebrush = New SolidBrush(forecolor)
            ' A selected row takes the grid's SelectionBackColor and SelectionForeColor instead of
            ' the column colours; the column's brushes are disposed before being replaced.
            If Me.DataGridTableStyle.DataGrid.IsSelected(rownum) Then
                backbrush.Dispose() : forebrush.Dispose()
                backbrush = New SolidBrush(Me.DataGridTableStyle.DataGrid.SelectionBackColor)
                forebrush = New SolidBrush(Me.DataGridTableStyle.DataGrid.SelectionForeColor)
            End If
        Catch ex As Exception

        Finally
            ' Drawing sits in Finally so the cell is still painted if a lookup above throws, using
            ' whichever brushes were assigned by then, possibly the grid's own.
            MyBase.Paint(g, bounds, source, rownum, backbrush, forebrush, aligntoright)
            ' The brushes made here are released once the cell is drawn; the grid's own are not.
            If backbrush IsNot GivenBack Then backbrush.Dispose()
            If forebrush IsNot GivenFore Then forebrush.Dispose()
        End Try

    End Sub


End Class
