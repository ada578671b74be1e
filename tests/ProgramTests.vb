Public Class ProgramTests

    ' Runs the built program as a user would, in Folder, with standard input closed.
    Private Function RunProgram(Folder As String, FileName As String) As String
        Dim Info As New ProcessStartInfo("dotnet", IO.Path.Combine(AppContext.BaseDirectory, "RemoveCrLf.dll") & " " & FileName)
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
