Option Explicit On
Option Strict On

Imports System.IO

Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports Telerik.Reporting
Imports Telerik.Reporting.Data
Imports Telerik.Reporting.Drawing
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.Export
Imports Telerik.WinControls
Imports System.IO.File
Imports System.IO.Directory
Imports System.Data.OleDb
Imports iTextSharp.text.pdf


Public Module TelerikSharedCode_Reporting

    ''' <summary>
    ''' Colours the value white where the field equals 0, which hides zeros on a white background
    ''' while keeping the layout. FieldName becomes an expression such as "=Fields.Amount".
    ''' </summary>
    Public Function GetWhiteZeroFormattingRule(ByVal FieldName As String) As Telerik.Reporting.Drawing.FormattingRule
        Dim fr As New Telerik.Reporting.Drawing.FormattingRule

        fr.Filters.Add("=" & FieldName, FilterOperator.Equal, "0")
        fr.Style.Color = System.Drawing.Color.White
        Return fr

    End Function

    ''' <summary>
    ''' Like the white-zero rule, but hides the item where the field equals 0.
    ''' </summary>
    Public Function GetHidden_NotVisible_FormattingRule(ByVal FieldName As String) As Telerik.Reporting.Drawing.FormattingRule
        Dim fr As New Telerik.Reporting.Drawing.FormattingRule

        fr.Filters.Add("=" & FieldName, FilterOperator.Equal, "0")
        fr.Style.Visible = False
        Return fr

    End Function

    ''' <summary>
    ''' Writes a 128-bit encrypted copy of OrgFilePath to NewFilePath that permits only printing.
    ''' Errors are logged, not rethrown. The original is deleted only after encryption succeeds, and
    ''' NewFilePath is created even when encryption fails.
    ''' </summary>
    Public Sub SecureExported_PDF_File_WithExceptionHandling(ByVal OrgFilePath As String, ByVal NewFilePath As String)
        ' Sub to secure exported files

        Using fs = New FileStream(OrgFilePath, FileMode.Open, FileAccess.Read)
            Using out As New FileStream(NewFilePath, FileMode.Create, FileAccess.Write)
                Dim pdfReader As PdfReader = Nothing
                Try

                    pdfReader = New PdfReader(fs)
                    If Not IsNothing(pdfReader) Then
                        PdfEncryptor.Encrypt(pdfReader, out, True, Nothing, Nothing, PdfWriter.ALLOW_PRINTING)
                        ' Closed first so that the file can be deleted while still inside the
                        ' Using block.
                        fs.Close()
                        If File.Exists(OrgFilePath) Then File.Delete(OrgFilePath)
                    End If
                Catch ex As Exception
                    LogError(ex.ToString & " :: @DalmeRix.SecureExported_PDF_File")

                End Try

                out.Close()

            End Using
            fs.Close()

        End Using

    End Sub

    ''' <summary>
    ''' Exceptions reach the caller. The copy path is the path with ".pdf" (in any case) replaced
    ''' by "_.pdf", for example "C:\Out\Sales.PDF" becomes "C:\Out\Sales_.pdf". File.Copy throws if
    ''' that copy already exists.
    ''' </summary>
    Public Sub SecureExported_PDF_File_Without_ExceptionHandling(ByVal _FilePath As String)

        Dim FilePath_CopyFile As String
        Dim FilePath As String = _FilePath

        FilePath_CopyFile = System.Text.RegularExpressions.Regex.Replace(FilePath, "\.pdf", "_.pdf", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        File.Copy(FilePath, FilePath_CopyFile)
        Application.DoEvents()
        System.IO.File.Delete(FilePath)
        Application.DoEvents()
        SecureExported_PDF_File_WithExceptionHandling(FilePath_CopyFile, FilePath)
        ' The copy is still present only if encryption failed. It is then the only intact file,
        ' so it goes back in place of the partial output.
        If File.Exists(FilePath_CopyFile) Then File.Copy(FilePath_CopyFile, FilePath, True) : File.Delete(FilePath_CopyFile)
    End Sub
End Module
