Imports System.Reflection
Imports System.Threading

Friend NotInheritable Class Launcher

    <System.STAThread()> _
    Public Shared Sub Main()
        Bootstrapper.Start()
    End Sub

End Class

Friend NotInheritable Class Bootstrapper

#Region "Class Variables"
    ''' <summary>
    ''' Created once, on the class's first use, from two resource strings looked up by numeric id;
    ''' all readers share it.
    ''' </summary>
    Friend Shared Config As New RuntimeConfig(StringResourceReader.LoadResourceString(-860033698), StringResourceReader.LoadResourceString(-860033780))
#End Region

#Region "UnhandledException Policy"

    <System.STAThread()> _
    Public Shared Sub Start()

        Application.EnableVisualStyles()

        ' Attached before Application.Run so exceptions thrown in UI-thread event handlers reach
        ' ErrorDialog.
        AddHandler Application.ThreadException, AddressOf DoUnhandledException

        Dim objMainForm As New frmMain
        ' Blocks until the main form closes, which ends the message loop.
        Application.Run(objMainForm)

    End Sub

    Private Shared Sub DoUnhandledException(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        ErrorDialog.ShowException(e.Exception)
    End Sub

#End Region

#Region "Class Methods"

    Public Shared Function GetCallingAssemblyName() As AssemblyName
        ' Reports the assembly whose code called this method, not the one declaring it.
        Return Assembly.GetCallingAssembly().GetName()
    End Function

#End Region

End Class
