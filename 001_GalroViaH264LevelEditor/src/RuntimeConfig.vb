''' <summary>The two values the start hands to Bootstrapper.Config; nothing reads them in this version.</summary>
Friend NotInheritable Class RuntimeConfig
    Public ReadOnly First As String
    Public ReadOnly Second As String

    Public Sub New(ByVal first As String, ByVal second As String)
        Me.First = first
        Me.Second = second
    End Sub
End Class
