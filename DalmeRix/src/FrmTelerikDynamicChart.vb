' Builds a chart on demand from a copy of a supplied data view. The constructor sorts the offered
' columns into category candidates and numeric value candidates. The Generate handler turns each
' selected value column into one chart series. Each series is bound by name to its own two-column
' table from GetShapedDataTable, and all those tables are collected in one DataSet that becomes
' the chart's data source. ValidateMe guards every generation.
Imports Telerik.WinControls.UI
Public Class FrmTelerikDynamicChart
    ''' <summary>
    ''' Detached copy of the view's rows, taken once in the constructor, so later changes to the
    ''' source view do not reach the chart.
    ''' </summary>
    Private TBLData As DataTable
    Public Sub New(ByVal _Title As String, ByVal _DataView As DataView, ByVal _Cols As List(Of ZallevexCTLS2.ListItem))
        InitializeComponent()
        Me.TBLData = _DataView.ToTable
        lbltitle.Text = _Title
        For Each ColItm As ZallevexCTLS2.ListItem In _Cols
            ' Columns.Item returns Nothing for an unknown name, so such items are skipped.
            ' IsAssignableFrom also holds for Object columns, so an Object column appears both
            ' here and in the value list below.
            If Not IsNothing(Me.TBLData.Columns.Item(ColItm.MyValue)) AndAlso (Me.TBLData.Columns.Item(ColItm.MyValue).DataType.IsAssignableFrom(GetType(String)) Or Me.TBLData.Columns.Item(ColItm.MyValue).DataType.IsAssignableFrom(GetType(DateTime))) Then
                txtmainfield.Items.Add(New ZallevexCTLS2.ListItem(ColItm.MyText, ColItm.MyValue))
            End If
            If Not IsNothing(Me.TBLData.Columns.Item(ColItm.MyValue)) AndAlso (Me.TBLData.Columns.Item(ColItm.MyValue).DataType.IsAssignableFrom(GetType(Decimal)) Or Me.TBLData.Columns.Item(ColItm.MyValue).DataType.IsAssignableFrom(GetType(Integer)) Or Me.TBLData.Columns.Item(ColItm.MyValue).DataType.IsAssignableFrom(GetType(Double)) Or Me.TBLData.Columns.Item(ColItm.MyValue).DataType.IsAssignableFrom(GetType(Single)) Or Me.TBLData.Columns.Item(ColItm.MyValue).DataType.IsAssignableFrom(GetType(Long))) Then
                ' Only Decimal, Integer, Double, Single and Long (or Object) columns are offered
                ' as values; other numeric types such as Short are not.
                TelerikSharedCode_WinFormsControls.AddRadItem(Me.LstColumns, ColItm.MyText, ColItm.MyValue, False)
            End If

        Next
        If txtmainfield.Items.Count > 0 Then
            ' Preselects the first category so ValidateMe passes on that check without user
            ' action.
            txtmainfield.SelectedIndex = 0
        End If
        TranslateForm()
    End Sub
    Private Sub TranslateForm()

    End Sub

    ''' <summary>
    ''' The options are tested in a fixed order, so bar wins over line and pie; with nothing checked
    ''' the result falls back to bar.
    ''' </summary>
    Protected ReadOnly Property GetChartType() As EnumChartType
        Get
            If Me.chkbarchart.Checked = True Then
                Return EnumChartType.BarChart
            ElseIf Me.chklinechart.Checked = True Then
                Return EnumChartType.LineChart
            ElseIf Me.chkpiechart.Checked = True Then
                Return EnumChartType.PieChart
            Else
                Return EnumChartType.BarChart
            End If
        End Get
    End Property


    Private Sub btnGenerate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGenerate.Click

        If Me.ValidateMe(True) = True Then
            Me.Cursor = Cursors.WaitCursor
            ' Updates stay suspended while series and tables are rebuilt; the Finally block
            ' resumes them even when building throws.
            Chart1.SuspendUpdate()
            Try
                Dim WorkingDataSet As New DataSet("D")
                Dim CategoryMember As String = CType(Me.txtmainfield.Items(Me.txtmainfield.SelectedIndex), ZallevexCTLS2.ListItem).MyValue

                With Me.Chart1
                    ' Clearing the source and series first keeps series from a previous run from
                    ' lingering beside the new ones.
                    .DataSource = Nothing
                    .Series.Clear()
                    .AreaType = ChartAreaType.Cartesian
                    If Me.chkpiechart.Checked = True Then .AreaType = ChartAreaType.Pie
                End With
                For Each lstitem As Telerik.WinControls.UI.RadListDataItem In LstColumns.SelectedItems
                    Select Case Me.GetChartType
                        Case EnumChartType.BarChart
                            Dim MySer As New BarSeries(CType(lstitem.Value, String), CategoryMember)
                            ' The DataMember must equal the table name built at the end of the
                            ' loop; a column named Sales gives series member tbl_Sales and table
                            ' tbl_Sales.
                            MySer.DataMember = "tbl_" & lstitem.Value
                            Me.Chart1.Series.Add(MySer)
                            Exit Select
                        Case EnumChartType.LineChart
                            Dim MySer As New LineSeries(lstitem.Value.ToString)
                            MySer.DataMember = "tbl_" & lstitem.Value
                            MySer.CategoryMember = CategoryMember
                            Me.Chart1.Series.Add(MySer)
                            Exit Select
                        Case EnumChartType.PieChart
                            Dim MySer As New PieSeries(CType(lstitem.Value, String))
                            MySer.DataMember = "tbl_" & lstitem.Value
                            MySer.DisplayMember = CategoryMember
                            Me.Chart1.Series.Add(MySer)
                            Exit Select
                    End Select
                    WorkingDataSet.Tables.Add(Me.GetShapedDataTable(Me.TBLData, CategoryMember, CType(lstitem.Value, String), "tbl_" & lstitem.Value))
                Next

                ' Assigned only after every table is in the DataSet, so each series finds its
                ' member when binding.
                Me.Chart1.DataSource = WorkingDataSet
                Me.Chart1.Refresh()

            Catch ex As Exception
                LogError(ex.ToString & " :: @Dalmerix.FrmTelerikDynamicChart.btnGenerate_Click")
                Connerror("")
            Finally
                Chart1.ResumeUpdate()
                Me.Cursor = Cursors.Arrow
            End Try
        End If
    End Sub
    Private Function ValidateMe(ByVal _DisplayErrorMsgs As Boolean) As Boolean
        ' Focus moves to the offending control even when messages are suppressed.
        If Me.txtmainfield.SelectedIndex = -1 Then
            If _DisplayErrorMsgs = True Then Connerror("رجاء إختيار خانة التقرير الرئيسية . . . ")
            Me.txtmainfield.Focus()
            Return False
        End If
        If Me.LstColumns.SelectedItems.Count = 0 Then
            If _DisplayErrorMsgs = True Then Connerror("لا بد من إختيار قيمة واحدة على الأقل لتوليد الرسم البيانى . . . ")
            Me.LstColumns.Focus()
            Return False
        End If
        Return True
    End Function
    Private Function GetShapedDataTable(ByVal _TBLData As DataTable, ByVal _BaseColName As String, ByVal _ValueColName As String, ByVal _OutPutTableName As String) As DataTable
        ' The category column gets the default String type. The value column is Double, so
        ' Rows.Add converts an Integer 12 to 12.0; a value that cannot convert throws, which the
        ' Generate handler catches and logs.
        Dim TmpDT As New DataTable(_OutPutTableName)
        With TmpDT.Columns
            .Add(_BaseColName)
            .Add(_ValueColName, GetType(Double))
        End With
        Dim TmpDRW As DataRow
        For Each TmpDRW In _TBLData.Rows
            ' Reading fields of a deleted row throws, so such rows are left out.
            If TmpDRW.RowState <> DataRowState.Deleted Then
                TmpDT.Rows.Add(TmpDRW.Item(_BaseColName), TmpDRW.Item(_ValueColName))
            End If
        Next
        Return TmpDT
    End Function

    Private Sub chkbarchart_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkbarchart.CheckedChanged, chklinechart.CheckedChanged
        ' Validation runs silently so that toggling the bar or line option before choosing fields
        ' shows no message.
        If Me.ValidateMe(False) = True Then Me.BtnGenerate.PerformClick()
    End Sub
    Public Enum EnumChartType
        BarChart
        LineChart
        PieChart
    End Enum
End Class
