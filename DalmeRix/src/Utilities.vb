Imports System.Text.RegularExpressions
Imports UglyToad.PdfPig
Imports UglyToad.PdfPig.DocumentLayoutAnalysis.TextExtractor

''' <summary>
''' Small helpers the library calls as Utilities.Validation and Utilities.FileProcessors (inside
''' the DalmeRix root namespace, so DalmeRix.Utilities).
''' </summary>
Namespace Utilities

    Public NotInheritable Class Validation

        ''' <summary>
        ''' One address, local part "@" domain with at least one dot, no spaces, e.g.
        ''' "ali@example.com". Surrounding spaces are ignored.
        ''' </summary>
        Public Shared Function IsEmail(ByVal Email As String) As Boolean
            Return Regex.IsMatch(Email.Trim, "^[A-Za-z0-9._%+'\-]+@[A-Za-z0-9\-]+(\.[A-Za-z0-9\-]+)*\.[A-Za-z]{2,}$")
        End Function

    End Class

    Namespace FileProcessors

        Public NotInheritable Class PDF

            ''' <summary>
            ''' The text of every page of the PDF file, in reading order, pages separated by a new
            ''' line. A print-only PDF (empty user password) opens too. Errors reach the caller.
            ''' </summary>
            Public Shared Function ExtractText(ByVal FilePath As String) As String
                Dim result As New System.Text.StringBuilder
                Using doc As PdfDocument = PdfDocument.Open(FilePath)
                    For Each pg As Content.Page In doc.GetPages()
                        If result.Length > 0 Then result.Append(Environment.NewLine)
                        result.Append(ContentOrderTextExtractor.GetText(pg))
                    Next
                End Using
                Return result.ToString
            End Function

        End Class

    End Namespace

End Namespace
