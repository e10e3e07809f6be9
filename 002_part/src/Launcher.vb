' Runs from the command line. It checks the switches, turns a file pattern into a list of files,
' then changes or restores the AVC level of each file through one AvcLevelFile editor. Settings
' parses the command line once, case-insensitively, when the module loads. Log collects output,
' and Main saves it after RunAction returns. RunAction checks the switches in a fixed order and
' returns the first failing ExitCode. DoChange and DoRestore then validate level, entries and scan
' size before opening any file, and go through the files one by one, counting failures without
' stopping.
Imports GalroVia.H264LevelEditor
Imports System.Text

Module Launcher
    Enum ActionEnum
        change
        restore
    End Enum

    ''' <summary>
    ''' Main returns these as the process exit code: 0 is success, 1 and 2 mean at least one file
    ''' failed, and 10 to 30 mean the run stopped before any file was opened.
    ''' </summary>
    Enum ExitCode
        None = 0
        ChangeErrors = 1
        RestoreErrors = 2
        MissingParms = 10
        BadParms = 20
        NoMatch = 30
    End Enum

    ''' <summary>
    ''' True makes the parser lowercase every key, so a key constant written with upper case letters
    ''' would never match.
    ''' </summary>
    Friend Settings As New CommandLineSettings(True)
    Friend Log As New Logger

    ' Keys as CommandLineSettings(True) stores them: lower case, with their prefix.
    Friend ReadOnly s_parmsHelpAbbrev As String() = {"-?", "-h", "-help", "/?"}
    Friend Const s_parmLogFile As String = "-log"
    Friend Const s_parmAction As String = "-action"
    Friend Const s_parmFileSpec As String = "-file"
    Friend Const s_parmLevel As String = "-level"
    Friend Const s_parmEntries As String = "-entries"
    Friend Const s_parmScanMB As String = "-scanmb"
    ''' <summary>
    ''' ExcludeKeys treats every parsed key missing from this list as unknown, so a new switch needs
    ''' its constant added here. Help switches are left out because RunAction returns before this
    ''' check when any of them is present.
    ''' </summary>
    Friend ReadOnly s_parmsKnown As String() = {s_parmLogFile, s_parmAction, s_parmFileSpec, s_parmLevel, s_parmEntries, s_parmScanMB}
    ' Defaults: entries to change (1 to 10) and megabytes to scan (1 to 100).
    Friend Const c_dfltEntries As String = "1"
    Friend Const c_dfltScanMB As String = "10"

    <STAThread>
    Public Function Main() As Integer
        ' The result is assigned before Log.Save, so the log is saved on every return path of
        ' RunAction unless it throws.
        Main = RunAction()
        Log.Save()
    End Function

    Public Function RunAction() As ExitCode
        ' With no switches or with any help switch, the banner and usage are printed and None is
        ' returned, even if other switches were given.
        If Settings.GetCount() = 0 OrElse _
           Settings.HasAnyKey(s_parmsHelpAbbrev) Then
            WriteBanner()
            LogSupportedLevels()

            Return ExitCode.None
        End If

        Dim logFile = Settings.GetValue(Of String)(s_parmLogFile, String.Empty, True)
        If Not String.IsNullOrEmpty(logFile) Then Log.SetLogFile(logFile)

        WriteBanner()

        'bad (unknown) parms
        Dim badParmList = Settings.ExcludeKeys(s_parmsKnown)
        ' Keys keep their prefix, so "-file x /level 4" stores "/level", which is not in
        ' s_parmsKnown and gives BadParms.
        If badParmList.Length > 0 Then
            LogError("Unknown command " & String.Join(", ", badParmList))
            LogSupportedLevels()

            Return ExitCode.BadParms
        End If

        'verify action
        Dim sa = Settings.GetValue(Of String)(s_parmAction, String.Empty, True)
        Dim action As ActionEnum
        If String.IsNullOrEmpty(sa) Then
            LogError("Missing required action")
            Return ExitCode.MissingParms
        Else
            Try
                ' Enum.Parse is case-sensitive here, so "Change" fails and lands in the Catch,
                ' which returns BadParms.
                action = [Enum].Parse(GetType(ActionEnum), sa)
            Catch ex As Exception
                LogError("Invalid action {0}", sa)
                LogSupportedLevels()

                Return ExitCode.BadParms
            End Try
        End If

        'verify filespec
        Dim fs = Settings.GetValue(Of String)(s_parmFileSpec, String.Empty, True)
        If String.IsNullOrEmpty(fs) Then
            LogError("Missing required filespec")
            Return ExitCode.MissingParms
        End If

        Dim p, fn As String
        ' For example "C:\clips\*.mp4" splits into "C:\clips" and "*.mp4". A bare "*.mp4" gives an
        ' empty directory, which is replaced by the current directory.
        p = IO.Path.GetDirectoryName(fs)
        fn = IO.Path.GetFileName(fs)

        If String.IsNullOrEmpty(p) Then
            'no directory part of file name, assume CWD
            p = Environment.CurrentDirectory
        ElseIf p.IndexOfAny(New Char() {"*"c, "?"c}) >= 0 Then
            ' Wildcards are allowed only in the file-name part; a * or ? in the directory part
            ' ends the run.
            LogError("Filespec cannot be relative", p)
            Return ExitCode.BadParms
        End If

        If Not IO.Directory.Exists(p) Then
            LogError("Invalid directory {0}", p)
            Return ExitCode.BadParms
        End If

        ' fn acts as a search pattern inside p only, without subdirectories.
        Dim files = IO.Directory.GetFiles(p, fn)
        If files.Length = 0 Then
            'nop, no files found
            LogError("No files matched name {0}", fs)
            Return ExitCode.NoMatch
        End If

        ' Any action other than change goes to DoRestore.
        Select Case action
            Case ActionEnum.change
                Return DoChange(files)

            Case Else
                Return DoRestore(files)
        End Select
    End Function

    ''' <summary>
    ''' Validates every switch before opening any file. For each file it then calls Open, restores
    ''' an existing export, calls Scan and finally ChangeLevel, so Scan runs on the restored file.
    ''' The first step that returns False counts one error and skips the rest of that file.
    ''' </summary>
    Private Function DoChange(files As String()) As ExitCode
        'verify level
        Dim value = Settings.GetValue(Of String)(s_parmLevel, String.Empty, True)
        If String.IsNullOrEmpty(value) Then
            LogError("Missing required current level")
            Return ExitCode.MissingParms
        End If

        Dim level As AVCLevelsEnum
        Try
            ' Dots are removed and "H" is prefixed to form the enum name, so "4.1" and "41" both
            ' become "H41".
            level = [Enum].Parse(GetType(AVCLevelsEnum), "H" & value.Replace(".", String.Empty))
        Catch ex As Exception
            LogError("Invalid current level {0}", value)
            LogSupportedLevels()

            Return ExitCode.BadParms
        End Try

        'verify entries
        value = Settings.GetValue(Of String)(s_parmEntries, c_dfltEntries, True)
        Dim entries As Integer
        ' The entries must be a whole number from 1 to 10.
        If Not Integer.TryParse(value, entries) OrElse _
           entries < 1 OrElse entries > 10 Then
            LogError("Invalid default AVC level {0}", value)

            Return ExitCode.BadParms
        End If

        'verify scan size
        value = Settings.GetValue(Of String)(s_parmScanMB, c_dfltScanMB, True)
        Dim scanSize As Integer
        If Not Integer.TryParse(value, scanSize) OrElse _
           scanSize < 1 OrElse scanSize > 100 Then
            LogError("Invalid monitor resolution {0}", value)

            Return ExitCode.BadParms
        End If
        ' Converts megabytes to bytes: the default 10 gives 10 × 1,048,576 = 10,485,760. The
        ' ceiling of 100 gives 104,857,600, well inside Integer range.
        scanSize *= 1024 * 1024

        'create editor
        Dim editor As New AvcLevelFile(Log)
        Log.LogOutput("Scanning {0} matched files", files.Length)

        Dim f As String
        Dim errors As Integer
        ' One editor serves all files; each pass starts with Open on the next file.
        For Each f In files
            Log.LogOutput("")
            Log.LogOutput("*** Licensing {0}", f)
            If Not editor.Open(f, scanSize, entries) Then
                errors += 1
                Continue For
            End If

            ' A failed restore skips Scan and ChangeLevel for this file.
            If editor.ExportExists() Then
                Log.LogWarning("")

                If Not editor.RestoreFromExport(False) Then
                    errors += 1
                    Continue For
                End If
            End If

            'scan file
            If Not editor.Scan() Then
                errors += 1
                Continue For
            End If

            If Not editor.ChangeLevel(level, False) Then
                errors += 1
                Continue For
            End If
        Next

        Log.LogOutput("")
        Log.LogOutput("")
        ' Each failure ends that file's pass, so errors counts at most one per file: 5 files with
        ' 2 failures report 3 completed.
        Log.LogOutput("{0} files succesfully completed", files.Length - errors)
        Log.LogOutput("{0} files had errors", errors)
        Log.LogOutput("{0} total errors", errors)

        ' One failed file is enough for ChangeErrors, even if the others succeeded.
        If errors > 0 Then
            Return ExitCode.ChangeErrors
        End If

        Return ExitCode.None
    End Function

    ''' <summary>
    ''' Checks the same three switches as DoChange, so -level and valid -entries and -scanmb values
    ''' are needed for restore too.
    ''' </summary>
    Private Function DoRestore(files As String()) As ExitCode
        'verify level
        Dim value = Settings.GetValue(Of String)(s_parmLevel, String.Empty, True)
        If String.IsNullOrEmpty(value) Then
            LogError("Missing required current level")
            Return ExitCode.MissingParms
        End If

        Dim level As AVCLevelsEnum
        Try
            level = [Enum].Parse(GetType(AVCLevelsEnum), "H" & value.Replace(".", String.Empty))
        Catch ex As Exception
            LogError("Invalid current level {0}", value)
            LogSupportedLevels()

            Return ExitCode.BadParms
        End Try

        'verify entries
        value = Settings.GetValue(Of String)(s_parmEntries, c_dfltEntries, True)
        Dim entries As Integer
        If Not Integer.TryParse(value, entries) OrElse _
           entries < 1 OrElse entries > 10 Then
            LogError("Invalid default AVC level {0}", value)

            Return ExitCode.BadParms
        End If

        'verify scan size
        value = Settings.GetValue(Of String)(s_parmScanMB, c_dfltScanMB, True)
        Dim scanSize As Integer
        If Not Integer.TryParse(value, scanSize) OrElse _
           scanSize < 1 OrElse scanSize > 100 Then
            LogError("Invalid monitor resolution {0}", value)

            Return ExitCode.BadParms
        End If
        scanSize *= 1024 * 1024

        Dim editor As New AvcLevelFile(Log)
        Log.LogOutput("Scanning {0} matched files", files.Length)

        Dim f As String
        Dim errors As Integer
        For Each f In files
            Log.LogOutput("")
            Log.LogOutput("*** De-licensing {0}", f)

            If Not editor.Open(f, scanSize, entries) Then
                errors += 1
                Continue For
            End If

            ' Only files with an existing export are restored. A file without one counts as one
            ' error, and there is no other step after it, so the summary arithmetic still holds.
            If editor.ExportExists() Then
                If Not editor.RestoreFromExport(False) Then
                    errors += 1
                    Continue For
                End If
            Else
                Log.LogError("No de-licensing required")
                errors += 1
            End If
        Next

        Log.LogOutput("")
        Log.LogOutput("")
        Log.LogOutput("{0} files succesfully completed", files.Length - errors)
        Log.LogOutput("{0} files had errors", errors)
        Log.LogOutput("{0} total errors", errors)


        ' Includes files that had no export to restore.
        If errors > 0 Then
            Return ExitCode.RestoreErrors
        End If

        Return ExitCode.None
    End Function

    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Sub WriteBanner()
        ' The resource format string receives the version as major.minor.build, from ToString(3),
        ' and two line breaks as arguments.
        LogInfo(ResourceStrings.GetBannerTitle(), _
                My.Application.Info.Version.ToString(3), _
                vbNewLine, _
                vbNewLine)
        LogInfo(String.Empty)
    End Sub

    Public Sub LogSupportedLevels()
        Dim sb As New StringBuilder
        ' GetValues returns the members in value order. Each member except Unknown is formatted by
        ' FormatLevel and followed by "|".
        For Each level As AVCLevelsEnum In [Enum].GetValues(GetType(AVCLevelsEnum))
            If level = AVCLevelsEnum.Unknown Then Continue For

            sb.Append(AvcProfileData.FormatLevel(level)).Append("|"c)
        Next

        ' Drops the trailing "|". This needs at least one level besides Unknown, since setting
        ' Length to -1 throws.
        sb.Length -= 1

        ' The usage format receives two line breaks and the level list, which is formatted through
        ' the StringBuilder's text.
        LogInfo(ResourceStrings.GetUsage(), _
                vbNewLine, _
                vbNewLine, _
                sb)
    End Sub

    ''' <summary>
    ''' Passes msg and the same argument array on to Log, so the placeholders bind to the caller's
    ''' arguments.
    ''' </summary>
    Public Sub LogInfo(msg As String, ParamArray fmtArgs As Object())
        Log.LogOutput(msg, fmtArgs)
    End Sub

    Public Sub LogError(msg As String, ParamArray fmtArgs As Object())
        Log.LogError(msg, fmtArgs)
    End Sub

End Module
