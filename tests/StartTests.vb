<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class StartTests
    <Fact>
    Public Sub StartShowsTitleAndLevelsAndNoWritesSettings()
        ' Removing the file first means the header check at the end proves that closing wrote it.
        File.Delete(FileSettingsProviderTests.SettingsFile)
        Dim ui As New EditorUi()
        Dim version As String = GetType(frmMain).Assembly.GetName().Version.ToString(3)
        Assert.Equal("GalroVia H264 Level Editor - Version " & version, ui.OnUi(Function() ui.Main.Text))
        Dim levels As String() = ui.OnUi(Function() ui.Main.cmbNewLevel.Items.Cast(Of Object)().Select(Function(i) ui.Main.cmbNewLevel.GetItemText(i)).ToArray())
        ' Nineteen levels are expected, with "1.0" first and "4.1" at index 11.
        Assert.Equal(19, levels.Length)
        Assert.Equal("1.0", levels(0))
        Assert.Equal("4.1", levels(11))

        ' Even when the close is answered with No, the settings file is written, starting with its
        ' header line.
        ui.CloseWithNo()
        Assert.Equal("; GalroVia H264 Level Editor settings", File.ReadAllLines(FileSettingsProviderTests.SettingsFile)(0))
    End Sub
End Class
