''' <summary>The command-line tool, run under Mono as a user runs it, in a folder of its own.</summary>
Public Class CliJobTests
    ''' <summary>
    ''' The tool sits beside the test assembly and is run through mono.
    ''' </summary>
    Private Shared ReadOnly Tool As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GalroVia.H264LevelEditorCli.exe")
    ''' <summary>
    ''' Each test class instance gets a new random folder, so wildcards such as *.mp4 match only
    ''' that test's files.
    ''' </summary>
    Private ReadOnly folder As String = Directory.CreateDirectory(Path.Combine(TestFiles.Folder, Path.GetRandomFileName())).FullName

    Private Class Run
        Public ExitCode As Integer
        Public Output As String
        Public Errors As String
    End Class

    Private Function RunTool(ByVal args As String) As Run
        ' The folder is the working directory, so relative names and wildcards in args resolve
        ' there. The tool path is quoted in case it holds spaces.
        Dim info As New ProcessStartInfo("mono", """" & Tool & """ " & args) With {.WorkingDirectory = folder, .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using tool As Process = Process.Start(info)
            ' Standard error is read asynchronously while standard output is read to its end, so
            ' neither pipe can fill up and block the tool.
            Dim errors As Threading.Tasks.Task(Of String) = tool.StandardError.ReadToEndAsync()
            Dim output As String = tool.StandardOutput.ReadToEnd()
            tool.WaitForExit()
            Return New Run With {.ExitCode = tool.ExitCode, .Output = output, .Errors = errors.Result}
        End Using
    End Function

    Private Function Video(ByVal name As String, ByVal stream As Byte()) As String
        Dim file As String = Path.Combine(folder, name)
        ' The video is built under a random name and then copied into the folder under the wanted
        ' name.
        IO.File.Copy(TestFiles.Make(Path.GetRandomFileName(), stream), file)
        Return file
    End Function

    <Fact>
    Public Sub NoKeyOrAHelpKeyShowsTheUsageAndLevels()
        ' An empty argument list and -help both print the usage and all nineteen level names, and
        ' both end with exit code 0.
        For Each args As String In {"", "-help"}
            Dim result As Run = RunTool(args)
            Assert.Equal(0, result.ExitCode)
            Assert.Contains("-action change|restore -file <file spec> -level <level>", result.Output)
            Assert.Contains("Levels: 1.0|1.1|1.2|1.3|2.0|2.1|2.2|3.0|3.1|3.2|4.0|4.1|4.2|5.0|5.1|5.2|6.0|6.1|6.2", result.Output)
        Next
    End Sub

    <Fact>
    Public Sub ChangeKeepsTheOriginalBytesAndSetsTheLevelOfEveryMatchedFile()
        Dim files As String() = {Video("a.mp4", TestFiles.High40), Video("b.mp4", TestFiles.High40)}
        ' The wildcard matches both files. Each one gets level byte 41 and a side file holding one
        ' line of its original bytes.
        Dim result As Run = RunTool("-action change -file *.mp4 -level 4.1")
        Assert.Equal(0, result.ExitCode)
        Assert.Contains("2 files succesfully completed" & Environment.NewLine & "0 files had errors", result.Output)
        For Each file As String In files
            ' Lead plus 3 is the level byte, which follows the stream's first byte and the
            ' two-byte pair.
            Assert.Equal(41, IO.File.ReadAllBytes(file)(TestFiles.Lead + 3))
            Assert.Equal({"0x65|0x640028"}, IO.File.ReadAllLines(file & "_patched"))
        Next

        ' A second change starts from the bytes the side file kept.
        Assert.Equal(0, RunTool("-action change -file a.mp4 -level 5.1").ExitCode)
        Assert.Equal(51, IO.File.ReadAllBytes(files(0))(TestFiles.Lead + 3))
        Assert.Equal({"0x65|0x640028"}, IO.File.ReadAllLines(files(0) & "_patched"))

        Video("c.mp4", TestFiles.High40)
        ' Asking for the level the file already has counts as a failed file and gives exit code 1.
        result = RunTool("-action change -file c.mp4 -level 4.0")
        Assert.Equal(1, result.ExitCode)
        Assert.Contains("Level is already 4.0", result.Output)
        Assert.Contains("0 files succesfully completed" & Environment.NewLine & "1 files had errors", result.Output)

        ' A file with no level found is an error, and gets no side file.
        Video("d.mp4", {})
        Assert.Equal(1, RunTool("-action change -file d.mp4 -level 4.1").ExitCode)
        Assert.False(IO.File.Exists(Path.Combine(folder, "d.mp4_patched")))
    End Sub

    <Fact>
    Public Sub RestorePutsTheBytesBackAndDropsTheSideFile()
        Dim file As String = Video("a.mp4", TestFiles.High40)
        Dim original As Byte() = IO.File.ReadAllBytes(file)
        Assert.Equal(0, RunTool("-action change -file a.mp4 -level 3.1").ExitCode)
        ' Restore still needs -level; leaving out -level gives exit code 10, as the next test
        ' shows.
        Assert.Equal(0, RunTool("-action restore -file a.mp4 -level 3.1").ExitCode)
        Assert.Equal(original, IO.File.ReadAllBytes(file))
        Assert.False(IO.File.Exists(file & "_patched"))
        ' Once the side file is gone, a second restore ends with exit code 2.
        Assert.Equal(2, RunTool("-action restore -file a.mp4 -level 3.1").ExitCode)
    End Sub

    <Fact>
    Public Sub WrongCallsEndWithTheirExitCodes()
        Video("a.mp4", TestFiles.High40)
        ' Exit code 20 covers an unknown key, an unknown action, a level not in the list and a
        ' folder that does not exist. Code 10 covers a missing action, file or level. Code 30
        ' means no file matched, and that message goes to standard error.
        Assert.Equal(20, RunTool("-action change -file a.mp4 -level 4.1 -colour red").ExitCode)
        Assert.Equal(10, RunTool("-file a.mp4 -level 4.1").ExitCode)
        Assert.Equal(10, RunTool("-action change -level 4.1").ExitCode)
        Assert.Equal(10, RunTool("-action change -file a.mp4").ExitCode)
        Assert.Equal(20, RunTool("-action mend -file a.mp4 -level 4.1").ExitCode)
        Assert.Equal(20, RunTool("-action change -file a.mp4 -level 4.7").ExitCode)
        Assert.Equal(20, RunTool("-action change -file nowhere/a.mp4 -level 4.1").ExitCode)
        Dim result As Run = RunTool("-action change -file b*.mp4 -level 4.1")
        Assert.Equal(30, result.ExitCode)
        Assert.Contains("No files matched name b*.mp4", result.Errors)
    End Sub

    <Fact>
    Public Sub TheLogFileHoldsWhatTheConsoleShowed()
        Video("a.mp4", TestFiles.High40)
        ' The log file equals standard output alone only because this run reports no errors.
        ' Logger also keeps the lines it writes to the error stream.
        Dim result As Run = RunTool("-action change -file a.mp4 -level 4.2 -log run.log")
        Assert.Equal(0, result.ExitCode)
        Assert.Equal(result.Output, IO.File.ReadAllText(Path.Combine(folder, "run.log")))
    End Sub
End Class
