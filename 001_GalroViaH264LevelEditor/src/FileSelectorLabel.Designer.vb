Partial Class FileSelectorLabel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblFilename = New System.Windows.Forms.Label
        Me.cmdSelect = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblFilename
        '
        Me.lblFilename.AllowDrop = True
        Me.lblFilename.BackColor = System.Drawing.SystemColors.Window
        Me.lblFilename.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblFilename.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblFilename.Location = New System.Drawing.Point(0, 0)
        Me.lblFilename.Name = "lblFilename"
        Me.lblFilename.Size = New System.Drawing.Size(237, 20)
        Me.lblFilename.TabIndex = 0
        '
        'cmdSelect
        '
        Me.cmdSelect.Dock = System.Windows.Forms.DockStyle.Right
        Me.cmdSelect.Location = New System.Drawing.Point(237, 0)
        Me.cmdSelect.Name = "cmdSelect"
        Me.cmdSelect.Size = New System.Drawing.Size(27, 20)
        Me.cmdSelect.TabIndex = 1
        Me.cmdSelect.Text = "...."
        Me.cmdSelect.UseVisualStyleBackColor = True
        '
        'FileSelectorLabel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lblFilename)
        Me.Controls.Add(Me.cmdSelect)
        Me.MaximumSize = New System.Drawing.Size(10000, 80)
        Me.MinimumSize = New System.Drawing.Size(100, 20)
        Me.Name = "FileSelectorLabel"
        Me.Size = New System.Drawing.Size(264, 20)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblFilename As System.Windows.Forms.Label
    Friend WithEvents cmdSelect As System.Windows.Forms.Button

End Class
