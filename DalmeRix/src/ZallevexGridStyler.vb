' Persists each grid's column layout (name, visibility, position, width) to an XML file in the
' startup folder, for a WinForms DataGridView or a Telerik RadGridView. Construction or
' SetActiveGrid binds the grid and names its table after the form and grid. It then loads the
' whole file into one DataSet or, if the file is absent, removes this code's other-version files.
' Load methods apply stored rows to the bound grid. Save methods replace that grid's rows and
' rewrite the entire DataSet, so one file holds a table per grid saved under the same code and
' version.
Imports System.Windows.Forms
Imports Telerik.WinControls
Imports Telerik.WinControls.UI
Public Class ZallevexGridStyler

    ''' <summary>
    ''' Holds every table read from the file, one per grid, plus an optional GeneralSettings table.
    ''' </summary>
    Private DS As DataSet
    Private Grd As DataGridView = Nothing
    ''' <summary>
    ''' Zero selects the unversioned file name; any other value is appended after an underscore.
    ''' </summary>
    Private VersionNumber As Integer = 0
    Private Scode As Integer = 0
    Private TableName As String = ""
    Private TelerikGrd As RadGridView = Nothing

    ''' <summary>
    ''' With code 12, version 0 gives GridsSettings_1212.xml, with the code appearing twice, and
    ''' version 3 gives GridsSettings_12_3.xml.
    ''' </summary>
    Private Function FileName() As String
        If VersionNumber = 0 Then
            Return Application.StartupPath & "\" & FileNameStart() & Scode & ".xml"
        Else
            Return Application.StartupPath & "\" & FileNameStart() & "_" & VersionNumber & ".xml"
        End If
    End Function

    Private Function FileNameStart() As String
        Return "GridsSettings_" & Scode
    End Function

    ''' <summary>
    ''' Reloads from file, keeping the current code and version; settings not yet saved are lost.
    ''' </summary>
    Public Function SetActiveGrid(_Grid As DataGridView) As ZallevexGridStyler
        InitializeComponent(_Grid, Scode, VersionNumber)
        Return Me
    End Function

    Private Sub InitializeComponent(Grid_ As DataGridView, Scode_ As Integer, Optional VersionNumber_ As Integer = 0)

        DS = New DataSet()
        Grd = Grid_
        Scode = Scode_
        VersionNumber = VersionNumber_
        TableName = Grd.FindForm.Name & "." & Grd.Name

        If System.IO.File.Exists(FileName()) Then
            DS.ReadXml(FileName())
        Else
            deleteFiles(FileNameStart())
        End If

    End Sub

    ''' <summary>
    ''' Runs only when the current file is missing: deletes this code's files of other versions in
    ''' the startup folder (the version-0 file and those named prefix_version), not the files of
    ''' codes that only start with the same digits.
    ''' </summary>
    Private Sub deleteFiles(ByVal FileNameStart As String)
        Dim di As New System.IO.DirectoryInfo(Application.StartupPath)
        For Each fi As System.IO.FileInfo In di.GetFiles("*.xml")
            ' For code 12 this removes GridsSettings_12_1.xml and GridsSettings_1212.xml but keeps
            ' GridsSettings_120_1.xml.
            If fi.Name.StartsWith(FileNameStart & "_") OrElse fi.Name = FileNameStart & Scode & ".xml" Then
                fi.Delete()
            End If
        Next
    End Sub

    ''' <summary>
    ''' The grid must already be on a form, because the table name is built as form name, a dot,
    ''' then grid name, e.g. Form1.Grid1.
    ''' </summary>
    Sub New(_Data1 As DataGridView, _Scode As Integer, Optional _VersionNumber As Integer = 0)
        InitializeComponent(_Data1, _Scode, _VersionNumber)
    End Sub

    ''' <summary>
    ''' Stored rows whose names match no grid column are skipped, and grid columns without a stored
    ''' row keep their current layout.
    ''' </summary>
    Public Sub LoadStyles()
        Try
            ' If this grid was never saved, the table lookup yields nothing and the loop ends in
            ' the catch, leaving the grid unchanged.
            For Each R As DataRow In DS.Tables(TableName).Rows
                ' The lower-case names still find the columns created as ColumnName, Visible and
                ' so on, because DataRow name lookups fall back to ignoring case.
                If (Grd.Columns.Contains(CStr(R.Item("columnname")))) Then
                    With Grd.Columns(CStr(R.Item("columnname")))
                        .Visible = R.Item("visible")
                        .DisplayIndex = CInt(R.Item("displayindex"))
                        ' Width is applied only to columns that are not auto-sized, because an
                        ' auto-size mode recomputes it.
                        If .InheritedAutoSizeMode = DataGridViewAutoSizeColumnMode.None Then
                            .Width = CInt(R.Item("width"))
                        End If
                    End With
                End If
            Next
        Catch ex As Exception

            LogError(ex.ToString & Environment.NewLine & "DataGrid Name : " & Grd.FindForm().Name & "." & Grd.Name)

        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds this grid's rows on every call, so columns no longer on the grid also drop out of
    ''' the file.
    ''' </summary>
    Public Sub SaveStyles()
        Try

            If DS.Tables.Contains(TableName) = False Then
                DS.Tables.Add(TableName)
                With DS.Tables(TableName).Columns
                    .Add("ColumnName", GetType(String))
                    .Add("Visible", GetType(Boolean))
                    .Add("DisplayIndex", GetType(Integer))
                    .Add("Width", GetType(Integer))
                End With
            End If

            DS.Tables(TableName).Rows.Clear()
            Dim NR As DataRow = Nothing
            For Each C As DataGridViewColumn In Grd.Columns
                NR = DS.Tables(TableName).NewRow
                With C
                    NR("columnname") = .Name
                    NR("Visible") = .Visible
                    NR("displayindex") = .DisplayIndex
                    NR("width") = .Width
                End With
                DS.Tables(TableName).Rows.Add(NR)
            Next
            ' Rows are marked unchanged, then the whole DataSet, including other grids' tables, is
            ' written over the file.
            DS.AcceptChanges()
            DS.WriteXml(FileName())

        Catch ex As Exception
            LogError(ex.ToString & Environment.NewLine & "DataGrid Name : " & Grd.FindForm().Name & "." & Grd.Name)
        End Try

    End Sub

#Region "Telerik"

    Public Function SetActiveGrid(Grid_ As RadGridView) As ZallevexGridStyler
        InitializeComponent(Grid_, Scode, VersionNumber)
        Return Me
    End Function

    Private Sub InitializeComponent(Grid_ As RadGridView, Scode_ As Integer, Optional VersionNumber_ As Integer = 0)

        DS = New DataSet()
        TelerikGrd = Grid_
        Scode = Scode_
        VersionNumber = VersionNumber_
        TableName = TelerikGrd.FindForm.Name & "." & TelerikGrd.Name

        If System.IO.File.Exists(FileName()) Then
            DS.ReadXml(FileName())
        Else
            deleteFiles(FileNameStart())
        End If

    End Sub

    Sub New(_Data1 As RadGridView, _Scode As Integer, Optional _VersionNumber As Integer = 0)
        InitializeComponent(_Data1, _Scode, _VersionNumber)
    End Sub

    ''' <summary>
    ''' Reorders the columns of a DataTable rather than the grid, so the table's column order
    ''' follows the saved positions.
    ''' </summary>
    Public Sub LoadTelerikColOrder(ByRef tblx As DataTable)
        Try
            For Each R As DataRow In DS.Tables(TableName).Rows
                If tblx.Columns.Contains(R.Item("columnname")) Then
                    With tblx.Columns(CStr(R.Item("columnname")))
                        ' Saved rows run in position order 0, 1, 2 and so on, so setting each
                        ' ordinal in turn rebuilds that order. For example, A at 0 and B at 1 put
                        ' A first, then B right after it. A position past the column count throws
                        ' into the catch.
                        .SetOrdinal(CInt(R.Item("DisplayIndex")))
                    End With
                End If
            Next
        Catch ex As Exception

            LogError(ex.ToString & Environment.NewLine & "DataGrid Name : " & TelerikGrd.FindForm().Name & "." & TelerikGrd.Name)

        End Try
    End Sub


    Public Sub LoadTelerikStyles(Optional ByVal GetColumnSettings As Boolean = True, Optional ByVal GetGeneralSettings As Boolean = False)
        Try

            If GetColumnSettings = True Then
                For Each R As DataRow In DS.Tables(TableName).Rows
                    If (TelerikGrd.Columns.Contains(CStr(R.Item("columnname")))) Then
                        With TelerikGrd.Columns(CStr(R.Item("columnname")))
                            .IsVisible = R.Item("visible")
                            .Width = CInt(R.Item("width"))
                            ' The same position-order argument applies here: moving each column in
                            ' turn rebuilds the saved sequence.
                            If .Index <> R.Item("displayindex") Then
                                TelerikGrd.Columns.Move(.Index, CInt(R.Item("displayindex")))
                            End If

                        End With
                    End If
                Next
            End If

            If GetGeneralSettings = True Then
                ' Only the first GeneralSettings row whose TableName equals this grid's table name
                ' is used. The font keeps the grid's family and takes the stored size in points.
                Using dvx As New DataView(DS.Tables("GeneralSettings"), "TableName='" & TableName & "'", "", DataViewRowState.CurrentRows)
                    If dvx.Count > 0 Then
                        With dvx.Item(0).Row
                            TelerikGrd.Font = New System.Drawing.Font(TelerikGrd.Font.FontFamily, CType(.Item("FontSize"), Single), System.Drawing.GraphicsUnit.Point)
                        End With
                    End If
                End Using
            End If

        Catch ex As Exception

            LogError(ex.ToString & Environment.NewLine & "DataGrid Name : " & TelerikGrd.FindForm().Name & "." & TelerikGrd.Name)

        End Try
    End Sub

    ''' <summary>
    ''' Either part can be saved alone. Even with both flags False, the file is rewritten with
    ''' whatever the DataSet already holds.
    ''' </summary>
    Public Sub SaveTelerikStyles(Optional ByVal GetColumnSettings As Boolean = True, Optional ByVal GetGeneralSettings As Boolean = False)
        Try

            If GetGeneralSettings = True Then

                ' Keeps one GeneralSettings row per grid. The row is created along with the table
                ' on first use; later calls update it in place, or append one if this grid has
                ' none yet.
                If DS.Tables.Contains("GeneralSettings") = False Then
                    DS.Tables.Add("GeneralSettings")
                    With DS.Tables("GeneralSettings").Columns
                        .Add("TableName", GetType(String))
                        .Add("FontSize", GetType(Decimal))
                    End With
                    Dim NR As DataRow = Nothing
                    NR = DS.Tables("GeneralSettings").NewRow
                    With NR
                        .Item("TableName") = TableName
                        .Item("FontSize") = TelerikGrd.Font.Size
                    End With
                    DS.Tables("GeneralSettings").Rows.Add(NR)
                Else
                    Using dvx As New DataView(DS.Tables("GeneralSettings"), "TableName='" & TableName & "'", "", DataViewRowState.CurrentRows)
                        If dvx.Count > 0 Then
                            With dvx.Item(0).Row
                                .Item("FontSize") = TelerikGrd.Font.Size
                            End With
                        Else
                            Dim NR As DataRow = Nothing
                            NR = DS.Tables("GeneralSettings").NewRow
                            With NR
                                .Item("TableName") = TableName
                                .Item("FontSize") = TelerikGrd.Font.Size
                            End With
                            DS.Tables("GeneralSettings").Rows.Add(NR)

                        End If
                    End Using

                End If
            End If


            If GetColumnSettings = True Then
                If DS.Tables.Contains(TableName) = False Then
                    DS.Tables.Add(TableName)
                    With DS.Tables(TableName).Columns
                        .Add("ColumnName", GetType(String))
                        .Add("Visible", GetType(Boolean))
                        .Add("DisplayIndex", GetType(Integer))
                        .Add("Width", GetType(Integer))
                    End With
                End If

                DS.Tables(TableName).Rows.Clear()

                Dim NR As DataRow = Nothing
                For Each C As GridViewColumn In TelerikGrd.Columns
                    NR = DS.Tables(TableName).NewRow
                    With C
                        NR("columnname") = .Name
                        NR("Visible") = .IsVisible
                        ' The collection index is stored as the position that LoadTelerikStyles
                        ' later moves each column back to.
                        NR("displayindex") = .Index
                        NR("width") = .Width
                    End With
                    DS.Tables(TableName).Rows.Add(NR)
                Next
            End If

            DS.AcceptChanges()
            DS.WriteXml(FileName())

        Catch ex As Exception
            LogError(ex.ToString & Environment.NewLine & "DataGrid Name : " & TelerikGrd.FindForm().Name & "." & TelerikGrd.Name)
        End Try

    End Sub
#End Region

End Class
