' Stand-in for the rich-text control, with only the members that DocumentTextExtractor calls:
' LoadDocument reads a .doc, .odt or .epub file and leaves its text in Text, a paragraph a line.
Imports System.IO.Compression
Imports System.Xml
Imports NPOI.POIFS.FileSystem
Imports NPOI.Util
Imports VersOne.Epub

Namespace DevExpress.XtraRichEdit

    Public Class RichEditControl
        Inherits System.Windows.Forms.Control

        Public Sub LoadDocument(path As String)
            Select Case IO.Path.GetExtension(path).ToLower
                Case ".odt"
                    Text = ReadOdt(path)
                Case ".epub"
                    Text = ReadEpub(path)
                Case Else
                    Text = ReadDoc(path)
            End Select
        End Sub

        ''' <summary>
        ''' The paragraphs and headings of content.xml.
        ''' </summary>
        Private Shared Function ReadOdt(path As String) As String
            Using zip = ZipFile.OpenRead(path), content = zip.GetEntry("content.xml").Open
                Return Paragraphs(XDocument.Load(content), "urn:oasis:names:tc:opendocument:xmlns:text:1.0", "p", "h")
            End Using
        End Function

        ''' <summary>
        ''' The paragraphs and headings of the book's content documents, in reading order.
        ''' </summary>
        Private Shared Function ReadEpub(path As String) As String
            Dim result As New System.Text.StringBuilder
            Dim settings As New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Ignore}
            For Each file In EpubReader.ReadBook(path).ReadingOrder
                Using reader = XmlReader.Create(New IO.StringReader(file.Content), settings)
                    result.Append(Paragraphs(XDocument.Load(reader), "http://www.w3.org/1999/xhtml", "p", "h1", "h2", "h3", "h4", "h5", "h6"))
                End Using
            Next
            Return result.ToString
        End Function

        ''' <summary>
        ''' The text of each element named in names, one a line.
        ''' </summary>
        Private Shared Function Paragraphs(document As XDocument, space As String, ParamArray names As String()) As String
            Return String.Concat(From found In document.Descendants
                                 Where found.Name.NamespaceName = space AndAlso names.Contains(found.Name.LocalName)
                                 Select found.Value & vbNewLine)
        End Function

        ''' <summary>
        ''' The main text of a Word 97-2003 document, read through its piece table: the Clx in the
        ''' table stream that the FIB names. Paragraph marks become line breaks.
        ''' </summary>
        Private Shared Function ReadDoc(path As String) As String
            Dim word, table As Byte()
            Using file = IO.File.OpenRead(path)
                Dim container As New POIFSFileSystem(file)
                word = IOUtils.ToByteArray(container.CreateDocumentInputStream("WordDocument"))
                ' Bit 9 of the FIB's flags (fWhichTblStm) chooses the table stream.
                Dim tableName = If((BitConverter.ToUInt16(word, &HA) And &H200) <> 0, "1Table", "0Table")
                table = IOUtils.ToByteArray(container.CreateDocumentInputStream(tableName))
            End Using
            Dim mainLength = BitConverter.ToInt32(word, &H4C) ' ccpText
            Dim at = BitConverter.ToInt32(word, &H1A2) ' fcClx
            ' Prc entries (clxt 1) come first; the Pcdt (clxt 2) holds the PlcPcd.
            Do While table(at) = 1
                at += 3 + BitConverter.ToInt16(table, at + 1)
            Loop
            Dim pieces = (BitConverter.ToInt32(table, at + 1) - 4) \ 12
            at += 5
            Dim result As New System.Text.StringBuilder
            For i = 0 To pieces - 1
                Dim count = BitConverter.ToInt32(table, at + (i + 1) * 4) - BitConverter.ToInt32(table, at + i * 4)
                Dim fc = BitConverter.ToInt32(table, at + (pieces + 1) * 4 + i * 8 + 2)
                If (fc And &H40000000) <> 0 Then
                    result.Append(System.Text.Encoding.GetEncoding(1252).GetString(word, (fc And &H3FFFFFFF) \ 2, count))
                Else
                    result.Append(System.Text.Encoding.Unicode.GetString(word, fc, count * 2))
                End If
            Next
            Return result.ToString(0, Math.Min(mainLength, result.Length)).Replace(vbCr, vbNewLine)
        End Function

    End Class

End Namespace
