<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MappingKindDlg
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.MappedNetworkDriveRadioButton = New System.Windows.Forms.RadioButton()
        Me.UNCPathRadioButton = New System.Windows.Forms.RadioButton()
        Me.MappedNetworkDriveTextBox = New System.Windows.Forms.TextBox()
        Me.UNCPathTextBox = New System.Windows.Forms.TextBox()
        Me.NetworkDriveLabel = New System.Windows.Forms.Label()
        Me.UNCPathLabel = New System.Windows.Forms.Label()
        Me.UserNameTextBox = New System.Windows.Forms.TextBox()
        Me.UserNameLabel = New System.Windows.Forms.Label()
        Me.UserPasswordTextBox = New System.Windows.Forms.TextBox()
        Me.UserPasswordLabel = New System.Windows.Forms.Label()
        Me.MNDFolderBrowserDialogButton = New System.Windows.Forms.Button()
        Me.UNCFolderBrowserDialogButton = New System.Windows.Forms.Button()
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.HelpMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.MenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(435, 231)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 12
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Abbrechen"
        '
        'MappedNetworkDriveRadioButton
        '
        Me.MappedNetworkDriveRadioButton.AutoSize = True
        Me.MappedNetworkDriveRadioButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MappedNetworkDriveRadioButton.Location = New System.Drawing.Point(6, 7)
        Me.MappedNetworkDriveRadioButton.Name = "MappedNetworkDriveRadioButton"
        Me.MappedNetworkDriveRadioButton.Size = New System.Drawing.Size(131, 17)
        Me.MappedNetworkDriveRadioButton.TabIndex = 0
        Me.MappedNetworkDriveRadioButton.TabStop = True
        Me.MappedNetworkDriveRadioButton.Text = "&Mapped network drive"
        Me.MappedNetworkDriveRadioButton.UseVisualStyleBackColor = True
        '
        'UNCPathRadioButton
        '
        Me.UNCPathRadioButton.AutoSize = True
        Me.UNCPathRadioButton.Location = New System.Drawing.Point(7, 79)
        Me.UNCPathRadioButton.Name = "UNCPathRadioButton"
        Me.UNCPathRadioButton.Size = New System.Drawing.Size(73, 17)
        Me.UNCPathRadioButton.TabIndex = 4
        Me.UNCPathRadioButton.TabStop = True
        Me.UNCPathRadioButton.Text = "&UNC Path"
        Me.UNCPathRadioButton.UseVisualStyleBackColor = True
        '
        'MappedNetworkDriveTextBox
        '
        Me.MappedNetworkDriveTextBox.Location = New System.Drawing.Point(38, 46)
        Me.MappedNetworkDriveTextBox.Name = "MappedNetworkDriveTextBox"
        Me.MappedNetworkDriveTextBox.Size = New System.Drawing.Size(541, 20)
        Me.MappedNetworkDriveTextBox.TabIndex = 3
        '
        'UNCPathTextBox
        '
        Me.UNCPathTextBox.Location = New System.Drawing.Point(39, 119)
        Me.UNCPathTextBox.Name = "UNCPathTextBox"
        Me.UNCPathTextBox.Size = New System.Drawing.Size(541, 20)
        Me.UNCPathTextBox.TabIndex = 7
        '
        'NetworkDriveLabel
        '
        Me.NetworkDriveLabel.AutoSize = True
        Me.NetworkDriveLabel.Location = New System.Drawing.Point(35, 30)
        Me.NetworkDriveLabel.Name = "NetworkDriveLabel"
        Me.NetworkDriveLabel.Size = New System.Drawing.Size(76, 13)
        Me.NetworkDriveLabel.TabIndex = 2
        Me.NetworkDriveLabel.Text = "&Network drive:"
        '
        'UNCPathLabel
        '
        Me.UNCPathLabel.AutoSize = True
        Me.UNCPathLabel.Location = New System.Drawing.Point(36, 103)
        Me.UNCPathLabel.Name = "UNCPathLabel"
        Me.UNCPathLabel.Size = New System.Drawing.Size(58, 13)
        Me.UNCPathLabel.TabIndex = 6
        Me.UNCPathLabel.Text = "UN&C Path:"
        '
        'UserNameTextBox
        '
        Me.UserNameTextBox.Location = New System.Drawing.Point(39, 160)
        Me.UserNameTextBox.Name = "UserNameTextBox"
        Me.UserNameTextBox.Size = New System.Drawing.Size(541, 20)
        Me.UserNameTextBox.TabIndex = 9
        '
        'UserNameLabel
        '
        Me.UserNameLabel.AutoSize = True
        Me.UserNameLabel.Location = New System.Drawing.Point(36, 144)
        Me.UserNameLabel.Name = "UserNameLabel"
        Me.UserNameLabel.Size = New System.Drawing.Size(68, 13)
        Me.UserNameLabel.TabIndex = 8
        Me.UserNameLabel.Text = "User's n&ame:"
        '
        'UserPasswordTextBox
        '
        Me.UserPasswordTextBox.Location = New System.Drawing.Point(39, 202)
        Me.UserPasswordTextBox.Name = "UserPasswordTextBox"
        Me.UserPasswordTextBox.Size = New System.Drawing.Size(541, 20)
        Me.UserPasswordTextBox.TabIndex = 11
        Me.UserPasswordTextBox.UseSystemPasswordChar = True
        '
        'UserPasswordLabel
        '
        Me.UserPasswordLabel.AutoSize = True
        Me.UserPasswordLabel.Location = New System.Drawing.Point(36, 186)
        Me.UserPasswordLabel.Name = "UserPasswordLabel"
        Me.UserPasswordLabel.Size = New System.Drawing.Size(87, 13)
        Me.UserPasswordLabel.TabIndex = 10
        Me.UserPasswordLabel.Text = "User's pass&word:"
        '
        'MNDFolderBrowserDialogButton
        '
        Me.MNDFolderBrowserDialogButton.Location = New System.Drawing.Point(538, 23)
        Me.MNDFolderBrowserDialogButton.Name = "MNDFolderBrowserDialogButton"
        Me.MNDFolderBrowserDialogButton.Size = New System.Drawing.Size(40, 20)
        Me.MNDFolderBrowserDialogButton.TabIndex = 1
        Me.MNDFolderBrowserDialogButton.Text = "..."
        Me.MNDFolderBrowserDialogButton.UseVisualStyleBackColor = True
        '
        'UNCFolderBrowserDialogButton
        '
        Me.UNCFolderBrowserDialogButton.Location = New System.Drawing.Point(539, 96)
        Me.UNCFolderBrowserDialogButton.Name = "UNCFolderBrowserDialogButton"
        Me.UNCFolderBrowserDialogButton.Size = New System.Drawing.Size(40, 20)
        Me.UNCFolderBrowserDialogButton.TabIndex = 5
        Me.UNCFolderBrowserDialogButton.Text = "..."
        Me.UNCFolderBrowserDialogButton.UseVisualStyleBackColor = True
        '
        'MenuStrip
        '
        ' Set before the item joins the strip: Mono registers the shortcut key of an item on a hidden strip only then.
        Me.HelpMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpMenuItem})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Size = New System.Drawing.Size(600, 24)
        Me.MenuStrip.TabIndex = 14
        Me.MenuStrip.Text = "MenuStrip"
        Me.MenuStrip.Visible = False
        '
        'HelpMenuItem
        '
        Me.HelpMenuItem.Name = "HelpMenuItem"
        Me.HelpMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpMenuItem.Text = "Help"
        '
        'MappingKindDlg
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(593, 269)
        Me.Controls.Add(Me.UNCFolderBrowserDialogButton)
        Me.Controls.Add(Me.MNDFolderBrowserDialogButton)
        Me.Controls.Add(Me.UserPasswordLabel)
        Me.Controls.Add(Me.UserPasswordTextBox)
        Me.Controls.Add(Me.UserNameLabel)
        Me.Controls.Add(Me.UserNameTextBox)
        Me.Controls.Add(Me.UNCPathLabel)
        Me.Controls.Add(Me.NetworkDriveLabel)
        Me.Controls.Add(Me.UNCPathTextBox)
        Me.Controls.Add(Me.MappedNetworkDriveTextBox)
        Me.Controls.Add(Me.UNCPathRadioButton)
        Me.Controls.Add(Me.MappedNetworkDriveRadioButton)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.MenuStrip)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MainMenuStrip = Me.MenuStrip
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MappingKindDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Remote Server"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents MappedNetworkDriveRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents UNCPathRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents MappedNetworkDriveTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UNCPathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NetworkDriveLabel As System.Windows.Forms.Label
    Friend WithEvents UNCPathLabel As System.Windows.Forms.Label
    Friend WithEvents UserNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UserNameLabel As System.Windows.Forms.Label
    Friend WithEvents UserPasswordTextBox As System.Windows.Forms.TextBox
    Friend WithEvents UserPasswordLabel As System.Windows.Forms.Label
    Friend WithEvents MNDFolderBrowserDialogButton As Button
    Friend WithEvents UNCFolderBrowserDialogButton As Button
    Friend WithEvents MenuStrip As MenuStrip
    Friend WithEvents HelpMenuItem As ToolStripMenuItem
End Class
