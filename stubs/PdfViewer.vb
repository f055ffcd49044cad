' Stand-in for the PDF viewer control, with only the members that DocumentTextExtractor calls.
' Selecting all text reads every page through the PDFTextStripper stand-in.
Imports org.apache.pdfbox.pdmodel
Imports org.apache.pdfbox.util

Namespace DevExpress.XtraPdfViewer

    Public Class PdfViewer
        Inherits System.Windows.Forms.Control

        Private _Document As PDDocument
        Private _Selection As String = ""

        Public Sub LoadDocument(path As String)
            _Document = PDDocument.load(path)
        End Sub

        Public Sub SelectAllText()
            _Selection = New PDFTextStripper().getText(_Document)
        End Sub

        Public Function GetSelectionContent() As PdfSelectionContent
            Return New PdfSelectionContent(_Selection)
        End Function

        Public Sub CloseDocument()
            _Document.close()
        End Sub
    End Class

    Public Class PdfSelectionContent
        Public ReadOnly Property Text As String

        Friend Sub New(selected As String)
            Text = selected
        End Sub
    End Class

End Namespace
