''' <summary>Log control: one line per message, the newest kept in view.</summary>
Public Class LogBox
    Inherits ListBox

    Public Sub New()
        HorizontalScrollbar = True
        IntegralHeight = False
    End Sub

    Public Sub AddLine(ByVal format As String, ByVal ParamArray args() As Object)
        Add(String.Format(format, args))
    End Sub

    Public Sub AddError(ByVal text As String)
        Add("Error: " & text)
    End Sub

    Private Sub Add(ByVal line As String)
        TopIndex = Items.Add(line)
    End Sub
End Class
