''' <summary>
''' Custom paper width, height and margins in centimeters for one report. Save applies them to the
''' report's page settings (paper kind Custom), stores them as the report type's last custom setup
''' (PrintSettings) and closes with DialogResult.OK; Cancel closes with DialogResult.Cancel.
''' </summary>
Public Class FrmCustomPrintSetup
    Inherits System.Windows.Forms.Form

    Private Rep As Telerik.Reporting.Report
    ''' <summary>
    ''' The index ties each stored key to its box, its caption and its CmUnit use, in the order
    ''' width, height, left, right, top, bottom.
    ''' </summary>
    Private ReadOnly KeyNames() As String = {"w", "h", "left", "right", "top", "bottom"}
    ''' <summary>
    ''' The constructor fills the six boxes, indexes 0 to 5; the Save handler and CmUnit read them
    ''' back by the same index.
    ''' </summary>
    Private ReadOnly Boxes(5) As NumericUpDown
    Friend WithEvents BtnSave As New Button
    Friend WithEvents BtnCancel As New Button

    Public Sub New(ByVal _Rep As Telerik.Reporting.Report)
        Rep = _Rep
        Dim Arabic As Boolean = (Zallevex_Library_Variables_and_Routines.Lang = Languages.Arabic)
        Dim Captions() As String
        If Arabic Then
            Captions = {"عرض الورقة (سم)", "طول الورقة (سم)", "الهامش الأيسر (سم)", "الهامش الأيمن (سم)", "الهامش العلوى (سم)", "الهامش السفلى (سم)"}
            Me.Text = "مقاس ورق مخصص"
            Me.RightToLeft = Windows.Forms.RightToLeft.Yes
            BtnSave.Text = "حفظ"
            BtnCancel.Text = "إلغاء"
        Else
            Captions = {"Paper Width (cm)", "Paper Height (cm)", "Left Margin (cm)", "Right Margin (cm)", "Top Margin (cm)", "Bottom Margin (cm)"}
            Me.Text = "Custom Paper Size"
            BtnSave.Text = "Save"
            BtnCancel.Text = "Cancel"
        End If

        ' The boxes start from the report's current page settings, in centimeters.
        Dim Current() As Telerik.Reporting.Drawing.Unit
        With Rep.PageSettings
            ' The order here must match KeyNames and Captions, because the loop below pairs them
            ' by index.
            Current = {.PaperSize.Width, .PaperSize.Height, .Margins.Left, .Margins.Right, .Margins.Top, .Margins.Bottom}
        End With

        For i As Integer = 0 To 5
            Dim lbl As New Label
            lbl.Text = Captions(i)
            ' Rows are 30 pixels apart, and each label sits 3 pixels below its box so the texts
            ' line up: row 2 has its label at y 75 and its box at y 72.
            lbl.Location = New Point(12, 15 + i * 30)
            lbl.Size = New Size(130, 20)
            Me.Controls.Add(lbl)
            Boxes(i) = New NumericUpDown
            With Boxes(i)
                .DecimalPlaces = 2
                .Increment = 0.1D
                ' Minimum stays at the NumericUpDown default of 0, so the boxes accept 0 to 1000
                ' cm, and assigning a Value outside that range throws.
                .Maximum = 1000
                .Location = New Point(150, 12 + i * 30)
                .Size = New Size(90, 20)
                ' Rounding to two places keeps the stored value equal to the two decimals shown:
                ' 21.0058 cm becomes 21.01.
                .Value = CDec(Math.Round(TelerikReportingSupportCode.ConvertUnitToCentimeters(Current(i)).Value, 2))
            End With
            Me.Controls.Add(Boxes(i))
        Next

        BtnSave.Location = New Point(40, 200)
        BtnCancel.Location = New Point(140, 200)
        Me.Controls.Add(BtnSave)
        Me.Controls.Add(BtnCancel)
        Me.AcceptButton = BtnSave
        Me.CancelButton = BtnCancel
        Me.ClientSize = New Size(260, 240)
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = FormStartPosition.CenterParent
    End Sub

    Private Sub BtnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnSave.Click
        For i As Integer = 0 To 5
            ' The six values are stored first, under the report and these key names, as the text
            ' of each decimal.
            PrintSettings.SetKeyValue(Rep, KeyNames(i), CStr(Boxes(i).Value))
        Next
        With Rep.PageSettings
            ' Custom marks the size below as a free size rather than a named paper kind.
            .PaperKind = Drawing.Printing.PaperKind.Custom
            .PaperSize = New Telerik.Reporting.Drawing.SizeU(CmUnit(0), CmUnit(1))
            .Margins.Left = CmUnit(2)
            .Margins.Right = CmUnit(3)
            .Margins.Top = CmUnit(4)
            .Margins.Bottom = CmUnit(5)
        End With
        ' Setting DialogResult closes the modal form and returns OK to the caller.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Function CmUnit(ByVal Index As Integer) As Telerik.Reporting.Drawing.Unit
        ' The box already holds centimeters, so no conversion is needed: 2.5 becomes a Unit of 2.5
        ' cm.
        Return New Telerik.Reporting.Drawing.Unit(CDbl(Boxes(Index).Value), Telerik.Reporting.Drawing.UnitType.Cm)
    End Function

    Private Sub BtnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnCancel.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class
