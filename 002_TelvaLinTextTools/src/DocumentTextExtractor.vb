' Reads the text of a file, or checks whether that text contains a phrase, choosing a reader by
' the file's lowercased extension and reporting through events. A caller sets Path and
' SearchPhrase, then calls ExtractText or ContainsText. Each starts a background STA thread that
' runs GetText or ReturnResuls, which raise TextExtracted with the text or FindResults with a
' Boolean, or InvalidFileType with the exception message when a step throws. Word-processing
' formats go through a rich-edit control or the Open XML SDK, PDFs through PDFBox or a PDF viewer
' control, and spreadsheets through a spreadsheet control. Presentations go through CountSlides
' and GetSlideTextByID, and text, web and source files are read directly. The worker reads
' _FilePath and _SearchPhrase from the instance as it goes, so both must stay unchanged until its
' event arrives.
Imports DevExpress.Office.Utils
Imports System.Threading
Imports DevExpress.Spreadsheet
Imports System.Text.RegularExpressions
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Presentation
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports org.apache.pdfbox.pdmodel
Imports org.apache.pdfbox.util

Public Class DocumentTextExtractor : Implements IDisposable

#Region "IDisposable Support"
    ''' <summary>
    ''' Becomes True on the first Dispose call, so a repeated call skips the disposing branch.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub


    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
    End Sub
#End Region

    ''' <summary>
    ''' When overridden, gets the path.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Path As String
        Set(value As String)
            ' Lowercased, as in the constructor, so the lowercase extension tests match.
            Me._FilePath = value.ToLower
        End Set
        Get
            Return Me._FilePath
        End Get
    End Property

    ''' <summary>
    ''' When overridden, gets the types of the file.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FileType As FileTypes
        Set(value As FileTypes)
            Me._FileType = value
        End Set
        Get
            Return Me._FileType
        End Get
    End Property

    ''' <summary>
    ''' When overridden, gets the search phrase.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SearchPhrase As String
        Set(value As String)
            Me._SearchPhrase = value
        End Set
        Get
            Return Me._SearchPhrase
        End Get
    End Property

    Private _FileType As FileTypes = FileTypes.None
    ''' <summary>
    ''' An empty phrase makes every whole-text Contains test True, so any file read in one piece
    ''' reports a match. The line-by-line readers still report False for an empty file, because
    ''' their loop never runs.
    ''' </summary>
    Private _SearchPhrase As String = ""
    ''' <summary>
    ''' Holds the lowercased path. The extension tests and every open call read this field directly,
    ''' so a worker thread sees any change made while it runs.
    ''' </summary>
    Private _FilePath As String

    ''' <summary>
    ''' Event to get the results after TextExtracted
    ''' </summary>
    ''' <param name="_path"></param>
    ''' <param name="_Text"></param>
    ''' <remarks></remarks>
    Public Event TextExtracted(_path As String, _Text As String, _sender As Object)

    ''' <summary>
    ''' Event to get the error
    ''' </summary>
    ''' <param name="_path"></param>
    ''' <param name="_Error"></param>
    ''' <remarks></remarks>
    Public Event InvalidFileType(_path As String, _Error As String)

    ''' <summary>
    ''' Event to get the Found Results
    ''' </summary>
    ''' <param name="_path">Name of the file</param>
    ''' <param name="_result">Returns True or False</param>
    ''' <remarks></remarks>
    Public Event FindResults(_path As String, _result As Boolean, _sender As Object)


    ''' <summary>
    ''' Constructor for Module.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' With an empty path no extension test matches, so GetText returns an empty string and
        ' raises no event until Path is set.
        _FilePath = ""
    End Sub

    ''' <summary>
    ''' Constructor for Module.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(_Path As String)
        ' Lowercasing here lets the extension tests use plain EndsWith, so "Report.PDF" takes the
        ' ".pdf" branch. A Nothing argument throws NullReferenceException.
        _FilePath = _Path.ToLower
    End Sub

    ''' <summary>
    ''' Holds only the most recently started worker. A new ExtractText or ContainsText call replaces
    ''' it without stopping a thread that is already running, and that thread still raises its
    ''' events.
    ''' </summary>
    Private WithEvents _th As Thread

    ''' <summary>
    ''' Counts the slide parts in the package, and returns 0 when the package has no presentation
    ''' part.
    ''' </summary>
    Private Function CountSlides(ByVal presentationDocument As PresentationDocument) As Integer
        If presentationDocument Is Nothing Then
            Throw New ArgumentNullException("presentationDocument")
        End If

        Dim slidesCount As Integer = 0
        Dim presentationPart As PresentationPart = presentationDocument.PresentationPart
        If presentationPart IsNot Nothing Then
            slidesCount = presentationPart.SlideParts.Count()
        End If
        Return slidesCount
    End Function

    ''' <summary>
    ''' Opens _FilePath afresh on each call and closes it before returning. The presentation
    ''' branches call it once, then call GetSlideTextByID for each index below the count.
    ''' </summary>
    Public Function CountSlides() As Integer
        ' Open the presentation file as read-only.
        Using presentationDocument As PresentationDocument = PresentationDocument.Open(_FilePath, False)
            Return CountSlides(presentationDocument)
        End Using
    End Function

    ''' <summary>
    ''' The index is a position in the presentation's slide list, counting from 0 in show order. The
    ''' file is reopened on every call, so the presentation branches open a 3-slide deck four times
    ''' in all: once for CountSlides and once per slide.
    ''' </summary>
    Public Function GetSlideTextByID(ByVal index As Integer) As String
        Dim rst As New System.Text.StringBuilder
        Using presentationDocument As PresentationDocument = presentationDocument.Open(_FilePath, False)

            Dim presentationPart = presentationDocument.PresentationPart

            Dim slideIdList = presentationPart.Presentation.SlideIdList.ChildElements


            ' If the child at this position is not a SlideId, TryCast yields Nothing and the next
            ' line throws NullReferenceException.
            Dim slideId = TryCast(slideIdList(index), SlideId)

            Dim relationshipId = slideId.RelationshipId

            Dim slidePart = DirectCast(presentationPart.GetPartById(relationshipId), SlidePart)


            ' Each a:t run goes on its own line, so a word formatted as two runs, such as "Sal"
            ' and "es", comes out split across two lines.
            Dim texts = slidePart.Slide.Descendants(Of DocumentFormat.OpenXml.Drawing.Text)()
            For Each text In texts

                rst.AppendLine(text.Text)

            Next
        End Using

        Return rst.ToString

    End Function



    Public Function StripTags(ByVal html As String) As String
        ' The lazy pattern removes each tag separately, so "<w:t>Hi</w:t>" becomes "Hi". Because
        ' "." does not match a newline, a tag split across lines stays in the output. Entities
        ' such as "&amp;" stay encoded. A Nothing argument throws ArgumentNullException.
        Return Regex.Replace(html, "<.*?>", "")
    End Function


#Region "EXTRACT TEXT"
    ''' <summary>
    ''' Extracts all of the text from the document
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ExtractText()
        Try
            ' The lambda calls GetText with its default type, so the branch is always chosen by
            ' extension. The returned string is discarded, and the text reaches callers only
            ' through TextExtracted, whose handlers run on this worker thread.
            _th = New Thread(Sub() GetText())

            ' The apartment must be set before Start. The branches create Windows Forms controls,
            ' which expect a single-threaded apartment.
            _th.SetApartmentState(ApartmentState.STA)
            ' A background thread does not keep the process alive, so an extraction still running
            ' when the application exits is cut off.
            _th.IsBackground = True
            _th.Start()
        Catch ex As Exception
            ' This catch sees only failures to create or start the thread. Errors inside GetText
            ' are caught there and reported through the same event.
            RaiseEvent InvalidFileType(_FilePath, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Checks if the text exists in Document
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ContainsText()
        Try
            ' Runs ReturnResuls with its default type, so the search branch is chosen by
            ' extension. The answer arrives through FindResults on the worker thread, and handlers
            ' that touch UI controls run on that thread too.
            _th = New Thread(Sub() ReturnResuls())

            _th.SetApartmentState(ApartmentState.STA)
            _th.IsBackground = True
            _th.Start()

        Catch ex As Exception
            RaiseEvent InvalidFileType(_FilePath, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Get all text from document
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetText(Optional _Type As FileTypes = FileTypes.None) As String
        ' Called directly, this runs synchronously on the caller's thread and returns the text that
        ' TextExtracted carries. If the extension matches no branch, the method ends with no event
        ' raised and returns an empty string; if any step throws, it raises InvalidFileType with the
        ' message and returns an empty string.
        Dim rst As String = ""

        Try
            If _Type = FileTypes.None Then
                ' Tested before ".docx", which does not end in ".doc", so the two never overlap.
                ' These three formats are loaded into the RichEditControl1 of a ucViewerDoc, and
                ' its Text gives the plain text.
                If _FilePath.EndsWith(".doc") Or _FilePath.EndsWith(".odt") Or _FilePath.EndsWith(".epub") Then
                    Using tmpDoc As New ucViewerDoc
                        tmpDoc.RichEditControl1.LoadDocument(_FilePath)
                        rst = tmpDoc.RichEditControl1.Text
                    End Using

                    RaiseEvent TextExtracted(_FilePath, rst, Me)
                ElseIf _FilePath.EndsWith(".docx") Then
                    ' Opened read-only, so a read-only file, or one that another program holds open
                    ' for reading, is read too.
                    Using word As WordprocessingDocument = WordprocessingDocument.Open(_FilePath, False)
                        rst = ""

                        ' Only the main document part is read, so headers and footers are left
                        ' out. StripTags removes the XML tags with nothing in their place, so
                        ' "<w:p><w:r><w:t>A</w:t></w:r></w:p><w:p><w:r><w:t>B</w:t></w:r></w:p>"
                        ' yields "AB", with no break between paragraphs.
                        Using reader As New IO.StreamReader(word.MainDocumentPart.GetStream)
                            rst = StripTags(reader.ReadToEnd)
                        End Using
                    End Using
                    ' Raised once the file is closed, so handlers are free to open it again.
                    RaiseEvent TextExtracted(_FilePath, rst, Me)
                ElseIf _FilePath.EndsWith(".pdf") Then
                    ' Declared before the Try so the Finally can close a document that loaded even
                    ' when getText throws. That exception then reaches the outer catch and becomes
                    ' InvalidFileType.
                    Dim document As PDDocument = Nothing
                    Dim stripper As PDFTextStripper
                    Try
                        document = PDDocument.load(_FilePath)
                        stripper = New PDFTextStripper()

                        rst = stripper.getText(document)
                    Finally
                        If document IsNot Nothing Then
                            document.close()
                        End If

                    End Try
                    RaiseEvent TextExtracted(_FilePath, rst, Me)
                ElseIf _FilePath.EndsWith(".rtf") Then
                    Dim tmpDoc As New System.Windows.Forms.RichTextBox
                    rst = ""

                    Using tmpDoc
                        ' LoadFile with only a path reads the file as RTF. Content that is not
                        ' valid RTF throws ArgumentException, which is reported through
                        ' InvalidFileType.
                        tmpDoc.LoadFile(_FilePath)
                        rst = tmpDoc.Text
                    End Using


                    RaiseEvent TextExtracted(_FilePath, rst, Me)
                ElseIf _FilePath.EndsWith(".txt") Or
                      _FilePath.EndsWith(".ini") Or
                      _FilePath.EndsWith(".inf") Or
                      _FilePath.EndsWith(".nfo") Or
                      _FilePath.EndsWith(".md") Or
                      _FilePath.EndsWith(".csv") Or
                     _FilePath.EndsWith(".log") Or
                     _FilePath.EndsWith(".1st") Then
                    ' ReadAllText returns the whole file as one string, so a large log is held in
                    ' memory all at once.
                    rst = ReadAllText(_FilePath)
                    RaiseEvent TextExtracted(_FilePath, rst, Me)
                ElseIf _FilePath.EndsWith(".xlsx") Or
                       _FilePath.EndsWith(".xlsm") Or
                       _FilePath.EndsWith(".xltx") Or
                       _FilePath.EndsWith(".xltm") Or
                       _FilePath.EndsWith(".xls") Or
                       _FilePath.EndsWith(".xlt") Then

                    ' For each sheet, a header line of "=======> " plus the sheet name is written,
                    ' then one line per row of its used range.
                    Dim results As New System.Text.StringBuilder
                    Dim tmpDoc As New ucViewerExcel

                    tmpDoc.SpreadsheetControl1.LoadDocument(_FilePath)


                    Dim cumulative As New List(Of String)
                    Dim RowArr As New List(Of String)
                    Dim ws As Worksheet

                    For i As Integer = 0 To tmpDoc.SpreadsheetControl1.Document.Worksheets.Count - 1
                        ws = tmpDoc.SpreadsheetControl1.Document.Worksheets(i)
                        Dim usedRange As Range = ws.GetUsedRange()

                        ' row and col are offsets from the used range's top-left corner, which is
                        ' how the range indexer is addressed. For a used range of B2:D4, row and
                        ' col each run from 0 to 2.
                        For row As Integer = 0 To usedRange.BottomRowIndex - usedRange.TopRowIndex


                            For col As Integer = 0 To usedRange.RightColumnIndex - usedRange.LeftColumnIndex
                                Try
                                    ' Blank and whitespace-only cells are skipped, so later cells
                                    ' move left: a row holding "A", "" and "B" becomes "A      B",
                                    ' joined with six spaces. A cell that throws is skipped and
                                    ' the rest of the row is still read.
                                    If usedRange(row, col).DisplayText.Trim <> "" Then
                                        cumulative.Add(usedRange(row, col).DisplayText)


                                    End If

                                Catch ex As Exception

                                End Try

                            Next

                            ' A row with no kept cells still adds an empty string, so empty rows
                            ' inside the used range show as blank lines.
                            RowArr.Add(Join(cumulative.ToArray, "      "))
                            cumulative.Clear()
                        Next

                        results.AppendLine("=======> " & tmpDoc.SpreadsheetControl1.Document.Worksheets(i).Name & vbNewLine & Join(RowArr.ToArray, vbNewLine))
                        RowArr.Clear()

                    Next
                    tmpDoc.Dispose()

                    rst = results.ToString
                    RaiseEvent TextExtracted(_FilePath, rst, Me)

                ElseIf _FilePath.EndsWith(".htm") Or
                   _FilePath.EndsWith(".html") Or
                   _FilePath.EndsWith(".mht") Or
                   _FilePath.EndsWith(".mhtml") Or
                   _FilePath.EndsWith(".xhtml") Then
                    ' StripTags removes only the tags, so script and style bodies and encoded
                    ' entities stay in the text.
                    rst = StripTags(ReadAllText(_FilePath))
                    RaiseEvent TextExtracted(_FilePath, rst, Me)
                ElseIf _FilePath.EndsWith(".pptx") Or
                    _FilePath.EndsWith(".ppsx") Or
                    _FilePath.EndsWith(".pptm") Or
                    _FilePath.EndsWith(".ppsm") Or
                    _FilePath.EndsWith(".potx") Or
                    _FilePath.EndsWith(".potm") Then

                    ' GetSlideTextByID already ends each run with a newline and AppendLine adds
                    ' one more, so slides are separated by a blank line.
                    Dim res As New System.Text.StringBuilder

                    For i As Integer = 0 To CountSlides() - 1
                        res.AppendLine(GetSlideTextByID(i))
                    Next

                    rst = res.ToString
                    RaiseEvent TextExtracted(_FilePath, rst, Me)

                ElseIf _FilePath.EndsWith(".htaccess") Or
                       _FilePath.EndsWith(".bat") Or
                      _FilePath.EndsWith(".cmd") Or
                      _FilePath.EndsWith(".sass") Or
                      _FilePath.EndsWith(".css") Or
                      _FilePath.EndsWith(".ch") Or
                      _FilePath.EndsWith(".cpp") Or
                      _FilePath.EndsWith(".c") Or
                      _FilePath.EndsWith(".def") Or
                      _FilePath.EndsWith(".vb") Or
                      _FilePath.EndsWith(".cs") Or
                      _FilePath.EndsWith(".php") Or
                      _FilePath.EndsWith(".vbs") Or
                      _FilePath.EndsWith(".vbproj") Or
                      _FilePath.EndsWith(".csproj") Or
                      _FilePath.EndsWith(".class") Or
                      _FilePath.EndsWith(".java") Or
                      _FilePath.EndsWith(".json") Or
                      _FilePath.EndsWith(".js") Or
                      _FilePath.EndsWith(".sln") Or
                      _FilePath.EndsWith(".vbp") Or
                      _FilePath.EndsWith(".sql") Or
                      _FilePath.EndsWith(".vbw") Or
                      _FilePath.EndsWith(".frm") Or
                      _FilePath.EndsWith(".nsis") Or
                      _FilePath.EndsWith(".iss") Or
                      _FilePath.EndsWith(".pas") Or
                      _FilePath.EndsWith(".h") Or
                      _FilePath.EndsWith(".asc") Then
                    ' Source and script files are returned exactly as stored, markup and comments
                    ' included.
                    rst = ReadAllText(_FilePath)
                    RaiseEvent TextExtracted(_FilePath, rst, Me)

                End If

            Else
                ' Documents, Ebooks, Excel and Presentation have empty cases, so for them GetText
                ' raises no event and returns an empty string.
                Select Case _Type
                    Case FileTypes.Codes
                        rst = ReadAllText(_FilePath)
                        RaiseEvent TextExtracted(_FilePath, rst, Me)
                    Case FileTypes.Documents
                    Case FileTypes.Ebooks
                    Case FileTypes.Excel
                    Case FileTypes.PlainText
                        rst = ReadAllText(_FilePath)
                        RaiseEvent TextExtracted(_FilePath, rst, Me)
                    Case FileTypes.Presentation
                    Case FileTypes.Vectors
                        rst = ReadAllText(_FilePath)
                        RaiseEvent TextExtracted(_FilePath, rst, Me)
                    Case FileTypes.WebDocs
                        ' WebDocs is the only typed case that strips tags. Codes, PlainText and
                        ' Vectors return the raw file.
                        rst = StripTags(ReadAllText(_FilePath))
                        RaiseEvent TextExtracted(_FilePath, rst, Me)
                End Select
            End If

        Catch ex As Exception
            ' Cleared so that any failure, including an exception thrown by a TextExtracted
            ' handler after the text was read, returns an empty string alongside InvalidFileType.
            rst = ""
            RaiseEvent InvalidFileType(_FilePath, ex.Message)
        End Try
        Return rst
    End Function
#End Region

#Region "CONTAINS TEXT"
    ''' <summary>
    ''' Find Search Phrase in Document
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ReturnResuls(Optional _Type As FileTypes = FileTypes.None)
        ' Matching is case-insensitive because both the text and the phrase are lowercased. A
        ' successful read ends in FindResults, a failure in InvalidFileType, and an extension or
        ' type that matches no branch in no event at all.
        Dim rst As String = ""

        Try

            If _Type = FileTypes.None Then

                If _FilePath.EndsWith(".doc") Or _FilePath.EndsWith(".odt") Or _FilePath.EndsWith(".epub") Then
                    Using tmpDoc As New ucViewerDoc
                        tmpDoc.RichEditControl1.LoadDocument(_FilePath)
                        rst = tmpDoc.RichEditControl1.Text
                    End Using

                    RaiseEvent FindResults(_FilePath, rst.ToLower.Contains(_SearchPhrase.ToLower), Me)
                ElseIf _FilePath.EndsWith(".docx") Then
                    Using word As WordprocessingDocument = WordprocessingDocument.Open(_FilePath, False)
                        rst = ""

                        Using reader As New IO.StreamReader(word.MainDocumentPart.GetStream)
                            rst = StripTags(reader.ReadToEnd)
                        End Using
                    End Using
                    ' Raised once the file is closed, so handlers are free to open it again.
                    RaiseEvent FindResults(_FilePath, rst.ToLower.Contains(_SearchPhrase.ToLower), Me)
                ElseIf _FilePath.EndsWith(".pdf") Then
                    ' Unlike GetText, the PDF search uses the PdfViewer1 of a ucViewerPdf: all
                    ' text is selected and the selection's text is searched. Both outcomes raise
                    ' the event, then close the document and dispose the viewer.
                    Dim tmpDoc As New ucViewerPdf
                    tmpDoc.PdfViewer1.LoadDocument(_FilePath)
                    tmpDoc.PdfViewer1.SelectAllText()

                    rst = tmpDoc.PdfViewer1.GetSelectionContent().Text.ToLower

                    If rst.Contains(_SearchPhrase.ToLower) Then
                        RaiseEvent FindResults(_FilePath, True, Me)
                        tmpDoc.PdfViewer1.CloseDocument()
                        tmpDoc.Dispose()

                    Else
                        RaiseEvent FindResults(_FilePath, False, Me)
                        tmpDoc.PdfViewer1.CloseDocument()

                        tmpDoc.Dispose()

                    End If
                ElseIf _FilePath.EndsWith(".rtf") Then
                    Dim tmpDoc As New System.Windows.Forms.RichTextBox
                    rst = ""

                    Using tmpDoc
                        tmpDoc.LoadFile(_FilePath)
                        rst = tmpDoc.Text
                    End Using

                    RaiseEvent FindResults(_FilePath, rst.ToLower.Contains(_SearchPhrase.ToLower), Me)


                ElseIf _FilePath.EndsWith(".txt") Or
                      _FilePath.EndsWith(".ini") Or
                      _FilePath.EndsWith(".inf") Or
                      _FilePath.EndsWith(".nfo") Or
                      _FilePath.EndsWith(".md") Or
                      _FilePath.EndsWith(".csv") Or
                     _FilePath.EndsWith(".log") Or
                     _FilePath.EndsWith(".1st") Then
                    ' The file is read line by line and the loop stops at the first hit, so a
                    ' large file that matches early is not read to the end. A phrase that spans a
                    ' line break never matches.
                    Dim myFile As New IO.FileInfo(_FilePath)
                    Dim rst2 As Boolean = False
                    Using myText As IO.StreamReader = myFile.OpenText
                        Dim strText As String

                        Do Until myText.EndOfStream
                            strText = myText.ReadLine
                            ' Only this loop calls Application.DoEvents, once per line, letting
                            ' window messages queued for the running thread be processed.
                            Application.DoEvents()

                            If strText.ToLower.Contains(_SearchPhrase.ToLower) Then
                                rst2 = True
                                Exit Do
                            End If
                        Loop
                    End Using
                    RaiseEvent FindResults(_FilePath, rst2, Me)
                ElseIf _FilePath.EndsWith(".xlsx") Or
                       _FilePath.EndsWith(".xlsm") Or
                       _FilePath.EndsWith(".xltx") Or
                       _FilePath.EndsWith(".xltm") Or
                       _FilePath.EndsWith(".xls") Or
                       _FilePath.EndsWith(".xlt") Then
                    Dim tmpDoc As New ucViewerExcel
                    tmpDoc.SpreadsheetControl1.LoadDocument(_FilePath)
                    Dim rst2 As Boolean = False
                    Dim collection As IEnumerable(Of Cell) = Nothing

                    For Each item As Worksheet In tmpDoc.SpreadsheetControl1.Document.Worksheets
                        ' Each sheet's Search gets the lowercased phrase, and ToArray runs it to
                        ' the end. The first sheet with any hit disposes the control, raises
                        ' FindResults True and leaves the method, so later sheets are not
                        ' searched.
                        collection = item.Search(_SearchPhrase.ToLower)

                        If collection IsNot Nothing AndAlso collection.ToArray.Length > 0 Then
                            rst2 = True
                            tmpDoc.Dispose()
                            RaiseEvent FindResults(_FilePath, rst2, Me)
                            Exit Sub
                        End If
                    Next
                    tmpDoc.Dispose()
                    RaiseEvent FindResults(_FilePath, rst2, Me)

                ElseIf _FilePath.EndsWith(".htm") Or
                   _FilePath.EndsWith(".html") Or
                   _FilePath.EndsWith(".mht") Or
                   _FilePath.EndsWith(".mhtml") Or
                   _FilePath.EndsWith(".xhtml") Then
                    ' Tags are stripped before matching, so a phrase found only inside markup,
                    ' such as "div" in "<div>", does not match here.
                    Dim content As String = StripTags(ReadAllText(_FilePath))
                    RaiseEvent FindResults(_FilePath, content.ToLower.Contains(_SearchPhrase.ToLower), Me)

                ElseIf _FilePath.EndsWith(".pptx") Or
                    _FilePath.EndsWith(".ppsx") Or
                    _FilePath.EndsWith(".pptm") Or
                    _FilePath.EndsWith(".ppsm") Or
                    _FilePath.EndsWith(".potx") Or
                    _FilePath.EndsWith(".potm") Then

                    Dim res As New System.Text.StringBuilder

                    ' The search runs on the joined text. A phrase split across two a:t runs lands
                    ' on separate lines, so it is not found.
                    For i As Integer = 0 To CountSlides() - 1
                        res.AppendLine(GetSlideTextByID(i))
                    Next

                    RaiseEvent FindResults(_FilePath, res.ToString.ToLower.Contains(_SearchPhrase.ToLower), Me)


                ElseIf _FilePath.EndsWith(".htaccess") Or
                       _FilePath.EndsWith(".bat") Or
                      _FilePath.EndsWith(".cmd") Or
                      _FilePath.EndsWith(".sass") Or
                      _FilePath.EndsWith(".css") Or
                      _FilePath.EndsWith(".ch") Or
                      _FilePath.EndsWith(".cpp") Or
                      _FilePath.EndsWith(".c") Or
                      _FilePath.EndsWith(".def") Or
                      _FilePath.EndsWith(".vb") Or
                      _FilePath.EndsWith(".cs") Or
                      _FilePath.EndsWith(".php") Or
                      _FilePath.EndsWith(".vbs") Or
                      _FilePath.EndsWith(".vbproj") Or
                      _FilePath.EndsWith(".csproj") Or
                      _FilePath.EndsWith(".class") Or
                      _FilePath.EndsWith(".java") Or
                      _FilePath.EndsWith(".json") Or
                      _FilePath.EndsWith(".js") Or
                      _FilePath.EndsWith(".sln") Or
                      _FilePath.EndsWith(".vbp") Or
                      _FilePath.EndsWith(".sql") Or
                      _FilePath.EndsWith(".vbw") Or
                      _FilePath.EndsWith(".frm") Or
                      _FilePath.EndsWith(".nsis") Or
                      _FilePath.EndsWith(".iss") Or
                      _FilePath.EndsWith(".pas") Or
                      _FilePath.EndsWith(".h") Or
                      _FilePath.EndsWith(".asc") Then
                    ' Same early-exit line search as the plain-text branch, without DoEvents.
                    Dim myFile As New IO.FileInfo(_FilePath)
                    Dim rst2 As Boolean = False
                    Using myText As IO.StreamReader = myFile.OpenText
                        Dim strText As String

                        Do Until myText.EndOfStream
                            strText = myText.ReadLine

                            If strText.ToLower.Contains(_SearchPhrase.ToLower) Then
                                rst2 = True
                                Exit Do
                            End If
                        Loop
                    End Using
                    RaiseEvent FindResults(_FilePath, rst2, Me)


                End If
            Else
                ' Each typed case that reads the file searches raw lines. Documents, Ebooks, Excel
                ' and Presentation do nothing and raise no event.
                Select Case _Type
                    Case FileTypes.Codes
                        Dim myFile As New IO.FileInfo(_FilePath)
                        Dim rst2 As Boolean = False
                        Using myText As IO.StreamReader = myFile.OpenText
                            Dim strText As String

                            Do Until myText.EndOfStream
                                strText = myText.ReadLine

                                If strText.ToLower.Contains(_SearchPhrase.ToLower) Then
                                    rst2 = True
                                    Exit Do
                                End If
                            Loop
                        End Using
                        RaiseEvent FindResults(_FilePath, rst2, Me)
                    Case FileTypes.Documents
                    Case FileTypes.Ebooks
                    Case FileTypes.Excel
                    Case FileTypes.PlainText
                        Dim myFile As New IO.FileInfo(_FilePath)
                        Dim rst2 As Boolean = False
                        Using myText As IO.StreamReader = myFile.OpenText
                            Dim strText As String

                            Do Until myText.EndOfStream
                                strText = myText.ReadLine

                                If strText.ToLower.Contains(_SearchPhrase.ToLower) Then
                                    rst2 = True
                                    Exit Do
                                End If
                            Loop
                        End Using
                        RaiseEvent FindResults(_FilePath, rst2, Me)

                    Case FileTypes.Presentation
                    Case FileTypes.Vectors
                        Dim myFile As New IO.FileInfo(_FilePath)
                        Dim rst2 As Boolean = False
                        Using myText As IO.StreamReader = myFile.OpenText
                            Dim strText As String

                            Do Until myText.EndOfStream
                                strText = myText.ReadLine

                                If strText.ToLower.Contains(_SearchPhrase.ToLower) Then
                                    rst2 = True
                                    Exit Do
                                End If
                            Loop
                        End Using
                        RaiseEvent FindResults(_FilePath, rst2, Me)
                    ' WebDocs lines are searched with their tags in place, so "div" matches a line
                    ' containing "<div>", unlike the extension-based web branch above.
                    Case FileTypes.WebDocs
                        Dim myFile As New IO.FileInfo(_FilePath)
                        Dim rst2 As Boolean = False
                        Using myText As IO.StreamReader = myFile.OpenText
                            Dim strText As String

                            Do Until myText.EndOfStream
                                strText = myText.ReadLine

                                If strText.ToLower.Contains(_SearchPhrase.ToLower) Then
                                    rst2 = True
                                    Exit Do
                                End If
                            Loop
                        End Using
                        RaiseEvent FindResults(_FilePath, rst2, Me)
                End Select
            End If


        Catch ex As Exception
            ' A failure before FindResults reports only InvalidFileType with the message. An
            ' exception thrown inside a FindResults handler also lands here, so both events fire
            ' for that file.
            RaiseEvent InvalidFileType(_FilePath, ex.Message)
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Extracts PDF text synchronously with PDFBox, with no catch and no event. A missing or
    ''' unreadable file throws to the caller after the Finally has closed any loaded document.
    ''' </summary>
    Public Function GetPDFText() As String
        Dim document As PDDocument = Nothing
        Dim rst As String
        Try
            document = PDDocument.load(_FilePath)
            Dim stripper As New PDFTextStripper()
            rst = stripper.getText(document)
        Finally
            If document IsNot Nothing Then
                document.close()
            End If
        End Try
        Return rst
    End Function

    ''' <summary>
    ''' None, the default of both optional parameters, means the reader is chosen from the path's
    ''' extension. Each other value forces a branch whatever the extension is.
    ''' </summary>
    Public Enum FileTypes
        None
        Documents
        Ebooks
        Excel
        Presentation
        PlainText
        WebDocs
        Codes
        Vectors
    End Enum


End Class
