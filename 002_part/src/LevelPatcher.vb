' Locates H.264 sequence parameter set headers near the start of a video file, records the three
' bytes after each header, and rewrites the level byte in all of them, keeping a text dump of the
' original bytes so they can be written back. Open must succeed before Scan, and Scan must find
' headers before ApplyLevel will patch anything, because ApplyLevel works only from the offsets
' Scan collected into _patches. ApplyLevel writes the dump beside the file before patching, and
' RestoreFromDump writes the dumped bytes back to the same offsets and then deletes the dump.
' Open, Scan, ApplyLevel and RestoreFromDump report failures through the reporter and return False
' instead of throwing.
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Threading
Imports GalroVia.H264LevelEditor

Friend NotInheritable Class LevelPatcher
    Private _filePath As String
    Private _dumpPath As String
    Private _scanLength As Long
    Private _maxPatches As Integer
    Private _profile As AVCProfilesEnum
    Private _level As AVCLevelsEnum
    ''' <summary>
    ''' Maps the file offset just past a header byte to the three bytes read there during Scan.
    ''' ApplyLevel writes to clones, so these values stay as scanned and each later dump still holds
    ''' the scanned bytes.
    ''' </summary>
    Private _patches As Dictionary(Of Long, Byte())
    Private _reporter As Reporter

    ''' <summary>
    ''' _scanLength and _maxPatches stay zero until Open sets them, and _filePath stays empty, so
    ''' Scan before Open fails when it opens the stream.
    ''' </summary>
    Public Sub New(ByVal reporter As Reporter)
        _filePath = String.Empty
        _dumpPath = String.Empty
        _profile = AVCProfilesEnum.Unknown
        _level = AVCLevelsEnum.Unknown
        _patches = New Dictionary(Of Long, Byte())()
        _reporter = reporter
    End Sub

    ''' <summary>
    ''' Initializes the editor.
    ''' </summary>
    ''' <param name="filePath">A file path</param>
    ''' <param name="scanLength">Number of bytes to look at</param>
    ''' <param name="maxPatches">Maximum number of headers to collect</param>
    ''' <returns>If call is successful return true</returns>
    Public Function Open(ByVal filePath As String, ByVal scanLength As Long, ByVal maxPatches As Integer) As Boolean
        ' Detection results and both paths are reset first, so a failed Open leaves no profile,
        ' level, patches or paths from an earlier file.
        Try
            Clear()
            Me._scanLength = scanLength
            Me._maxPatches = maxPatches
            Me._filePath = String.Empty
            Me._dumpPath = String.Empty
            If String.IsNullOrEmpty(filePath) Then
                Me._reporter.ErrorLog(LookupStrings.ci(79504656))
                Return False
            End If
            If Not File.Exists(filePath) Then
                Me._reporter.ErrorLog(LookupStrings.ci(79504702), filePath)
                Return False
            End If
            Me._filePath = filePath
            ' The dump lives next to the edited file, its name being the file path plus a fixed
            ' suffix.
            Me._dumpPath = filePath & LookupStrings.ci(79504721)
            Return True
        Catch ex As Exception
            Me._reporter.LogException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Try detect the AVC profile and level used in the stream.
    ''' </summary>
    ''' <returns>true if method has been successfully executed</returns>
    Public Function Scan() As Boolean
        ' Each scan starts from an empty result, so calling it twice does not mix headers from two
        ' runs.
        Clear()
        Me._reporter.InfoLog(LookupStrings.ci(79504704), Me._scanLength, Me._maxPatches)
        Try
            Dim conflict As Boolean = False
            Using stream As New FileStream(Me._filePath, FileMode.Open, FileAccess.Read, FileShare.Read)
                ' Only the first _scanLength bytes are examined, or the whole file if it is
                ' shorter; Read may return fewer bytes, so count is replaced by what was actually
                ' read.
                Dim count As Integer = CInt(Math.Min(Me._scanLength, stream.Length))
                Dim buffer As Byte() = New Byte(count - 1) {}
                stream.Seek(0, SeekOrigin.Begin)
                count = stream.Read(buffer, 0, count)
                ' The loop stops four bytes before the end so that i + 3 always lies inside the
                ' bytes read; with count = 100, i runs 0 to 96 and reads up to index 99.
                For i As Integer = 0 To count - 1 - 3
                    If Array.IndexOf(AvcProfileData.SpsNalHeader, buffer(i)) >= 0 Then
                        For Each profile As AVCProfilesEnum In [Enum].GetValues(GetType(AVCProfilesEnum))
                            If profile <> AVCProfilesEnum.Unknown Then
                                For Each header As Byte() In AvcProfileData.GetConstraintSets(profile)
                                    If buffer(i + 1) = header(0) AndAlso buffer(i + 2) = header(1) Then
                                        ' A match needs the two bytes after the header byte to
                                        ' equal one pair from GetConstraintSets; when several
                                        ' profiles match, the last one checked is kept.
                                        Me._profile = profile
                                        ' Only a nonzero byte that is a defined level counts. The
                                        ' first such level is adopted, and any later different
                                        ' level marks a conflict.
                                        If buffer(i + 3) <> 0 AndAlso [Enum].IsDefined(GetType(AVCLevelsEnum), buffer(i + 3)) Then
                                            If Me._level = AVCLevelsEnum.Unknown Then
                                                Me._level = CType(buffer(i + 3), AVCLevelsEnum)
                                            ElseIf Me._level <> buffer(i + 3) Then
                                                conflict = True
                                            End If
                                            Me._reporter.InfoLog(LookupStrings.ci(79504821), i + 3, AvcProfileData.FormatLevel(CType(buffer(i + 3), AVCLevelsEnum)), profile.ToString())
                                            ' The key is i + 1, so the stored bytes are those at i
                                            ' + 1, i + 2 and i + 3.
                                            Me._patches.Add(i + 1, Extract(buffer, i + 1, 3))
                                            If Me._patches.Count >= Me._maxPatches Then
                                                Exit For
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        Next
                    End If
                    ' This check after each byte position is what ends the scan once enough
                    ' headers are stored; the inner Exit For leaves only the constraint-set loop.
                    ' The scan also ends early if the thread has an abort request.
                    If Me._patches.Count >= Me._maxPatches OrElse Thread.CurrentThread.ThreadState = Threading.ThreadState.AbortRequested Then
                        Exit For
                    End If
                Next
                stream.Close()
                Me._reporter.InfoLog(LookupStrings.ci(79504847))
                ' Headers disagreeing on the level make the result unusable, so everything found
                ' is discarded and Scan returns False.
                If conflict Then
                    Me._reporter.ErrorLog(LookupStrings.ci(79504870))
                    Clear()
                    Return False
                End If
            End Using
            ' Finding no header is logged but Scan still returns True; ApplyLevel then refuses to
            ' run because _patches is empty.
            If Me._patches.Count = 0 Then
                Me._reporter.ErrorLog(LookupStrings.ci(79504477))
                Me._reporter.ErrorLog(LookupStrings.ci(79504511))
            End If
            Return True
        Catch ex As Exception
            Me._reporter.LogException(ex)
            Return False
        End Try
    End Function

    Private Sub Clear()
        Me._profile = AVCProfilesEnum.Unknown
        Me._level = AVCLevelsEnum.Unknown
        Me._patches.Clear()
    End Sub

    Public Function GetDetectedLevel() As AVCLevelsEnum
        Return Me._level
    End Function

    Public Function GetDetectedProfile() As AVCProfilesEnum
        Return Me._profile
    End Function

    Public Function GetPatchCount() As Integer
        Return Me._patches.Count
    End Function

    ''' <summary>
    ''' Path of the dump file
    ''' </summary>
    Public Function GetDumpPath() As String
        Return Me._dumpPath
    End Function

    ''' <summary>
    ''' Checks whether the dump file exists
    ''' </summary>
    Public Function DumpExists() As Boolean
        Return File.Exists(Me._dumpPath)
    End Function

    ''' <summary>
    ''' Overwrites any earlier dump, one line per patch holding its offset and scanned bytes, both
    ''' formatted with the same format string.
    ''' </summary>
    Private Function WriteDump() As Boolean
        Using writer As New StreamWriter(Me._dumpPath, False)
            For Each entry As KeyValuePair(Of Long, Byte()) In Me._patches
                writer.WriteLine(LookupStrings.ci(79504524), entry.Key.ToString(LookupStrings.ci(79504574)), BytesToHex(entry.Value))
            Next
        End Using
        Me._reporter.InfoLog(LookupStrings.ci(79504551), Me._dumpPath)
        Return True
    End Function

    ''' <summary>
    ''' Saves a dump and writes the given level into the file
    ''' </summary>
    ''' <param name="level">Level to write</param>
    ''' <returns>If return true success false failure</returns>
    Public Function ApplyLevel(ByVal level As AVCLevelsEnum) As Boolean
        Try
            If String.IsNullOrEmpty(Me._filePath) Then
                Me._reporter.ErrorLog(LookupStrings.ci(79504582))
                Return False
            End If
            If Not File.Exists(Me._filePath) Then
                Me._reporter.ErrorLog(LookupStrings.ci(79504702), Me._filePath)
                Return False
            End If
            If level = AVCLevelsEnum.Unknown Then
                Me._reporter.ErrorLog(LookupStrings.ci(79504614))
                Return False
            End If
            ' Writing the level the file already carries is refused as a no-op with a warning.
            If Me._level = level Then
                Me._reporter.WarnLog(LookupStrings.ci(79505156))
                Return False
            End If
            ' With no header found, nothing would be patched and an empty dump would be written.
            If Me._patches.Count = 0 Then
                Me._reporter.ErrorLog(LookupStrings.ci(79504477))
                Return False
            End If
            ' The file must be writable before the dump is made, so a declined prompt leaves both
            ' the file and any existing dump untouched.
            If Not ClearReadOnly() Then
                Return False
            End If
            ' The dump is written from the patches, which keep the original bytes: the new bytes go
            ' to copies.
            If Not WriteDump() Then
                Me._reporter.InfoLog(LookupStrings.ci(79505246))
                Return False
            End If
            ' Each patch becomes the first constraint pair of the detected profile followed by the
            ' new level; a patch [a, b, c] at offset 5 is written back as [set(0)(0), set(0)(1),
            ' level] at offset 5.
            Dim patched As New Dictionary(Of Long, Byte())()
            For Each entry As KeyValuePair(Of Long, Byte()) In Me._patches
                Dim patch As Byte() = CType(entry.Value.Clone(), Byte())
                patched.Add(entry.Key, patch)
                Array.Copy(AvcProfileData.GetConstraintSets(Me._profile)(0), 0, patch, 0, 2)
                patch(2) = CByte(level)
            Next
            Using fileStream As New FileStream(Me._filePath, FileMode.Open, FileAccess.Write, FileShare.None)
                For Each current As KeyValuePair(Of Long, Byte()) In patched
                    fileStream.Position = current.Key
                    fileStream.Write(current.Value, 0, current.Value.Length)
                Next
                fileStream.Close()
                ' The detected level is updated only after every patch has been written, so a
                ' failing write leaves it unchanged.
                Me._level = level
            End Using
            Me._reporter.InfoLog(LookupStrings.ci(79505248), AvcProfileData.FormatLevel(level))
            Return True
        Catch ex As Exception
            Me._reporter.LogException(ex)
            Return False
        End Try
    End Function

    Public Function RestoreFromDump() As Boolean
        Try
            If Not DumpExists() Then
                Me._reporter.ErrorLog(LookupStrings.ci(79505288))
                Return False
            End If
            If Not ClearReadOnly() Then
                Me._reporter.ErrorLog(LookupStrings.ci(79505372))
                Return False
            End If
            Dim patches As New Dictionary(Of Long, Byte())()
            ' The whole dump is parsed and checked before the file is opened for writing, so a bad
            ' line aborts the restore without changing the file.
            Using streamReader As New StreamReader(Me._dumpPath)
                While Not streamReader.EndOfStream
                    Dim line As String = streamReader.ReadLine()
                    Dim parts As String() = line.Split("|"c)
                    ' A valid line has exactly two fields split by a vertical bar, each starting
                    ' with the same prefix, which is removed after lowercasing.
                    If parts.Length <> 2 OrElse Not parts(0).StartsWith(LookupStrings.ci(79505402)) OrElse Not parts(1).StartsWith(LookupStrings.ci(79505402)) Then
                        ReportInvalidLine(line)
                        Return False
                    End If
                    parts(0) = parts(0).ToLower().Replace(LookupStrings.ci(79505402), String.Empty)
                    parts(1) = parts(1).ToLower().Replace(LookupStrings.ci(79505402), String.Empty)
                    Dim bytes As Byte() = HexToBytes(parts(1))
                    Dim offset As Long
                    ' An odd-length or non-hex byte field fails here or throws in Convert.ToByte;
                    ' a repeated offset makes patches.Add throw. Every such failure returns False.
                    If Not Long.TryParse(parts(0), NumberStyles.HexNumber, Nothing, offset) OrElse bytes Is Nothing Then
                        ReportInvalidLine(line)
                        Return False
                    End If
                    patches.Add(offset, bytes)
                End While
            End Using
            Using fileStream As New FileStream(Me._filePath, FileMode.Open, FileAccess.Write, FileShare.None)
                For Each current As KeyValuePair(Of Long, Byte()) In patches
                    fileStream.Position = current.Key
                    fileStream.Write(current.Value, 0, current.Value.Length)
                Next
                fileStream.Close()
            End Using
            ' Patches at the restored offsets take the restored bytes, and the detected level their
            ' level.
            For Each current As KeyValuePair(Of Long, Byte()) In patches
                ' Only offsets already found by Scan and three-byte entries update the in-memory
                ' state; the level comes from the third byte of the last such entry.
                If Me._patches.ContainsKey(current.Key) AndAlso current.Value.Length = 3 Then
                    Me._patches(current.Key) = current.Value
                    Me._level = CType(current.Value(2), AVCLevelsEnum)
                End If
            Next
            Me._reporter.InfoLog(LookupStrings.ci(79505379))
            ' The dump is removed once its bytes are written back, so DumpExists is False
            ' afterwards and a second restore is refused.
            File.Delete(Me._dumpPath)
            Me._reporter.InfoLog(LookupStrings.ci(79504909))
            Return True
        Catch ex As Exception
            Me._reporter.LogException(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Asks the user for each pass while the read-only flag is set. The attributes are read again
    ''' after clearing, so the prompt repeats if the flag stays, and answering No returns False.
    ''' </summary>
    Public Function ClearReadOnly() As Boolean
        Dim attributes As FileAttributes = File.GetAttributes(Me._filePath)
        While (attributes And FileAttributes.[ReadOnly]) = FileAttributes.[ReadOnly]
            If MsgBox(ResourceStrings.GetReadOnlyQuestion(), CType(MsgBoxStyle.YesNo + MsgBoxStyle.Question, MsgBoxStyle), Nothing) = MsgBoxResult.Yes Then
                File.SetAttributes(Me._filePath, attributes And Not FileAttributes.[ReadOnly])
                attributes = File.GetAttributes(Me._filePath)
            Else
                Return False
            End If
        End While
        Return True
    End Function

    Private Sub ReportInvalidLine(ByVal line As String)
        Me._reporter.ErrorLog(LookupStrings.ci(79504935), LookupStrings.ci(79505032), line)
    End Sub

    ''' <summary>
    ''' Copies count bytes starting at offset into a new array, throwing if the range runs past the
    ''' end of source.
    ''' </summary>
    Private Function Extract(ByVal source As Byte(), ByVal offset As Integer, ByVal count As Integer) As Byte()
        If offset + count > source.Length Then
            Throw New ArgumentException(LookupStrings.ci(79505073))
        End If
        Dim result As Byte() = New Byte(count - 1) {}
        Array.Copy(source, offset, result, 0, count)
        Return result
    End Function

    ''' <summary>
    ''' Two characters make one byte, so "0a1b" gives {&amp;H0A, &amp;H1B}. An odd length gives
    ''' Nothing, and an empty string gives an empty array.
    ''' </summary>
    Private Function HexToBytes(ByVal hex As String) As Byte()
        Dim length As Integer = hex.Length
        If length Mod 2 <> 0 Then
            Return Nothing
        End If
        Dim result As Byte() = New Byte(length \ 2 - 1) {}
        For i As Integer = 0 To length - 1 Step 2
            result(i \ 2) = Convert.ToByte(hex.Substring(i, 2), 16)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Appends each byte formatted with the same format string WriteDump uses for offsets, so
    ''' RestoreFromDump can parse it back with HexToBytes.
    ''' </summary>
    Public Function BytesToHex(ByVal bytes As Byte()) As String
        Dim stringBuilder As New StringBuilder(bytes.Length * 2)
        For i As Integer = 0 To bytes.Length - 1
            stringBuilder.Append(bytes(i).ToString(LookupStrings.ci(79504574)))
        Next
        Return stringBuilder.ToString()
    End Function

End Class
