' Lets the user choose which columns of a grid are shown, for either a standard DataGridView or a
' Telerik RadGridView, depending on which constructor was used. On load, the columns that are
' tagged "Selection" and have a non-blank header are copied into a DataTable. The table is sorted
' by display position and loaded into a checked list, with each column's index stored as the
' item's code. SaveData writes each item's checked state back to the matching column's visibility
' and then closes the form.
Imports Telerik.WinControls.UI
Public Class FrmGridSelection
    ''' <summary>
    ''' Only one constructor runs, so only one of these two grid fields is set; the code branches on
    ''' whether Grd is Nothing.
    ''' </summary>
    Private Grd As DataGridView = Nothing
    Private TrkGrd As RadGridView = Nothing

    Sub New(ByRef _Grd As DataGridView)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Grd = _Grd
    End Sub
    Sub New(ByRef _Grd As RadGridView)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        TrkGrd = _Grd
    End Sub
    Private Sub FrmGridSelection_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The serial column keeps the column index, which is used later to find the column again;
        ' DIndx controls the order of the list.
        Dim T As New DataTable
        Dim RW As DataRowView
        With T.Columns
            .Add("Name", GetType(String))
            .Add("serial", GetType(Integer))
            .Add("DIndx", GetType(Integer))
            .Add("ColumnVisible", GetType(Boolean))
        End With
        Try
            AddGridColumns(T)
            ' Sorting by DIndx lists the columns in on-screen order, so a column with index 5 and
            ' display index 0 appears first.
            T.DefaultView.Sort = "DIndx"
            List1.BeginUpdate()
            For Each RW In T.DefaultView
                With RW
                    List1.AddItem(.Item("name").ToString, .Item("serial"))
                    ' Items.Count - 1 is the item that was just added.
                    List1.SetItemChecked(List1.Items.Count - 1, .Item("ColumnVisible"))
                End With
            Next
        Catch ex As Exception
            ' The error log names whichever grid was supplied.
            If IsNothing(TrkGrd) Then
                LogError("Grid Selection Code of form.Grid = " & Grd.Parent.Name & "." & Grd.Name & Environment.NewLine & ex.ToString)
            Else
                LogError("Grid Selection Code of form.Grid = " & TrkGrd.Parent.Name & "." & TrkGrd.Name & Environment.NewLine & ex.ToString)
            End If

            Connerror("")
        Finally
            List1.EndUpdate()
        End Try
        ' Arabic switches the list to right-to-left and translates the captions; English keeps the
        ' designer text.
        Select Case Lang
            Case Languages.Arabic
                List1.RightToLeft = RightToLeft.Yes
                Me.lbltitle.Text = "برجاء إختيار الأعمده"
                Me.CheckAllMnu.Text = "اختيار الكل"
                Me.UnCheckAllMnu.Text = "الغاء الاختيار للكل"
            Case Languages.English
        End Select
        List1.BringToFront()
    End Sub

    Public Overrides Sub SaveData()
        ' The wait cursor stays on while the visibility of every listed column is updated.
        Me.Cursor = Cursors.WaitCursor
        SetColumnsVisibility()
        Close()
        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub AddGridColumns(ByRef Tablex As DataTable)
        Dim RW As DataRow = Nothing
        If Not IsNothing(Grd) Then
            For Each G As DataGridViewColumn In Grd.Columns
                RW = Tablex.NewRow
                With G
                    ' Columns without the "Selection" tag or with a blank header are never listed,
                    ' so this form leaves their visibility unchanged.
                    If .Tag = "Selection" And .HeaderText.Trim.Length > 0 Then
                        RW("name") = .HeaderText
                        RW("serial") = .Index
                        RW("dindx") = .DisplayIndex
                        RW("ColumnVisible") = .Visible
                        Tablex.Rows.Add(RW)

                    End If
                End With
            Next G
        Else
            For Each G As GridViewDataColumn In TrkGrd.Columns
                RW = Tablex.NewRow
                With G
                    ' An unset tag returns the DBNull.Value default; its ToString is empty, so
                    ' that column is skipped.
                    Dim Gtag As Object = .GetValue(ColumnProperties.TagProperty)
                    If Not IsNothing(Gtag) AndAlso Gtag.ToString = "Selection" And .HeaderText.Trim.Length > 0 Then
                        RW("name") = .HeaderText
                        RW("serial") = .Index
                        ' The column index is reused as the display order, so the list follows the
                        ' column order.
                        RW("dindx") = .Index
                        RW("ColumnVisible") = .IsVisible
                        Tablex.Rows.Add(RW)

                    End If
                End With
            Next G

        End If
        Tablex.AcceptChanges()
    End Sub

    Private Sub SetColumnsVisibility()
        Dim I As Integer
        If Not IsNothing(Grd) Then
            For I = 0 To List1.Items.Count - 1
                ' Each column is located again by the code stored with its list item, so the
                ' grid's columns must keep the same indexes while the form is open.
                Grd.Columns(List1.GetCodex(I)).Visible = List1.GetItemChecked(I)
            Next
        Else
            For I = 0 To List1.Items.Count - 1
                TrkGrd.Columns(List1.GetCodex(I)).IsVisible = List1.GetItemChecked(I)
            Next
        End If

    End Sub

    Private Sub CheckAllToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckAllMnu.Click
        List1.CheckAll()
    End Sub

    Private Sub DenyAllToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UnCheckAllMnu.Click
        List1.UnCheckAll()
    End Sub
End Class
