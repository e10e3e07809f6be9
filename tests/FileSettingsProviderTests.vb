''' <summary>
''' Checks that a value saved by one FileSettingsProvider is read back by a fresh instance, and
''' which lines of the settings file count when it is loaded. Values builds a single string property
''' defaulting to "none", reads it through the provider and, when given a non-null value, assigns
''' and saves it; passing Nothing only reads. Both tests use the same file beside the application
''' assembly, so each new provider sees what the previous one wrote.
''' </summary>
Public Class FileSettingsProviderTests
    ''' <summary>
    ''' StartTests also reads this path to check what closing the main form writes.
    ''' </summary>
    Friend Shared ReadOnly SettingsFile As String = Path.Combine(Path.GetDirectoryName(GetType(frmMain).Assembly.Location), "GalroVia.H264LevelEditor.config.his")

    Private Shared Function Values(ByVal provider As FileSettingsProvider, ByVal name As String, ByVal value As String) As SettingsPropertyValueCollection
        Dim prop As New SettingsProperty(name) With {.PropertyType = GetType(String), .DefaultValue = "none", .SerializeAs = SettingsSerializeAs.String}
        Dim props As New SettingsPropertyCollection()
        props.Add(prop)
        ' Reading first gives the result an entry for the name, which must exist before a value
        ' can be assigned and saved.
        Dim result As SettingsPropertyValueCollection = provider.GetPropertyValues(Nothing, props)
        If value IsNot Nothing Then
            result(name).PropertyValue = value
            provider.SetPropertyValues(Nothing, result)
        End If
        Return result
    End Function

    <Fact>
    Public Sub ValueKeptAcrossSaveAndNewLoad()
        Values(New FileSettingsProvider(), "Filename", "/videos/a=b.mp4")
        Assert.Equal("/videos/a=b.mp4", Values(New FileSettingsProvider(), "Filename", Nothing)("Filename").PropertyValue)
    End Sub

    <Fact>
    Public Sub FileNeedsItsHeaderAndSkipsCommentsBlankLinesAndLinesWithNoEqualsAndSplitsAtTheFirstEquals()
        ' Only the final line should supply the value: the comment, blank and equals-less lines
        ' are skipped, and "a=b.mp4" survives because the split is at the first equals sign.
        File.WriteAllLines(SettingsFile, {ResourceStrings.GetSettingsFileHeader(), "; Filename=comment", "", "Filename=/videos/a", "b.mp4", "Filename=/videos/a=b.mp4"})
        Assert.Equal("/videos/a=b.mp4", Values(New FileSettingsProvider(), "Filename", Nothing)("Filename").PropertyValue)
        File.WriteAllLines(SettingsFile, {"another header", "Filename=/videos/a.mp4"})
        ' Without the expected header on the first line, the file's contents are ignored and the
        ' default applies.
        Assert.Equal("none", Values(New FileSettingsProvider(), "Filename", Nothing)("Filename").PropertyValue)
    End Sub
End Class
