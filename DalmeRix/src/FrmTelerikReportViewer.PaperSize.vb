Partial Class FrmTelerikReportViewer

    ''' <summary>
    ''' Puts the report's paper size and margins into centimeters (same physical size) and keeps
    ''' them, with the paper kind, as the defaults the "Default Paper Size" entry restores. For a
    ''' report book each report is converted in turn and the last one gives the defaults.
    ''' </summary>
    Private Sub UnifyPaperSizetoCm(ByVal Rep As Telerik.Reporting.Report)
        With Rep.PageSettings
            .PaperSize = New Telerik.Reporting.Drawing.SizeU(TelerikReportingSupportCode.ConvertUnitToCentimeters(.PaperSize.Width), TelerikReportingSupportCode.ConvertUnitToCentimeters(.PaperSize.Height))
            .Margins.Left = TelerikReportingSupportCode.ConvertUnitToCentimeters(.Margins.Left)
            .Margins.Right = TelerikReportingSupportCode.ConvertUnitToCentimeters(.Margins.Right)
            .Margins.Top = TelerikReportingSupportCode.ConvertUnitToCentimeters(.Margins.Top)
            .Margins.Bottom = TelerikReportingSupportCode.ConvertUnitToCentimeters(.Margins.Bottom)

            Me.DefaultPaperKind = .PaperKind
            Me.DefaultPaperSize = .PaperSize
            ' A copy, so later changes to the report's margins leave the defaults as they were.
            Me.DefaultMargins = New Telerik.Reporting.Drawing.MarginsU(.Margins.Left, .Margins.Right, .Margins.Top, .Margins.Bottom)
        End With
    End Sub

End Class
