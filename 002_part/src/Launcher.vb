Imports GalroVia.H264LevelEditor
Imports System.Text

Module Launcher
    Enum ActionEnum
        change
        restore
    End Enum

    Enum ExitCode
        None = 0
        ChangeErrors = 1
        RestoreErrors = 2
        MissingParms = 10
        BadParms = 20
        NoMatch = 30
    End Enum

    Friend Settings As New CommandLineSettings(True)
    Friend Log As New Logger

    ' Keys as CommandLineSettings(True) stores them: lower case, with their prefix.
    Friend ReadOnly s_parmsHelpAbbrev As String() = {"-?", "-h", "-help", "/?"}
    Friend Const s_parmLogFile As String = "-log"
    Friend Const s_parmAction As String = "-action"
    Friend Const s_parmFileSpec As String = "-file"
    Friend Const s_parmCurrent As String = "-level"
    Friend Const s_parmDefault As String = "-entries"
    Friend Const s_parmResolution As String = "-scanmb"
    Friend ReadOnly s_parmsHeader As String() = {s_parmLogFile, s_parmAction, s_parmFileSpec, s_parmCurrent, s_parmDefault, s_parmResolution}
    ' Defaults: entries to change (1 to 10) and megabytes to scan (1 to 100).
    Friend Const c_dfltLevel As String = "1"
    Friend Const c_dfltResln As String = "10"

    <STAThread>
    Public Function Main() As Integer
        ' Log.Save runs on every exit path because RunAction returns instead of ending the
        ' process, and the ExitCode value becomes the process exit code.
        Main = RunAction()
        Log.Save()
    End Function

    Public Function RunAction() As ExitCode
        ' With no keyed arguments, or any help key, the tool prints usage and levels and exits
        ' with code 0 without checking anything else.
        If Settings.GetCount() = 0 OrElse _
           Settings.HasAnyKey(s_parmsHelpAbbrev) Then
            WriteBanner()
            LogSupportedLevels()

            Return ExitCode.None
        End If

        ' The log configuration is applied before the banner so the banner is written under it.
        Dim lc = Settings.GetValue(Of String)(s_parmLogFile, String.Empty, True)
        If Not String.IsNullOrEmpty(lc) Then Log.SetActiveConfig(lc)

        WriteBanner()

        'bad (unknown) parms
        Dim badParmList = Settings.ExcludeKeys(s_parmsHeader)
        If badParmList.Length > 0 Then
            LogError("Unknown command " & String.Join(", ", badParmList))
            LogSupportedLevels()

            Return ExitCode.BadParms
        End If

        'verify action
        Dim sa = Settings.GetValue(Of String)(s_parmAction, String.Empty, True)
        Dim a As ActionEnum
        If String.IsNullOrEmpty(sa) Then
            LogError("Missing required action")
            Return ExitCode.MissingParms
        Else
            Try
                ' Parsing is case-sensitive against the ActionEnum member names.
                a = [Enum].Parse(GetType(ActionEnum), sa)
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
        p = IO.Path.GetDirectoryName(fs)
        fn = IO.Path.GetFileName(fs)

        If String.IsNullOrEmpty(p) Then
            'no directory part of file name, assume CWD
            p = Environment.CurrentDirectory
        ElseIf p.IndexOfAny(New Char() {"*"c, "?"c}) >= 0 Then
            LogError("Filespec cannot be relative", p)
            Return ExitCode.BadParms
        End If

        If Not IO.Directory.Exists(p) Then
            LogError("Invalid directory {0}", p)
            Return ExitCode.BadParms
        End If

        ' A file name without wildcards matches just that one file.
        Dim l = IO.Directory.GetFiles(p, fn)
        If l.Length = 0 Then
            'nop, no files found
            LogError("No files matched name {0}", fs)
            Return ExitCode.NoMatch
        End If

        Select Case a
            Case ActionEnum.change
                Return DoChange(l)

            ' Every action other than change goes to restore.
            Case Else
                Return DoRestore(l)
        End Select
    End Function

    Private Function DoChange(files As String()) As ExitCode
        'verify current level
        Dim slv = Settings.GetValue(Of String)(s_parmCurrent, String.Empty, True)
        If String.IsNullOrEmpty(slv) Then
            LogError("Missing required current level")
            Return ExitCode.MissingParms
        End If

        Dim clv As AVCLevelsEnum
        Try
            ' The level is matched by enum name, for example "4.1" becomes "H41".
            Dim bv As Byte = [Enum].Parse(GetType(AVCLevelsEnum), "H" & slv.Replace(".", String.Empty))
            clv = CType(bv, AVCLevelsEnum)
        Catch ex As Exception
            LogError("Invalid current level {0}", slv)
            LogSupportedLevels()

            Return ExitCode.BadParms
        End Try

        'verify default level
        slv = Settings.GetValue(Of String)(s_parmDefault, c_dfltLevel, True)
        Dim lv As Integer
        ' The default level must be a whole number from 1 to 10.
        If Not Integer.TryParse(slv, lv) OrElse _
           lv < 1 OrElse lv > 10 Then
            LogError("Invalid default AVC level {0}", slv)

            Return ExitCode.BadParms
        End If

        'verify display resolution
        slv = Settings.GetValue(Of String)(s_parmResolution, c_dfltResln, True)
        Dim mbps As Integer
        If Not Integer.TryParse(slv, mbps) OrElse _
           mbps < 1 OrElse mbps > 100 Then
            LogError("Invalid monitor resolution {0}", slv)

            Return ExitCode.BadParms
        End If
        ' The value is in megabytes, for example 2 becomes 2,097,152; the upper limit of 100 gives
        ' 104,857,600, which fits in an Integer.
        mbps *= 1024 * 1024

        'create editor
        Dim editor As New AvcLevelFile(Log)
        Log.LogOutput("Scanning {0} matched files", files.Length)

        Dim f As String
        Dim errors As Integer
        For Each f In files
            Log.LogOutput("")
            Log.LogOutput("*** Licensing {0}", f)
            ' A failing file is counted and skipped, and the loop always goes on to the next file.
            If Not editor.Open(f, mbps, lv) Then
                errors += 1
                Continue For
            End If

            ' A file that already has a dump is restored from it before the scan; if the restore
            ' fails, the file is skipped.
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

            If Not editor.ChangeLevel(clv, False) Then
                errors += 1
                Continue For
            End If
        Next

        Log.LogOutput("")
        Log.LogOutput("")
        Log.LogOutput("{0} files succesfully completed", files.Length - errors)
        Log.LogOutput("{0} files had errors", errors)
        Log.LogOutput("{0} total errors", errors)

        ' Any failed file makes the whole run return ChangeErrors.
        If errors > 0 Then
            Return ExitCode.ChangeErrors
        End If

        Return ExitCode.None
    End Function

    Private Function DoRestore(files As String()) As ExitCode
        'verify current level
        Dim slv = Settings.GetValue(Of String)(s_parmCurrent, String.Empty, True)
        If String.IsNullOrEmpty(slv) Then
            LogError("Missing required current level")
            Return ExitCode.MissingParms
        End If

        Dim clv As AVCLevelsEnum
        Try
            Dim bv As Byte = [Enum].Parse(GetType(AVCLevelsEnum), "H" & slv.Replace(".", String.Empty))
            clv = CType(bv, AVCLevelsEnum)
        Catch ex As Exception
            LogError("Invalid current level {0}", slv)
            LogSupportedLevels()

            Return ExitCode.BadParms
        End Try

        'verify default level
        slv = Settings.GetValue(Of String)(s_parmDefault, c_dfltLevel, True)
        Dim lv As Integer
        If Not Integer.TryParse(slv, lv) OrElse _
           lv < 1 OrElse lv > 10 Then
            LogError("Invalid default AVC level {0}", slv)

            Return ExitCode.BadParms
        End If

        'verify display resolution
        slv = Settings.GetValue(Of String)(s_parmResolution, c_dfltResln, True)
        Dim mbps As Integer
        If Not Integer.TryParse(slv, mbps) OrElse _
           mbps < 1 OrElse mbps > 100 Then
            LogError("Invalid monitor resolution {0}", slv)

            Return ExitCode.BadParms
        End If
        mbps *= 1024 * 1024

        Dim editor As New AvcLevelFile(Log)
        Log.LogOutput("Scanning {0} matched files", files.Length)

        Dim f As String
        Dim errors As Integer
        For Each f In files
            Log.LogOutput("")
            Log.LogOutput("*** De-licensing {0}", f)

            If Not editor.Open(f, mbps, lv) Then
                errors += 1
                Continue For
            End If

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


        If errors > 0 Then
            Return ExitCode.RestoreErrors
        End If

        Return ExitCode.None
    End Function

    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
    Public Sub WriteBanner()
        LogInfo(ResourceStrings.GetBannerTitle(), _
                My.Application.Info.Version.ToString(3), _
                vbNewLine, _
                vbNewLine)
        LogInfo(String.Empty)
    End Sub

    Public Sub LogSupportedLevels()
        Dim sb As New StringBuilder
        ' The enum values must fit in a Byte for this loop.
        For Each lv As Byte In [Enum].GetValues(GetType(AVCLevelsEnum))
            Dim l As GalroVia.H264LevelEditor.AVCLevelsEnum = lv
            If l = GalroVia.H264LevelEditor.AVCLevelsEnum.Unknown Then Continue For

            sb.Append(AvcProfileData.FormatLevel(l)).Append("|"c)
        Next

        ' This drops the trailing "|". It needs at least one level besides Unknown, or the length
        ' would go below zero.
        sb.Length -= 1

        LogInfo(ResourceStrings.GetLevelListTitle(), _
                vbNewLine, _
                vbNewLine, _
                sb)
    End Sub

    Public Sub LogInfo(msg As String, ParamArray fmtArgs As Object())
        Log.LogOutput(msg, fmtArgs)
    End Sub

    Public Sub LogError(msg As String, ParamArray fmtArgs As Object())
        Log.LogError(msg, fmtArgs)
    End Sub

End Module
