' Stand-in for the PDF text library org.apache.pdfbox, with only the members that
' DocumentTextExtractor calls. PdfPig reads the PDF.
Imports UglyToad.PdfPig
Imports UglyToad.PdfPig.DocumentLayoutAnalysis.TextExtractor

Namespace org.apache.pdfbox.pdmodel

    ''' <summary>
    ''' A PDF opened from a file, until close.
    ''' </summary>
    Public Class PDDocument
        Friend ReadOnly Document As PdfDocument

        Private Sub New(opened As PdfDocument)
            Document = opened
        End Sub

        Public Shared Function load(path As String) As PDDocument
            Return New PDDocument(PdfDocument.Open(path))
        End Function

        Public Sub close()
            Document.Dispose()
        End Sub
    End Class

End Namespace

Namespace org.apache.pdfbox.util

    ''' <summary>
    ''' getText gives every page's text, in page order.
    ''' </summary>
    Public Class PDFTextStripper
        Public Function getText(document As pdmodel.PDDocument) As String
            Dim result As New System.Text.StringBuilder
            For Each page In document.Document.GetPages()
                result.AppendLine(ContentOrderTextExtractor.GetText(page))
            Next
            Return result.ToString
        End Function
    End Class

End Namespace
