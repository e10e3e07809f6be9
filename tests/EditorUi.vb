''' <summary>
''' Starts the editor as its Sub Main does (Bootstrapper.Start) on a thread of its own, and drives
''' its windows from the test: each step runs on the editor's thread; message boxes are answered
''' here.
''' </summary>
Friend NotInheritable Class EditorUi
    Private Const WaitMs As Integer = 15000
    Private ReadOnly uiThread As Threading.Thread
    Public ReadOnly Main As frmMain

    Public Sub New()
        uiThread = New Threading.Thread(AddressOf Bootstrapper.Start)
        uiThread.SetApartmentState(Threading.ApartmentState.STA)
        uiThread.IsBackground = True
        uiThread.Start()
        Main = WaitFor(Of frmMain)()
        WaitUntil(Function() Main.IsHandleCreated AndAlso Main.Visible)
    End Sub

    Public Shared Sub WaitUntil(ByVal condition As Func(Of Boolean))
        Dim limit As Date = Date.Now.AddMilliseconds(WaitMs)
        Do Until condition()
            If Date.Now > limit Then Throw New TimeoutException()
            Threading.Thread.Sleep(50)
        Loop
    End Sub

    ''' <summary>The newest open window of the type.</summary>
    Public Function WaitFor(Of T As Form)() As T
        Dim found As T = Nothing
        WaitUntil(Function()
                      Try
                          found = Application.OpenForms.OfType(Of T)().LastOrDefault()
                      Catch ex As InvalidOperationException
                      End Try
                      Return found IsNot Nothing AndAlso found.Visible
                  End Function)
        Return found
    End Function

    ''' <summary>Waits for the next message box and answers it; gives its text.</summary>
    Public Function Answer(ByVal result As DialogResult) As String
        Dim box As Form = Nothing
        WaitUntil(Function()
                      Try
                          box = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible)
                      Catch ex As InvalidOperationException
                      End Try
                      Return box IsNot Nothing
                  End Function)
        Dim text As String = CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
        box.Invoke(Sub() box.DialogResult = result)
        WaitUntil(Function() Not box.Visible)
        Return text
    End Function

    ''' <summary>Runs a step on the editor's thread without waiting for it (it may open a modal box).</summary>
    Public Sub Post(ByVal stepToRun As Action)
        Main.BeginInvoke(stepToRun)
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
