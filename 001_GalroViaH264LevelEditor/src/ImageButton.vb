''' <summary>A button sized within its MinimumSize and MaximumSize.</summary>
Public Class ImageButton
    Inherits Button

    ''' <summary>
    ''' Each side is first raised to its minimum, then capped by its maximum unless that maximum is
    ''' 0. For example, 10x300 with minimum 20x20 and maximum 0x100 gives 20x100.
    ''' </summary>
    Public Sub SetSizeClamped(ByVal value As Size)
        Dim width As Integer = Math.Max(value.Width, MinimumSize.Width)
        Dim height As Integer = Math.Max(value.Height, MinimumSize.Height)
        If MaximumSize.Width > 0 Then width = Math.Min(width, MaximumSize.Width)
        If MaximumSize.Height > 0 Then height = Math.Min(height, MaximumSize.Height)
        Size = New Size(width, height)
    End Sub
End Class
