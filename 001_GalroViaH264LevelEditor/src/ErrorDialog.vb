''' <summary>Shows an exception's text in the TextPreviewForm dialog.</summary>
Friend NotInheritable Class ErrorDialog
    Private Sub New()
    End Sub

    Public Shared Sub ShowException(ByVal ex As Exception)
        Using dialog As New TextPreviewForm
            dialog.SetMessage(ex.ToString)
            dialog.ShowDialog()
        End Using
    End Sub
End Class
