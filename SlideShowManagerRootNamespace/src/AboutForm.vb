''' <summary>
''' Shows the About window: the constructor reads the application title through g_LocRM, and the
''' Load handler fills the form caption and labels from that title, further g_LocRM strings and
''' My.Application.Info. The OK button closes the window. The help menu item and the three link
''' labels each run the same sequence on HelpForm: close it, navigate it to a fixed help item key
''' and show it again, with a wait cursor while that runs. Every handler catches its own exceptions
''' and reports them in a critical message box headed by the stored title, so no error leaves the
''' handler.
''' </summary>
Public NotInheritable Class AboutForm
    Dim m_sApplicationTitle As String
    Sub New()
        Dim sMethodName As String = "Constructor for About Window."
        Try
            '-----------------------------------------------------------------------------------
            ' Initialize all non-graphical stuff first before calling InitializeComponent().
            '-----------------------------------------------------------------------------------
            m_sApplicationTitle = g_LocRM.GetString("STR_AssemblyTitle")

            ' This call is required by the designer.
            InitializeComponent()

        Catch Exception As Exception
            ' This message box uses a fixed caption rather than the stored title, because a
            ' failure here may come before the title has been read.
            MsgBox(sMethodName + " " + Exception.Message, MsgBoxStyle.Critical, "InitializeComponent() for About Window")
        End Try
    End Sub

    'Load the information

    Private Sub AboutForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sMethodName As String = "AboutForm_Load:"
        Try

            Me.Text = g_LocRM.GetString("STR_About") + " " + m_sApplicationTitle
            LabelProductName.Text = m_sApplicationTitle
            LabelVersion.Text = System.String.Format("Version {0}", My.Application.Info.Version.ToString)
            LabelCopyright.Text = My.Application.Info.Copyright
            LabelCompanyName.Text = My.Application.Info.CompanyName
            TextBoxDescription.Text = g_LocRM.GetString("STR_AssemblyDescription")
        Catch Exception As Exception
            MsgBox(sMethodName + " " + Exception.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Dim sMethodName As String = "OKButton_Click:"
        Try
            Me.Close()
        Catch Exception As Exception
            MsgBox(sMethodName + " " + Exception.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try
    End Sub

    Private Sub LinkLabelURL_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelURL.LinkClicked
        Dim sMethodName As String = "LinkLabelURL_LinkClicked:"
        Try
            'the help navigation sequence here; the help can be viewed during the application is running
            Me.Cursor = Cursors.WaitCursor
            ' Closing first means a help window that is already open is replaced rather than left
            ' on its previous page; the other three help handlers use the same close, navigate,
            ' show order with their own item keys.
            HelpForm.Close()
            HelpForm.NavigateToHelpItem("Default")
            HelpForm.Show()
            Me.Cursor = Cursors.Default
        Catch Exception As Exception
            ' The cursor is reset here as well, so a failure in the help sequence does not leave
            ' the wait cursor on this form.
            Me.Cursor = Cursors.Default
            MsgBox(sMethodName + " " + Exception.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' open the help
    ''' </summary>
    Private Sub HelpMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HelpMenuItem.Click
        Dim sMethodName As String = "HelpMenuItem_Click:"
        Try
            'the help navigation sequence here; the help can be viewed during the application is running
            Me.Cursor = Cursors.WaitCursor
            HelpForm.Close()
            ' This key is the help item for the About window itself, while the link handlers pass
            ' Default or their own keys.
            HelpForm.NavigateToHelpItem( _
                    "AboutForm")
            HelpForm.Show()
            Me.Cursor = Cursors.Default
        Catch Exception As Exception
            Me.Cursor = Cursors.Default
            MsgBox(sMethodName + " " + Exception.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try
    End Sub

    Private Sub LinkLabelContactLanrevia_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelContactLanrevia.LinkClicked
        Dim sMethodName As String = "LinkLabelContactLanrevia_LinkClicked:"
        Try
            'the help navigation sequence here; the help can be viewed during the application is running
            Me.Cursor = Cursors.WaitCursor
            HelpForm.Close()
            HelpForm.NavigateToHelpItem("ContactLanrevia")
            HelpForm.Show()
            Me.Cursor = Cursors.Default
        Catch Exception As Exception
            Me.Cursor = Cursors.Default
            MsgBox(sMethodName + " " + Exception.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try
    End Sub

    Private Sub LinkLabelHomepageLanrevia_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelHomepageLanrevia.LinkClicked
        Dim sMethodName As String = "LinkLabelHomepageLanrevia_LinkClicked:"
        Try
            'the help navigation sequence here; the help can be viewed during the application is running
            Me.Cursor = Cursors.WaitCursor
            HelpForm.Close()
            HelpForm.NavigateToHelpItem("HomepageLanrevia")
            HelpForm.Show()
            Me.Cursor = Cursors.Default
        Catch Exception As Exception
            Me.Cursor = Cursors.Default
            MsgBox(sMethodName + " " + Exception.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try
    End Sub
End Class
