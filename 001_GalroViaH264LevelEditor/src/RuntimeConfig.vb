''' <summary>Takes the two values the start hands to Bootstrapper.Config; nothing reads them in this version.</summary>
Friend NotInheritable Class RuntimeConfig
    Public Sub New(ByVal first As String, ByVal second As String)
    End Sub
End Class
