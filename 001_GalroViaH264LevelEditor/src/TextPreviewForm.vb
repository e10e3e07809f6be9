' Shows a block of text in a form, where the user can copy it to the clipboard, save it as a text
' file or print it through a preview dialog. SetMessage and GetMessage set and read the text box
' that every action uses, and the PrintPage handler draws that text when the preview asks for a
' page.
Partial Friend NotInheritable Class TextPreviewForm
    Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Used only for printing.
  ''' </summary>
  Private printFont As System.Drawing.Font = New System.Drawing.Font("Arial", 10.0!)

  Public Function GetMessage() As String
    Return Me.MessageTextBox.Text
  End Function

  ''' <summary>
  ''' Resetting the selection after the text is set leaves nothing highlighted and the caret at the
  ''' top.
  ''' </summary>
  Public Sub SetMessage(ByVal value As String)
    Me.MessageTextBox.Text = value
    Me.MessageTextBox.SelectionLength = 0
    Me.MessageTextBox.SelectionStart = 0
  End Sub

  Private Sub TextPreviewForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    ' Puts BuildTitle's name and version in front of the title set in the designer.
    Me.Text = Me.BuildTitle() & " - " & Me.Text : Me.TitleLabel.Text = My.Resources.Util__Load_Message_label_text
  End Sub

  Private Sub PrintButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintButton.Click
    Me.PrintDocument.DocumentName = My.Resources.Util_LoadFile_Util
    ' Removed first, so a later click does not attach the handler once more.
    RemoveHandler Me.PrintDocument.PrintPage, AddressOf PrintPage
    AddHandler Me.PrintDocument.PrintPage, AddressOf PrintPage
    Me.PrintPreview.Document.DocumentName = My.Resources.Util_LoadFile_Util

    ' These settings apply to the preview's document: landscape, with 40 on every margin, which
    ' PageSettings measures in hundredths of an inch.
    Dim pageSettings As Drawing.Printing.PageSettings = Me.PrintPreview.Document.DefaultPageSettings
    pageSettings.Landscape = True : pageSettings.Margins.Top = 40 : pageSettings.Margins.Bottom = 40 : pageSettings.Margins.Left = 40 : pageSettings.Margins.Right = 40

    Me.PrintPreview.ShowDialog()
  End Sub

  Private Sub PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
    Dim ycoord As Single = 0, xcoord As Single = 0
    xcoord = e.MarginBounds.Left : ycoord = e.MarginBounds.Top

    If MessageTextBox.Text <> String.Empty Then
      ' The whole text is drawn in one call from the top-left margin corner, with no wrapping or
      ' splitting across pages.
      e.Graphics.DrawString(MessageTextBox.Text, printFont, Brushes.Black, xcoord, ycoord, New StringFormat())
    End If
    ' One page ends the print job, whatever the length of the text.
    e.HasMorePages = False
  End Sub

  Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseButton.Click
    Me.Close()
  End Sub

  Private Sub CopyButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyButton.Click
    Clipboard.SetDataObject(Me.MessageTextBox.Text)
    MessageBox.Show(My.Resources.Util_CopyToClipboardText_text_copied_to_the_clipboard, String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
  End Sub

  Private Sub SaveToFileButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveToFileButton.Click
    Dim fileWriter As IO.StreamWriter = Nothing, objSFD As New SaveFileDialog
    Try
      With objSFD
        .AddExtension = True : .OverwritePrompt = True : .Title = My.Resources.Util_SaveToTxtFile_Save_To : .Filter = My.Resources.Util_SaveToTxtFile_TXT_File
        ' The suggested name adds a yyyyMMdd_hhmmss timestamp and .txt to the resource prefix.
        .FileName = My.Resources.Util_SaveToTxtFile_log_ & DateTime.Now.ToString("yyyyMMdd_hhmmss") & ".txt"
        If .ShowDialog = Windows.Forms.DialogResult.OK Then
          ' OpenFile creates or truncates the chosen file, and the writer is closed in Finally
          ' whether or not writing failed.
          fileWriter = New System.IO.StreamWriter(.OpenFile)
          fileWriter.Write(Me.MessageTextBox.Text) : fileWriter.Flush()
        End If
      End With
    Catch ex As Exception
      ErrorDialog.ShowException(ex)
    Finally
      If fileWriter IsNot Nothing Then fileWriter.Close()
    End Try
  End Sub

  Public Function BuildTitle() As String
    Dim exeAssemblyName As System.Reflection.AssemblyName
    exeAssemblyName = System.Reflection.Assembly.GetExecutingAssembly.GetName() : Return String.Format(My.Resources.Util_GetTitle_0__Version__1_3, exeAssemblyName.Name, exeAssemblyName.Version.ToString(3))
  End Function

End Class
