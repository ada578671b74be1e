''' <summary>
''' Joins all lines of the file named on the command line into one line with no breaks, keeping the
''' original as a copy with an .OLD extension. Main checks that the file exists, replaces the
''' backup, then reads the backup line by line and rewrites the original, counting lines.
''' </summary>
Module Module1

    Public ProgVersion As String = "Version 05/14/05a"
    Public ProgName As String = "RemoveCrLf.exe"
    Public ProgAuthor As String = "Written by: Sam Rivera"

    Sub Main()

        Dim InFile As String
        Dim OldFile As String

        System.Console.WriteLine(ProgName)
        System.Console.WriteLine(ProgVersion)
        System.Console.WriteLine(ProgAuthor)
        System.Console.WriteLine()

        Dim fr As IO.StreamReader
        Dim fw As IO.StreamWriter
        Dim e As Exception
        Dim SLine As String
        Dim c As Integer = 0

        InFile = System.Environment.CommandLine().ToString()
        System.Console.WriteLine(InFile)
        ' Keeps what follows the program's own path, which may be quoted and hold spaces, e.g.
        ' "RemoveCrLf.exe data.txt" gives "data.txt"; no file argument gives "".
        InFile = Command()
        System.Console.WriteLine("File Name: " & InFile)
        If Not System.IO.File.Exists(InFile) Then
            System.Console.WriteLine("The File could not be found.")
            System.Console.WriteLine("Done - Press Any Key to continue")
            System.Console.Read()
            Exit Sub
        End If

        ' Replaces the extension: "data.txt" becomes "data.OLD", "README" becomes "README.OLD".
        OldFile = System.IO.Path.ChangeExtension(InFile, ".OLD")
        ' Any earlier backup is removed first, because File.Copy without overwrite throws if the
        ' target exists; deleting a missing file does nothing.
        System.IO.File.Delete(OldFile)
        System.IO.File.Copy(InFile, OldFile)

        Try
            ' Opening the writer empties the input file, so from here on the content exists only
            ' in the .OLD copy.
            fw = New IO.StreamWriter(InFile)
        Catch e
            System.Console.WriteLine("Problem opening file to write to.")
            System.Console.WriteLine("Done - Press Any Key to continue")
            System.Console.Read()
            Exit Sub
        End Try
        Try

            fr = New IO.StreamReader(OldFile)
            Do
                ' ReadLine drops each CR, LF or CRLF and returns Nothing at the end, which writes
                ' nothing; "a\r\nb\r\n" becomes "ab" with a count of 2.
                SLine = fr.ReadLine()
                fw.Write(SLine)
                If SLine IsNot Nothing Then c = c + 1
            Loop While SLine IsNot Nothing
            fr.Close()
            fw.Close()
        Catch e
            System.Console.WriteLine("The File could not be read.")
            System.Console.WriteLine("Done - Press Any Key to continue")
            System.Console.Read()
        End Try

        System.Console.WriteLine("Lines Processed: " & c.ToString())

        System.Console.WriteLine()

    End Sub

End Module
