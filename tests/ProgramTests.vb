Imports Xunit

''' <summary>
''' TextTools.exe run as a user runs it: mono TextTools.exe "source|output".
''' </summary>
Public Class ProgramTests

    Private Shared Function Run(source As String, Optional program As String = "TextTools.exe") As String
        Dim output = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid.ToString & ".txt")
        Start(program, $"{source}|{output}")
        Return IO.File.ReadAllText(output)
    End Function

    Private Shared Sub Start(program As String, commandLine As String)
        Dim path = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, program)
        Using started = Process.Start(New ProcessStartInfo("mono", $"""{path}"" ""{commandLine}""") With {.UseShellExecute = False})
            Assert.True(started.WaitForExit(60000))
        End Using
    End Sub

    <Fact>
    Public Sub WritesTheSourceTextToTheOutput()
        Assert.Equal("Alpha paragraph one" & vbLf & "Bravo paragraph two" & vbLf, Run(Sample("sample.txt")))
        Assert.Equal("Alpha web page" & vbLf & "Bravo" & vbLf, Run(Sample("page.html")))
        Assert.Equal("", Run(Sample("missing.txt")))

        ' The program's own path is dropped under whatever name it was started.
        IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TextTools.exe"), IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Extract.exe"), True)
        Assert.Equal("Alpha paragraph one" & vbLf & "Bravo paragraph two" & vbLf, Run(Sample("sample.txt"), "Extract.exe"))

        ' A source with no output named is left as it was.
        Dim source = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid.ToString & ".html")
        IO.File.Copy(Sample("page.html"), source)
        Start("TextTools.exe", source)
        Assert.Equal(IO.File.ReadAllText(Sample("page.html")), IO.File.ReadAllText(source))
    End Sub

End Class
