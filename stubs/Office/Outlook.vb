' Stand-in for Microsoft.Office.Interop.Outlook (not served here): only what this project's files call.
' MailItem.Display shows a plain compose window with the recipients, subject, body and attachments.
Namespace Microsoft.Office.Interop.Outlook

    Public Enum OlItemType
        olMailItem = 0
    End Enum

    Public Enum OlBodyFormat
        olFormatUnspecified = 0
        olFormatPlain = 1
        olFormatHTML = 2
        olFormatRichText = 3
    End Enum

    Public Enum OlAttachmentType
        olByValue = 1
        olByReference = 4
        olEmbeddeditem = 5
        olOLE = 6
    End Enum

    Public Class ApplicationClass
        Public Function CreateItem(ByVal ItemType As OlItemType) As MailItem
            Return New MailItem
        End Function
    End Class

    Public Class Recipients
        Friend List As New List(Of String)

        Public Sub Add(ByVal Name As String)
            List.Add(Name)
        End Sub
    End Class

    Public Class Attachments
        Friend List As New List(Of String)

        ''' <summary>
        ''' Type is ignored and the path is only stored, never opened. Outlook reads the file when
        ''' it is added and fails if the file cannot be found.
        ''' </summary>
        Public Sub Add(ByVal Source As Object, Optional ByVal Type As Object = Nothing)
            List.Add(CStr(Source))
        End Sub
    End Class

    Public Class MailItem
        Public ReadOnly Property Recipients As New Recipients
        Public ReadOnly Property Attachments As New Attachments
        Public Property Subject As String
        Public Property Body As String
        Public Property BodyFormat As OlBodyFormat

        ' The compose window shown by the last Display call.
        Public Shared LastWindow As Form

        Public Sub Display()
            Dim frm As New Form With {.Text = If(Subject = "", "Untitled", Subject) & " - Message", .Width = 640, .Height = 480}
            Dim tbl As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .RowCount = 4}
            tbl.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 90))
            tbl.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
            tbl.RowStyles.Add(New RowStyle(SizeType.Absolute, 28))
            tbl.RowStyles.Add(New RowStyle(SizeType.Absolute, 28))
            tbl.RowStyles.Add(New RowStyle(SizeType.Absolute, 28))
            tbl.RowStyles.Add(New RowStyle(SizeType.Percent, 100))
            AddLine(tbl, 0, "To...", New TextBox With {.Name = "TxtTo", .Text = String.Join("; ", Recipients.List)})
            AddLine(tbl, 1, "Subject:", New TextBox With {.Name = "TxtSubject", .Text = Subject})
            AddLine(tbl, 2, "Attached:", New TextBox With {.Name = "TxtAttached", .ReadOnly = True,
                    .Text = String.Join("; ", Attachments.List.Select(Function(p) Path.GetFileName(p)))})
            ' Body is always shown as plain text, whatever BodyFormat says. Outlook would render
            ' HTML or rich text.
            Dim bodyBox As New TextBox With {.Name = "TxtBody", .Multiline = True, .ScrollBars = ScrollBars.Both, .Text = Body}
            bodyBox.Dock = DockStyle.Fill
            tbl.Controls.Add(bodyBox, 0, 3)
            tbl.SetColumnSpan(bodyBox, 2)
            frm.Controls.Add(tbl)
            LastWindow = frm
            frm.Show()
        End Sub

        Private Shared Sub AddLine(ByVal tbl As TableLayoutPanel, ByVal row As Integer, ByVal caption As String, ByVal box As TextBox)
            tbl.Controls.Add(New Label With {.Text = caption, .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft}, 0, row)
            box.Dock = DockStyle.Fill
            tbl.Controls.Add(box, 1, row)
        End Sub
    End Class

End Namespace
