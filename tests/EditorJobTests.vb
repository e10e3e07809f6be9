''' <summary>
''' Drives the editor window through EditorUi as a user would: dropping files on the file selector,
''' choosing a new level, clicking buttons and answering each message box. Each test then checks the
''' shown profile and level, the log lines and the bytes of the file. Every test builds its videos
''' with TestFiles.Make, starts a new editor and ends with CloseWithNo, which answers the closing
''' question with No and waits for the editor's thread to finish. Steps that open a modal box go
''' through Post, which does not wait, and the box is then answered from the test. Other steps use
''' Run or OnUi on the editor's thread. Expected messages come from R, while the shown profile and
''' level are checked as literal text.
''' </summary>
Public Class EditorJobTests

    <Fact>
    Public Sub ChoosingAFileShowsItsProfileAndLevel()
        Dim file As String = TestFiles.Make("choose.mp4", TestFiles.High40)
        Dim ui As New EditorUi()
        ui.Drop(file)
        Assert.Equal("High profile level 4.0", ui.Shown())
        Assert.Equal(String.Format(R.FileLoadedMessage, file), ui.Log().Last())
        ' A loaded file enables both the replace button and the new-level list.
        Assert.True(ui.OnUi(Function() ui.Main.cmdReplace.Enabled AndAlso ui.Main.cmbNewLevel.Enabled))
        ui.CloseWithNo()
    End Sub

    <Fact>
    Public Sub AFileWithNoLevelOrNoFileIsReported()
        Dim ui As New EditorUi()
        ui.Drop(TestFiles.Make("nolevel.mp4", {&H67, &H64, &H0, &H5}))
        Assert.Equal(R.NaLevelCode, ui.Shown())
        Assert.Equal("Error: " & R.LoadLevelErrorMessage, ui.Log().Last())
        ' When no level is found, the replace button stays disabled.
        Assert.False(ui.OnUi(Function() ui.Main.cmdReplace.Enabled))

        Dim missing As String = Path.Combine(TestFiles.Folder, "missing.mp4")
        ui.Drop(missing)
        ' A missing file opens a box naming the path, and the log then ends with the not-found
        ' error.
        Assert.Equal(R.FileNotAvailableMessage & missing, ui.Answer(DialogResult.OK))
        Assert.Equal("Error: " & R.FileNotFoundMessage, ui.Log().Last())
        ui.CloseWithNo()
    End Sub

    <Fact>
    Public Sub ReplaceWritesOnlyTheLevelByte()
        Dim file As String = TestFiles.Make("replace.mp4", TestFiles.High40)
        Dim before As Byte() = IO.File.ReadAllBytes(file)
        Dim ui As New EditorUi()
        ui.Drop(file)
        ui.Run(Sub() ui.Main.cmbNewLevel.SelectedValue = AVCLevelsEnum.H41)
        ' The click is posted rather than run, because it waits on the modify question, which
        ' Answer then accepts.
        ui.Post(AddressOf ui.Main.cmdReplace.PerformClick)
        Assert.Equal(R.ModifyFileQuestion, ui.Answer(DialogResult.Yes))
        Assert.Equal("High profile level 4.1", ui.Shown())
        Assert.Equal(R.StatusInfoMessage & "High profile level 4.1", ui.Log().Last())
        ' Only the level byte may differ: the expected bytes are the original bytes with 41 at the
        ' level position.
        before(TestFiles.Lead + 3) = 41
        Assert.Equal(before, IO.File.ReadAllBytes(file))
        ui.CloseWithNo()
    End Sub

    <Fact>
    Public Sub ReplaceRefusesNoLevelTheSameLevelAndANo()
        Dim file As String = TestFiles.Make("refuse.mp4", TestFiles.High40)
        Dim before As Byte() = IO.File.ReadAllBytes(file)
        Dim ui As New EditorUi()
        ui.Drop(file)
        ui.Post(AddressOf ui.Main.cmdReplace.PerformClick)
        ' Three refusals come in turn: no level chosen, the same level 4.0, and No to the modify
        ' question. The file and the shown level must stay unchanged after all three.
        Assert.Equal(R.SpecifyNewLevel, ui.Answer(DialogResult.OK))
        ui.Run(Sub() ui.Main.cmbNewLevel.SelectedValue = AVCLevelsEnum.H40)
        ui.Post(AddressOf ui.Main.cmdReplace.PerformClick)
        Assert.Equal(R.NewLevelSameAsOriginalMessage, ui.Answer(DialogResult.OK))
        ui.Run(Sub() ui.Main.cmbNewLevel.SelectedValue = AVCLevelsEnum.H52)
        ui.Post(AddressOf ui.Main.cmdReplace.PerformClick)
        ui.Answer(DialogResult.No)
        Assert.Equal(before, IO.File.ReadAllBytes(file))
        Assert.Equal("High profile level 4.0", ui.Shown())
        ui.CloseWithNo()
    End Sub

    <Fact>
    Public Sub CloseCancelStaysAndNoKeepsFileAndLevelForTheNextStart()
        Dim file As String = TestFiles.Make("close.mp4", TestFiles.High40)
        Dim ui As New EditorUi()
        ui.Drop(file)
        ui.Run(Sub() ui.Main.cmbNewLevel.SelectedValue = AVCLevelsEnum.H31)
        ui.Post(AddressOf ui.Main.cmdClose.PerformClick)
        ' Cancel on the closing question keeps the window open. The later No saves the file and
        ' the chosen level, and a start with restore set must bring both back.
        ui.Answer(DialogResult.Cancel)
        Assert.True(ui.OnUi(Function() ui.Main.Visible))
        ui.CloseWithNo()

        Dim again As New EditorUi(restore:=True)
        Assert.Equal(file, again.OnUi(Function() again.Main.FileSelectorLabel1.Filename))
        Assert.Equal("High profile level 4.0", again.Shown())
        Assert.Equal(AVCLevelsEnum.H31, again.OnUi(Function() again.Main.cmbNewLevel.SelectedValue))
        again.CloseWithNo()
    End Sub

    <Fact>
    Public Sub HelpAndDonateReachTheUserThroughTheErrorDialogWhereTheHostOpensNoAddress()
        Dim ui As New EditorUi()
        ' Each button is clicked with the real pointer. The error dialog it opens must name the
        ' button's click handler.
        For Each button As Button In {ui.Main.cmdHelp, ui.Main.cmdDonate}
            ui.Click(button)
            Dim dialog As TextPreviewForm = ui.WaitFor(Of TextPreviewForm)()
            Assert.Contains(button.Name & "_Click", dialog.Invoke(Function() dialog.GetMessage()))
            EditorUi.CloseDialog(dialog)
        Next
        ui.CloseWithNo()
    End Sub

    <Fact>
    Public Sub ErrorDialogShowsCopiesAndSavesTheText()
        Dim ui As New EditorUi()
        ui.Post(Sub() ErrorDialog.ShowException(New IOException("disk full")))
        Dim dialog As TextPreviewForm = ui.WaitFor(Of TextPreviewForm)()
        Dim text As String = dialog.Invoke(Function() dialog.GetMessage())
        Assert.StartsWith("System.IO.IOException: disk full", text)

        ' Copy shows a confirmation box and puts the exact dialog text on the clipboard. The
        ' clipboard is then read on the dialog's thread.
        dialog.BeginInvoke(New Action(AddressOf dialog.CopyButton.PerformClick))
        Assert.Equal(R.Util_CopyToClipboardText_text_copied_to_the_clipboard, ui.Answer(DialogResult.OK))
        Assert.Equal(text, dialog.Invoke(Function() Clipboard.GetText()))

        Dim saved As String = Path.Combine(TestFiles.Folder, "error.txt")
        dialog.BeginInvoke(New Action(AddressOf dialog.SaveToFileButton.PerformClick))
        ' The save chooser is the visible form that is neither the main window nor the dialog. Its
        ' combo box whose text starts with R.Util_SaveToTxtFile_log_ gets the target path, and
        ' then Save is clicked.
        Dim chooser As Form = ui.WaitFor(Of Form)(Function(f) Not TypeOf f Is frmMain AndAlso Not TypeOf f Is TextPreviewForm)
        chooser.Invoke(Sub()
                           Dim controls As List(Of Control) = AllControls(chooser)
                           controls.OfType(Of ComboBox)().First(Function(c) c.Text.StartsWith(R.Util_SaveToTxtFile_log_)).Text = saved
                           controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Save").PerformClick()
                       End Sub)
        ' The text is read only once the file exists and the chooser has closed.
        EditorUi.WaitUntil(Function() IO.File.Exists(saved) AndAlso Not chooser.Visible)
        Assert.Equal(text, IO.File.ReadAllText(saved))
        EditorUi.CloseDialog(dialog)
        ui.CloseWithNo()
    End Sub

    ''' <summary>
    ''' Collects every descendant control depth-first, each parent before its children.
    ''' </summary>
    Private Shared Function AllControls(ByVal parent As Control) As List(Of Control)
        Dim found As New List(Of Control)
        For Each child As Control In parent.Controls
            found.Add(child)
            found.AddRange(AllControls(child))
        Next
        Return found
    End Function
End Class
