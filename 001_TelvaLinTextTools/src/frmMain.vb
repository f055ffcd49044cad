' When the form loads, it reads a source|output pair from the command line, gets text from the
' source through DocumentTextExtractor, writes the text to the output file (or the exception
' message on failure), and then exits.
Imports TelvaLin.TextTools.DocumentTextExtractor

Public Class frmMain

    ''' <summary>
    ''' Главная форма. Обрабатывает аргументы запуска.
    ''' </summary>
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim strCommandLineArgs As String = ""
        Dim strFilePathAndType As String = ""
        Dim strFileName As String = ""

        Try

            Dim str As String() = Environment.GetCommandLineArgs
            strCommandLineArgs = Join(str, " ")
            ' Drops the executable path, e.g. "app.exe C:\a.doc|C:\out.txt" leaves
            ' "C:\a.doc|C:\out.txt".
            strCommandLineArgs = strCommandLineArgs.Substring(str(0).Length).Trim

            strFilePathAndType = strCommandLineArgs.Split("|"c).First.Trim

            ' Without a "|", this index throws, so strFileName stays empty and the error write
            ' below also fails and is swallowed.
            strFileName = strCommandLineArgs.Split("|"c)(1).Trim

            Dim DocumentTextExtractor As New TelvaLin.TextTools.DocumentTextExtractor(strFilePathAndType)

            Dim strDocumentText As String
            strDocumentText = DocumentTextExtractor.GetText(DocumentTextExtractor.FileTypes.None)
            My.Computer.FileSystem.WriteAllText(strFileName, strDocumentText, False)

            Application.Exit()
        Catch ex As Exception
            Try
                My.Computer.FileSystem.WriteAllText(strFileName, ex.Message, False)
            Catch ex2 As Exception

            End Try
            Application.Exit()
        End Try

    End Sub

End Class
