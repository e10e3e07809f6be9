<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdReplace = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblOriginalProfileLevel = New System.Windows.Forms.Label()
        Me.grpProfile = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdDonate = New System.Windows.Forms.Button()
        Me.logger = New GalroVia.H264LevelEditor.LogBox()
        Me.cmbNewLevel = New GalroVia.H264LevelEditor.AVCLevelsComboBox()
        Me.FileSelectorLabel1 = New GalroVia.H264LevelEditor.FileSelectorLabel()
        Me.GroupBox1.SuspendLayout()
        Me.grpProfile.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(44, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Profile:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 51)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(32, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Level:"
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(355, 303)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(75, 31)
        Me.cmdClose.TabIndex = 6
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdReplace
        '
        Me.cmdReplace.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdReplace.Enabled = False
        Me.cmdReplace.Location = New System.Drawing.Point(301, 39)
        Me.cmdReplace.Name = "cmdReplace"
        Me.cmdReplace.Size = New System.Drawing.Size(111, 31)
        Me.cmdReplace.TabIndex = 4
        Me.cmdReplace.Text = "&Replace with:"
        Me.cmdReplace.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.FileSelectorLabel1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 11)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(418, 77)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "MP4 video file to adjust"
        '
        'lblOriginalProfileLevel
        '
        Me.lblOriginalProfileLevel.BackColor = System.Drawing.SystemColors.Window
        Me.lblOriginalProfileLevel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblOriginalProfileLevel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOriginalProfileLevel.Location = New System.Drawing.Point(59, 22)
        Me.lblOriginalProfileLevel.Name = "lblOriginalProfileLevel"
        Me.lblOriginalProfileLevel.Size = New System.Drawing.Size(147, 22)
        Me.lblOriginalProfileLevel.TabIndex = 1
        Me.lblOriginalProfileLevel.Text = "Baseline profile level 3.0"
        Me.lblOriginalProfileLevel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'grpProfile
        '
        Me.grpProfile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpProfile.Controls.Add(Me.cmbNewLevel)
        Me.grpProfile.Controls.Add(Me.Label3)
        Me.grpProfile.Controls.Add(Me.lblOriginalProfileLevel)
        Me.grpProfile.Controls.Add(Me.Label4)
        Me.grpProfile.Controls.Add(Me.cmdReplace)
        Me.grpProfile.Location = New System.Drawing.Point(12, 94)
        Me.grpProfile.Name = "grpProfile"
        Me.grpProfile.Size = New System.Drawing.Size(418, 76)
        Me.grpProfile.TabIndex = 1
        Me.grpProfile.TabStop = False
        Me.grpProfile.Text = "Profile selection"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 182)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(28, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Log:"
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.Location = New System.Drawing.Point(12, 303)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(99, 31)
        Me.cmdHelp.TabIndex = 4
        Me.cmdHelp.Text = "&Help"
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'cmdDonate
        '
        Me.cmdDonate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdDonate.Image = My.Resources.Resources.paypal
        Me.cmdDonate.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdDonate.Location = New System.Drawing.Point(117, 303)
        Me.cmdDonate.Name = "cmdDonate"
        Me.cmdDonate.Size = New System.Drawing.Size(101, 31)
        Me.cmdDonate.TabIndex = 5
        Me.cmdDonate.Text = "Donate"
        Me.cmdDonate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdDonate.UseVisualStyleBackColor = True
        '
        'logger
        '
        Me.logger.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.logger.Location = New System.Drawing.Point(12, 198)
        Me.logger.Name = "logger"
        Me.logger.Size = New System.Drawing.Size(418, 99)
        Me.logger.TabIndex = 3
        '
        'cmbNewLevel
        '
        Me.cmbNewLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNewLevel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbNewLevel.FormattingEnabled = True
        Me.cmbNewLevel.Location = New System.Drawing.Point(59, 47)
        Me.cmbNewLevel.MaxDropDownItems = 20
        Me.cmbNewLevel.Name = "cmbNewLevel"
        Me.cmbNewLevel.SelectedItem = Global.GalroVia.H264LevelEditor.AVCLevelsEnum.Unknown
        Me.cmbNewLevel.SelectedValue = Global.GalroVia.H264LevelEditor.AVCLevelsEnum.Unknown
        Me.cmbNewLevel.Size = New System.Drawing.Size(147, 22)
        Me.cmbNewLevel.TabIndex = 3
        '
        'FileSelectorLabel1
        '
        Me.FileSelectorLabel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FileSelectorLabel1.DataBindings.Add(New System.Windows.Forms.Binding("Filename", My.MySettings.Default, "Filename", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.FileSelectorLabel1.SetDialogTitle("Please select a Level Editor file:")
        Me.FileSelectorLabel1.Filename = My.MySettings.Default.Filename
        Me.FileSelectorLabel1.Location = New System.Drawing.Point(6, 19)
        Me.FileSelectorLabel1.MaximumSize = New System.Drawing.Size(10000, 80)
        Me.FileSelectorLabel1.MinimumSize = New System.Drawing.Size(100, 20)
        Me.FileSelectorLabel1.Name = "FileSelectorLabel1"
        Me.FileSelectorLabel1.Size = New System.Drawing.Size(406, 52)
        Me.FileSelectorLabel1.TabIndex = 0
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(442, 346)
        Me.Controls.Add(Me.logger)
        Me.Controls.Add(Me.cmdDonate)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.grpProfile)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdClose)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimumSize = New System.Drawing.Size(450, 380)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Level Code from MP4 file"
        Me.GroupBox1.ResumeLayout(False)
        Me.grpProfile.ResumeLayout(False)
        Me.grpProfile.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FileSelectorLabel1 As GalroVia.H264LevelEditor.FileSelectorLabel
    Friend WithEvents logger As LogBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbNewLevel As GalroVia.H264LevelEditor.AVCLevelsComboBox
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdReplace As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents grpProfile As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdDonate As System.Windows.Forms.Button
    Friend WithEvents lblOriginalProfileLevel As System.Windows.Forms.Label

End Class
