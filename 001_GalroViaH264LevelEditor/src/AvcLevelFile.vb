' Finds AVC parameter byte triples (a profile byte pair plus a level byte) in the first part of a
' video file, records where they are, and rewrites or restores the level byte in place. Open only
' checks the path and derives the side-file path. Scan then fills the offset map, profile and
' level that ChangeLevel and RestoreFromExport rely on, so the calls must run as Open, then Scan,
' then either of those. ChangeLevel saves the unpatched triples to the side file before it writes,
' and RestoreFromExport writes them back and deletes that file. Every message goes through the
' shared file tracker.
Imports System.IO

Public NotInheritable Class AvcLevelFile
  ''' <summary>
  ''' m_patchedFilePath is the side file: the video path plus a resource suffix, so a later run can
  ''' find it again.
  ''' </summary>
  Private m_filePath As String = String.Empty, m_patchedFilePath As String = String.Empty
  ''' <summary>
  ''' m_fileSize caps how many leading bytes Scan reads, and m_expectedCisLength caps how many
  ''' entries it collects.
  ''' </summary>
  Private m_fileSize As Long, m_expectedCisLength As Integer
  Private m_profile As AVCProfilesEnum = AVCProfilesEnum.Unknown, m_level As AVCLevelsEnum = AVCLevelsEnum.Unknown
  ''' <summary>
  ''' Each key is the file offset of a profile pair, and each value holds the three bytes found
  ''' there: profile pair, then level.
  ''' </summary>
  Private m_dicOffsets As New Dictionary(Of Long, Byte())
  Private m_fileTracker As uFileTracker

  Public Sub New(ByVal ft As uFileTracker)
    m_fileTracker = ft
  End Sub

#Region " Load file "
  ''' <summary>
  ''' Resets detection state and checks only that the path is non-empty and exists; nothing is read
  ''' until Scan. On failure it logs an error, returns False and leaves both paths empty.
  ''' </summary>
  Public Function Open(ByVal filePath As String, ByVal fileSize As Long, ByVal expectedCisLength As Integer) As Boolean
    Try
      Me.Reset()
      Me.m_fileSize = fileSize
      Me.m_expectedCisLength = expectedCisLength
      Me.m_filePath = String.Empty : Me.m_patchedFilePath = String.Empty
      If String.IsNullOrEmpty(filePath) Then
        m_fileTracker.ErrorLog(My.Resources.bCisElementList_LoadByteSequencies_File_path_not_specified_)
        Return False
      ElseIf Not IO.File.Exists(filePath) Then
        m_fileTracker.ErrorLog(My.Resources.File_not_found & "{0}", filePath)
        Return False
      Else
        m_filePath = filePath : m_patchedFilePath = filePath & My.Resources.bCisElementList_LoadByteSequencies__patched_file_suffix_
        Return True
      End If
    Catch ex As Exception
      m_fileTracker.LogException(ex) : Return False
    End Try
  End Function

  ''' <summary>
  ''' Reads at most m_fileSize bytes into one buffer and walks it byte by byte. Returns True once
  ''' scanning finishes, even with no entries; returns False with no open file, mixed levels, a
  ''' pending thread abort or an exception.
  ''' </summary>
  Public Function Scan() As Boolean
    Me.Reset()
    If String.IsNullOrEmpty(Me.m_filePath) Then Return False
    m_fileTracker.InfoLog(My.Resources.bCisElementList_LoadCISList_Searching_for__0__Byte_Sequencies_, Me.m_fileSize, Me.m_expectedCisLength)

    Try
      Dim levelChanged As Boolean = False
      Dim fileStream As FileStream
      Dim bufferSize As Integer, bytesRead As Integer, bytesBuffer() As Byte, endIndex As Integer
      fileStream = New FileStream(Me.m_filePath, FileMode.Open, FileAccess.Read, FileShare.Read)
      Using fileStream
        ' A fileSize larger than the file shrinks the buffer to the file length; a value above
        ' Integer.MaxValue makes CInt throw, which the outer Catch logs.
        bufferSize = CInt(Math.Min(Me.m_fileSize, fileStream.Length))
        ReDim bytesBuffer(bufferSize - 1)  ' allocate memory for those bytes, which gets reused
        fileStream.Seek(0, SeekOrigin.Begin)
        ' Stopping four bytes before the end keeps i + 3 inside the bytes read: with 100 bytes
        ' read, endIndex is 96 and the last level byte checked is at 99.
        bytesRead = fileStream.Read(bytesBuffer, 0, bufferSize) : endIndex = bytesRead - 1 - 3  ' 3= the smallest byte sequence to be searched

        Dim i As Integer
        Dim profiles() As Byte, matchingProfileFound As Boolean, chkProfile As AVCProfilesEnum
        For i = 0 To endIndex
          ' The header byte acts as a cheap filter before the profile pairs are compared.
          If Array.IndexOf(Of Byte)(AvcProfileTable._spsNalHeader, bytesBuffer(i)) >= 0 Then
            ' Each profile except Unknown is tried, and each of its byte pairs is compared with
            ' the two bytes after the header byte.
            For Each chkProfile In [Enum].GetValues(GetType(AVCProfilesEnum))
              If chkProfile <> AVCProfilesEnum.Unknown Then
                matchingProfileFound = False
                For Each profiles In AvcProfileTable.GetProfileData(chkProfile)
                  If bytesBuffer(i + 1) = profiles(0) AndAlso _
                     bytesBuffer(i + 2) = profiles(1) Then
                    Me.m_profile = chkProfile
                    ' A zero byte or a value outside AVCLevelsEnum is not taken as a level, so
                    ' that hit adds no entry, though m_profile keeps the matched profile.
                    If bytesBuffer(i + 3) <> 0 AndAlso _
                       [Enum].IsDefined(GetType(AVCLevelsEnum), bytesBuffer(i + 3)) Then
                      ' The first accepted level becomes the file's level; any later triple with a
                      ' different level byte sets levelChanged, which fails the whole scan below.
                      If Me.m_level = AVCLevelsEnum.Unknown Then Me.m_level = CType(bytesBuffer(i + 3), AVCLevelsEnum)
                      If CByte(Me.m_level) <> bytesBuffer(i + 3) Then levelChanged = True
                      m_fileTracker.InfoLog(My.Resources.bCisElementList_LoadCISList__0__found_at_offset_0_____1__profile, _
                                            i + 3, AvcProfileTable.LevelName(CType(bytesBuffer(i + 3), AVCLevelsEnum)), chkProfile.ToString)
                      ' The key is the offset of the profile pair, not of the header: a header at
                      ' i = 100 stores key 101 and bytes 101 to 103, which is where ChangeLevel
                      ' and RestoreFromExport write back.
                      Me.m_dicOffsets.Add(i + 1, GetBytesFromBuffer(bytesBuffer, i + 1, 3))
                      ' This Exit For leaves only the profile-pair loop; the check after the
                      ' profile loop is what ends the byte scan.
                      If Me.m_dicOffsets.Count >= Me.m_expectedCisLength Then Exit For
                    End If
                  End If
                Next
              End If
            Next
          End If
          ' Scanning stops once the expected number of entries is reached, or when the thread has
          ' a pending abort.
          If Me.m_dicOffsets.Count >= Me.m_expectedCisLength OrElse _
             Threading.Thread.CurrentThread.ThreadState = Threading.ThreadState.AbortRequested Then Exit For
        Next

        fileStream.Close()
        m_fileTracker.InfoLog(My.Resources.bCisElementList_LoadCISList_Byte_Sequencies_search_done_)

        ' Mixed levels clear every result, so ChangeLevel then finds no entries and refuses to
        ' patch.
        If levelChanged Then
          m_fileTracker.ErrorLog(My.Resources.bCisElementList_LoadCISList_At_least_two_CIS_show_different_AVC_levels___Please_check_before_proceeding_)
          Reset()
          Return False
        End If
      End Using

      ' An empty result is only logged; the method still returns True, and ChangeLevel later
      ' refuses with the same message.
      If Me.m_dicOffsets.Count = 0 Then
        m_fileTracker.ErrorLog(My.Resources.bCisElementList_LoadCISList_No_byte_sequence_found_)
        m_fileTracker.ErrorLog(My.Resources.bCisElementList_LoadCISList_Are_you_sure_that_file_is_a_video_AVC_video_file_)
      End If

      Return True
    Catch ex As Threading.ThreadAbortException
      ' An aborting thread returns False without logging anything.
      Return False
    Catch ex As Exception
      m_fileTracker.LogException(ex) : Return False
    End Try
  End Function

  ''' <summary>
  ''' Clears profile, level and entries but keeps both paths, so Scan can run again without a new
  ''' Open.
  ''' </summary>
  Private Sub Reset()
    Me.m_profile = AVCProfilesEnum.Unknown : Me.m_level = AVCLevelsEnum.Unknown
    Me.m_dicOffsets.Clear()
  End Sub
#End Region

#Region " CIS File Editor "
  Public Function GetDetectedLevel() As AVCLevelsEnum
    Return m_level
  End Function

  Public Function GetDetectedProfile() As AVCProfilesEnum
    Return m_profile
  End Function

  Public Function GetEntryCount() As Integer
    Return Me.m_dicOffsets.Count
  End Function

  Public Function GetExportPath() As String
    Return Me.m_patchedFilePath
  End Function

  Public Function ExportExists() As Boolean
    Return IO.File.Exists(Me.m_patchedFilePath)
  End Function

  ''' <summary>
  ''' Overwrites the side file with one line per entry, offset and bytes in lowercase hex after 0x:
  ''' key 101 with bytes 10, 255, 1 becomes 0x65|0x0aff01, the format RestoreFromExport parses.
  ''' </summary>
  Private Function WriteCISList() As Boolean
    Dim sw As IO.StreamWriter, keyValuePair As KeyValuePair(Of Long, Byte())
    sw = New StreamWriter(Me.m_patchedFilePath, False)
    Using sw
      For Each keyValuePair In Me.m_dicOffsets
        sw.WriteLine("0x{0}|0x{1}", keyValuePair.Key.ToString("x2"), BytesToHex(keyValuePair.Value))
      Next
    End Using
    m_fileTracker.InfoLog(My.Resources.bCisElementList_WriteCISList_CIS_list_file__0__created_, Me.m_patchedFilePath)
    Return True
  End Function

  ''' <summary>
  ''' Writes the detected profile's first byte pair plus the new level byte at every recorded
  ''' offset, after saving the original triples to the side file. Returns False for a missing file,
  ''' an Unknown target, an unchanged level or no entries.
  ''' </summary>
  Public Function ChangeLevel(ByVal lvl As AVCLevelsEnum, ByVal keepDT As Boolean) As Boolean
    Dim vDT As DateTime, bytes() As Byte, fileStream As FileStream, keyValuePair As KeyValuePair(Of Long, Byte()), patched As New Dictionary(Of Long, Byte())
    Try
      If String.IsNullOrEmpty(Me.m_filePath) Then
        m_fileTracker.ErrorLog(My.Resources.bCisElementList_LoadCISList_File_path_not_specified_) : Return False
      ElseIf Not IO.File.Exists(Me.m_filePath) Then
        m_fileTracker.ErrorLog(My.Resources.File_not_found & "{0}", Me.m_filePath) : Return False
      End If

      If lvl = AVCLevelsEnum.Unknown Then
        m_fileTracker.ErrorLog(My.Resources.bCisElementList_WritePatchedFile_You_should_specify_a_destination_level_different_from_Unknown_) : Return False
      ElseIf Me.m_level = lvl Then
        m_fileTracker.WarnLog(My.Resources.bCisElementList_WritePatchedFile_Level_is_already_0_, AvcProfileTable.LevelName(lvl)) : Return False
      ElseIf Me.m_dicOffsets.Count = 0 Then
        ' With no entry found, nothing would be patched and an empty side file would be written.
        m_fileTracker.ErrorLog(My.Resources.bCisElementList_LoadCISList_No_byte_sequence_found_) : Return False
      End If

      ' Clearing read-only may need the user's consent. The side file is written after that but
      ' before the video is touched, so the original bytes are on disk before any patch.
      If Not Me.CheckWritable() Then Return False
      If Not Me.WriteCISList() Then
        m_fileTracker.InfoLog(My.Resources.bCisElementList_WritePatchedFile_Unable_to_create_file__0__) : Return False
      End If
      ' The new bytes go to copies, so the entries keep the original bytes for a later side file,
      ' and m_level changes only once every write has succeeded.
      For Each keyValuePair In Me.m_dicOffsets
        bytes = CType(keyValuePair.Value.Clone(), Byte()) : patched.Add(keyValuePair.Key, bytes)
        ' Only the first pair of the profile's data is copied, so an entry matched through another
        ' pair of the same profile also has its profile bytes replaced by that first pair.
        Array.Copy(AvcProfileTable.GetProfileData(Me.m_profile)(0), 0, bytes, 0, 2)
        bytes(2) = CByte(lvl)
      Next

      ' The timestamp is read before the file is opened for writing, so keepDT can put it back
      ' after the bytes change.
      vDT = IO.File.GetLastWriteTime(Me.m_filePath)
      fileStream = New FileStream(Me.m_filePath, FileMode.Open, FileAccess.Write, FileShare.None)
      Using fileStream
        For Each keyValuePair In patched
          ' Each write overwrites three bytes at the stored offset and leaves the file length
          ' unchanged.
          fileStream.Position = keyValuePair.Key : fileStream.Write(keyValuePair.Value, 0, keyValuePair.Value.Length)
        Next : fileStream.Close() : Me.m_level = lvl
      End Using
      If keepDT Then IO.File.SetLastWriteTime(Me.m_filePath, vDT)

      m_fileTracker.InfoLog(My.Resources.bCisElementList_LoadCISList__Level_0__bytes_patched_successfully_, AvcProfileTable.LevelName(lvl))
      Return True
    Catch ex As Exception
      m_fileTracker.LogException(ex) : Return False
    End Try
  End Function

  ''' <summary>
  ''' Parses the whole side file before touching the video, so a malformed line returns False with
  ''' no byte written. Each line must read 0x&lt;offset&gt;|0x&lt;bytes&gt;; those bytes go back at
  ''' that offset, and the side file is then deleted.
  ''' </summary>
  Public Function RestoreFromExport(ByVal keepTS As Boolean) As Boolean
    Dim vDT As Date, fileStream As IO.FileStream, keyValuePair As KeyValuePair(Of Long, Byte())

    Try
      If Not Me.ExportExists() Then
        m_fileTracker.ErrorLog(My.Resources.bCisElementList_ResotePatchedFile_No_patched_file_found_) : Return False
      ElseIf Not Me.CheckWritable() Then
        m_fileTracker.ErrorLog(My.Resources.bCisElementList_ResotePatchedFile_Impossible_to_restore_file__0__Please_check_whether_the_file_is_readonly_) : Return False
      End If

      Dim dic As New Dictionary(Of Long, Byte())
      Dim reader As IO.StreamReader = New IO.StreamReader(Me.m_patchedFilePath)
      Using reader
        While Not reader.EndOfStream
          Dim line As String, keyValue() As String, k As Long, v() As Byte

          line = reader.ReadLine()
          keyValue = line.Split(New Char() {"|"c}) : If keyValue.Length <> 2 OrElse Not keyValue(0).StartsWith("0x") OrElse Not keyValue(1).StartsWith("0x") Then
            ReportErrorLine(line) : Return False
          Else
            keyValue(0) = keyValue(0).ToLower.Replace("0x", String.Empty)
            keyValue(1) = keyValue(1).ToLower.Replace("0x", String.Empty)
            ' An odd number of hex digits yields Nothing and rejects the line; a non-hex pair
            ' makes Convert.ToByte throw, which the outer Catch logs.
            v = GetBytesFromString(keyValue(1))
            If Not Int64.TryParse(keyValue(0), Globalization.NumberStyles.HexNumber, Nothing, k) OrElse v Is Nothing Then
              ReportErrorLine(line) : Return False
            Else
              ' A repeated offset makes Add throw, which is logged before anything is written.
              dic.Add(k, v)
            End If
          End If
        End While
      End Using

      vDT = IO.File.GetLastWriteTime(Me.m_filePath)
      fileStream = New IO.FileStream(Me.m_filePath, IO.FileMode.Open, IO.FileAccess.Write, IO.FileShare.None)
      Using fileStream
        For Each keyValuePair In dic
          fileStream.Position = keyValuePair.Key : fileStream.Write(keyValuePair.Value, 0, keyValuePair.Value.Length)
        Next : fileStream.Close()
      End Using
      If keepTS Then IO.File.SetLastWriteTime(Me.m_filePath, vDT)
      ' Entries at the restored offsets take the restored bytes, and the detected level their level.
      For Each keyValuePair In dic
        ' m_level ends up as the level byte of the last matching entry in dictionary order.
        If Me.m_dicOffsets.ContainsKey(keyValuePair.Key) AndAlso keyValuePair.Value.Length = 3 Then Me.m_dicOffsets(keyValuePair.Key) = keyValuePair.Value : Me.m_level = CType(keyValuePair.Value(2), AVCLevelsEnum)
      Next

      m_fileTracker.InfoLog(My.Resources.bCisElementList_ApplyPatchedFile__patch_created_)
      ' The side file is deleted only after every write succeeded.
      IO.File.Delete(Me.m_patchedFilePath)
      m_fileTracker.InfoLog(My.Resources.bCisElementList_ApplyPatchedFile__patch_deleted_)
      Return True
    Catch ex As Exception
      m_fileTracker.LogException(ex) : Return False
    End Try
  End Function

  ''' <summary>
  ''' Loops while the file is read-only: each Yes clears only that attribute and reads the
  ''' attributes again, and a No returns False.
  ''' </summary>
  Public Function CheckWritable() As Boolean
    Dim attributes As FileAttributes : attributes = IO.File.GetAttributes(Me.m_filePath)
    While (attributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly
      If MessageBox.Show(ResourceStrings.GetReadOnlyQuestion(), My.Resources.bCisElementList_ApplyPatchedFile_Question, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
        IO.File.SetAttributes(Me.m_filePath, attributes And (Not FileAttributes.ReadOnly))
        attributes = IO.File.GetAttributes(Me.m_filePath)
      Else
        Return False
      End If
    End While
    Return True
  End Function

  Private Sub ReportErrorLine(ByVal line As String)
    ' The newline is format argument 0 and the line is argument 1, which the appended "{1}" shows.
    m_fileTracker.ErrorLog(My.Resources.Invalid_line_Empty & Environment.NewLine & "Line: {1}", Environment.NewLine, line)
  End Sub
#End Region

#Region " Byte sequencies from arrays "
  Private Function GetBytesFromBuffer(ByVal sourceBuffer() As Byte, ByVal index As Integer, ByVal count As Integer) As Byte()
    ' A range running past the buffer end throws; Scan's endIndex keeps its own calls inside the
    ' buffer.
    If index + count > sourceBuffer.Length Then Throw New ArgumentException(My.Resources.Invalid_count)
    Dim bytes(count - 1) As Byte
    Array.Copy(sourceBuffer, index, bytes, 0, count) : Return bytes
  End Function

  Private Function GetBytesFromString(ByVal str As String) As Byte()
    Dim bytes() As Byte, i As Integer, length As Integer, bytesLength As Integer
    ' Odd-length input returns Nothing instead of throwing; empty input gives an empty array.
    length = str.Length : If length Mod 2 <> 0 Then Return Nothing
    bytesLength = length \ 2 : ReDim bytes(bytesLength - 1)
    For i = 0 To length - 1 Step 2
      bytes(i \ 2) = Convert.ToByte(str.Substring(i, 2), 16)
    Next
    Return bytes
  End Function

  ''' <summary>
  ''' Two lowercase hex digits per byte: {10, 255} gives "0aff".
  ''' </summary>
  Public Function BytesToHex(ByVal bytes() As Byte) As String
    Dim sb As New System.Text.StringBuilder(bytes.Length * 2) ' * 2 since each byte is 2 chars hex strings
    Dim i As Integer
    For i = 0 To bytes.Length - 1
      sb.Append(bytes(i).ToString("x2"))
    Next : Return sb.ToString
  End Function
#End Region

End Class
