<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutForm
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
        Me.OKButton = New System.Windows.Forms.Button()
        Me.LabelProductName = New System.Windows.Forms.Label()
        Me.LabelVersion = New System.Windows.Forms.Label()
        Me.LabelCopyright = New System.Windows.Forms.Label()
        Me.LabelCompanyName = New System.Windows.Forms.Label()
        Me.TextBoxDescription = New System.Windows.Forms.TextBox()
        Me.LabelAddress = New System.Windows.Forms.Label()
        Me.LinkLabelURL = New System.Windows.Forms.LinkLabel()
        Me.BisImageLabel = New System.Windows.Forms.Label()
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.HelpMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LabelUSContactLanrevia = New System.Windows.Forms.Label()
        Me.LabelContactLanrevia = New System.Windows.Forms.Label()
        Me.LabelHomepageLanrevia = New System.Windows.Forms.Label()
        Me.LinkLabelContactLanrevia = New System.Windows.Forms.LinkLabel()
        Me.LinkLabelHomepageLanrevia = New System.Windows.Forms.LinkLabel()
        Me.MenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'OKButton
        '
        Me.OKButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.OKButton.Location = New System.Drawing.Point(665, 316)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(100, 25)
        Me.OKButton.TabIndex = 0
        Me.OKButton.Text = "&OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'LabelProductName
        '
        Me.LabelProductName.AutoSize = True
        Me.LabelProductName.Location = New System.Drawing.Point(291, 9)
        Me.LabelProductName.Name = "LabelProductName"
        Me.LabelProductName.Size = New System.Drawing.Size(75, 13)
        Me.LabelProductName.TabIndex = 3
        Me.LabelProductName.Text = "Product Name"
        '
        'LabelVersion
        '
        Me.LabelVersion.AutoSize = True
        Me.LabelVersion.Location = New System.Drawing.Point(291, 36)
        Me.LabelVersion.Name = "LabelVersion"
        Me.LabelVersion.Size = New System.Drawing.Size(42, 13)
        Me.LabelVersion.TabIndex = 4
        Me.LabelVersion.Text = "Version"
        '
        'LabelCopyright
        '
        Me.LabelCopyright.AutoSize = True
        Me.LabelCopyright.Location = New System.Drawing.Point(291, 63)
        Me.LabelCopyright.Name = "LabelCopyright"
        Me.LabelCopyright.Size = New System.Drawing.Size(51, 13)
        Me.LabelCopyright.TabIndex = 5
        Me.LabelCopyright.Text = "Copyright"
        '
        'LabelCompanyName
        '
        Me.LabelCompanyName.AutoSize = True
        Me.LabelCompanyName.Location = New System.Drawing.Point(291, 91)
        Me.LabelCompanyName.Name = "LabelCompanyName"
        Me.LabelCompanyName.Size = New System.Drawing.Size(82, 13)
        Me.LabelCompanyName.TabIndex = 6
        Me.LabelCompanyName.Text = "Company Name"
        '
        'TextBoxDescription
        '
        Me.TextBoxDescription.Location = New System.Drawing.Point(294, 206)
        Me.TextBoxDescription.Multiline = True
        Me.TextBoxDescription.Name = "TextBoxDescription"
        Me.TextBoxDescription.ReadOnly = True
        Me.TextBoxDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBoxDescription.Size = New System.Drawing.Size(471, 104)
        Me.TextBoxDescription.TabIndex = 1
        Me.TextBoxDescription.Text = "Description"
        '
        'LabelAddress
        '
        Me.LabelAddress.AutoSize = True
        Me.LabelAddress.Location = New System.Drawing.Point(291, 112)
        Me.LabelAddress.Name = "LabelAddress"
        Me.LabelAddress.Size = New System.Drawing.Size(157, 52)
        Me.LabelAddress.TabIndex = 7
        Me.LabelAddress.Text = "Example Street 1" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
            "DE-00000 Sampletown" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
            "Telefon: +49 (0) 0000 00000-10" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
            "Telefax: +49 (0) 0000 00000-39"
        '
        'LinkLabelURL
        '
        Me.LinkLabelURL.AutoSize = True
        Me.LinkLabelURL.Location = New System.Drawing.Point(291, 173)
        Me.LinkLabelURL.Name = "LinkLabelURL"
        Me.LinkLabelURL.Size = New System.Drawing.Size(97, 13)
        Me.LinkLabelURL.TabIndex = 8
        Me.LinkLabelURL.TabStop = True
        Me.LinkLabelURL.Text = "www.vendor.example"
        '
        'BisImageLabel
        '
        Me.BisImageLabel.Image = Global.SlideShowManagerRootNamespace.My.Resources.Resources.BisImage
        Me.BisImageLabel.Location = New System.Drawing.Point(10, 11)
        Me.BisImageLabel.Name = "BisImageLabel"
        Me.BisImageLabel.Size = New System.Drawing.Size(268, 329)
        Me.BisImageLabel.TabIndex = 2
        '
        'MenuStrip
        '
        ' Set before the item joins the strip: Mono registers the shortcut key of an item on a hidden strip only then.
        Me.HelpMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpMenuItem})
        Me.MenuStrip.Location = New System.Drawing.Point(9, 9)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Size = New System.Drawing.Size(757, 24)
        Me.MenuStrip.TabIndex = 9
        Me.MenuStrip.Text = "MenuStrip"
        Me.MenuStrip.Visible = False
        '
        'HelpMenuItem
        '
        Me.HelpMenuItem.Name = "HelpMenuItem"
        Me.HelpMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpMenuItem.Text = "Help"
        '
        'LabelUSContactLanrevia
        '
        Me.LabelUSContactLanrevia.AutoSize = True
        Me.LabelUSContactLanrevia.Location = New System.Drawing.Point(488, 36)
        Me.LabelUSContactLanrevia.Name = "LabelUSContactLanrevia"
        Me.LabelUSContactLanrevia.Size = New System.Drawing.Size(149, 104)
        Me.LabelUSContactLanrevia.TabIndex = 10
        Me.LabelUSContactLanrevia.Text = "US customers please contact:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
            Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
            "Sample Distributor" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
            Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
            "100 Example Avenue" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
            "Sampletown, IL 00000" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
            Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
            "Phone: 555 555 0100"
        '
        'LabelContactLanrevia
        '
        Me.LabelContactLanrevia.AutoSize = True
        Me.LabelContactLanrevia.Location = New System.Drawing.Point(488, 156)
        Me.LabelContactLanrevia.Name = "LabelContactLanrevia"
        Me.LabelContactLanrevia.Size = New System.Drawing.Size(47, 13)
        Me.LabelContactLanrevia.TabIndex = 11
        Me.LabelContactLanrevia.Text = "Contact:"
        '
        'LabelHomepageLanrevia
        '
        Me.LabelHomepageLanrevia.AutoSize = True
        Me.LabelHomepageLanrevia.Location = New System.Drawing.Point(488, 171)
        Me.LabelHomepageLanrevia.Name = "LabelHomepageLanrevia"
        Me.LabelHomepageLanrevia.Size = New System.Drawing.Size(62, 13)
        Me.LabelHomepageLanrevia.TabIndex = 12
        Me.LabelHomepageLanrevia.Text = "Homepage:"
        '
        'LinkLabelContactLanrevia
        '
        Me.LinkLabelContactLanrevia.AutoSize = True
        Me.LinkLabelContactLanrevia.Location = New System.Drawing.Point(538, 156)
        Me.LinkLabelContactLanrevia.Name = "LinkLabelContactLanrevia"
        Me.LinkLabelContactLanrevia.Size = New System.Drawing.Size(172, 13)
        Me.LinkLabelContactLanrevia.TabIndex = 13
        Me.LinkLabelContactLanrevia.TabStop = True
        Me.LinkLabelContactLanrevia.Text = "www.partner.example/why-choose-partner"
        '
        'LinkLabelHomepageLanrevia
        '
        Me.LinkLabelHomepageLanrevia.AutoSize = True
        Me.LinkLabelHomepageLanrevia.Location = New System.Drawing.Point(553, 171)
        Me.LinkLabelHomepageLanrevia.Name = "LinkLabelHomepageLanrevia"
        Me.LinkLabelHomepageLanrevia.Size = New System.Drawing.Size(82, 13)
        Me.LinkLabelHomepageLanrevia.TabIndex = 14
        Me.LinkLabelHomepageLanrevia.TabStop = True
        Me.LinkLabelHomepageLanrevia.Text = "www.partner.example"
        '
        'AboutForm
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.OKButton
        Me.ClientSize = New System.Drawing.Size(775, 352)
        Me.Controls.Add(Me.LinkLabelHomepageLanrevia)
        Me.Controls.Add(Me.LinkLabelContactLanrevia)
        Me.Controls.Add(Me.LabelHomepageLanrevia)
        Me.Controls.Add(Me.LabelContactLanrevia)
        Me.Controls.Add(Me.LabelUSContactLanrevia)
        Me.Controls.Add(Me.BisImageLabel)
        Me.Controls.Add(Me.LinkLabelURL)
        Me.Controls.Add(Me.LabelAddress)
        Me.Controls.Add(Me.TextBoxDescription)
        Me.Controls.Add(Me.LabelCompanyName)
        Me.Controls.Add(Me.LabelCopyright)
        Me.Controls.Add(Me.LabelVersion)
        Me.Controls.Add(Me.LabelProductName)
        Me.Controls.Add(Me.OKButton)
        Me.Controls.Add(Me.MenuStrip)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MainMenuStrip = Me.MenuStrip
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutForm"
        Me.Padding = New System.Windows.Forms.Padding(9)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "AboutForm"
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents LabelProductName As System.Windows.Forms.Label
    Friend WithEvents LabelVersion As System.Windows.Forms.Label
    Friend WithEvents LabelCopyright As System.Windows.Forms.Label
    Friend WithEvents LabelCompanyName As System.Windows.Forms.Label
    Friend WithEvents TextBoxDescription As System.Windows.Forms.TextBox
    Friend WithEvents LabelAddress As System.Windows.Forms.Label
    Friend WithEvents LinkLabelURL As System.Windows.Forms.LinkLabel
    Friend WithEvents BisImageLabel As System.Windows.Forms.Label
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents HelpMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LabelUSContactLanrevia As System.Windows.Forms.Label
    Friend WithEvents LabelContactLanrevia As System.Windows.Forms.Label
    Friend WithEvents LabelHomepageLanrevia As System.Windows.Forms.Label
    Friend WithEvents LinkLabelContactLanrevia As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabelHomepageLanrevia As System.Windows.Forms.LinkLabel

End Class
