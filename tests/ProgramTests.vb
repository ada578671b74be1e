Public Class ProgramTests

    ' Runs a copy of the built program from a folder whose path holds a space, as a user would, in
    ' Folder, with standard input closed.
    Private Function RunProgram(Folder As String, FileName As String) As String
        Dim App As String = IO.Directory.CreateDirectory(IO.Path.Combine(Folder, "my app")).FullName
        For Each Name As String In {"RemoveCrLf.dll", "RemoveCrLf.runtimeconfig.json"}
            IO.File.Copy(IO.Path.Combine(AppContext.BaseDirectory, Name), IO.Path.Combine(App, Name), True)
        Next
        Dim Info As New ProcessStartInfo("dotnet", """" & IO.Path.Combine(App, "RemoveCrLf.dll") & """ " & FileName)
        Info.WorkingDirectory = Folder
        Info.RedirectStandardInput = True
        Info.RedirectStandardOutput = True
        Dim P As Process = Process.Start(Info)
        P.StandardInput.Close()
        Dim Output As String = P.StandardOutput.ReadToEnd()
        P.WaitForExit()
        Return Output
    End Function

    <Fact>
    Public Sub JoinsLinesAndKeepsBackup()
        Dim Folder As String = IO.Directory.CreateTempSubdirectory().FullName
        Dim Original As String = "one" & vbCrLf & "two" & vbLf & "three" & vbCrLf
        IO.File.WriteAllText(IO.Path.Combine(Folder, "data.txt"), Original)

        Dim Output As String = RunProgram(Folder, "data.txt")

        Assert.Equal("onetwothree", IO.File.ReadAllText(IO.Path.Combine(Folder, "data.txt")))
        Assert.Equal(Original, IO.File.ReadAllText(IO.Path.Combine(Folder, "data.OLD")))
        Assert.Contains("Lines Processed: 3", Output)
        ' With no file argument the program must not take its own path for the file.
        Assert.Contains("The File could not be found.", RunProgram(Folder, ""))
        IO.Directory.Delete(Folder, True)
    End Sub

    <Fact>
    Public Sub LeavesUnwritableFileUnchanged()
        Dim Folder As String = IO.Directory.CreateTempSubdirectory().FullName
        ' A link to this running host: the system refuses to write it ("text file busy"), even to root.
        Dim Link As String = IO.Path.Combine(Folder, "host.bin")
        IO.File.CreateSymbolicLink(Link, Environment.ProcessPath)
        Dim Before As Byte() = IO.File.ReadAllBytes(Link)

        Dim Output As String = RunProgram(Folder, "host.bin")

        Assert.Contains("Problem opening file to write to.", Output)
        Assert.Equal(Before, IO.File.ReadAllBytes(Link))
        IO.Directory.Delete(Folder, True)
    End Sub

End Class
