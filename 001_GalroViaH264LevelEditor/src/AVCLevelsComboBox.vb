''' <summary>Lists the AVC levels but Unknown, each shown as "4.1"; SelectedValue is the selected AVCLevelsEnum.</summary>
Public Class AVCLevelsComboBox
    Inherits ComboBox

    Public Sub New()
        For Each level As AVCLevelsEnum In [Enum].GetValues(GetType(AVCLevelsEnum))
            If level <> AVCLevelsEnum.Unknown Then Items.Add(level)
        Next
    End Sub

    ''' <summary>The selected level, or Nothing; a value not in the list clears the selection.</summary>
    Public Shadows Property SelectedValue() As Object
        Get
            Return SelectedItem
        End Get
        Set(ByVal value As Object)
            SelectedIndex = Items.IndexOf(value)
        End Set
    End Property

    Protected Overrides Sub OnFormat(ByVal e As ListControlConvertEventArgs)
        If TypeOf e.ListItem Is AVCLevelsEnum Then e.Value = AvcProfileTable.LevelName(CType(e.ListItem, AVCLevelsEnum))
        MyBase.OnFormat(e)
    End Sub
End Class
