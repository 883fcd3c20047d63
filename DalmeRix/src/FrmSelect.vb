''' <summary>
''' A list dialog that lets the user pick one or several entries loaded from a SQL query, a
''' DataTable, a DataView or a plain list of strings. Every LoadData overload first sets
''' MultipleItems, which switches the list's selection mode and, for multiple selection, attaches a
''' context menu with select and unselect all. SaveData reports the choice through the shared
''' UserStr, Startx and IfCancel values. Callers can also read the selection afterwards through
''' GetListofStrings and GetListOfSelectedCodes. SetupForm, called before showing, sets a title that
''' the Load handler then leaves alone.
''' </summary>
Public Class FrmSelect
    Private _MultipleItems As Boolean = False
    ''' <summary>
    ''' This setter is the only place that attaches MultipleContentMnu, and it does so only when
    ''' multiple selection is on.
    ''' </summary>
    Private Property MultipleItems As Boolean
        Get
            Return _MultipleItems
        End Get
        Set(ByVal value As Boolean)
            _MultipleItems = value

            If MultipleItems = True Then
                RadList1.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
                RadList1.ContextMenuStrip = MultipleContentMnu
            Else
                RadList1.SelectionMode = System.Windows.Forms.SelectionMode.One
            End If
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
        ' Layout is suspended so the direction and font changes are applied in one pass; Arabic
        ' gets right-to-left with bold Arial 12.
        Me.SuspendLayout()
        Select Case Lang
            Case Languages.Arabic
                Me.RightToLeft = Windows.Forms.RightToLeft.Yes
                Me.RadList1.Font = New Font("arial", 12, FontStyle.Bold)
            Case Else
                Me.RightToLeft = Windows.Forms.RightToLeft.No
        End Select
        Me.ResumeLayout()
    End Sub
    Private Sub FrmSelect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Select Case Lang
            Case Languages.English
                ' The "hold" tag is set by SetupForm, so a caller's custom title is not replaced
                ' by the default English text.
                If lbltitle.Tag <> "hold" Then lbltitle.Text = "Select from the List"
        End Select
        RadList1.BringToFront()
    End Sub
    Public Sub LoadData(ByVal SqlStr As String, Optional ByVal AllowMultipleSelection As Boolean = False)
        Cursor = Cursors.WaitCursor
        MultipleItems = AllowMultipleSelection

        Using cnx As New SqlClient.SqlConnection(GetCnString)
            Dim cmd As New SqlClient.SqlCommand(SqlStr, cnx)
            Try
                RadList1.BeginUpdate()
                cnx.Open()
                ' Each row must supply "name" and "serial" columns: the name is converted to text
                ' for display, and the serial is kept as the item's value.
                Dim r = cmd.ExecuteReader
                While r.Read
                    RadList1.Items.Add(New Telerik.WinControls.UI.RadListDataItem(CStr(r("name")), r("serial")))
                End While
                r.Close() : cnx.Close()
            Catch ex As Exception
                ' On a failure the error is logged and the rows read so far stay in the list;
                ' Finally still ends the update and restores the cursor.
                LogError(ex.ToString)
            Finally
                RadList1.EndUpdate()
                Cursor = Cursors.Arrow
            End Try
        End Using
    End Sub
    Public Sub LoadData(ByVal Datax As DataTable, Optional ByVal AllowMultipleSelection As Boolean = False)
        Cursor = Cursors.WaitCursor
        MultipleItems = AllowMultipleSelection
        Try
            ' The same "name" and "serial" columns are used for display text and value as in the
            ' SQL overload.
            LoadData_Telerik(RadList1, Datax, "", Nothing, Nothing, -1, False, "name", "serial")
        Catch ex As Exception
            LogError(ex.ToString)
        Finally
            Cursor = Cursors.Arrow
        End Try
    End Sub
    Public Sub LoadData(ByVal Datax As DataTable, ByVal RowFilter As String, ByVal AllowMultipleSelection As Boolean, Optional ByVal FirstItemName As String = "", Optional ByVal FirstItemSerial As Integer = 0, Optional ByVal CurrentSelection As Integer = -1)
        Cursor = Cursors.WaitCursor
        MultipleItems = AllowMultipleSelection

        Try
            ' An empty FirstItemName adds no leading entry; otherwise the name and FirstItemSerial
            ' are passed on as an extra first item.
            If FirstItemName.Length = 0 Then
                LoadData_Telerik(RadList1, Datax.DefaultView, RowFilter, Nothing, Nothing, -1, False, "name", "serial")
            Else
                LoadData_Telerik(RadList1, Datax.DefaultView, RowFilter, New OptionalParameters.OptionalString(True, FirstItemName), New OptionalParameters.OptionalInteger(True, FirstItemSerial), -1, False, "name", "serial")
            End If
            ' -1 means no preselection; any other value is passed to LockOnKey as the key to
            ' select.
            If CurrentSelection <> -1 Then LockOnKey(RadList1, CurrentSelection)
        Catch ex As Exception
            LogError(ex.ToString)
        Finally
            Cursor = Cursors.Arrow
        End Try
    End Sub
    Public Sub LoadData(ByVal Dview As DataView, ByVal RowFilter As String, ByVal AllowMultipleSelection As Boolean, Optional ByVal FirstItemName As String = "", Optional ByVal FirstItemSerial As Integer = 0, Optional ByVal CurrentSelection As Integer = -1)
        Cursor = Cursors.WaitCursor
        MultipleItems = AllowMultipleSelection

        Try
            If FirstItemName.Length = 0 Then
                LoadData_Telerik(RadList1, Dview, RowFilter, Nothing, Nothing, -1, False, "name", "serial")
            Else
                LoadData_Telerik(RadList1, Dview, RowFilter, New OptionalParameters.OptionalString(True, FirstItemName), New OptionalParameters.OptionalInteger(True, FirstItemSerial), -1, False, "name", "serial")
            End If
            If CurrentSelection <> -1 Then LockOnKey(RadList1, CurrentSelection)
        Catch ex As Exception
            LogError(ex.ToString)
        Finally
            Cursor = Cursors.Arrow
        End Try
    End Sub
    Public Sub LoadData(ByVal ListofStrings As Generic.List(Of String), Optional ByVal AllowMultipleSelection As Boolean = False)
        Cursor = Cursors.WaitCursor
        MultipleItems = AllowMultipleSelection

        RadList1.BeginUpdate()
        For Each Item In ListofStrings
            ' Plain strings all get the value 0, so GetListOfSelectedCodes returns only zeros for
            ' a list filled this way.
            RadList1.Items.Add(New Telerik.WinControls.UI.RadListDataItem(Item, 0))
        Next
        RadList1.EndUpdate()

        Cursor = Cursors.Arrow
    End Sub
    Public Function GetRadListControl() As Telerik.WinControls.UI.RadListControl
        Return RadList1
    End Function
    Public Sub SetupForm(ByVal TitleStr As String, ByVal AllowMultipleSelect As Boolean)
        ' Only the list's selection mode changes here; MultipleItems, which SaveData checks, keeps
        ' the value set by the last LoadData call.
        lbltitle.Text = TitleStr : lbltitle.Tag = "hold"
        If AllowMultipleSelect Then
            RadList1.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Else
            RadList1.SelectionMode = System.Windows.Forms.SelectionMode.One
        End If
    End Sub
    Public Function GetListofStrings() As Generic.List(Of String)
        Dim retList As Generic.List(Of String) = New Generic.List(Of String)

        If RadList1.SelectedItems.Count > 0 Then
            For Each item As Telerik.WinControls.UI.RadListDataItem In RadList1.SelectedItems
                retList.Add(item.Text)
            Next
        End If
        Return retList
    End Function
    Public Function GetListOfSelectedCodes() As Generic.List(Of Integer)
        Dim retList As Generic.List(Of Integer) = New Generic.List(Of Integer)

        If RadList1.SelectedItems.Count > 0 Then
            For Each item As Telerik.WinControls.UI.RadListDataItem In RadList1.SelectedItems
                ' Val parses the leading number of the value's text, so "12" gives 12 and a
                ' non-numeric value gives 0.
                retList.Add(CInt(Val(item.Value)))
            Next
        End If
        Return retList
    End Function
    Public Overrides Sub SaveData()
        ' If nothing is selected and GetCodex gives only the default, nothing happens and the
        ' dialog stays open.
        If RadList1.SelectedItems.Count > 0 OrElse GetCodex(RadList1, 0) <> Nothing Then
            IfCancel = False
            If MultipleItems Then
                ' The list starts with "0" and appends ",serial" for each selected item in list
                ' order, e.g. selected serials 5 and 9 give "0,5,9".
                UserStr = "0"
                For Each item As Telerik.WinControls.UI.RadListDataItem In RadList1.Items
                    If item.Selected Then
                        UserStr = UserStr & "," & CInt(item.Value)
                    End If
                Next
            Else
                ' In single-selection mode the code goes to Startx and the display text to
                ' UserStr.
                Startx = GetCodex(RadList1, 0)
                UserStr = RadList1.SelectedItem.Text
            End If
            ' The modal form is closed, not disposed, so the caller can still read the selection
            ' afterwards.
            Me.Close()
        End If
    End Sub
    Private Sub muselectall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles muselectall.Click
        Try
            RadList1.SelectAll()
        Catch ex As Exception
            LogError(ex.ToString & " :: @" & Me.GetType.Namespace & "." & Me.Name & ".muselectall_Click")
        End Try
    End Sub

    Private Sub mnuunselectall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuunselectall.Click
        Try
            RadList1.BeginUpdate()
            ' ToList copies the selection first, so unselecting items does not change the
            ' collection being looped over.
            For Each item As Telerik.WinControls.UI.RadListDataItem In RadList1.SelectedItems.ToList()
                item.Selected = False
            Next
        Catch ex As Exception
            LogError(ex.ToString & " :: @" & Me.GetType.Namespace & "." & Me.Name & ".mnuunselectall_Click")
        Finally
            ' Ending the update in Finally lets the list redraw even if unselecting fails.
            RadList1.EndUpdate()
        End Try
    End Sub
End Class
