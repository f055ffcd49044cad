Imports Xunit

''' <summary>
''' DocumentTextExtractor's extraction and search, through the calls that the program and its callers make.
''' </summary>
Public Class ExtractorTests

    ''' <summary>
    ''' Expected text of the paragraph samples, with lines joined by bare line feeds so it can be
    ''' compared with the output of Lines.
    ''' </summary>
    Private Const Paragraphs = "Alpha paragraph one" & vbLf & "Bravo paragraph two"
    ''' <summary>
    ''' Expected spreadsheet text: each worksheet's name follows "=======&gt; " on its own line,
    ''' then that sheet's rows, with the Fruit sheet before the Notes sheet.
    ''' </summary>
    Private Const Sheets = "=======> Fruit" & vbLf & "Name      Count" & vbLf & "Apple      3" & vbLf & "Pear      6" & vbLf & "=======> Notes" & vbLf & "Bravo note"

    ' Line breaks differ by reader, so texts are compared with carriage returns dropped.
    Private Shared Function Lines(text As String) As String
        ' Each carriage return is removed, so "a\r\nb" becomes "a\nb" and a lone "\r" vanishes,
        ' leaving the lines joined.
        Return text.Replace(vbCr, "")
    End Function

    ''' <summary>
    ''' Each row pairs a sample with text that must appear in its extraction; the .docx row expects
    ''' its two paragraphs with no break between them, and offset.xlsx checks a sheet whose used
    ''' range is not at A1.
    ''' </summary>
    <Theory>
    <InlineData("sample.doc", Paragraphs)>
    <InlineData("sample.odt", Paragraphs)>
    <InlineData("sample.epub", Paragraphs)>
    <InlineData("sample.docx", "Alpha paragraph oneBravo paragraph two")>
    <InlineData("sample.pdf", Paragraphs)>
    <InlineData("sample.rtf", "Alpha rich text" & vbLf & "Bravo line")>
    <InlineData("sample.txt", Paragraphs)>
    <InlineData("sheets.xlsx", Sheets)>
    <InlineData("sheets.xls", Sheets)>
    <InlineData("offset.xlsx", "=======> Offset" & vbLf & "Alpha      Bravo" & vbLf & "Charlie")>
    <InlineData("page.html", "Alpha web page" & vbLf & "Bravo")>
    <InlineData("deck.pptx", "Alpha slide" & vbLf & vbLf & "Bravo slide")>
    <InlineData("code.sql", "-- Alpha code" & vbLf & "SELECT 'Bravo';")>
    Public Sub ExtractsTextByExtension(name As String, expected As String)
        Dim extractor As New DocumentTextExtractor(Sample(name))
        Dim direct = extractor.GetText()
        ' Contains rather than Equal, so readers may add text such as trailing line breaks around
        ' the expected text.
        Assert.Contains(expected, Lines(direct))

        Dim raised As String = Nothing
        Dim done As New Threading.ManualResetEventSlim
        ' The handler stores the text and sets done so the wait below can end; the assertion fails
        ' if TextExtracted is not raised within 60 seconds.
        AddHandler extractor.TextExtracted, Sub(path, text, sender)
                                                raised = text
                                                done.Set()
                                            End Sub
        extractor.ExtractText()
        Assert.True(done.Wait(60000))
        ' Compared exactly, without Lines, so the raised text must match GetText character for
        ' character.
        Assert.Equal(direct, raised)
    End Sub

    <Fact>
    Public Sub ExtractionOfAMissingFileRaisesInvalidFileType()
        Dim extractor As New DocumentTextExtractor(Sample("missing.txt"))
        Dim message As String = Nothing
        ' message is checked right after GetText with no wait, so InvalidFileType must be raised
        ' before GetText returns.
        AddHandler extractor.InvalidFileType, Sub(path, text) message = text
        Assert.Equal("", extractor.GetText())
        Assert.Contains("missing.txt", message)
    End Sub

    <Fact>
    Public Sub PathIsReadWhateverTheCaseOfItsExtension()
        ' The upper-case extension reaches sample.txt through the extractor lowercasing its path,
        ' as Samples describes.
        Dim extractor As New DocumentTextExtractor With {.Path = Sample("sample.TXT")}
        Assert.Contains(Paragraphs, Lines(extractor.GetText()))
    End Sub

    <Fact>
    Public Sub ReadsADocxThatAnotherProgramHolds()
        ' The docx stays open for reading with FileShare.Read, so both reads pass only if they
        ' open it with read access and a share mode that allows the existing reader.
        Using held = IO.File.Open(Sample("sample.docx"), IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
            Assert.Contains("Bravo", New DocumentTextExtractor(Sample("sample.docx")).GetText())
            Assert.Equal("True", Search(Sample("sample.docx"), "Bravo"))
        End Using
    End Sub

    ''' <summary>
    ''' Runs ContainsText and gives what FindResults carries, or the InvalidFileType message.
    ''' </summary>
    Private Shared Function Search(path As String, phrase As String) As String
        ' Whichever of FindResults or InvalidFileType fires first sets outcome, giving "True",
        ' "False" or the failure message.
        Dim extractor As New DocumentTextExtractor(path) With {.SearchPhrase = phrase}
        Dim outcome As String = Nothing
        Dim done As New Threading.ManualResetEventSlim
        AddHandler extractor.FindResults, Sub(found, result, sender)
                                              outcome = result.ToString
                                              done.Set()
                                          End Sub
        AddHandler extractor.InvalidFileType, Sub(failed, message)
                                                  outcome = message
                                                  done.Set()
                                              End Sub
        extractor.ContainsText()
        Assert.True(done.Wait(60000))
        Return outcome
    End Function

    <Theory>
    <InlineData("sample.doc")>
    <InlineData("sample.odt")>
    <InlineData("sample.epub")>
    <InlineData("sample.docx")>
    <InlineData("sample.pdf")>
    <InlineData("sample.rtf")>
    <InlineData("sample.txt")>
    <InlineData("sheets.xlsx")>
    <InlineData("sheets.xls")>
    <InlineData("page.html")>
    <InlineData("deck.pptx")>
    <InlineData("code.sql")>
    Public Sub SearchFindsAPhraseIgnoringCase(name As String)
        ' The upper-case phrase matches lower-case "Bravo" in every sample, and the absent "zulu"
        ' gives "False".
        Assert.Equal("True", Search(Sample(name), "BRAVO"))
        Assert.Equal("False", Search(Sample(name), "zulu"))
    End Sub

    <Fact>
    Public Sub SearchOfAMissingFileRaisesInvalidFileType()
        Assert.Contains("missing.txt", Search(Sample("missing.txt"), "Bravo"))
    End Sub

    <Fact>
    Public Sub AChosenReaderOverridesTheExtension()
        ' The Codes reader returns the raw markup, while the Documents reader gives "" for an
        ' .html file.
        Dim extractor As New DocumentTextExtractor(Sample("page.html")) With {.SearchPhrase = "<B>"}
        Assert.StartsWith("<html>", extractor.GetText(DocumentTextExtractor.FileTypes.Codes))
        Assert.Equal("", extractor.GetText(DocumentTextExtractor.FileTypes.Documents))

        Dim found As Boolean
        AddHandler extractor.FindResults, Sub(path, result, sender) found = result
        ' found is read without waiting, so ReturnResuls must raise FindResults before it returns.
        extractor.ReturnResuls(DocumentTextExtractor.FileTypes.WebDocs)
        Assert.True(found)
    End Sub

    <Fact>
    Public Sub CountsSlidesAndReadsOneByIndex()
        Dim extractor As New DocumentTextExtractor(Sample("deck.pptx"))
        ' Slide indexes start at zero, so index 1 reads the second slide; Trim drops whitespace
        ' around its text.
        Assert.Equal(2, extractor.CountSlides())
        Assert.Equal("Bravo slide", extractor.GetSlideTextByID(1).Trim)
    End Sub

    <Fact>
    Public Sub GetPDFTextGivesThePdfText()
        ' Trim removes the line break that PDFTextStripper adds after each page.
        Assert.Equal(Paragraphs, Lines(New DocumentTextExtractor(Sample("sample.pdf")).GetPDFText()).Trim)
    End Sub

    <Fact>
    Public Sub StripTagsRemovesEachTag()
        ' Only the tags go; the space inside "Hi " stays, giving "Hi there".
        Assert.Equal("Hi there", New DocumentTextExtractor().StripTags("<p>Hi <b>there</b></p>"))
    End Sub

End Class
