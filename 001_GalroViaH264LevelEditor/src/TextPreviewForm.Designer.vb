<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class TextPreviewForm
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PrintDocument As System.Drawing.Printing.PrintDocument
    Friend WithEvents CloseButton As ImageButton
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents MessageTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents PrintButton As ImageButton
    Friend WithEvents PrintPreview As System.Windows.Forms.PrintPreviewDialog
    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TextPreviewForm))
        Me.PrintDocument = New System.Drawing.Printing.PrintDocument
        Me.CloseButton = New ImageButton
        Me.MessageTextBox = New System.Windows.Forms.TextBox
        Me.PrintPreview = New System.Windows.Forms.PrintPreviewDialog
        Me.PrintButton = New ImageButton
        Me.LogoPictureBox = New System.Windows.Forms.PictureBox
        Me.TitleLabel = New System.Windows.Forms.Label
        Me.SaveToFileButton = New ImageButton
        Me.CopyButton = New ImageButton
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SendMailButton = New ImageButton
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CloseButton
        '
        Me.CloseButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Image = CType(resources.GetObject("cmdChiudi.Image"), System.Drawing.Image)
        Me.CloseButton.Location = New System.Drawing.Point(520, 320)
        Me.CloseButton.Name = "cmdChiudi"
        Me.CloseButton.SetSizeClamped(New System.Drawing.Size(31, 32))
        Me.CloseButton.TabIndex = 5
        Me.CloseButton.TabStop = False
        Me.ToolTip.SetToolTip(Me.CloseButton, "Chiudi (ESC)")
        '
        'MessageTextBox
        '
        Me.MessageTextBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MessageTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.MessageTextBox.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MessageTextBox.Location = New System.Drawing.Point(8, 48)
        Me.MessageTextBox.Multiline = True
        Me.MessageTextBox.Name = "txtMessage"
        Me.MessageTextBox.ReadOnly = True
        Me.MessageTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.MessageTextBox.Size = New System.Drawing.Size(543, 264)
        Me.MessageTextBox.TabIndex = 1
        '
        'PrintPreview
        '
        Me.PrintPreview.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreview.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreview.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreview.Document = Me.PrintDocument
        Me.PrintPreview.Enabled = True
        Me.PrintPreview.Icon = CType(resources.GetObject("PPW.Icon"), System.Drawing.Icon)
        Me.PrintPreview.Name = "PPW"
        Me.PrintPreview.Visible = False
        '
        'PrintButton
        '
        Me.PrintButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PrintButton.Image = CType(resources.GetObject("cmdPrint.Image"), System.Drawing.Image)
        Me.PrintButton.Location = New System.Drawing.Point(56, 320)
        Me.PrintButton.Name = "cmdPrint"
        Me.PrintButton.SetSizeClamped(New System.Drawing.Size(40, 32))
        Me.PrintButton.TabIndex = 3
        Me.PrintButton.TabStop = False
        Me.ToolTip.SetToolTip(Me.PrintButton, "Stampa")
        '
        'LogoPictureBox
        '
        Me.LogoPictureBox.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.LogoPictureBox.Location = New System.Drawing.Point(8, 8)
        Me.LogoPictureBox.Name = "PictureBox1"
        Me.LogoPictureBox.Size = New System.Drawing.Size(32, 40)
        Me.LogoPictureBox.TabIndex = 3
        Me.LogoPictureBox.TabStop = False
        '
        'TitleLabel
        '
        Me.TitleLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TitleLabel.Location = New System.Drawing.Point(48, 8)
        Me.TitleLabel.Name = "lblEtichetta"
        Me.TitleLabel.Size = New System.Drawing.Size(503, 32)
        Me.TitleLabel.TabIndex = 0
        Me.TitleLabel.Text = "Message:"
        Me.TitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SaveToFileButton
        '
        Me.SaveToFileButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SaveToFileButton.Image = CType(resources.GetObject("cmdSaveToFile.Image"), System.Drawing.Image)
        Me.SaveToFileButton.Location = New System.Drawing.Point(104, 320)
        Me.SaveToFileButton.Name = "cmdSaveToFile"
        Me.SaveToFileButton.SetSizeClamped(New System.Drawing.Size(40, 32))
        Me.SaveToFileButton.TabIndex = 4
        Me.SaveToFileButton.TabStop = False
        Me.ToolTip.SetToolTip(Me.SaveToFileButton, "Save to file")
        '
        'CopyButton
        '
        Me.CopyButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CopyButton.Image = CType(resources.GetObject("cmdCopy.Image"), System.Drawing.Image)
        Me.CopyButton.Location = New System.Drawing.Point(8, 320)
        Me.CopyButton.Name = "cmdCopy"
        Me.CopyButton.SetSizeClamped(New System.Drawing.Size(40, 32))
        Me.CopyButton.TabIndex = 2
        Me.CopyButton.TabStop = False
        Me.ToolTip.SetToolTip(Me.CopyButton, "Copy the text to the clipboard")
        '
        'SendMailButton
        '
        Me.SendMailButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SendMailButton.Image = CType(resources.GetObject("cmdSendMail.Image"), System.Drawing.Image)
        Me.SendMailButton.Location = New System.Drawing.Point(152, 320)
        Me.SendMailButton.Name = "cmdSendMail"
        Me.SendMailButton.SetSizeClamped(New System.Drawing.Size(40, 32))
        Me.SendMailButton.TabIndex = 4
        Me.SendMailButton.TabStop = False
        Me.ToolTip.SetToolTip(Me.SendMailButton, "Save to file")
        Me.SendMailButton.Visible = False
        '
        'TextPreviewForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(560, 357)
        Me.ControlBox = False
        Me.Controls.Add(Me.CopyButton)
        Me.Controls.Add(Me.LogoPictureBox)
        Me.Controls.Add(Me.TitleLabel)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.PrintButton)
        Me.Controls.Add(Me.MessageTextBox)
        Me.Controls.Add(Me.SaveToFileButton)
        Me.Controls.Add(Me.SendMailButton)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(432, 264)
        Me.Name = "Util"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Util"
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

  Friend WithEvents SaveToFileButton As ImageButton
  Friend WithEvents CopyButton As ImageButton
  Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
  Friend WithEvents SendMailButton As ImageButton
End Class
