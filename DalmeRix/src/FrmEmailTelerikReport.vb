' Lets a user email a report as an attachment, either by SMTP or through Outlook, or preview the
' exported file locally. The constructor stores the report and fills in recipient, subject and
' body. Load then adds the SMTP settings and the signature. Callers may preselect a format and
' supply candidate addresses through LoadEmailsList before the form is shown. Each send or preview
' exports the report into a temp folder under the startup path, once for each checked format.
' SaveData handles SMTP sending: it validates the fields, can write an archive row before sending
' and updates that row's status afterwards.
Imports Telerik.Reporting
Imports Microsoft.Office.Interop
Imports System.Collections.Generic

Public Class FrmEmailTelerikReport

    ''' <summary>
    ''' Report exported by every send and preview path; it is set only in the constructor. SaveData
    ''' sends no attachment path when it is Nothing.
    ''' </summary>
    Private Report As Telerik.Reporting.Report
    ''' <summary>
    ''' Picture saved on MouseDown and put back on MouseUp. Both image buttons share it, which works
    ''' because only one can be pressed at a time.
    ''' </summary>
    Dim LastImage As Image
    ''' <summary>
    ''' Candidate recipients shown in the picker. Entries are stored in their original tagged form,
    ''' and the address is extracted again when one is picked.
    ''' </summary>
    Dim EmailsList As New List(Of String)

#Region "Disable Chose Emails Controls"
    ''' <summary>
    ''' These setters let a caller tick a format box before showing the form. They only check a box;
    ''' they never clear the others.
    ''' </summary>
    Public Sub SelectPDFFormat()
        Me.chkpdf.Checked = True
    End Sub
    Public Sub SelectWordFormat()
        Me.chkdoc.Checked = True
    End Sub
    Public Sub SelectExcelFormat()
        Me.chkexcel.Checked = True
    End Sub
    Public Sub SelectImageFormat()
        Me.chkImage.Checked = True
    End Sub
#End Region

    ''' <summary>
    ''' Subject, recipient and body are copied only when non-empty, so designer defaults survive
    ''' empty arguments. Each string must not be Nothing, because .Length is read directly on it.
    ''' </summary>
    Public Sub New(ByVal _Report As Telerik.Reporting.Report, ByVal _Subject As String, ByVal _Emails As List(Of String), ByVal _ToEmail As String, ByVal _body As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If _ToEmail.Length > 0 Then
            txtto.Text = _ToEmail
        End If
        If _Subject.Length > 0 Then
            txtsubject.Text = _Subject
        End If
        If _body.Length > 0 Then
            txtbody.Text = _body
        End If

        Me.Report = _Report
        Me.groupattach.Show()

    End Sub

    ''' <summary>
    ''' Keeps only entries whose address, taken out of its tag by ExtractEmailFromZallevexTag,
    ''' passes Utilities.Validation.IsEmail. Repeated calls append, and duplicates are not removed.
    ''' </summary>
    Public Sub LoadEmailsList(ByRef Elist As List(Of String))
        For Each tmpEmail As String In Elist
            If Utilities.Validation.IsEmail(ExtractEmailFromZallevexTag(tmpEmail)) Then
                EmailsList.Add(tmpEmail)
            End If
        Next
    End Sub
    
    Private Sub btnselectUsers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnselectUsers.Click
        ' The picker allows multi-selection. Each chosen entry's extracted address is appended to
        ' the To box, comma-separated. Picking two addresses into an empty box gives "a@x,b@y".
        Using frm As New FrmSelect
            frm.GetRadListControl.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
            For Each Em As String In EmailsList
                frm.GetRadListControl.Items.Add(New Telerik.WinControls.UI.RadListDataItem(Em, 0))
            Next
            frm.ShowDialog()
            ' IfCancel is declared outside this class; the picked addresses are used only when it
            ' is False after the dialog closes.
            If Not IfCancel Then
                For Each tmpEmail As String In frm.GetListofStrings
                    Dim ExtractedEmailaddress As String = ExtractEmailFromZallevexTag(tmpEmail)
                    If txtto.Text.Trim.Length = 0 Then
                        txtto.Text = ExtractedEmailaddress
                    Else
                        txtto.Text = txtto.Text & "," & ExtractedEmailaddress
                    End If
                Next
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Load runs after the constructor. A non-empty EmailSignature is therefore added after any
    ''' body passed to New, following four line breaks.
    ''' </summary>
    Private Sub FrmEmailReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' These editable SMTP fields, taken from shared settings, are what SaveData later passes
        ' to SendEmail and the archive log.
        txtmailserver.Text = MailServer
        txtemailusername.Text = EmailUSerName
        txtemailpassword.Text = EmailPassword
        If EmailSignature.Length > 0 Then txtbody.Text = txtbody.Text & Environment.NewLine & Environment.NewLine & Environment.NewLine & Environment.NewLine & EmailSignature
    End Sub

    ''' <summary>
    ''' Exports the report once for each checked format, in the order tif, xls, pdf, doc, and
    ''' returns the resulting path. A failed export is skipped silently rather than thrown. Each
    ''' successful export appends its extension to the name handed to the next export. With Excel
    ''' and PDF checked, the result is "name.xls.pdf". With nothing checked, or every export
    ''' failing, the path has no extension.
    ''' </summary>
    Private Function SaveReportFileToDesk_NoExceptionHandling(ByVal _FileNameWithoutExtension As String) As String
        If Not IO.Directory.Exists(Application.StartupPath & "\temp") Then
            IO.Directory.CreateDirectory(Application.StartupPath & "\temp")
        End If

        Dim tmpFileName As String = Application.StartupPath & "\temp\" & _FileNameWithoutExtension

        If chkImage.Checked Then
            If TelerikReportingSupportCode.ExportTelerikReportToImage(tmpFileName, Report) Then
                Application.DoEvents()
                tmpFileName = tmpFileName & ".tif"
            End If
        End If
        If chkexcel.Checked Then
            If TelerikReportingSupportCode.ExportTelerikReportToExcel(tmpFileName, Report) Then
                Application.DoEvents()
                tmpFileName = tmpFileName & ".xls"
            End If
        End If

        If chkpdf.Checked Then
            If TelerikReportingSupportCode.ExportTelerikReportToPDF(tmpFileName, Report) Then
                Application.DoEvents()
                tmpFileName = tmpFileName & ".pdf"
            End If
        End If

        If chkdoc.Checked Then
            If TelerikReportingSupportCode.ExportTelerikReportToWord(tmpFileName, Report) Then
                Application.DoEvents()
                tmpFileName = tmpFileName & ".doc"
            End If
        End If

        Return tmpFileName
    End Function
    Private Sub btnviewattachment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnviewattachment.Click
        Try
            Cursor = Cursors.WaitCursor
            ' The file name is the cleaned subject or, for a blank subject, a
            ' day.month.year-hour.minute.second stamp with no zero padding. Process.Start then
            ' opens the result with the program associated with its extension.
            Dim tmpFileNameWithoutExtension As String = IIf(txtsubject.Text.Trim.Length = 0, Now.Day & "." & Now.Month & "." & Now.Year & "-" & Now.Hour & "." & Now.Minute & "." & Now.Second, GetValidFileName_TobeSavedOnDesk(txtsubject.Text.Trim))
            Process.Start(SaveReportFileToDesk_NoExceptionHandling(tmpFileNameWithoutExtension))
            Exit Sub
        Catch ex As Exception
            LogError(ex.ToString)
            Select Case Lang
                Case Languages.Arabic
                    Msg("لم يتم التمكن من عرض الملف . . . ", "", Nothing, False)
                Case Languages.English
                    MsgBox("Unable to Preview File . . . ", MsgBoxStyle.Critical)
            End Select
            Exit Sub
        Finally
            Cursor = Cursors.Arrow
        End Try
    End Sub

    ''' <summary>
    ''' The subject must be non-blank after trimming. The To box is checked on its untrimmed length.
    ''' The first field that fails gets focus and a message in the current Lang, and the method
    ''' returns False.
    ''' </summary>
    Private Function ValidateME() As Boolean
        If txtsubject.Text.Trim.Length = 0 Then
            Select Case Lang
                Case Languages.Arabic
                    Msg("رجاء إدخال عنوان للرساله . . . ", "", Nothing, False)
                Case Languages.English
                    MsgBox("Please enter Email Subject . . . ", MsgBoxStyle.Critical)
            End Select
            txtsubject.Focus()
            Return False
        End If
        If txtto.Text.Length = 0 Then
            Select Case Lang
                Case Languages.Arabic
                    Msg("رجاء إدخال عنوان المرسل له . . . ", "", Nothing, False)
                Case Languages.English
                    MsgBox("Please enter The to email Field . . . ", MsgBoxStyle.Critical)
            End Select
            txtto.Focus()
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' The whole send runs only after ValidateME passes. Any failing step throws into the handlers
    ''' below, which log the error and show a message while the form stays open.
    ''' </summary>
    Private Sub SaveData()
        If ValidateME() Then
            Try
                Cursor = Cursors.WaitCursor
                If Not IO.Directory.Exists(Application.StartupPath & "\temp") Then
                    IO.Directory.CreateDirectory(Application.StartupPath & "\temp")
                End If

                ' SMTP attachments are always named by timestamp, never by subject, unlike the
                ' preview and Outlook paths.
                Dim tmpFileName As String = Application.StartupPath & "\temp\" & Now.Day & "." & Now.Month & "." & Now.Year & "-" & Now.Hour & "." & Now.Minute & "." & Now.Second
                Dim tmpFileNameForEmail As String = ""
                ' Unlike SaveReportFileToDesk_NoExceptionHandling, any failed export here throws.
                ' Extensions still build up one after another, as in that method.
                If chkImage.Checked Then
                    If TelerikReportingSupportCode.ExportTelerikReportToImage(tmpFileName, Report) Then
                        tmpFileName = tmpFileName & ".tif"
                    Else
                        Throw New Exception
                    End If
                End If
                If chkexcel.Checked Then
                    If TelerikReportingSupportCode.ExportTelerikReportToExcel(tmpFileName, Report) Then
                        Application.DoEvents()
                        tmpFileName = tmpFileName & ".xls"
                    Else
                        Throw New Exception
                    End If
                End If

                If chkpdf.Checked Then
                    If TelerikReportingSupportCode.ExportTelerikReportToPDF(tmpFileName, Report) Then
                        Application.DoEvents()
                        tmpFileName = tmpFileName & ".pdf"
                        ' Only a PDF export fills tmpFileNameForEmail. It is the attachment path
                        ' recorded in the archive log.
                        tmpFileNameForEmail = tmpFileName
                    Else
                        Throw New Exception
                    End If
                End If

                If chkdoc.Checked Then
                    If TelerikReportingSupportCode.ExportTelerikReportToWord(tmpFileName, Report) Then
                        Application.DoEvents()
                        tmpFileName = tmpFileName & ".doc"
                    Else
                        Throw New Exception
                    End If
                End If

                ' IDofRecord stays 0 when archiving is off. Later status updates happen only when
                ' archiving is on, so 0 is never used then.
                Dim IDofRecord As Integer = 0
                If Management_SendEmailArchive.IsEmailSentArchiveEnabled Then
                    ' The archive needs a PDF. When PDF was not among the checked formats, one
                    ' more PDF is exported from the current accumulated name, and that name plus
                    ' ".pdf" is recorded.
                    If tmpFileNameForEmail.Trim.Length = 0 Then
                        If TelerikReportingSupportCode.ExportTelerikReportToPDF(tmpFileName, Report) Then
                            tmpFileNameForEmail = tmpFileName & ".pdf"
                        Else
                            Throw New Exception("Unable to Export Log File to PDF")
                        End If
                    End If
                    Using EmailArchiveDAO As New SharedEmailsSentLogs_DAO(Management_SendEmailArchive.ConnStr_EmailArchive, Management_SendEmailArchive.DBName_EmailArchive)
                        Dim IdentityStatusReturnStructure As OptionalParameters.OptionalInteger
                        ' A log row is written with status AttemptToSend before sending. Its
                        ' identity is kept so the same row can be moved to SentSuccessfully or
                        ' FailedToSend afterwards.
                        IdentityStatusReturnStructure = EmailArchiveDAO.AddSharedEmailsSentLogs_WithExceptionHandling(txtemailusername.Text.Trim, txtto.Text.Trim, Management_SendEmailArchive.Scode_EmailArchive, 0, getdatex(Now.Date), txtsubject.Text, txtbody.Text.Trim, tmpFileNameForEmail, SharedEmailsSentLogs_DAO.EnumEmailSendStatus.AttemptToSend)
                        If Not IdentityStatusReturnStructure.Enabled Then
                            Throw New Exception("Unable to Add SentEmailArchive Log , DAO.AddSharedEmailsSentLogs_WithExceptionHandling Returned False @FRmEmailTelerikReport.SaveData")
                        Else
                            IDofRecord = IdentityStatusReturnStructure.Value
                            IdentityStatusReturnStructure = Nothing
                        End If
                    End Using
                End If
               
                ' When Report is Nothing an empty attachment path is passed. Otherwise the
                ' accumulated file name is passed, carrying every extension appended above.
                If SendEmail(txtemailusername.Text, txtemailpassword.Text, txtmailserver.Text, txtto.Text, txtsubject.Text, txtbody.Text, IIf(IsNothing(Report), "", tmpFileName)) Then
                    If Management_SendEmailArchive.IsEmailSentArchiveEnabled Then
                        Using EmailArchiveDAO As New SharedEmailsSentLogs_DAO(Management_SendEmailArchive.ConnStr_EmailArchive, Management_SendEmailArchive.DBName_EmailArchive)
                            ' A failed status update only shows a notice through Msg, whatever the
                            ' Lang, and does not stop the success message.
                            If Not EmailArchiveDAO.UpdateSentEmailArchiveLog_Status(IDofRecord, SharedEmailsSentLogs_DAO.EnumEmailSendStatus.SentSuccessfully) Then
                                Msg("لم يتم التمكن من تسجيل وقت الإرسال للرسالة على سجل الرسائل . . . ", "", Nothing, False)
                            End If
                        End Using
                    End If
                Else
                    If Management_SendEmailArchive.IsEmailSentArchiveEnabled Then
                        Using EmailArchiveDAO As New SharedEmailsSentLogs_DAO(Management_SendEmailArchive.ConnStr_EmailArchive, Management_SendEmailArchive.DBName_EmailArchive)
                            If Not EmailArchiveDAO.UpdateSentEmailArchiveLog_Status(IDofRecord, SharedEmailsSentLogs_DAO.EnumEmailSendStatus.FailedToSend) Then
                                Msg("لم يتم التمكن من تسجيل وقت فشل الإرسال للرسالة على سجل الرسائل . . . ", "", Nothing, False)
                            End If
                        End Using
                    End If
                    ' An SMTP failure reported as False is turned into an exception so the general
                    ' handler shows the connectivity and format message. This happens after the
                    ' archive row is marked FailedToSend.
                    Throw New Exception()
                End If
                ' The form closes only after a successful send, and only when Lang is Arabic or
                ' English.
                Select Case Lang
                    Case Languages.Arabic
                        Msg("تم إرسال رسالة البريد الإليكترونى . . . ", "", Nothing, False)
                        Me.Close()
                    Case Languages.English
                        MsgBox("Email Sent Successfully . . . ", MsgBoxStyle.Information)
                        Me.Close()
                End Select

            Catch ex As System.Net.Mail.SmtpFailedRecipientException
                LogError(ex.ToString & " :: @FrmEmailTelerikReport.SaveData , SMTP Failed Exception")
                Select Case Lang
                    Case Languages.Arabic
                        Msg("رجاء مراجعه إسم المستخدم و كلمه المرور لهذا البريد الإليكترونى . . .", "", Nothing, False)
                    Case Languages.English
                        MsgBox("Email Password or UserName is not correct or Email Box not found . . . .", MsgBoxStyle.Critical)
                End Select
                Exit Sub
            Catch ex As Exception
                LogError(ex.ToString & " :: @FrmEmailTelerikReport.SaveData")
                Select Case Lang
                    Case Languages.Arabic
                        Msg("لم يتم التمكن من اللإرسال ، رجاء مراجعه الإنترنت او تجربه إمتداد مختلف للملف . . . ", "", Nothing, False)
                    Case Languages.English
                        MsgBox("Unable to send email, Please check your internet Connectivity or Try to send the File with Different Format . . . ", MsgBoxStyle.Critical)
                End Select
                Exit Sub
            Finally
                Cursor = Cursors.Arrow
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Once the user confirms, IfCancel is set to True before closing, so code that reads the flag
    ''' afterwards sees a cancelled email.
    ''' </summary>
    Private Sub closeimage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles closeimage.Click
        Select Case Lang
            Case Languages.Arabic
                If Conf("إغلاق الشاشه ؟", False) Then
                    IfCancel = True
                    Me.Close()
                End If
            Case Languages.English
                If MsgBox("Cancel Email ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    IfCancel = True
                    Me.Close()
                End If
        End Select
    End Sub

    Private Sub saveimage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles saveimage.Click
        ' IfCancel is reset before sending, so a failed send leaves the flag False.
        IfCancel = False
        SaveData()
    End Sub

    Private Sub closeimage_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles closeimage.MouseDown
        ' The image taken here is usually the hover image set by MouseEnter, so MouseUp restores
        ' the hover look rather than the plain one.
        LastImage = CType(sender, System.Windows.Forms.PictureBox).Image
        CType(sender, System.Windows.Forms.PictureBox).Image = My.Resources.cancel_down
    End Sub

    Private Sub closeimage_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles closeimage.MouseEnter
        CType(sender, System.Windows.Forms.PictureBox).Image = My.Resources.cancel_over
    End Sub

    Private Sub closeimage_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles closeimage.MouseLeave
        CType(sender, System.Windows.Forms.PictureBox).Image = My.Resources.cancel
    End Sub

    Private Sub closeimage_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles closeimage.MouseUp
        CType(sender, System.Windows.Forms.PictureBox).Image = LastImage
    End Sub

    Private Sub saveimage_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles saveimage.MouseDown
        LastImage = CType(sender, System.Windows.Forms.PictureBox).Image
        CType(sender, System.Windows.Forms.PictureBox).Image = My.Resources.ok_down
    End Sub

    Private Sub saveimage_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles saveimage.MouseEnter
        CType(sender, System.Windows.Forms.PictureBox).Image = My.Resources.ok_over
    End Sub

    Private Sub saveimage_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles saveimage.MouseLeave
        CType(sender, System.Windows.Forms.PictureBox).Image = My.Resources.ok
    End Sub

    Private Sub saveimage_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles saveimage.MouseUp
        CType(sender, System.Windows.Forms.PictureBox).Image = LastImage
    End Sub

    Private Sub BtnSendViaOutlook_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSendViaOutlook.Click
        Try
            Cursor = Cursors.WaitCursor
            ' The file is built the same way as in the preview button. It is named by the cleaned
            ' subject or a timestamp, and export failures are skipped rather than thrown.
            Dim tmpFileNameWithoutExtension As String = IIf(txtsubject.Text.Trim.Length = 0, Now.Day & "." & Now.Month & "." & Now.Year & "-" & Now.Hour & "." & Now.Minute & "." & Now.Second, GetValidFileName_TobeSavedOnDesk(txtsubject.Text.Trim))

            Dim tmpFileName As String = SaveReportFileToDesk_NoExceptionHandling(tmpFileNameWithoutExtension)

            Dim tmplist As New List(Of String)
            ' Outlook receives Nothing for a blank To box. Otherwise it gets a one-item list
            ' holding the whole trimmed To text, commas included.
            If txtto.Text.Trim.Length = 0 Then
                tmplist = Nothing
            Else
                tmplist.Add(Me.txtto.Text.Trim)
            End If
            ' The message is requested with an HTML body format, and the exported file path is
            ' passed as the attachment.
            SendEmail_Via_Outlook(tmplist, txtsubject.Text, txtbody.Text, tmpFileName, Outlook.OlBodyFormat.olFormatHTML)
            Exit Sub
        Catch ex As Exception
            LogError(ex.ToString)
            Select Case Lang
                Case Languages.Arabic
                    Msg("لم يتم التمكن من عرض الملف . . . ", "", Nothing, False)
                Case Languages.English
                    MsgBox("Unable to Preview File . . . ", MsgBoxStyle.Critical)
            End Select
            Exit Sub
        Finally
            Cursor = Cursors.Arrow
        End Try
    End Sub
End Class
