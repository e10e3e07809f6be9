' A WinForms user control that shows a file path in a label and lets the user change it, either
' through an open-file dialog or by dropping files onto the label. Every change goes through the
' Filename property, which raises FilenameChanged only when the text actually differs. The dialog
' title and filter are kept in fields, set to defaults in the constructor and read when the button
' is clicked. Callers can therefore change them at any time before a click.
Imports System.IO
Imports System.ComponentModel

''' <summary>User Control allowing us to choose the input file.</summary>
''' <remarks>Generates a <see cref="FilenameChanged"></see> event when the file name is changed.</remarks>
Public NotInheritable Class FileSelectorLabel
    Public Sub New()
        SetDialogTitle("Select file")
        SetDialogFilter("All files (*.*)|*.*")
        InitializeComponent()
    End Sub

#Region "Variables and Events"

    ''' <summary>Indicates that the filename has changed.</summary>
    Public Event FilenameChanged As EventHandler

    Private privDialogTitle As String
    Private privDialogFilter As String

#End Region

#Region "Properties imports"

    ''' <summary>Dialog title.</summary>
    Public Function GetDialogTitle() As String
        Return privDialogTitle
    End Function

    Public Sub SetDialogTitle(ByVal value As String)
        privDialogTitle = value
    End Sub

    ''' <summary>Dialog filter.</summary>
    Public Function GetDialogFilter() As String
        Return privDialogFilter
    End Function

    Public Sub SetDialogFilter(ByVal value As String)
        privDialogFilter = value
    End Sub

    <Bindable(True)> _
    <DefaultValue("")> _
     Public Property Filename() As String
        Get
            Return lblFilename.Text
        End Get
        Set(ByVal value As String)
            ' Because of this check, setting the path already shown raises no event. Dropping the
            ' same file again is one such case.
            If lblFilename.Text <> value Then
                lblFilename.Text = value
                RaiseEvent FilenameChanged(Me, EventArgs.Empty)
            End If
        End Set
    End Property

#End Region

#Region "Events Management"

    Private Sub cmdSelect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSelect.Click
        Using Dialog As New OpenFileDialog
            With Dialog
                .Title = GetDialogTitle()
                .Filter = GetDialogFilter()
                .FileName = Filename
                Dim initialDirectory As String
                ' The personal documents folder is the fallback. It is replaced by the current
                ' file's folder when GetDirectoryName succeeds. If GetDirectoryName throws, for
                ' example on invalid path characters, the exception is swallowed and the fallback
                ' stays.
                initialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
                Try
                    initialDirectory = Path.GetDirectoryName(Filename)
                Catch ex As Exception
                End Try
                .InitialDirectory = initialDirectory
                ' Only an OK result assigns the path, so Cancel leaves the current file unchanged
                ' and raises nothing.
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    Filename = .FileName
                End If
            End With
        End Using
    End Sub


    ''' <summary>Manage dragging</summary>
    Private Sub lblFilename_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lblFilename.DragOver
        ' Only file-drop data gets the Copy effect. For anything else the effect is None, so the
        ' no-drop cursor shows and a drop is not accepted.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>Manage dropping</summary>
    Private Sub lblFilename_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lblFilename.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim s() As String
            s = CType(e.Data.GetData(DataFormats.FileDrop), String())
            ' When several files are dropped, only the first becomes the filename.
            If s.Length > 0 Then Filename = s(0)
        End If
    End Sub
#End Region

End Class
