<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HelpForm
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(HelpForm))
        Me.HelpWebBrowser = New System.Windows.Forms.WebBrowser()
        Me.SuspendLayout()
        '
        'HelpWebBrowser
        '
        Me.HelpWebBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpWebBrowser.Location = New System.Drawing.Point(0, 0)
        Me.HelpWebBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.HelpWebBrowser.Name = "HelpWebBrowser"
        Me.HelpWebBrowser.ScriptErrorsSuppressed = True
        Me.HelpWebBrowser.Size = New System.Drawing.Size(284, 262)
        Me.HelpWebBrowser.TabIndex = 0
        '
        'HelpForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 262)
        Me.Controls.Add(Me.HelpWebBrowser)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "HelpForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds
        Me.Text = "HelpForm"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HelpWebBrowser As System.Windows.Forms.WebBrowser
End Class
