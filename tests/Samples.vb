''' <summary>
''' The sample documents of tests/samples. DocumentTextExtractor lowercases its path and Mono
''' matches folders by exact case, so they are copied into an all-lowercase folder.
''' </summary>
Module Samples

    Private ReadOnly Folder As String = CopySamples()

    Function Sample(name As String) As String
        Return IO.Path.Combine(Folder, name)
    End Function

    Private Function CopySamples() As String
        Dim target = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid.ToString)
        IO.Directory.CreateDirectory(target)
        For Each file In IO.Directory.GetFiles(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "samples"))
            IO.File.Copy(file, IO.Path.Combine(target, IO.Path.GetFileName(file)))
        Next
        Return target
    End Function

End Module
