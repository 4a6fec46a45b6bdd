' Starts the built UpDatePro.exe with mono from a copy of its output folder, under the test command's Xvfb display.
Public Class UpdateTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own fresh temporary folder
    ''' as the program's folder, and Dispose deletes it.
    ''' </summary>
    Private ReadOnly sApp As String = NewFolder()
    Private program As Process

    Private Shared Function NewFolder() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    End Function

    ''' <summary>
    ''' Only the top-level files of the test output folder are copied, not subfolders. The
    ''' UPDATEME_URL value reaches the program through its environment, where the update code reads
    ''' it.
    ''' </summary>
    Private Sub StartProgram(ByVal url As String)
        For Each file As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            IO.File.Copy(file, Path.Combine(sApp, Path.GetFileName(file)))
        Next
        Dim info As New ProcessStartInfo("mono", "UpDatePro.exe") With {.WorkingDirectory = sApp, .UseShellExecute = False}
        info.EnvironmentVariables("UPDATEME_URL") = url
        program = Process.Start(info)
    End Sub

    ''' <summary>
    ''' Builds one list line in the form the updater parses: 32 hex digits, two spaces, then the
    ''' name. With that layout the name starts at character 34. File.WriteAllText writes UTF-8
    ''' without a byte order mark, so this hash matches the written file's hash.
    ''' </summary>
    Private Shared Function ListLine(ByVal content As String, ByVal name As String) As String
        Using md5 = System.Security.Cryptography.MD5.Create()
            Return BitConverter.ToString(md5.ComputeHash(Text.Encoding.UTF8.GetBytes(content))).Replace("-", "").ToLower() & "  " & name & vbLf
        End Using
    End Function

    <Fact>
    Public Sub UpdateReplacesStaleFileLeavesCurrentOneAndEnds()
        Dim source As String = NewFolder()
        Directory.CreateDirectory(Path.Combine(source, "Wdic"))
        File.WriteAllText(Path.Combine(source, "Wdic", "current.txt"), "current")
        File.WriteAllText(Path.Combine(source, "Wdic", "stale.txt"), "new")
        File.WriteAllText(Path.Combine(source, "Wdic.txt"), ListLine("current", "current.txt") & ListLine("new", "stale.txt"))
        ' current.txt already matches its list hash, while stale.txt differs from it, so only
        ' stale.txt should be fetched.
        File.WriteAllText(Path.Combine(sApp, "current.txt"), "current")
        File.WriteAllText(Path.Combine(sApp, "stale.txt"), "old")
        ' A fixed old timestamp shows whether current.txt was rewritten, because any copy over it
        ' would change its write time.
        Dim written As New DateTime(2000, 1, 1)
        File.SetLastWriteTime(Path.Combine(sApp, "current.txt"), written)

        StartProgram(New Uri(source).AbsoluteUri)

        Assert.True(program.WaitForExit(60000), "the program did not end after the update")
        Assert.Equal("new", File.ReadAllText(Path.Combine(sApp, "stale.txt")))
        Assert.Equal(written, File.GetLastWriteTime(Path.Combine(sApp, "current.txt")))
    End Sub

    <Fact>
    Public Sub FailedDownloadEndsTheProgramAndKeepsTheOldFile()
        Dim source As String = NewFolder()
        ' No Wdic folder exists under the source, so fetching stale.txt fails. The download goes
        ' to a temporary file first, so the old content should survive.
        File.WriteAllText(Path.Combine(source, "Wdic.txt"), ListLine("new", "stale.txt"))
        File.WriteAllText(Path.Combine(sApp, "stale.txt"), "old")

        StartProgram(New Uri(source).AbsoluteUri)

        Assert.True(program.WaitForExit(60000), "the program did not end after the failed update")
        Assert.Equal("old", File.ReadAllText(Path.Combine(sApp, "stale.txt")))
    End Sub

    <Fact>
    Public Sub CancelEndsTheProgramMidDownload()
        ' Binding port 0 lets the system pick a free port. The listener is stopped so that
        ' HttpListener can take the same port.
        Dim free As New Sockets.TcpListener(IPAddress.Loopback, 0)
        free.Start()
        Dim url As String = "http://127.0.0.1:" & CType(free.LocalEndpoint, IPEndPoint).Port & "/"
        free.Stop()
        Using listener As New HttpListener
            listener.Prefixes.Add(url)
            listener.Start()
            StartProgram(url)
            Dim request = listener.GetContextAsync()
            Assert.True(request.Wait(60000), "the list was not asked for")
            ' Disposing the writer closes the output stream, which ends the list response.
            Using writer As New StreamWriter(request.Result.Response.OutputStream)
                writer.Write(ListLine("held", "held.txt"))
            End Using
            ' The file request is accepted but never answered, so the download stays in progress
            ' while the Cancel button is clicked.
            request = listener.GetContextAsync()
            Assert.True(request.Wait(60000), "the file was not asked for")

            Dim cancel As String = ""
            ' Polls for up to about 20 seconds, 100 tries 200 ms apart, for a visible window
            ' titled exactly Cancel, whose id xdotool prints.
            For i As Integer = 1 To 100
                Dim search As Process = Process.Start(New ProcessStartInfo("xdotool", "search --onlyvisible --name ^Cancel$") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                cancel = search.StandardOutput.ReadToEnd().Trim()
                If cancel <> "" Then Exit For
                Threading.Thread.Sleep(200)
            Next
            Process.Start("xdotool", "mousemove --window " & cancel & " 20 10 click 1").WaitForExit()

            Assert.True(program.WaitForExit(10000), "the program did not end on Cancel")
            ' The file was never served, so it must not appear in the program's folder.
            Assert.False(File.Exists(Path.Combine(sApp, "held.txt")))
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A program still running would hold the folder, so it is killed before the recursive
        ' delete.
        If program IsNot Nothing AndAlso Not program.HasExited Then program.Kill()
        Directory.Delete(sApp, True)
    End Sub
End Class
