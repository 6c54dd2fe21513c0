Partial Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.MainMenu = New System.Windows.Forms.MenuStrip
        Me.FileMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FileCloseMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpDocumentationMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripHelpAboutSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.HelpAboutMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeviceGroupBox = New System.Windows.Forms.GroupBox
        Me.KindOfDevicesComboBox = New System.Windows.Forms.ComboBox
        Me.UploadToAllButton = New System.Windows.Forms.Button
        Me.UploadProgressBar = New System.Windows.Forms.ProgressBar
        Me.ConnectionLabel = New System.Windows.Forms.Label
        Me.SerialNumberLabel = New System.Windows.Forms.Label
        Me.FirmwareLabel = New System.Windows.Forms.Label
        Me.TypeLabel = New System.Windows.Forms.Label
        Me.RemoteServerGroupBox = New System.Windows.Forms.GroupBox
        Me.NetworkPathLabel = New System.Windows.Forms.Label
        Me.ConfigUploadProgressBar = New System.Windows.Forms.ProgressBar
        Me.UploadToRemoteServerButton = New System.Windows.Forms.Button
        Me.SetRemoteServerButton = New System.Windows.Forms.Button
        Me.NetworkPathTextBox = New System.Windows.Forms.TextBox
        Me.PadTypeTabControl = New System.Windows.Forms.TabControl
        Me.DeltaTabPage = New System.Windows.Forms.TabPage
        Me.DeltaPicturesGroupBox = New System.Windows.Forms.GroupBox
        Me.DeltaSlideShowImagePanel = New System.Windows.Forms.Panel
        Me.DeltaDurationLabel = New System.Windows.Forms.Label
        Me.DeltaDurationTextBox = New System.Windows.Forms.TextBox
        Me.GammaTabPage = New System.Windows.Forms.TabPage
        Me.GammaPicturesGroupBox = New System.Windows.Forms.GroupBox
        Me.GammaSlideShowImagePanel = New System.Windows.Forms.Panel
        Me.GammaDurationLabel = New System.Windows.Forms.Label
        Me.GammaDurationTextBox = New System.Windows.Forms.TextBox
        Me.OmegaTabPage = New System.Windows.Forms.TabPage
        Me.OmegaPicturesGroupBox = New System.Windows.Forms.GroupBox
        Me.OmegaSlideShowImagePanel = New System.Windows.Forms.Panel
        Me.OmegaDurationLabel = New System.Windows.Forms.Label
        Me.OmegaDurationTextBox = New System.Windows.Forms.TextBox
        Me.AlphaTabPage = New System.Windows.Forms.TabPage
        Me.AlphaPicturesGroupBox = New System.Windows.Forms.GroupBox
        Me.AlphaSlideShowImagePanel = New System.Windows.Forms.Panel
        Me.AlphaDurationLabel = New System.Windows.Forms.Label
        Me.AlphaDurationTextBox = New System.Windows.Forms.TextBox
        Me.SigmaTabPage = New System.Windows.Forms.TabPage
        Me.SigmaPicturesGroupBox = New System.Windows.Forms.GroupBox
        Me.SigmaSlideShowImagePanel = New System.Windows.Forms.Panel
        Me.ImagePathToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.MainMenu.SuspendLayout()
        Me.DeviceGroupBox.SuspendLayout()
        Me.RemoteServerGroupBox.SuspendLayout()
        Me.PadTypeTabControl.SuspendLayout()
        Me.DeltaTabPage.SuspendLayout()
        Me.DeltaPicturesGroupBox.SuspendLayout()
        Me.GammaTabPage.SuspendLayout()
        Me.GammaPicturesGroupBox.SuspendLayout()
        Me.OmegaTabPage.SuspendLayout()
        Me.OmegaPicturesGroupBox.SuspendLayout()
        Me.AlphaTabPage.SuspendLayout()
        Me.AlphaPicturesGroupBox.SuspendLayout()
        Me.SigmaTabPage.SuspendLayout()
        Me.SigmaPicturesGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu
        '
        Me.MainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileMenuItem, Me.HelpMenuItem})
        Me.MainMenu.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu.Name = "MainMenu"
        Me.MainMenu.Size = New System.Drawing.Size(781, 24)
        Me.MainMenu.TabIndex = 0
        '
        'FileMenuItem
        '
        Me.FileMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileCloseMenuItem})
        Me.FileMenuItem.Name = "FileMenuItem"
        Me.FileMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileMenuItem.Text = "&File"
        '
        'FileCloseMenuItem
        '
        Me.FileCloseMenuItem.Name = "FileCloseMenuItem"
        Me.FileCloseMenuItem.Size = New System.Drawing.Size(92, 22)
        Me.FileCloseMenuItem.Text = "&Exit"
        '
        'HelpMenuItem
        '
        Me.HelpMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpDocumentationMenuItem, Me.ToolStripHelpAboutSeparator, Me.HelpAboutMenuItem})
        Me.HelpMenuItem.Name = "HelpMenuItem"
        Me.HelpMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpMenuItem.Text = "&Help"
        '
        'HelpDocumentationMenuItem
        '
        Me.HelpDocumentationMenuItem.Name = "HelpDocumentationMenuItem"
        Me.HelpDocumentationMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.HelpDocumentationMenuItem.Size = New System.Drawing.Size(118, 22)
        Me.HelpDocumentationMenuItem.Text = "&Help"
        '
        'ToolStripHelpAboutSeparator
        '
        Me.ToolStripHelpAboutSeparator.Name = "ToolStripHelpAboutSeparator"
        Me.ToolStripHelpAboutSeparator.Size = New System.Drawing.Size(115, 6)
        '
        'HelpAboutMenuItem
        '
        Me.HelpAboutMenuItem.Name = "HelpAboutMenuItem"
        Me.HelpAboutMenuItem.Size = New System.Drawing.Size(118, 22)
        Me.HelpAboutMenuItem.Text = "&About"
        '
        'DeviceGroupBox
        '
        Me.DeviceGroupBox.BackColor = System.Drawing.Color.Beige
        Me.DeviceGroupBox.Controls.Add(Me.KindOfDevicesComboBox)
        Me.DeviceGroupBox.Controls.Add(Me.UploadToAllButton)
        Me.DeviceGroupBox.Controls.Add(Me.UploadProgressBar)
        Me.DeviceGroupBox.Controls.Add(Me.ConnectionLabel)
        Me.DeviceGroupBox.Controls.Add(Me.SerialNumberLabel)
        Me.DeviceGroupBox.Controls.Add(Me.FirmwareLabel)
        Me.DeviceGroupBox.Controls.Add(Me.TypeLabel)
        Me.DeviceGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.DeviceGroupBox.Location = New System.Drawing.Point(0, 471)
        Me.DeviceGroupBox.Name = "DeviceGroupBox"
        Me.DeviceGroupBox.Size = New System.Drawing.Size(781, 142)
        Me.DeviceGroupBox.TabIndex = 2
        Me.DeviceGroupBox.TabStop = False
        Me.DeviceGroupBox.Text = "Local Signature Pads:"
        '
        'KindOfDevicesComboBox
        '
        Me.KindOfDevicesComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.KindOfDevicesComboBox.Location = New System.Drawing.Point(15, 46)
        Me.KindOfDevicesComboBox.Name = "KindOfDevicesComboBox"
        Me.KindOfDevicesComboBox.Size = New System.Drawing.Size(216, 21)
        Me.KindOfDevicesComboBox.TabIndex = 0
        '
        'UploadToAllButton
        '
        Me.UploadToAllButton.Location = New System.Drawing.Point(247, 43)
        Me.UploadToAllButton.Name = "UploadToAllButton"
        Me.UploadToAllButton.Size = New System.Drawing.Size(200, 25)
        Me.UploadToAllButton.TabIndex = 1
        Me.UploadToAllButton.Text = "Upload images to the devices"
        Me.UploadToAllButton.UseVisualStyleBackColor = True
        '
        'UploadProgressBar
        '
        Me.UploadProgressBar.Location = New System.Drawing.Point(15, 106)
        Me.UploadProgressBar.Name = "UploadProgressBar"
        Me.UploadProgressBar.Size = New System.Drawing.Size(755, 22)
        Me.UploadProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.UploadProgressBar.TabIndex = 6
        '
        'ConnectionLabel
        '
        Me.ConnectionLabel.AutoSize = True
        Me.ConnectionLabel.Location = New System.Drawing.Point(462, 81)
        Me.ConnectionLabel.Name = "ConnectionLabel"
        Me.ConnectionLabel.Size = New System.Drawing.Size(70, 13)
        Me.ConnectionLabel.TabIndex = 5
        Me.ConnectionLabel.Text = "Connection: -"
        '
        'SerialNumberLabel
        '
        Me.SerialNumberLabel.AutoSize = True
        Me.SerialNumberLabel.Location = New System.Drawing.Point(462, 60)
        Me.SerialNumberLabel.Name = "SerialNumberLabel"
        Me.SerialNumberLabel.Size = New System.Drawing.Size(80, 13)
        Me.SerialNumberLabel.TabIndex = 4
        Me.SerialNumberLabel.Text = "Serial number: -"
        '
        'FirmwareLabel
        '
        Me.FirmwareLabel.AutoSize = True
        Me.FirmwareLabel.Location = New System.Drawing.Point(462, 39)
        Me.FirmwareLabel.Name = "FirmwareLabel"
        Me.FirmwareLabel.Size = New System.Drawing.Size(58, 13)
        Me.FirmwareLabel.TabIndex = 3
        Me.FirmwareLabel.Text = "Firmware: -"
        '
        'TypeLabel
        '
        Me.TypeLabel.AutoSize = True
        Me.TypeLabel.Location = New System.Drawing.Point(462, 17)
        Me.TypeLabel.Name = "TypeLabel"
        Me.TypeLabel.Size = New System.Drawing.Size(40, 13)
        Me.TypeLabel.TabIndex = 2
        Me.TypeLabel.Text = "Type: -"
        '
        'RemoteServerGroupBox
        '
        Me.RemoteServerGroupBox.BackColor = System.Drawing.Color.AntiqueWhite
        Me.RemoteServerGroupBox.Controls.Add(Me.NetworkPathLabel)
        Me.RemoteServerGroupBox.Controls.Add(Me.ConfigUploadProgressBar)
        Me.RemoteServerGroupBox.Controls.Add(Me.UploadToRemoteServerButton)
        Me.RemoteServerGroupBox.Controls.Add(Me.SetRemoteServerButton)
        Me.RemoteServerGroupBox.Controls.Add(Me.NetworkPathTextBox)
        Me.RemoteServerGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.RemoteServerGroupBox.Location = New System.Drawing.Point(0, 613)
        Me.RemoteServerGroupBox.Name = "RemoteServerGroupBox"
        Me.RemoteServerGroupBox.Size = New System.Drawing.Size(781, 114)
        Me.RemoteServerGroupBox.TabIndex = 3
        Me.RemoteServerGroupBox.TabStop = False
        Me.RemoteServerGroupBox.Text = "Directory on the remote &server:"
        '
        'NetworkPathLabel
        '
        Me.NetworkPathLabel.Location = New System.Drawing.Point(12, 25)
        Me.NetworkPathLabel.Name = "NetworkPathLabel"
        Me.NetworkPathLabel.Size = New System.Drawing.Size(157, 13)
        Me.NetworkPathLabel.TabIndex = 0
        Me.NetworkPathLabel.Text = "Mapped &network drive:"
        Me.NetworkPathLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ConfigUploadProgressBar
        '
        Me.ConfigUploadProgressBar.Location = New System.Drawing.Point(15, 83)
        Me.ConfigUploadProgressBar.Name = "ConfigUploadProgressBar"
        Me.ConfigUploadProgressBar.Size = New System.Drawing.Size(755, 22)
        Me.ConfigUploadProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ConfigUploadProgressBar.TabIndex = 3
        '
        'UploadToRemoteServerButton
        '
        Me.UploadToRemoteServerButton.Location = New System.Drawing.Point(565, 50)
        Me.UploadToRemoteServerButton.Name = "UploadToRemoteServerButton"
        Me.UploadToRemoteServerButton.Size = New System.Drawing.Size(205, 25)
        Me.UploadToRemoteServerButton.TabIndex = 2
        Me.UploadToRemoteServerButton.Text = "Upload configuration"
        Me.UploadToRemoteServerButton.UseVisualStyleBackColor = True
        '
        'SetRemoteServerButton
        '
        Me.SetRemoteServerButton.Location = New System.Drawing.Point(565, 19)
        Me.SetRemoteServerButton.Name = "SetRemoteServerButton"
        Me.SetRemoteServerButton.Size = New System.Drawing.Size(205, 25)
        Me.SetRemoteServerButton.TabIndex = 1
        Me.SetRemoteServerButton.Text = "Access to the remote server..."
        Me.SetRemoteServerButton.UseVisualStyleBackColor = True
        '
        'NetworkPathTextBox
        '
        Me.NetworkPathTextBox.Location = New System.Drawing.Point(171, 22)
        Me.NetworkPathTextBox.Name = "NetworkPathTextBox"
        Me.NetworkPathTextBox.ReadOnly = True
        Me.NetworkPathTextBox.Size = New System.Drawing.Size(384, 20)
        Me.NetworkPathTextBox.TabIndex = 0
        '
        'PadTypeTabControl
        '
        Me.PadTypeTabControl.Controls.Add(Me.DeltaTabPage)
        Me.PadTypeTabControl.Controls.Add(Me.GammaTabPage)
        Me.PadTypeTabControl.Controls.Add(Me.OmegaTabPage)
        Me.PadTypeTabControl.Controls.Add(Me.AlphaTabPage)
        Me.PadTypeTabControl.Controls.Add(Me.SigmaTabPage)
        Me.PadTypeTabControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.PadTypeTabControl.Location = New System.Drawing.Point(0, 24)
        Me.PadTypeTabControl.Name = "PadTypeTabControl"
        Me.PadTypeTabControl.Padding = New System.Drawing.Point(3, 3)
        Me.PadTypeTabControl.SelectedIndex = 0
        Me.PadTypeTabControl.Size = New System.Drawing.Size(781, 447)
        Me.PadTypeTabControl.TabIndex = 1
        '
        'DeltaTabPage
        '
        Me.DeltaTabPage.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.DeltaTabPage.Controls.Add(Me.DeltaPicturesGroupBox)
        Me.DeltaTabPage.Location = New System.Drawing.Point(4, 22)
        Me.DeltaTabPage.Name = "DeltaTabPage"
        Me.DeltaTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.DeltaTabPage.Size = New System.Drawing.Size(773, 421)
        Me.DeltaTabPage.TabIndex = 4
        Me.DeltaTabPage.Text = "Delta"
        '
        'DeltaPicturesGroupBox
        '
        Me.DeltaPicturesGroupBox.BackColor = System.Drawing.SystemColors.Control
        Me.DeltaPicturesGroupBox.Controls.Add(Me.DeltaSlideShowImagePanel)
        Me.DeltaPicturesGroupBox.Controls.Add(Me.DeltaDurationLabel)
        Me.DeltaPicturesGroupBox.Controls.Add(Me.DeltaDurationTextBox)
        Me.DeltaPicturesGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DeltaPicturesGroupBox.Location = New System.Drawing.Point(3, 3)
        Me.DeltaPicturesGroupBox.Name = "DeltaPicturesGroupBox"
        Me.DeltaPicturesGroupBox.Size = New System.Drawing.Size(767, 415)
        Me.DeltaPicturesGroupBox.TabIndex = 2
        Me.DeltaPicturesGroupBox.TabStop = False
        Me.DeltaPicturesGroupBox.Text = "Signature Pad Delta:"
        '
        'DeltaSlideShowImagePanel
        '
        Me.DeltaSlideShowImagePanel.AutoScroll = True
        Me.DeltaSlideShowImagePanel.Location = New System.Drawing.Point(5, 15)
        Me.DeltaSlideShowImagePanel.Name = "DeltaSlideShowImagePanel"
        Me.DeltaSlideShowImagePanel.Size = New System.Drawing.Size(745, 313)
        Me.DeltaSlideShowImagePanel.TabIndex = 33
        '
        'DeltaDurationLabel
        '
        Me.DeltaDurationLabel.AutoSize = True
        Me.DeltaDurationLabel.Location = New System.Drawing.Point(9, 364)
        Me.DeltaDurationLabel.Name = "DeltaDurationLabel"
        Me.DeltaDurationLabel.Size = New System.Drawing.Size(97, 13)
        Me.DeltaDurationLabel.TabIndex = 20
        Me.DeltaDurationLabel.Text = "SlideShow-interval:"
        '
        'DeltaDurationTextBox
        '
        Me.DeltaDurationTextBox.Location = New System.Drawing.Point(111, 361)
        Me.DeltaDurationTextBox.Name = "DeltaDurationTextBox"
        Me.DeltaDurationTextBox.Size = New System.Drawing.Size(34, 20)
        Me.DeltaDurationTextBox.TabIndex = 32
        '
        'GammaTabPage
        '
        Me.GammaTabPage.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.GammaTabPage.Controls.Add(Me.GammaPicturesGroupBox)
        Me.GammaTabPage.Location = New System.Drawing.Point(4, 22)
        Me.GammaTabPage.Name = "GammaTabPage"
        Me.GammaTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.GammaTabPage.Size = New System.Drawing.Size(773, 421)
        Me.GammaTabPage.TabIndex = 3
        Me.GammaTabPage.Text = "Gamma"
        '
        'GammaPicturesGroupBox
        '
        Me.GammaPicturesGroupBox.BackColor = System.Drawing.SystemColors.Control
        Me.GammaPicturesGroupBox.Controls.Add(Me.GammaSlideShowImagePanel)
        Me.GammaPicturesGroupBox.Controls.Add(Me.GammaDurationLabel)
        Me.GammaPicturesGroupBox.Controls.Add(Me.GammaDurationTextBox)
        Me.GammaPicturesGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GammaPicturesGroupBox.Location = New System.Drawing.Point(3, 3)
        Me.GammaPicturesGroupBox.Name = "GammaPicturesGroupBox"
        Me.GammaPicturesGroupBox.Size = New System.Drawing.Size(767, 415)
        Me.GammaPicturesGroupBox.TabIndex = 3
        Me.GammaPicturesGroupBox.TabStop = False
        Me.GammaPicturesGroupBox.Text = "Signature Pad Gamma:"
        '
        'GammaSlideShowImagePanel
        '
        Me.GammaSlideShowImagePanel.AutoScroll = True
        Me.GammaSlideShowImagePanel.Location = New System.Drawing.Point(9, 19)
        Me.GammaSlideShowImagePanel.Name = "GammaSlideShowImagePanel"
        Me.GammaSlideShowImagePanel.Size = New System.Drawing.Size(741, 319)
        Me.GammaSlideShowImagePanel.TabIndex = 22
        '
        'GammaDurationLabel
        '
        Me.GammaDurationLabel.AutoSize = True
        Me.GammaDurationLabel.Location = New System.Drawing.Point(6, 347)
        Me.GammaDurationLabel.Name = "GammaDurationLabel"
        Me.GammaDurationLabel.Size = New System.Drawing.Size(97, 13)
        Me.GammaDurationLabel.TabIndex = 20
        Me.GammaDurationLabel.Text = "SlideShow-interval:"
        '
        'GammaDurationTextBox
        '
        Me.GammaDurationTextBox.Location = New System.Drawing.Point(157, 344)
        Me.GammaDurationTextBox.Name = "GammaDurationTextBox"
        Me.GammaDurationTextBox.Size = New System.Drawing.Size(34, 20)
        Me.GammaDurationTextBox.TabIndex = 21
        '
        'OmegaTabPage
        '
        Me.OmegaTabPage.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.OmegaTabPage.Controls.Add(Me.OmegaPicturesGroupBox)
        Me.OmegaTabPage.Location = New System.Drawing.Point(4, 22)
        Me.OmegaTabPage.Name = "OmegaTabPage"
        Me.OmegaTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.OmegaTabPage.Size = New System.Drawing.Size(773, 421)
        Me.OmegaTabPage.TabIndex = 1
        Me.OmegaTabPage.Text = "Omega"
        '
        'OmegaPicturesGroupBox
        '
        Me.OmegaPicturesGroupBox.AutoSize = True
        Me.OmegaPicturesGroupBox.BackColor = System.Drawing.SystemColors.Control
        Me.OmegaPicturesGroupBox.Controls.Add(Me.OmegaSlideShowImagePanel)
        Me.OmegaPicturesGroupBox.Controls.Add(Me.OmegaDurationLabel)
        Me.OmegaPicturesGroupBox.Controls.Add(Me.OmegaDurationTextBox)
        Me.OmegaPicturesGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OmegaPicturesGroupBox.Location = New System.Drawing.Point(3, 3)
        Me.OmegaPicturesGroupBox.Name = "OmegaPicturesGroupBox"
        Me.OmegaPicturesGroupBox.Size = New System.Drawing.Size(767, 415)
        Me.OmegaPicturesGroupBox.TabIndex = 2
        Me.OmegaPicturesGroupBox.TabStop = False
        Me.OmegaPicturesGroupBox.Text = "Signature Pad Omega:"
        '
        'OmegaSlideShowImagePanel
        '
        Me.OmegaSlideShowImagePanel.AutoScroll = True
        Me.OmegaSlideShowImagePanel.Location = New System.Drawing.Point(9, 19)
        Me.OmegaSlideShowImagePanel.Name = "OmegaSlideShowImagePanel"
        Me.OmegaSlideShowImagePanel.Size = New System.Drawing.Size(729, 317)
        Me.OmegaSlideShowImagePanel.TabIndex = 22
        '
        'OmegaDurationLabel
        '
        Me.OmegaDurationLabel.AutoSize = True
        Me.OmegaDurationLabel.Location = New System.Drawing.Point(6, 345)
        Me.OmegaDurationLabel.Name = "OmegaDurationLabel"
        Me.OmegaDurationLabel.Size = New System.Drawing.Size(97, 13)
        Me.OmegaDurationLabel.TabIndex = 20
        Me.OmegaDurationLabel.Text = "SlideShow-interval:"
        '
        'OmegaDurationTextBox
        '
        Me.OmegaDurationTextBox.Location = New System.Drawing.Point(157, 342)
        Me.OmegaDurationTextBox.Name = "OmegaDurationTextBox"
        Me.OmegaDurationTextBox.Size = New System.Drawing.Size(34, 20)
        Me.OmegaDurationTextBox.TabIndex = 21
        '
        'AlphaTabPage
        '
        Me.AlphaTabPage.AutoScroll = True
        Me.AlphaTabPage.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.AlphaTabPage.Controls.Add(Me.AlphaPicturesGroupBox)
        Me.AlphaTabPage.Location = New System.Drawing.Point(4, 22)
        Me.AlphaTabPage.Name = "AlphaTabPage"
        Me.AlphaTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.AlphaTabPage.Size = New System.Drawing.Size(773, 421)
        Me.AlphaTabPage.TabIndex = 0
        Me.AlphaTabPage.Text = "Alpha"
        '
        'AlphaPicturesGroupBox
        '
        Me.AlphaPicturesGroupBox.BackColor = System.Drawing.SystemColors.Control
        Me.AlphaPicturesGroupBox.Controls.Add(Me.AlphaSlideShowImagePanel)
        Me.AlphaPicturesGroupBox.Controls.Add(Me.AlphaDurationLabel)
        Me.AlphaPicturesGroupBox.Controls.Add(Me.AlphaDurationTextBox)
        Me.AlphaPicturesGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AlphaPicturesGroupBox.Location = New System.Drawing.Point(3, 3)
        Me.AlphaPicturesGroupBox.Name = "AlphaPicturesGroupBox"
        Me.AlphaPicturesGroupBox.Size = New System.Drawing.Size(767, 415)
        Me.AlphaPicturesGroupBox.TabIndex = 1
        Me.AlphaPicturesGroupBox.TabStop = False
        Me.AlphaPicturesGroupBox.Text = "Signature Pad Alpha:"
        '
        'AlphaSlideShowImagePanel
        '
        Me.AlphaSlideShowImagePanel.AutoScroll = True
        Me.AlphaSlideShowImagePanel.Location = New System.Drawing.Point(8, 19)
        Me.AlphaSlideShowImagePanel.Name = "AlphaSlideShowImagePanel"
        Me.AlphaSlideShowImagePanel.Size = New System.Drawing.Size(753, 327)
        Me.AlphaSlideShowImagePanel.TabIndex = 21
        '
        'AlphaDurationLabel
        '
        Me.AlphaDurationLabel.AutoSize = True
        Me.AlphaDurationLabel.Location = New System.Drawing.Point(6, 355)
        Me.AlphaDurationLabel.Name = "AlphaDurationLabel"
        Me.AlphaDurationLabel.Size = New System.Drawing.Size(97, 13)
        Me.AlphaDurationLabel.TabIndex = 20
        Me.AlphaDurationLabel.Text = "SlideShow-interval:"
        '
        'AlphaDurationTextBox
        '
        Me.AlphaDurationTextBox.Location = New System.Drawing.Point(157, 352)
        Me.AlphaDurationTextBox.Name = "AlphaDurationTextBox"
        Me.AlphaDurationTextBox.Size = New System.Drawing.Size(34, 20)
        Me.AlphaDurationTextBox.TabIndex = 20
        '
        'SigmaTabPage
        '
        Me.SigmaTabPage.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.SigmaTabPage.Controls.Add(Me.SigmaPicturesGroupBox)
        Me.SigmaTabPage.Location = New System.Drawing.Point(4, 22)
        Me.SigmaTabPage.Name = "SigmaTabPage"
        Me.SigmaTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.SigmaTabPage.Size = New System.Drawing.Size(773, 421)
        Me.SigmaTabPage.TabIndex = 2
        Me.SigmaTabPage.Text = "Sigma"
        '
        'SigmaPicturesGroupBox
        '
        Me.SigmaPicturesGroupBox.BackColor = System.Drawing.SystemColors.Control
        Me.SigmaPicturesGroupBox.Controls.Add(Me.SigmaSlideShowImagePanel)
        Me.SigmaPicturesGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SigmaPicturesGroupBox.Location = New System.Drawing.Point(3, 3)
        Me.SigmaPicturesGroupBox.Name = "SigmaPicturesGroupBox"
        Me.SigmaPicturesGroupBox.Size = New System.Drawing.Size(767, 415)
        Me.SigmaPicturesGroupBox.TabIndex = 3
        Me.SigmaPicturesGroupBox.TabStop = False
        Me.SigmaPicturesGroupBox.Text = "Signature pad Sigma:"
        '
        'SigmaSlideShowImagePanel
        '
        Me.SigmaSlideShowImagePanel.Location = New System.Drawing.Point(6, 35)
        Me.SigmaSlideShowImagePanel.Name = "SigmaSlideShowImagePanel"
        Me.SigmaSlideShowImagePanel.Size = New System.Drawing.Size(739, 258)
        Me.SigmaSlideShowImagePanel.TabIndex = 0
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(781, 726)
        Me.Controls.Add(Me.RemoteServerGroupBox)
        Me.Controls.Add(Me.DeviceGroupBox)
        Me.Controls.Add(Me.PadTypeTabControl)
        Me.Controls.Add(Me.MainMenu)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "obsanor SlideShow-Manager"
        Me.MainMenu.ResumeLayout(False)
        Me.MainMenu.PerformLayout()
        Me.DeviceGroupBox.ResumeLayout(False)
        Me.DeviceGroupBox.PerformLayout()
        Me.RemoteServerGroupBox.ResumeLayout(False)
        Me.RemoteServerGroupBox.PerformLayout()
        Me.PadTypeTabControl.ResumeLayout(False)
        Me.DeltaTabPage.ResumeLayout(False)
        Me.DeltaPicturesGroupBox.ResumeLayout(False)
        Me.DeltaPicturesGroupBox.PerformLayout()
        Me.GammaTabPage.ResumeLayout(False)
        Me.GammaPicturesGroupBox.ResumeLayout(False)
        Me.GammaPicturesGroupBox.PerformLayout()
        Me.OmegaTabPage.ResumeLayout(False)
        Me.OmegaTabPage.PerformLayout()
        Me.OmegaPicturesGroupBox.ResumeLayout(False)
        Me.OmegaPicturesGroupBox.PerformLayout()
        Me.AlphaTabPage.ResumeLayout(False)
        Me.AlphaPicturesGroupBox.ResumeLayout(False)
        Me.AlphaPicturesGroupBox.PerformLayout()
        Me.SigmaTabPage.ResumeLayout(False)
        Me.SigmaPicturesGroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
    Friend WithEvents MainMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents FileMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileCloseMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpAboutMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeviceGroupBox As System.Windows.Forms.GroupBox
End Class
