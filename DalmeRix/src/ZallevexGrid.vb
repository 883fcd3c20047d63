' Extends the WinForms DataGrid for a grid bound to a DataView, adding key navigation,
' column-style helpers and text search. ProcessCmdKey turns Enter into Tab and runs search on F3
' when AutoSearch is set; keys it does not consume go out through OutKeyDown or InKeyDown.
' NewStyle creates a single table style and resets StyleNo to -1. Each AddNewColumnStyle appends a
' column and advances StyleNo. GetLastColumnStyle, the last-column helpers and the search loops
' all rely on StyleNo being the index of the last column. Moving the current cell skips zero-width
' columns and commits the current row's edit.
Imports DalmeRix.ZallevexCTLS2

Public Class ZallevexGrid
    Inherits System.Windows.Forms.DataGrid
    ''' <summary>
    ''' When True, Enter is consumed: it is sent on as a Tab and EnterPressed is raised. When False,
    ''' Enter falls through to OutKeyDown or InKeyDown like any other key.
    ''' </summary>
    Public KeyNavigate As Boolean
    ''' <summary>
    ''' Chooses which event receives the keys ProcessCmdKey does not consume: OutKeyDown when True,
    ''' InKeyDown when False.
    ''' </summary>
    Public RaiseEventsOut As Boolean
    ''' <summary>
    ''' Gates only the F3 search. F3 is still reported through the key events either way.
    ''' </summary>
    Public AutoSearch As Boolean
    Public Delegate Sub DelgEnterPressed(ByVal iRow As Integer, ByVal iCol As Integer)
    Public Event EnterPressed As DelgEnterPressed

    ''' <summary>
    ''' Index of the last column style added to TableStyles(0), or -1 when there is none. Three
    ''' AddNewColumnStyle calls after NewStyle leave it at 2. GetLastColumnStyle and the search
    ''' loops read it, so it must stay in step with the column collection.
    ''' </summary>
    Public StyleNo As Short = -1
    'holds the cell no
    Private LastColNo As Integer

    ''' <summary>
    ''' All three switches start on. The grid starts with no table styles until NewStyle is called.
    ''' </summary>
    Sub New()
        KeyNavigate = True
        RaiseEventsOut = True
        AutoSearch = True
        TableStyles.Clear()
        FlatMode = True
    End Sub
    Public Sub EndCurrentEdit()
        Try
            ' Fails, and is only logged, when DataSource is not a DataView or CurrentRowIndex has
            ' no row in it.
            CType(DataSource, System.Data.DataView).Item(CurrentRowIndex).EndEdit()
        Catch e As Exception
            LogError(e.ToString)
        End Try
    End Sub
    Private Sub UpdateGrid_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.CurrentCellChanged
        EndCurrentEdit()
    End Sub
    Public Function GetSerial() As Long
        Dim Y As Long = -1
        Try
            ' Reads column 0 of the current row as a Long. Any failure in the read or the
            ' conversion, such as an empty grid or a non-numeric cell, leaves the result at -1.
            Y = CLng(Me.Item(Me.CurrentRowIndex, 0))
        Catch ex As Exception

        End Try
        Return Y
    End Function
    Public Event OutKeyDown(ByVal KeyCode As System.Windows.Forms.Keys)
    Public Event InKeyDown(ByVal KeyCode As System.Windows.Forms.Keys)
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Enter becomes a Tab and is consumed. Send does not wait for
        ' the Tab to be handled, so EnterPressed reports the cell where Enter was pressed.
        If KeyNavigate And msg.WParam.ToInt32 = Keys.Enter Then
            SendKeys.Send("{tab}")
            RaiseEvent EnterPressed(CurrentCell.RowNumber, CurrentCell.ColumnNumber)
            Return True
        End If
        'add search to find f3 press
        If msg.WParam.ToInt32 = Keys.F3 Then
            ' Searching does not consume F3, so the key also reaches the event raised below.
            If AutoSearch Then FindFast()
        End If
        'go to top level control
        If msg.WParam.ToInt32 = Keys.F2 Then
            ' Every focusable top-level control takes focus in turn, but
            ' focus always ends back on the grid.
            For Each ctrl As Control In Me.TopLevelControl.Controls
                If ctrl.CanFocus Then
                    ctrl.Focus()
                End If
                Me.Focus()
            Next
        End If
        ' Each key that gets here raises exactly one of the two events. This includes F2, F3, and
        ' Enter when KeyNavigate is off. The function then ends without a Return, so it gives back
        ' False and reports the key as not handled. The checks above read the key code from
        ' WParam, which carries no modifier bits, so Shift+F3 searches too. keyData, which is
        ' passed on, does include modifiers.
        If RaiseEventsOut Then
            RaiseEvent OutKeyDown(keyData)
        Else
            RaiseEvent InKeyDown(keyData)
        End If
    End Function
    Public Sub GoAround()
        With Me
            Try
                .SuspendLayout()
                ' DataGridCell is a structure, so newCell is a copy and Mycell keeps the starting
                ' cell. The steps move right, back, then up-left, and finally restore the start.
                ' If any move throws, the remaining steps are skipped and the error is logged.
                ' Layout resumes in every case.
                Dim Mycell As DataGridCell = .CurrentCell
                Dim newCell As DataGridCell = .CurrentCell
                'Step1 - Forward
                newCell.ColumnNumber += 1
                .CurrentCell = newCell
                'Step2 - Back
                newCell.ColumnNumber -= 1
                .CurrentCell = newCell
                'Step3 - Back
                newCell.ColumnNumber -= 1
                newCell.RowNumber -= 1
                .CurrentCell = newCell
                'Step4 - Forward
                newCell.ColumnNumber += 1
                newCell.RowNumber += 1
                .CurrentCell = Mycell
            Catch ex As Exception
                LogError(ex.ToString)
            Finally
                .ResumeLayout()
            End Try
        End With
    End Sub
    Public Function GetCurrentDatarow() As System.Data.DataRowView
        Try
            Dim dv As DataView = CType(Me.DataSource, System.Data.DataView)
            ' Returns Nothing when DataSource is not a DataView or there is no current row, so
            ' callers must check the result.
            Return dv.Item(Me.CurrentRowIndex)
        Catch ex As Exception
            LogError(ex.ToString)
            Return Nothing
        End Try

    End Function
    Public Sub ScrollToRow(ByVal row As Integer)
        If DataSource Is Nothing Then Exit Sub

        Try
            ' Drives the grid's own vertical-scroll handler as if the scrollbar had moved to the
            ' value row.
            GridVScrolled(Me, New ScrollEventArgs(ScrollEventType.LargeIncrement, row))
        Catch Ex As Exception
            LogError(Ex.ToString)
        End Try
    End Sub
    Public Sub AllowNothingonGrid()
        ' Removes all controls exept scroll-bars
        Dim C As New ArrayList
        ' The scrollbars are gathered first and the collection is cleared afterwards, so Controls
        ' is never changed while it is being enumerated. The type test needs an exact match, so a
        ' control derived from a scrollbar type is removed too.
        For Each ctrl As Control In Me.Controls
            If ctrl.GetType Is GetType(VScrollBar) Or ctrl.GetType Is GetType(HScrollBar) Then
                C.Add(ctrl)
            End If
        Next
        Me.Controls.Clear()
        Me.Controls.AddRange(CType(C.ToArray(GetType(Control)), Control()))
    End Sub
    'new For inheritor
    Public Sub NewStyle(ByVal TblName As String)
        ' Must be called before any AddNewColumnStyle. Every helper here works on TableStyles(0),
        ' and resetting StyleNo to -1 makes the first column added index 0.
        Me.TableStyles.Clear()
        StyleNo = -1

        Dim TblStyle As New DataGridTableStyle
        With TblStyle
            .HeaderBackColor = System.Drawing.Color.MidnightBlue
            .HeaderForeColor = System.Drawing.Color.White
            .GridLineColor = System.Drawing.Color.MidnightBlue
            ' The style applies only while this name matches the table the grid is showing.
            .MappingName = TblName
            .RowHeaderWidth = 10
        End With
        Me.TableStyles.Add(TblStyle)
        Me.TableStyles(0).GridColumnStyles.Clear()
    End Sub

    Public Overloads Sub AddNewColumnStyle(ByVal colx As DataGridTextBoxColumn, ByVal MapName As String, ByVal Title As String, ByVal ColWidth As Integer, Optional ByVal ColReadonly As Boolean = False)
        ' The new column is appended at the end, so after the increment StyleNo is its index and
        ' the With block sets up that same column.
        Me.TableStyles(0).GridColumnStyles.Add(colx)
        StyleNo += CShort(1)
        With Me.TableStyles(0).GridColumnStyles(StyleNo)
            .Width = ColWidth
            .MappingName = MapName
            .HeaderText = Title
            .ReadOnly = ColReadonly
        End With
    End Sub
    Public Overloads Sub AddNewColumnStyle(ByVal colx As ZallevexBoolColumn, ByVal MapName As String, ByVal Title As String, ByVal ColWidth As Integer)
        Me.TableStyles(0).GridColumnStyles.Add(colx)
        StyleNo += CShort(1)
        With Me.TableStyles(0).GridColumnStyles(StyleNo)
            .Width = ColWidth
            .MappingName = MapName
            .HeaderText = Title
            .Alignment = HorizontalAlignment.Center
        End With
        ' These settings go to the column just added, through GetLastColumnStyle, so they depend
        ' on StyleNo having been advanced first.
        CType(GetLastColumnStyle(), ZallevexBoolColumn).TrueValue = 1
        CType(GetLastColumnStyle(), ZallevexBoolColumn).FalseValue = 0
        CType(GetLastColumnStyle(), ZallevexBoolColumn).AllowNull = False
    End Sub
    Public Overloads Sub AddNewColumnStyle(ByVal colx As RustemSoft.DataGridColumns.DataGridDateTimePicker, ByVal MapName As String, ByVal Title As String, ByVal ColWidth As Integer)
        Me.TableStyles(0).GridColumnStyles.Add(colx)
        StyleNo += CShort(1)
        With Me.TableStyles(0).GridColumnStyles(StyleNo)
            .Width = ColWidth
            .MappingName = MapName
            .HeaderText = Title
        End With
    End Sub
    Public Overloads Sub AddNewColumnStyle(ByVal colx As ZallevexColorColumn, ByVal MapName As String, ByVal Title As String, ByVal ColWidth As Integer)
        Me.TableStyles(0).GridColumnStyles.Add(colx)
        StyleNo += CShort(1)
        With Me.TableStyles(0).GridColumnStyles(StyleNo)
            .Width = ColWidth
            .MappingName = MapName
            .HeaderText = Title
        End With
    End Sub
    Public Overloads Sub AddNewColumnStyle(ByVal colx As RustemSoft.DataGridColumns.DataGridMemoColumn, ByVal MapName As String, ByVal Title As String, ByVal ColWidth As Integer)
        Me.TableStyles(0).GridColumnStyles.Add(colx)
        StyleNo += CShort(1)
        With Me.TableStyles(0).GridColumnStyles(StyleNo)
            .Width = ColWidth
            .MappingName = MapName
            .HeaderText = Title
        End With
    End Sub

    Public Overloads Sub AddNewColumnStyle(ByVal colx As RustemSoft.DataGridColumns.DataGridXPButtonColumn, ByVal MapName As String, ByVal Title As String, ByVal ColWidth As Integer)
        Me.TableStyles(0).GridColumnStyles.Add(colx)
        StyleNo += CShort(1)
        With Me.TableStyles(0).GridColumnStyles(StyleNo)
            .Width = ColWidth
            .MappingName = MapName
            .HeaderText = Title
            ' A null cell in this column shows the column title as its text.
            .NullText = Title
            .Alignment = HorizontalAlignment.Center
        End With
    End Sub
    Public Sub FormatLastColumn(ByVal fstr As String)
        On Error Resume Next
        ' The cast fails when the last column is not a DataGridTextBoxColumn, and On Error Resume
        ' Next then skips the assignment with no error. The same happens when StyleNo is -1.
        CType(GetLastColumnStyle(), DataGridTextBoxColumn).Format = fstr
    End Sub
    ''' <summary>
    ''' Removes only the first column with a matching mapping name. It returns at once, so the loop
    ''' never indexes the shortened collection. StyleNo steps back with it, so it stays the index of
    ''' the last column.
    ''' </summary>
    Public Function RemoveColumn(ByVal ColName As String) As Boolean
        Try
            With Me.TableStyles(0)
                For indx As Integer = 0 To .GridColumnStyles.Count - 1
                    If .GridColumnStyles(indx).MappingName = ColName Then
                        .GridColumnStyles.RemoveAt(indx)
                        StyleNo -= CShort(1)
                        Return True
                    End If
                Next
            End With
            Return False

        Catch Ex As Exception
            LogError(Ex.ToString & " :: @Dalmerix.DataGridX.Removecolumn")
            Return False
        End Try
    End Function
    Public Sub CenterLastColumn()
        On Error Resume Next
        ' Any error, such as StyleNo being -1, is ignored, and no alignment is changed.
        GetLastColumnStyle.Alignment = HorizontalAlignment.Center

    End Sub
    Public Sub RightLastColumn()
        On Error Resume Next
        GetLastColumnStyle.Alignment = HorizontalAlignment.Right

    End Sub
    Public Function GetLastColumnStyle() As DataGridColumnStyle
        ' Throws when no table style exists or StyleNo is -1.
        GetLastColumnStyle = Me.TableStyles(0).GridColumnStyles(StyleNo)
    End Function

    Protected Overrides Sub OnCurrentCellChanged(ByVal e As System.EventArgs)
        Try


            ' A zero-width column is stepped past in the direction of travel. Moving from column 0
            ' onto a hidden column 1 gives LastColNo 0 < 1, so the cell moves on to 2. Setting
            ' CurrentCell calls this method again, so a run of hidden columns is stepped over one
            ' at a time, and each nested call also runs the base call.
            If Me.TableStyles(0).GridColumnStyles.Item(Me.CurrentCell.ColumnNumber).Width = 0 Then
                If LastColNo < Me.CurrentCell.ColumnNumber Then
                    Dim mdg As DataGridCell = CurrentCell
                    mdg.ColumnNumber += 1
                    Me.CurrentCell = mdg
                Else
                    Dim mdg As DataGridCell = CurrentCell
                    mdg.ColumnNumber -= 1
                    Me.CurrentCell = mdg
                End If
            End If
            ' Stores the column where the current cell came to rest. The next change compares
            ' against it to tell left moves from right moves.
            LastColNo = Me.CurrentCell.ColumnNumber

        Catch ex As Exception
            LogError(ex.ToString)
        End Try
        ' The base call raises CurrentCellChanged, which commits the row edit. It runs even when
        ' the grid has no column styles yet.
        MyBase.OnCurrentCellChanged(New System.EventArgs)
    End Sub
    Public Sub FindFast()
        Dim i, j As Integer

        Try
            With Me
                j = 0
                Try
                    ' The row count comes from the table behind the view. The search exits with no
                    ' message when there are no rows, no column styles, or DataSource is not a
                    ' DataView.
                    j = (CType(.DataSource, DataView)).Table.Rows.Count
                    If j = 0 Or StyleNo = -1 Then Exit Sub
                Catch ex As Exception
                    Exit Sub
                End Try

                Dim FrmX As New FrmFind
                With FrmX
                    .Unlink = True
                    ' ShowDialog blocks, so UserStr is read only after the dialog closes.
                    .ShowDialog()
                End With

                ' An empty search string ends the search with no message.
                If UserStr = "" Then Exit Sub
                For i = 0 To j - 1
                    For k As Integer = 0 To StyleNo
                        Try
                            ' The scan runs row by row, checking columns 0 to StyleNo, and stops
                            ' at the first cell that either equals the text ignoring case or
                            ' contains it. For the text "ab", a cell "CAB" matches through InStr
                            ' at position 2. A cell whose read or comparison throws is skipped.
                            If UCase(Me.Item(i, k)) = UCase(UserStr) Or InStr(Me.Item(i, k), UserStr, CompareMethod.Text) Then
                                Dim newCell As DataGridCell
                                newCell.RowNumber = i
                                newCell.ColumnNumber = k
                                CurrentCell = newCell
                                Exit Sub
                            End If
                        Catch ex As Exception

                        End Try
                    Next
                Next

                ' A message appears only for Arabic or English. For any other Lang value, a search
                ' with no match ends silently.
                Select Case Lang
                    Case Languages.Arabic
                        Msg("لم يتم العثور على المقطع المطلوب", "", Nothing, False)
                    Case Languages.English
                        Msg("Text not Found!!", "", Nothing, False)
                End Select
            End With
        Catch ex As Exception
            ' Reached only when something outside the per-cell checks throws, such as creating or
            ' showing the dialog.
            Select Case Lang
                Case Languages.Arabic
                    Msg("البحث غير متاح", "", Nothing, False)
                Case Languages.English
                    Msg("Unable to initiate search", "", Nothing, False)
            End Select
        End Try
    End Sub

    Public Sub FindTEXT(ByVal target As String)
        Dim i, j As Integer
        Try
            j = 0
            Try
                j = (CType(DataSource, DataView)).Table.Rows.Count
                If j = 0 Or StyleNo = -1 Then Exit Sub
            Catch ex As Exception
                Exit Sub
            End Try

            ' The target overwrites the shared UserStr, so a later FindFast sees this value once
            ' its own dialog has closed.
            UserStr = target
            ' No empty-string check is made here. InStr returns the start position for an empty
            ' search string, so an empty target matches the first cell that reads without error.
            For i = 0 To j - 1
                For k As Integer = 0 To StyleNo
                    Try
                        If UCase(Me.Item(i, k)) = UCase(UserStr) Or InStr(Me.Item(i, k), UserStr, CompareMethod.Text) Then
                            Dim newCell As DataGridCell
                            newCell.RowNumber = i
                            newCell.ColumnNumber = k
                            CurrentCell = newCell
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try
                Next
            Next

            Select Case Lang
                Case Languages.Arabic
                    Msg("لم يتم العثور على المقطع المطلوب", "", Nothing, False)
                Case Languages.English
                    Msg("Text not Found!!", "", Nothing, False)
            End Select
        Catch ex As Exception
            Select Case Lang
                Case Languages.Arabic
                    Msg("البحث غير متاح", "", Nothing, False)
                Case Languages.English
                    Msg("Unable to initiate search", "", Nothing, False)
            End Select
        End Try
    End Sub

    Public Sub FindTextExact(ByVal target As String, Optional ByVal ShowNotFoundMsg As Boolean = True)
        Try
            Dim i, j As Integer

            j = 0
            Try
                j = (CType(DataSource, DataView)).Table.Rows.Count
                If j = 0 Or StyleNo = -1 Then Exit Sub
            Catch ex As Exception
                Exit Sub
            End Try

            UserStr = target
            For i = 0 To j - 1
                For k As Integer = 0 To StyleNo
                    Try
                        ' Only a whole-cell match, ignoring case, counts. "ab" finds "AB" but not
                        ' "CAB".
                        If UCase(Me.Item(i, k)) = UCase(UserStr) Then
                            Dim newCell As DataGridCell
                            newCell.RowNumber = i
                            newCell.ColumnNumber = k
                            CurrentCell = newCell
                            Exit Sub
                        End If
                    Catch ex As Exception

                    End Try
                Next
            Next

            ' False hides only the not-found message. The "unable to initiate search" message
            ' below still appears on failure.
            If ShowNotFoundMsg Then
                Select Case Lang
                    Case Languages.Arabic
                        Msg("لم يتم العثور على المقطع المطلوب", "", Nothing, False)
                    Case Languages.English
                        Msg("Text not Found!!", "", Nothing, False)
                End Select
            End If
        Catch ex As Exception
            Select Case Lang
                Case Languages.Arabic
                    Msg("البحث غير متاح", "", Nothing, False)
                Case Languages.English
                    Msg("Unable to initiate search", "", Nothing, False)
            End Select
        End Try
    End Sub

End Class
