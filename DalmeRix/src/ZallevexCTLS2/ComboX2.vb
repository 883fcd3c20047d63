Namespace ZallevexCTLS2
''' <summary>
''' Combo box twin of ListX2: its items are ListItem entries, shown by MyText and keyed by
''' MyValue. It inherits ComboBox directly, so ClearAll in the library module treats it as a
''' combo box.
''' </summary>
Public Class ComboX2
    Inherits ComboBox

    ''' <summary>
    ''' When True, Delete clears the selection and leaves no item chosen.
    ''' </summary>
    Public Property AllowSelectNone As Boolean = True
    ''' <summary>
    ''' When False, text typed into an editable box that matches no item is cleared on Leave.
    ''' </summary>
    Public Property FreeEdit As Boolean = False
    ''' <summary>
    ''' Set by the LoadData overloads and reset by ClearAll.
    ''' </summary>
    Public Property IsListLoaded As Boolean = False

    Public Sub AddItem(ByVal ITemnameStr As String, Optional ByVal ItemCodex As Integer = 0)
        Me.Items.Add(New ListItem(ITemnameStr, ItemCodex))
    End Sub

    ''' <summary>
    ''' The view must have "name" and "serial" columns, as for ListX2.
    ''' </summary>
    Public Sub LoadData(ByVal Dview As System.Data.DataView)
        FillItems(Dview, Nothing)
    End Sub
    ''' <summary>
    ''' A fixed first item (for example "all") goes before the rows of the view.
    ''' </summary>
    Public Sub LoadData(ByVal Dview As System.Data.DataView, ByVal FirstITemTxt As String, ByVal FirstItemCode As Integer)
        FillItems(Dview, New ListItem(FirstITemTxt, FirstItemCode))
    End Sub

    Private Sub FillItems(ByVal Dview As System.Data.DataView, ByVal FirstItem As ListItem)
        Try
            Me.BeginUpdate()
            Me.Items.Clear()
            Me.Text = ""
            If Not IsNothing(FirstItem) Then Me.Items.Add(FirstItem)
            For Each dbrow As DataRowView In Dview
                AddItem(dbrow("name").ToString, dbrow("serial"))
            Next
            IsListLoaded = True
        Catch ex As Exception
            LogError(ex.ToString)
        Finally
            Me.EndUpdate()
        End Try
    End Sub

    Public Sub ClearAll()
        Me.Items.Clear()
        Me.SelectedIndex = -1
        Me.Text = ""
        IsListLoaded = False
    End Sub

    ''' <summary>
    ''' The selected item's code, or 0 when nothing is selected.
    ''' </summary>
    Public Function GetCodex() As Integer
        Dim x As Integer = 0
        Try
            x = CType(Me.SelectedItem, ListItem).MyValue
        Catch ex As Exception
            x = 0
        End Try
        Return x
    End Function

    ''' <summary>
    ''' Clears the selection first, so a code that is not found leaves nothing selected.
    ''' </summary>
    Public Sub LockOnKey(ByVal codex As Integer)
        SelectedIndex = -1
        For i As Integer = 0 To Me.Items.Count - 1
            If CType(Items(i), ListItem).MyValue = codex Then
                SelectedIndex = i
                Exit For
            End If
        Next
    End Sub

    Private Sub KeyHandler(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyUp
        Select Case e.KeyCode
            Case Keys.F3
                FindX(Me)
                e.Handled = True
            Case Keys.Delete
                If AllowSelectNone AndAlso DropDownStyle = ComboBoxStyle.DropDownList Then
                    SelectedIndex = -1
                    e.Handled = True
                End If
        End Select
    End Sub

    Private Sub ComboX2_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
        If Not FreeEdit AndAlso DropDownStyle <> ComboBoxStyle.DropDownList AndAlso SelectedIndex = -1 Then
            Dim i As Integer = FindStringExact(Text)
            If i >= 0 Then SelectedIndex = i Else Text = ""
        End If
    End Sub
End Class
End Namespace
