' A settings provider that stores settings as key=value lines in a text file beside the
' executable, after a header line taken from the resources. The constructor locates and
' access-checks the file, then loads its pairs into a sorted dictionary only if the first line
' matches the header. GetPropertyValues serves values from that dictionary and falls back to each
' property's default. SetPropertyValues merges dirty values back in and rewrites the whole file.
' When no usable path is found, nothing is loaded and ClearedToWrite stays false, so changes live
' only in memory.
Imports System.Configuration

''' <summary>
'''   Contains methods and properties for initializing,
'''   storing and retrieving settings in a text file beside the executable.
''' </summary>
Friend NotInheritable Class FileSettingsProvider
    Inherits SettingsProvider

    ''' <summary>
    ''' A SortedDictionary keeps the keys in order, so the file is always rewritten in key order.
    ''' </summary>
    Private ReadOnly SavedSettings As New SortedDictionary(Of String, String)
    Private ReadOnly SettingsFile As String
    ''' <summary>
    ''' This is true only when the constructor obtained a usable path. It is the gate for writing in
    ''' SetPropertyValues.
    ''' </summary>
    Private ReadOnly ClearedToWrite As Boolean

    Public Sub New()
        MyBase.New()
        SettingsFile = GetSettingsFilePath()
        ' An empty path means access was denied. Loading is skipped, which leaves the dictionary
        ' empty and writing disabled.
        If String.IsNullOrEmpty(SettingsFile) Then Exit Sub
        ClearedToWrite = True

        Dim SrLine As String
        Dim idx As Integer
        Dim strKey, strValue As String

        Using SrFile As New IO.StreamReader(SettingsFile)

            SrLine = SrFile.ReadLine

            ' A first line that is not the header makes the whole file ignored and every setting
            ' fall back to its default. This includes the empty file created on first run. The
            ' next save overwrites the file with a proper header.
            If SrLine = ResourceStrings.GetSettingsFileHeader() Then
                SrLine = SrFile.ReadLine
                While SrLine IsNot Nothing
                    ' Blank lines, lines starting with ";" and lines with no "=" are skipped.
                    If Not String.IsNullOrEmpty(SrLine) AndAlso Not SrLine.StartsWith(";") AndAlso SrLine.Contains("=") Then
                        idx = SrLine.IndexOf("=")

                        ' The split is at the first "=", so values may contain "=". For example,
                        ' "a=b=c" gives key "a" and value "b=c".
                        strKey = SrLine.Substring(0, idx)
                        strValue = SrLine.Substring(idx + 1, SrLine.Length - idx - 1)

                        ' A repeated key keeps its last value.
                        SavedSettings(strKey) = strValue
                    End If
                    SrLine = SrFile.ReadLine
                End While
            End If
        End Using
    End Sub

#Region "SettingsProvider"

    Public Overrides Property ApplicationName() As String
        Get
            ' The first module's name is the assembly's file name. Setting this property is
            ' ignored.
            Return Reflection.Assembly.GetExecutingAssembly.GetModules()(0).Name.ToString
        End Get
        Set(ByVal value As String)
            ' do nothing
        End Set
    End Property

    Public Overrides Function GetPropertyValues(ByVal context As SettingsContext, _
          ByVal properties As SettingsPropertyCollection) _
          As SettingsPropertyValueCollection
        Dim property_values As New SettingsPropertyValueCollection()
        For Each prop As SettingsProperty In properties
            Dim value As New SettingsPropertyValue(prop)
            ' A freshly loaded value is not dirty, so SetPropertyValues will not count it unless
            ' the application changes it.
            value.IsDirty = False
            Try
                ' A missing key makes the dictionary indexer throw. The catch then uses the
                ' property's declared DefaultValue.
                value.SerializedValue = SavedSettings(prop.Name)
            Catch ex As Exception
                value.SerializedValue = prop.DefaultValue
            End Try
            property_values.Add(value)
        Next prop
        Return property_values
    End Function

    Public Overrides Sub SetPropertyValues(ByVal context As SettingsContext, ByVal propvals As SettingsPropertyValueCollection)
        Dim i As Integer = 0

        For Each propval As SettingsPropertyValue In propvals
            Try
                If propval.IsDirty Then
                    ' Counts changed values so the file is rewritten only when at least one
                    ' setting really changed.
                    i += 1
                    SavedSettings(propval.Name) = Convert.ToString(propval.SerializedValue)
                End If
            Catch ex As Exception
                Throw New System.Configuration.ConfigurationErrorsException("Could not write settings.", ex)
            End Try
        Next propval

        If i > 0 AndAlso ClearedToWrite Then
            Dim SwFile As New IO.StreamWriter(SettingsFile)
            SwFile.WriteLine(ResourceStrings.GetSettingsFileHeader())
            For Each entry As KeyValuePair(Of String, String) In SavedSettings
                ' Empty values are not written, so a setting cleared to an empty string reverts to
                ' its default on the next load.
                If Not String.IsNullOrEmpty(entry.Value) Then
                    ' Newlines are removed so that each value stays on its one key=value line and
                    ' is read back whole.
                    SwFile.WriteLine("{0}={1}", entry.Key, entry.Value.Replace(Environment.NewLine, String.Empty))
                End If
            Next
            SwFile.Close()
        End If
    End Sub

    Public Overloads Overrides Sub Initialize(ByVal name As String, ByVal col As Collections.Specialized.NameValueCollection)
        ' The configured name is ignored and ApplicationName is passed instead.
        MyBase.Initialize(ApplicationName, col)
    End Sub
#End Region

    Private Function GetSettingsFilePath() As String
        ' For an executable named Editor.exe, the name becomes Editor.config.his, placed in the
        ' executable's folder.
        Dim Filename As String = IO.Path.GetFileNameWithoutExtension(Reflection.Assembly.GetExecutingAssembly.Location) & ".config.his"
        Dim Path As String = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.Location)
        Path = IO.Path.Combine(Path, Filename)

        'Make sure we can write the file
        Dim writer As IO.StreamWriter
        If Not IO.File.Exists(Path) Then
            writer = Nothing
            Try
                ' A missing file is created empty and closed at once, proving the folder is
                ' writable. Only access-denied errors are caught; other IO errors propagate to the
                ' constructor.
                writer = IO.File.CreateText(Path)
                Return Path
            Catch ex As UnauthorizedAccessException
                MessageBox.Show(String.Format("Unable to create the file {0}.", Path), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                If writer IsNot Nothing Then writer.Dispose()
            End Try
        Else
            Dim stream As IO.Stream = Nothing
            Try
                ' OpenWrite does not truncate, so an existing file keeps its contents. The stream
                ' is closed in the Finally block.
                stream = IO.File.OpenWrite(Path)
                Return Path
            Catch ex As UnauthorizedAccessException
                MessageBox.Show(String.Format("Unable to write to the file {0}.", Path), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                If stream IsNot Nothing Then stream.Dispose()
            End Try
        End If
        ' Reached only after an access-denied message. The empty result turns off reading and
        ' writing.
        Return String.Empty
    End Function
End Class
