' This form lets the user build a list of column filters over a DataTable and send them to one of
' two targets: a ListX2 control or an FrmTelerikReportViewer. Each constructor stores the data
' source, the column choices, the current filter object and the target, and sets FormMode. It then
' fills the column and operator pickers and lists the existing filters. Adding, removing or
' resetting a filter changes the shared filter object first and refreshes the list. When Auto
' Apply is checked, the Apply button is then clicked in code, and Apply dispatches on FormMode to
' the target's ApplyFilterStructure, which takes no arguments.
Imports DalmeRix.ZallevexCTLS2

Public Class FrmDynamicFilterDataSource


#Region "الأحداث الخاصة بسحب الفورم من مكان لمكان"

    ''' <summary>
    ''' A left press on the title label starts a drag. The cursor position is kept in screen
    ''' coordinates, because client coordinates move with the form during the drag.
    ''' </summary>
    Private Sub lbltitle_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbltitle.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then

            ' e.X and e.Y are relative to the label, which moves with the form, so only the screen
            ' point reflects the cursor's real movement.
            lastPosition = Me.PointToScreen(New Point(e.X, e.Y))
        End If
    End Sub

    ''' <summary>
    ''' This holds the cursor's screen position at the last drag step. It is meaningful only after a
    ''' left MouseDown on the title label.
    ''' </summary>
    Private lastPosition As Point

    ''' <summary>
    ''' The form moves by the cursor's change since the last event. For example, if lastPosition is
    ''' (100,100) and the cursor is now at (110,95), the form moves 10 right and 5 up. Storing the
    ''' new point makes each later step incremental.
    ''' </summary>
    Private Sub lbltitle_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbltitle.MouseMove
        Try

            If e.Button = Windows.Forms.MouseButtons.Left Then
                Dim Pos As Point = Me.PointToScreen(New Point(e.X, e.Y))
                Dim OffsetX As Integer = Pos.X - lastPosition.X
                Dim OffsetY As Integer = Pos.Y - lastPosition.Y
                Me.Location = New Point(Me.Location.X + OffsetX, Me.Location.Y + OffsetY)
                lastPosition = Pos
            End If
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

#End Region

#Region "الخصائص العامة"
    ''' <summary>
    ''' FormMode decides which target the Apply and Reset buttons act on. With NotSet, neither
    ''' Select Case branch runs and both buttons do nothing to a target.
    ''' </summary>
    Public Property FormMode() As EnumFormMode
        Get
            Return _FormMode
        End Get
        Set(ByVal value As EnumFormMode)
            _FormMode = value
        End Set
    End Property
#End Region

#Region "تحميل الفلاتر الحالية"
    ''' <summary>
    ''' The list is rebuilt in the same order as ActiveFilters.Filters, so list index i always
    ''' matches filter row i. btnremoveselected_Click depends on that match.
    ''' </summary>
    Private Sub RefreshActiveFilters()
        With LstCurrentFilters.Items
            .Clear()
            For Each Fil As Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.FilterDetailsRow In ActiveFilters.Filters
                .Add(Fil.Description)
            Next
        End With
    End Sub
#End Region

#Region "تحميل الأعمدة المتاحة"
    ''' <summary>
    ''' Each ListItem is copied into TxtColumn. MyValue is the column name that
    ''' GetSelectedColumnName returns and that is looked up in ActiveDataSource. MyText is the
    ''' caption, and it is passed to AddFilter as the filter's display text.
    ''' </summary>
    Private Sub LoadActiveColumns_and_Operators(ByVal _SelectedColumnName As String)
        TxtColumn.ClearAll()
        For Each ColumnItem As ListItem In ActiveColumns
            TxtColumn.Items.Add(New ListItem(ColumnItem.MyText, ColumnItem.MyValue))
        Next
        LoadOperators(_SelectedColumnName)
    End Sub
    ''' <summary>
    ''' Equal, Not_Equal, Contains and StartsWith are offered for every column. Between, GreaterThan
    ''' and LessThan are added only when the column name does not end with
    ''' FrmTelerikReportViewer.GetDateColumnAutoEndPrefix.
    ''' </summary>
    Private Sub LoadOperators(ByVal _SelectedColumnName As String)
        With txtOperator
            .ClearAll()
            .AddItem(Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.GetOperatorName(Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators.Equal), Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators.Equal)
            .AddItem(Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.GetOperatorName(Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators.Not_Equal), Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators.Not_Equal)
            .AddItem(Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.GetOperatorName(Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators.Contains), Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators.Contains)
            .AddItem(Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.GetOperatorName(Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators.StartsWith), Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators.StartsWith)
            If Not _SelectedColumnName.EndsWith(FrmTelerikReportViewer.GetDateColumnAutoEndPrefix) Then   'لاظهار اختيار مدى من تاريخ إلى آخر من أجل الأعمدة المطلوب إظهارها مع مقارسة كل الحالات أو فترات محددة
                .AddItem(Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.GetOperatorName(Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators.Between), Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators.Between)
                .AddItem(Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.GetOperatorName(Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators.GreaterThan), Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators.GreaterThan)
                .AddItem(Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.GetOperatorName(Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators.LessThan), Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators.LessThan)
            End If

            ' LockOnKey is called only after all items are added, so the Equal key already exists
            ' in the list.
            .LockOnKey(Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators.Equal)
        End With
    End Sub
    ''' <summary>
    ''' This returns the selected column's MyValue, or an empty string when nothing is selected.
    ''' Callers test Length &gt; 0 before using the name.
    ''' </summary>
    Private Function GetSelectedColumnName() As String
        If TxtColumn.SelectedIndex = -1 Then Return ""
        Return CType(TxtColumn.SelectedItem, ListItem).MyValue
    End Function
#End Region

#Region "الإنشاء"
    ''' <summary>
    ''' NotSet is the field's initial value. Each constructor replaces it with the mode that matches
    ''' the target it receives.
    ''' </summary>
    Public Enum EnumFormMode
        NotSet = 0
        ListX2 = 1
        TelerikReport = 2
    End Enum

    Private _FormMode As EnumFormMode = EnumFormMode.NotSet
    ''' <summary>
    ''' Only the ListX2 constructor sets LstX2, and only the report constructor sets FrmRepx; the
    ''' other stays Nothing. Every use must therefore go through the FormMode switch.
    ''' </summary>
    Private LstX2 As ListX2 = Nothing
    Private FrmRepx As FrmTelerikReportViewer
    Private ActiveDataSource As DataTable
    Private ActiveColumns As List(Of ListItem)
    Private ActiveFilters As Shared_Dynamic_Filters_Code_Structure.MainFilterStructure

    ''' <summary>
    ''' This constructor is for the ListX2 target. All fields are assigned before
    ''' LoadActiveColumns_and_Operators and RefreshActiveFilters run, because those methods read
    ''' ActiveColumns and ActiveFilters.
    ''' </summary>
    Public Sub New(ByVal _Title As String, ByVal _DataSource As DataTable, ByVal _ActiveColumns As List(Of ListItem), ByVal _CurrentFilters As Shared_Dynamic_Filters_Code_Structure.MainFilterStructure, ByVal _LstControl As ListX2)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        lbltitle.Text = _Title
        Me.FormMode = EnumFormMode.ListX2
        Me.LstX2 = _LstControl
        Me.ActiveFilters = _CurrentFilters
        Me.ActiveColumns = _ActiveColumns

        Me.ActiveDataSource = _DataSource

        LoadActiveColumns_and_Operators("")
        RefreshActiveFilters()

        TranslateForm()
    End Sub

    ''' <summary>
    ''' This constructor is for the report viewer target. _FrmReportViewer is passed ByRef but is
    ''' only read and stored here.
    ''' </summary>
    Public Sub New(ByVal _Title As String, ByVal _ActiveColumns As List(Of ListItem), ByVal _CurrentFilters As Shared_Dynamic_Filters_Code_Structure.MainFilterStructure, ByRef _FrmReportViewer As FrmTelerikReportViewer, ByVal _ReportDataSource As DataTable)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        lbltitle.Text = _Title
        Me.FormMode = EnumFormMode.TelerikReport
        Me.ActiveFilters = _CurrentFilters
        Me.ActiveColumns = _ActiveColumns
        Me.FrmRepx = _FrmReportViewer
        Me.ActiveDataSource = _ReportDataSource

        LoadActiveColumns_and_Operators("")
        RefreshActiveFilters()

        TranslateForm()
    End Sub
#End Region

#Region "الترجمة"
    ''' <summary>
    ''' Only English replaces the button captions. For any other language, the captions from the
    ''' designer stay as they are.
    ''' </summary>
    Private Sub TranslateForm()
        If Zallevex_Library_Variables_and_Routines.Lang = Languages.English Then
            chkapply.Text = "Auto Apply"
            BtnApply.Text = "Apply Filters"
            btnreset.Text = "Cancel All Filters"
            btnremoveselected.Text = "Cancel Selected Filter"
            BtnClose.Text = "Close"
            BtnAdd.Text = "Add Filter"
        End If
    End Sub

    Public Enum EnumTranslationText
        Please_Select_Search_Field
        Please_Select_Search_Operator
        Confirm_Adding_Critieria_Without_Value
        Please_Enter_Value_In_Numbers_Only
        Confirm_Searching_For_EmptyString
    End Enum

    ''' <summary>
    ''' Messages are chosen by key and then by language. A language other than Arabic or English, or
    ''' a key with no case, falls through to the "Unidentified Translation" text.
    ''' </summary>
    Private Function TranslateText(ByVal _Text As EnumTranslationText) As String
        Select Case _Text
            Case EnumTranslationText.Please_Select_Search_Field
                Select Case Zallevex_Library_Variables_and_Routines.Lang

                    Case Languages.Arabic
                        Return "رجاء إختيار معيار البحث . . . "
                    Case Languages.English
                        Return "Please Select Search Field"

                End Select
            Case EnumTranslationText.Please_Select_Search_Operator
                Select Case Zallevex_Library_Variables_and_Routines.Lang

                    Case Languages.Arabic
                        Return "رجاء إختيار معامل البحث . . . "
                    Case Languages.English
                        Return "Please Select Search Operator"

                End Select
            Case EnumTranslationText.Confirm_Adding_Critieria_Without_Value
                Select Case Zallevex_Library_Variables_and_Routines.Lang

                    Case Languages.Arabic
                        Return "تأكيد إضافة الشرط للبحث عن بيان بدون قيمة . . ."
                    Case Languages.English
                        Return "Confirm Adding Filter Condition without Value ?"

                End Select
            Case EnumTranslationText.Please_Enter_Value_In_Numbers_Only
                Select Case Zallevex_Library_Variables_and_Routines.Lang
                    Case Languages.Arabic
                        Return "رجاء إدخال القيمة المطلوبة بالأرقام فقط . . . "
                    Case Languages.English
                        Return "Please Enter Value in Numbers Only . . . "
                End Select
            Case EnumTranslationText.Confirm_Searching_For_EmptyString
                Select Case Zallevex_Library_Variables_and_Routines.Lang
                    Case Languages.Arabic
                        Return "تأكيد إضافة الشرط للبحث عن بيان خالى . . . "
                    Case Languages.English
                        Return "Confirm Searching for Empty Values ?"
                End Select
        End Select
        Return "Unidentified Translation"
    End Function

#End Region

#Region "إلغاء كل الفلاتر"
    ''' <summary>
    ''' The target is reset first, then the shared filter object is cleared and the list is emptied.
    ''' With Auto Apply checked, the now empty filter set is applied at once. The cursor is restored
    ''' in Finally even if a step throws.
    ''' </summary>
    Private Sub btnreset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnreset.Click
        Try
            Cursor = Cursors.WaitCursor
            Select Case FormMode
                Case EnumFormMode.ListX2
                    LstX2.ResetListToDefaultValues()
                Case EnumFormMode.TelerikReport
                    FrmRepx.ResetReportToOriginalFilters(False)
            End Select

            ActiveFilters.ClearAll()
            RefreshActiveFilters()

            If chkapply.Checked Then BtnApply.PerformClick()
        Catch ex As Exception
            Connerror(ex.ToString & " :: @@ dalmerix.FrmDynamicFilterDataSource.FrmDynamicFilterDataSource")
            Connerror("")
        Finally
            Cursor = Cursors.Arrow
        End Try
    End Sub
#End Region

#Region "إعلاق النافذة"
    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()
    End Sub
#End Region

#Region "إضافة سطر فلتر"
    ''' <summary>
    ''' ValidateAdd runs first because it may rewrite txtvalue1 and txtvalue2, for example by
    ''' normalising integers. Only after that are the trimmed texts read and passed to AddFilter.
    ''' </summary>
    Private Sub BtnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAdd.Click
        Try
            If ValidateAdd() Then
                Cursor = Cursors.WaitCursor


                ' A column in ActiveDataSource passes its real DataType. A column that appears
                ' only in ActiveColumns, and not in the table, is added with String as its type.
                If ActiveDataSource.Columns.Contains(GetSelectedColumnName()) Then

                    ActiveFilters.AddFilter(GetSelectedColumnName(), TxtColumn.Text, txtOperator.GetCodex, txtvalue1.Text.Trim, txtvalue2.Text.Trim, ActiveDataSource.Columns(GetSelectedColumnName).DataType)
                Else
                    'لو الفلتر متعلق بعمود غير أساسى في جدول المصدر
                    ActiveFilters.AddFilter(GetSelectedColumnName(), TxtColumn.Text, txtOperator.GetCodex, txtvalue1.Text.Trim, txtvalue2.Text.Trim, GetType(String))
                End If
                ' The list is refreshed before any auto apply, so it already shows the new filter
                ' when the target is updated.
                RefreshActiveFilters()
                If chkapply.Checked Then BtnApply.PerformClick()
            End If

        Catch ex As Exception
            LogError(ex.ToString & " :: @@FrmDynamicFilterDataSource.BtnAdd_Click")
            Connerror("")
        Finally
            Cursor = Cursors.Arrow
        End Try
    End Sub

    ''' <summary>
    ''' The checks run in a fixed order: a column is selected, an operator is selected, then the
    ''' value rules for the column's type. Any failure shows a message or a refused confirmation,
    ''' moves focus to the control at fault and returns False.
    ''' </summary>
    Private Function ValidateAdd() As Boolean
        If TxtColumn.SelectedIndex = -1 Then
            Connerror(TranslateText(EnumTranslationText.Please_Select_Search_Field))
            TxtColumn.Focus()
            Return False
        End If
        If txtOperator.SelectedIndex = -1 Then
            Connerror(TranslateText(EnumTranslationText.Please_Select_Search_Operator))
            txtOperator.Focus()
            Return False
        End If

        ' If an item is selected but its value is an empty name, the add is refused.
        If GetSelectedColumnName.Length > 0 Then

            If ActiveDataSource.Columns.Contains(GetSelectedColumnName()) Then

                ' Types are compared by their full names. Only String, Int32, Decimal, Double and
                ' Single have checks, so DateTime, Boolean, Int64 and other types pass without any
                ' value checks.
                Select Case ActiveDataSource.Columns(GetSelectedColumnName).DataType.ToString
                    Case GetType(String).ToString
                        ' An empty value for a String column is allowed, but only after the user
                        ' confirms.
                        If txtvalue1.Text.Trim.Length = 0 Then

                            If Not Conf(TranslateText(EnumTranslationText.Confirm_Adding_Critieria_Without_Value), False) Then
                                txtvalue1.Focus()
                                Return False
                            End If
                        End If
                        ' txtvalue2 is visible only while Between is selected, so the second value
                        ' is checked only for range filters.
                        If txtvalue2.Visible Then
                            If txtvalue2.Text.Trim.Length = 0 Then
                                If Not Conf(TranslateText(EnumTranslationText.Confirm_Searching_For_EmptyString), False) Then
                                    txtvalue2.Focus()
                                    Return False
                                End If
                            End If
                        End If

                    ' Both values must pass IsNumeric, and then each is replaced by its CInt
                    ' result. For example, "12.6" becomes "13", and "12.5" becomes "12" because VB
                    ' rounds halves to the even number.
                    Case GetType(Integer).ToString
                        If Not IsNumeric(txtvalue1.Text) Then
                            Connerror(TranslateText(EnumTranslationText.Please_Enter_Value_In_Numbers_Only))
                            txtvalue1.Focus()
                            Return False
                        End If

                        If txtvalue2.Visible Then
                            If Not IsNumeric(txtvalue2.Text) Then
                                Connerror(TranslateText(EnumTranslationText.Please_Enter_Value_In_Numbers_Only))
                                txtvalue2.Focus()
                                Return False
                            End If
                        End If

                        txtvalue1.Text = CInt(txtvalue1.Text)
                        If txtvalue2.Visible Then txtvalue2.Text = CInt(txtvalue2.Text)

                    ' For floating and decimal types, the values are only checked with IsNumeric
                    ' and keep the text the user typed.
                    Case GetType(Decimal).ToString, GetType(Double).ToString, GetType(Single).ToString
                        If Not IsNumeric(txtvalue1.Text) Then
                            Connerror(TranslateText(EnumTranslationText.Please_Enter_Value_In_Numbers_Only))
                            txtvalue1.Focus()
                            Return False
                        End If

                        If txtvalue2.Visible Then
                            If Not IsNumeric(txtvalue2.Text) Then
                                Connerror(TranslateText(EnumTranslationText.Please_Enter_Value_In_Numbers_Only))
                                txtvalue2.Focus()
                                Return False
                            End If
                        End If

                End Select

            Else 'لو الفلتر متعلق بعمود غير أساسى مثل أسماء العملاء حيث هذه الجداول تأتى من أكثر من جهة
                ' For columns not in the source table, the type is unknown, so only the
                ' empty-value confirmations of the String case apply.
                If txtvalue1.Text.Trim.Length = 0 Then
                    If Not Conf(TranslateText(EnumTranslationText.Confirm_Adding_Critieria_Without_Value), False) Then
                        txtvalue1.Focus()
                        Return False
                    End If
                End If

                If txtvalue2.Visible Then
                    If txtvalue2.Text.Trim.Length = 0 Then
                        If Not Conf(TranslateText(EnumTranslationText.Confirm_Searching_For_EmptyString), False) Then
                            txtvalue2.Focus()
                            Return False
                        End If
                    End If
                End If

            End If
        Else
            Connerror("")
            Return False
        End If
        Return True
    End Function
#End Region

#Region "تغيير القيم الخاصة بطريقة المقارنة"
    ''' <summary>
    ''' Between shows the second value box and the "between" label, except for a column whose name
    ''' ends with the date auto-end suffix. Any other operator clears and hides the second box.
    ''' </summary>
    Private Sub txtOperator_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOperator.SelectedIndexChanged
        Dim SelectedOperator As Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators = txtOperator.GetCodex
        If SelectedOperator = Shared_Dynamic_Filters_Code_Structure.MainFilterStructure.EnumFilterOperators.Between Then
            If GetSelectedColumnName.EndsWith(FrmTelerikReportViewer.GetDateColumnAutoEndPrefix) Then
                'لا يتم إظهار فترة محددة لأن العمود يختار آخر اسم فى كل مجموعة
            Else
                txtvalue2.Show()
                lblbetween.Show()
            End If

        Else
            ' The box is cleared as well as hidden because BtnAdd_Click always passes
            ' txtvalue2.Text to AddFilter. A value left from an earlier Between would otherwise
            ' reach a single-value filter.
            txtvalue2.Text = ""
            txtvalue2.Hide()
            lblbetween.Hide()
        End If
    End Sub
#End Region

#Region "تطبيق الفلاتر"
    ''' <summary>
    ''' Apply passes nothing to the target; it only tells the target chosen by FormMode to apply its
    ''' filter structure.
    ''' </summary>
    Private Sub BtnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnApply.Click
        Try
            Cursor = Cursors.WaitCursor
            Select Case FormMode
                Case EnumFormMode.ListX2
                    LstX2.ApplyFilterStructure()
                Case EnumFormMode.TelerikReport
                    FrmRepx.ApplyFilterStructure()
            End Select
        Catch ex As Exception
            LogError(ex.ToString & " :: @@FrmDynamicFilterDataSource.BtnApply_Click")
            Connerror("")
        Finally
            Cursor = Cursors.Arrow
        End Try
    End Sub
#End Region

#Region "حذف فلتر واحد ضمن الفلاتر الحالية"
    ''' <summary>
    ''' The selected row is removed both from ActiveFilters.Filters and from the list, at the same
    ''' index. With Auto Apply checked, removing the last filter runs a full reset instead of
    ''' applying an empty set.
    ''' </summary>
    Private Sub btnremoveselected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnremoveselected.Click
        If LstCurrentFilters.SelectedIndex > -1 Then
            Try
                ' SelectedIndex is read here while the list item still exists. Swapping these two
                ' lines would use the index after the list changed, and could remove a different
                ' filter or fail.
                ActiveFilters.Filters.RemoveAt(LstCurrentFilters.SelectedIndex)
                LstCurrentFilters.Items.RemoveAt(LstCurrentFilters.SelectedIndex)
                If chkapply.Checked Then
                    If ActiveFilters.Filters.Count = 0 Then
                        btnreset.PerformClick()
                    Else
                        BtnApply.PerformClick()
                    End If

                End If
            Catch ex As Exception
                LogError(ex.ToString)
            End Try
        End If
    End Sub
#End Region

#Region "تحميل البيانات الخاصة بأعمدة معينة"
    ''' <summary>
    ''' Changing the column clears both value boxes, items and text, so no value from the old column
    ''' remains. For a String column in the source table, txtvalue1 is then filled with that
    ''' column's distinct values as suggestions.
    ''' </summary>
    Private Sub TxtColumn_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtColumn.SelectedIndexChanged
        Try
            Cursor = Cursors.WaitCursor
            txtvalue1.Items.Clear()
            txtvalue1.Text = ""
            txtvalue2.Items.Clear()
            txtvalue2.Text = ""
            If Me.GetSelectedColumnName.Length > 0 Then
                If ActiveDataSource.Columns.Contains(Me.GetSelectedColumnName) Then

                    Select Case ActiveDataSource.Columns(Me.GetSelectedColumnName).DataType.ToString
                        Case GetType(String).ToString
                            'تحميل القيم
                            txtvalue1.BeginUpdate()
                            txtvalue1.SuspendLayout()
                            ' The distinct-value table is disposed when the Using block ends. Only
                            ' its first column is read.
                            Using UniqueValuesTbl As DataTable = Zallevex_Library_Variables_and_Routines.GetUniqueTable(Me.ActiveDataSource, GetSelectedColumnName)
                                ' The limit includes 5000, so 5000 distinct values are listed. At
                                ' 5001 the list stays empty and the user types the value freely.
                                If UniqueValuesTbl.Rows.Count <= 5000 Then
                                    For Each Row As DataRow In UniqueValuesTbl.Rows
                                        txtvalue1.Items.Add(Row.Item(0))
                                    Next
                                Else
                                    'لا يتم عمل قوائم هابطة لو عدد الاختيارات كبير جدا لأن هذا سوف يشغل موارد كثيرة بالجهاز . . . 
                                End If
                            End Using
                            txtvalue1.EndUpdate()
                            txtvalue1.ResumeLayout()

                    End Select
                End If

            End If
        Catch ex As Exception
            LogError(ex.ToString & " :: @@ frmDynamicFilterDataSource.TxtColumn_SelectedIndexChanged")
            Connerror("")
        Finally
            ' This call is in Finally so the operator list always matches the newly selected
            ' column, even if loading the values failed.
            LoadOperators(Me.GetSelectedColumnName)
            Cursor = Cursors.Arrow
        End Try

    End Sub

#End Region


End Class
