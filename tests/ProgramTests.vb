Imports Xunit

''' <summary>
''' TextTools.exe run as a user runs it: mono TextTools.exe "source|output".
''' </summary>
Public Class ProgramTests

    Private Shared Function Run(source As String) As String
        Dim output = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid.ToString & ".txt")
        Dim program = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TextTools.exe")
        Using started = Process.Start(New ProcessStartInfo("mono", $"""{program}"" ""{source}|{output}""") With {.UseShellExecute = False})
            Assert.True(started.WaitForExit(60000))
        End Using
        Return IO.File.ReadAllText(output)
    End Function

    <Fact>
    Public Sub WritesTheSourceTextToTheOutput()
        Assert.Equal("Alpha paragraph one" & vbLf & "Bravo paragraph two" & vbLf, Run(Sample("sample.txt")))
        Assert.Equal("Alpha web page" & vbLf & "Bravo" & vbLf, Run(Sample("page.html")))
        Assert.Equal("", Run(Sample("missing.txt")))
    End Sub

End Class
