''' <summary>The rules of AvcLevelFile, beneath the command-line tool's jobs.</summary>
Public Class AvcLevelFileRuleTests
    ''' <summary>
    ''' This tracker keeps every reported line in memory, so the file under test needs no console
    ''' and no log file.
    ''' </summary>
    Private Class Lines
        Implements uFileTracker
        Public ReadOnly All As New List(Of String)

        ''' <summary>
        ''' One method serves info, warning and error reports alike. It formats each report into
        ''' All, so the kind of report is not kept.
        ''' </summary>
        Public Sub InfoLog(ByVal format As String, ByVal ParamArray args() As Object) Implements uFileTracker.InfoLog, uFileTracker.WarnLog, uFileTracker.ErrorLog
            All.Add(String.Format(format, args))
        End Sub

        Public Sub LogException(ByVal ex As Exception) Implements uFileTracker.LogException
            All.Add(ex.ToString())
        End Sub
    End Class

    ''' <summary>
    ''' Builds a video around the given stream bytes and opens it with the given entry limit. The
    ''' test fails if Open refuses the file. Scanning is left to the caller.
    ''' </summary>
    Private Shared Function Scanned(ByVal name As String, ByVal stream As Byte(), ByVal entries As Integer) As AvcLevelFile
        Dim file As New AvcLevelFile(New Lines())
        Assert.True(file.Open(TestFiles.Make(name, stream), 1000, entries))
        Return file
    End Function

    <Fact>
    Public Sub EveryPairIsFoundAndAChangeWritesTheProfilesFirstPair()
        For Each profile As AVCProfilesEnum In {AVCProfilesEnum.Baseline, AVCProfilesEnum.Main, AVCProfilesEnum.Extended, AVCProfilesEnum.High}
            Dim pairs As Byte()() = AvcProfileTable.GetProfileData(profile)
            For Each pair As Byte() In pairs
                ' Each stream is one lead byte, the pair and level 31. Every pair of every profile
                ' must therefore be detected as that profile at level 3.1.
                Dim file As AvcLevelFile = Scanned("rule" & profile.ToString() & pair(1) & ".mp4", {&H1, pair(0), pair(1), 31}, 1)
                Assert.True(file.Scan())
                Assert.Equal(profile, file.GetDetectedProfile())
                Assert.Equal(AVCLevelsEnum.H31, file.GetDetectedLevel())
                Assert.True(file.ChangeLevel(AVCLevelsEnum.H52, False))
                ' After the change to 5.2, the three bytes that follow the stream's first byte
                ' must be the profile's first pair and 52. This holds even when a different pair
                ' was found.
                Assert.Equal({pairs(0)(0), pairs(0)(1), CByte(52)}, IO.File.ReadAllBytes(file.GetExportPath().Replace("_patched", "")).Skip(TestFiles.Lead + 1).Take(3).ToArray())
            Next
        Next
    End Sub

    <Fact>
    Public Sub AZeroOrUndefinedLevelIsSkipped()
        ' The first candidate has level 0 and the second has 7, which names no level. Only the
        ' Main pair with 30 is counted.
        Dim file As AvcLevelFile = Scanned("skip.mp4", {&H67, &H42, &HE0, &H0, &H67, &H42, &HE0, &H7, &H27, &H4D, &H40, 30}, 10)
        Assert.True(file.Scan())
        Assert.Equal(1, file.GetEntryCount())
        Assert.Equal(AVCProfilesEnum.Main, file.GetDetectedProfile())
        Assert.Equal(AVCLevelsEnum.H30, file.GetDetectedLevel())
    End Sub

    <Fact>
    Public Sub TheScanStopsAtTheEntryLimitAndFailsOnTwoLevels()
        ' Three identical High entries are scanned with a limit of 2. The scan stops after two
        ' entries and still succeeds.
        Dim same As Byte() = {&H67, &H64, &H0, 31, &H67, &H64, &H0, 31, &H67, &H64, &H0, 31}
        Dim file As AvcLevelFile = Scanned("limit.mp4", same, 2)
        Assert.True(file.Scan())
        Assert.Equal(2, file.GetEntryCount())

        ' Two entries with levels 31 and 32 make the scan fail, and the failed scan keeps no
        ' entries.
        file = Scanned("conflict.mp4", {&H67, &H64, &H0, 31, &H67, &H64, &H0, 32}, 2)
        Assert.False(file.Scan())
        Assert.Equal(0, file.GetEntryCount())
    End Sub

    <Fact>
    Public Sub ASecondChangeKeepsTheOriginalBytesAndARestoreBringsBackTheirLevel()
        Dim file As AvcLevelFile = Scanned("twice.mp4", TestFiles.High40, 1)
        ' The side file is the video's path plus _patched, so removing that suffix gives the
        ' video's path.
        Dim video As String = file.GetExportPath().Replace("_patched", "")
        Dim original As Byte() = IO.File.ReadAllBytes(video)
        Assert.True(file.Scan())
        Assert.True(file.ChangeLevel(AVCLevelsEnum.H41, False))
        Assert.True(file.ChangeLevel(AVCLevelsEnum.H51, False))
        ' After two changes the side file still holds a single line: the bytes from before the
        ' first change. The restore can therefore give back the exact original file and level 4.0,
        ' and a later change still works.
        Assert.Equal({"0x65|0x640028"}, IO.File.ReadAllLines(file.GetExportPath()))
        Assert.True(file.RestoreFromExport(False))
        Assert.Equal(original, IO.File.ReadAllBytes(video))
        Assert.Equal(AVCLevelsEnum.H40, file.GetDetectedLevel())
        Assert.True(file.ChangeLevel(AVCLevelsEnum.H51, False))
    End Sub

    <Fact>
    Public Sub ASideFileWithABadLineLeavesTheVideoUntouched()
        Dim file As AvcLevelFile = Scanned("badside.mp4", {&H67, &H64, &H0, 31}, 1)
        Dim video As String = file.GetExportPath().Replace("_patched", "")
        Dim original As Byte() = IO.File.ReadAllBytes(video)
        ' The first line is well formed but the second has too few digits. The restore must fail
        ' without writing anything to the video, and the side file must stay.
        IO.File.WriteAllLines(file.GetExportPath(), {"0x65|0x640029", "0x66|0x64002"})
        Assert.False(file.RestoreFromExport(False))
        Assert.Equal(original, IO.File.ReadAllBytes(video))
        Assert.True(IO.File.Exists(file.GetExportPath()))
    End Sub
End Class
