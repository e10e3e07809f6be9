' Stand-in: the program reads some of its own strings through a hidden lookup by number. Nothing
' here decodes them; every lookup gives an empty string. Only Bootstrapper.Config calls it, and
' nothing reads what it gets.
Friend NotInheritable Class StringResourceReader
    Private Sub New()
    End Sub

    Public Shared Function LoadResourceString(ByVal id As Integer) As String
        Return String.Empty
    End Function
End Class
