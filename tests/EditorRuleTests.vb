''' <summary>The rules of frmMain's level detection, tried by dropping files on the editor.</summary>
Public Class EditorRuleTests
    <Fact>
    Public Sub EveryPairOfEveryProfileIsDetected()
        Dim ui As New EditorUi()
        For Each profile As AVCProfilesEnum In {AVCProfilesEnum.Baseline, AVCProfilesEnum.Main, AVCProfilesEnum.Extended, AVCProfilesEnum.High}
            For Each pair As Byte() In AvcProfileTable.GetProfileData(profile)
                ' Every pair of every profile, followed by level 31, must be shown with its
                ' profile name and level 3.1. One editor is reused for all the drops.
                ui.Drop(TestFiles.Make(profile.ToString() & pair(1) & ".mp4", {&H27, pair(0), pair(1), 31}))
                Assert.Equal(profile.ToString() & " profile level 3.1", ui.Shown())
            Next
        Next
        ui.CloseWithNo()
    End Sub

    <Fact>
    Public Sub AnUndefinedLevelIsSkippedAndTheFirstLevelFoundWins()
        Dim ui As New EditorUi()
        ' The first candidate has level 7, which is undefined, so it is skipped. The next one,
        ' Main with 30, is shown, although a High entry with 51 follows.
        ui.Drop(TestFiles.Make("first.mp4", {&H67, &H4D, &H40, &H7, &H1, &H4D, &H0, 30, &H67, &H64, &H0, 51}))
        Assert.Equal("Main profile level 3.0", ui.Shown())
        ui.CloseWithNo()
    End Sub

    <Fact>
    Public Sub APairInTheLastThreeBytesIsNoLevelAndNoError()
        Dim ui As New EditorUi()
        ' With tail 0 nothing follows the pair, so there is no level byte. The log ends with the
        ' load error, and no error dialog opens.
        ui.Drop(TestFiles.Make("short.mp4", {&H67, &H42, &HE0}, tail:=0))
        Assert.Equal("Error: " & R.LoadLevelErrorMessage, ui.Log().Last())
        Assert.Empty(ui.OnUi(Function() Application.OpenForms.OfType(Of TextPreviewForm)().ToArray()))
        ui.CloseWithNo()
    End Sub
End Class
