<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SlideShowImageCtl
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
        Me.OpenFileButton = New System.Windows.Forms.Button()
        Me.PreviewPictureBox = New System.Windows.Forms.PictureBox()
        Me.ClearButton = New System.Windows.Forms.Button()
        Me.IndividualDurationCheckBox = New System.Windows.Forms.CheckBox()
        Me.IndividualDurationTextBox = New System.Windows.Forms.TextBox()
        Me.ImageShowTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.IndividualDurationLabel = New System.Windows.Forms.Label()
        CType(Me.PreviewPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OpenFileButton
        '
        Me.OpenFileButton.Location = New System.Drawing.Point(3, 3)
        Me.OpenFileButton.Name = "OpenFileButton"
        Me.OpenFileButton.Size = New System.Drawing.Size(100, 25)
        Me.OpenFileButton.TabIndex = 0
        Me.OpenFileButton.Text = "Load Image..."
        Me.OpenFileButton.UseVisualStyleBackColor = True
        '
        'PreviewPictureBox
        '
        Me.PreviewPictureBox.BackColor = System.Drawing.Color.White
        Me.PreviewPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PreviewPictureBox.Location = New System.Drawing.Point(3, 34)
        Me.PreviewPictureBox.Name = "PreviewPictureBox"
        Me.PreviewPictureBox.Size = New System.Drawing.Size(100, 75)
        Me.PreviewPictureBox.TabIndex = 1
        Me.PreviewPictureBox.TabStop = False
        '
        'ClearButton
        '
        Me.ClearButton.Enabled = False
        Me.ClearButton.Location = New System.Drawing.Point(3, 217)
        Me.ClearButton.Name = "ClearButton"
        Me.ClearButton.Size = New System.Drawing.Size(100, 25)
        Me.ClearButton.TabIndex = 6
        Me.ClearButton.Text = "Discard"
        Me.ClearButton.UseVisualStyleBackColor = True
        '
        'IndividualDurationCheckBox
        '
        Me.IndividualDurationCheckBox.Location = New System.Drawing.Point(4, 114)
        Me.IndividualDurationCheckBox.Name = "IndividualDurationCheckBox"
        Me.IndividualDurationCheckBox.Size = New System.Drawing.Size(105, 45)
        Me.IndividualDurationCheckBox.TabIndex = 2
        Me.IndividualDurationCheckBox.Text = "IndividualDurationCheckBox"
        Me.IndividualDurationCheckBox.UseVisualStyleBackColor = True
        '
        'IndividualDurationTextBox
        '
        Me.IndividualDurationTextBox.Enabled = False
        Me.IndividualDurationTextBox.Location = New System.Drawing.Point(72, 165)
        Me.IndividualDurationTextBox.Name = "IndividualDurationTextBox"
        Me.IndividualDurationTextBox.Size = New System.Drawing.Size(33, 20)
        Me.IndividualDurationTextBox.TabIndex = 4
        '
        'ImageShowTypeComboBox
        '
        Me.ImageShowTypeComboBox.DisplayMember = "0"
        Me.ImageShowTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ImageShowTypeComboBox.FormattingEnabled = True
        Me.ImageShowTypeComboBox.Location = New System.Drawing.Point(3, 191)
        Me.ImageShowTypeComboBox.Name = "ImageShowTypeComboBox"
        Me.ImageShowTypeComboBox.Size = New System.Drawing.Size(100, 21)
        Me.ImageShowTypeComboBox.TabIndex = 5
        '
        'IndividualDurationLabel
        '
        Me.IndividualDurationLabel.AutoSize = True
        Me.IndividualDurationLabel.Location = New System.Drawing.Point(5, 169)
        Me.IndividualDurationLabel.Name = "IndividualDurationLabel"
        Me.IndividualDurationLabel.Size = New System.Drawing.Size(97, 13)
        Me.IndividualDurationLabel.TabIndex = 3
        Me.IndividualDurationLabel.Text = "SlideShow-interval:"
        '
        'SlideShowImageCtl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.IndividualDurationLabel)
        Me.Controls.Add(Me.ImageShowTypeComboBox)
        Me.Controls.Add(Me.IndividualDurationTextBox)
        Me.Controls.Add(Me.IndividualDurationCheckBox)
        Me.Controls.Add(Me.ClearButton)
        Me.Controls.Add(Me.PreviewPictureBox)
        Me.Controls.Add(Me.OpenFileButton)
        Me.Name = "SlideShowImageCtl"
        Me.Size = New System.Drawing.Size(127, 248)
        CType(Me.PreviewPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OpenFileButton As System.Windows.Forms.Button
    Friend WithEvents PreviewPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents ClearButton As System.Windows.Forms.Button
    Friend WithEvents IndividualDurationCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents IndividualDurationTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ImageShowTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents IndividualDurationLabel As System.Windows.Forms.Label

End Class
