''' <summary>
''' Starts the editor as its Sub Main does (Bootstrapper.Start) on a thread of its own, and drives
''' its windows from the test: each step runs on the editor's thread; message boxes are answered
''' here.
''' </summary>
Friend NotInheritable Class EditorUi
    Private Const WaitMs As Integer = 15000
    Private ReadOnly uiThread As Threading.Thread
    Public ReadOnly Main As frmMain

    ''' <summary>Unless restore is set, the start sees no saved file or level.</summary>
    Public Sub New(Optional ByVal restore As Boolean = False)
        If Not restore Then
            GalroVia.H264LevelEditor.My.MySettings.Default.Filename = String.Empty
            GalroVia.H264LevelEditor.My.MySettings.Default.NewLevel = -1
        End If
        ' Each start adds its handler and Mono keeps them all for the process: one start, one handler.
        GetType(Application).GetField("ThreadException", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)?.SetValue(Nothing, Nothing)
        Dim earlier As frmMain() = Application.OpenForms.OfType(Of frmMain)().ToArray()
        uiThread = New Threading.Thread(AddressOf Bootstrapper.Start)
        uiThread.SetApartmentState(Threading.ApartmentState.STA)
        uiThread.IsBackground = True
        uiThread.Start()
        Main = WaitFor(Of frmMain)(Function(f) Not earlier.Contains(f))
        WaitUntil(Function() Main.IsHandleCreated AndAlso Main.Visible)
    End Sub

    Public Shared Sub WaitUntil(ByVal condition As Func(Of Boolean))
        Dim limit As Date = Date.Now.AddMilliseconds(WaitMs)
        Do Until condition()
            If Date.Now > limit Then Throw New TimeoutException()
            Threading.Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>The newest visible window of the type (and that the match accepts).</summary>
    Public Function WaitFor(Of T As Form)(Optional ByVal match As Func(Of T, Boolean) = Nothing) As T
        Dim found As T = Nothing
        WaitUntil(Function()
                      Try
                          found = Application.OpenForms.OfType(Of T)().LastOrDefault(Function(f) f.Visible AndAlso (match Is Nothing OrElse match(f)))
                      Catch ex As InvalidOperationException
                      End Try
                      Return found IsNot Nothing
                  End Function)
        Return found
    End Function

    ''' <summary>Waits for the next message box and answers it; gives its text.</summary>
    Public Function Answer(ByVal result As DialogResult) As String
        Dim box As Form = WaitFor(Of Form)(Function(f) f.GetType().Name = "MessageBoxForm")
        Dim text As String = CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
        box.Invoke(Sub() box.DialogResult = result)
        WaitUntil(Function() Not box.Visible)
        Return text
    End Function

    ''' <summary>Closes an error dialog and waits until the code that opened it has gone on.</summary>
    Public Shared Sub CloseDialog(ByVal dialog As TextPreviewForm)
        dialog.Invoke(New Action(AddressOf dialog.Close))
        WaitUntil(Function() dialog.IsDisposed)
    End Sub

    ''' <summary>Runs a step on the editor's thread without waiting for it (it may open a modal box).</summary>
    Public Sub Post(ByVal stepToRun As Action)
        Main.BeginInvoke(stepToRun)
    End Sub

    ''' <summary>
    ''' Drops a file on the file name, as a user would; waits until the drop is handled or has opened
    ''' a box, so that the next step sees what the drop did.
    ''' </summary>
    Public Sub Drop(ByVal file As String)
        Dim label As Label = Main.FileSelectorLabel1.lblFilename
        Dim args As New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {file}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)
        Dim handled As IAsyncResult = Main.BeginInvoke(New Action(Sub() GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(label, New Object() {args})))
        ' Once the drop is handled any window will do; before, only a box opened by it.
        WaitFor(Of Form)(Function(f) handled.IsCompleted OrElse f IsNot Main)
    End Sub

    Public Function Log() As String()
        Return OnUi(Function() Main.logger.Items.Cast(Of String)().ToArray())
    End Function

    Public Function Shown() As String
        Return OnUi(Function() Main.lblOriginalProfileLevel.Text)
    End Function

    ''' <summary>
    ''' Clicks the control with the pointer, as a user does (xdotool, on the tests' display), at its
    ''' centre within its own X window: the X server places it, where Mono's screen position may lag.
    ''' </summary>
    Public Sub Click(ByVal target As Control)
        Dim move As String = OnUi(Function() String.Format("mousemove --window {0} {1} {2} click 1", target.Handle, target.Width \ 2, target.Height \ 2))
        Process.Start(New ProcessStartInfo("xdotool", move) With {.UseShellExecute = False}).WaitForExit()
    End Sub

    Public Sub Run(ByVal stepToRun As Action)
        Main.Invoke(stepToRun)
    End Sub

    Public Function OnUi(Of R)(ByVal read As Func(Of R)) As R
        Return CType(Main.Invoke(read), R)
    End Function

    ''' <summary>Closes the window, answering the closing question with No, and waits for the start to return.</summary>
    Public Sub CloseWithNo()
        Post(AddressOf Main.Close)
        Answer(DialogResult.No)
        If Not uiThread.Join(WaitMs) Then Throw New TimeoutException()
    End Sub
End Class
