Imports System.Reflection
Imports System.Xml

Public Class HelpTests

    <Fact>
    Public Sub HelpAboutAndExitWork()
        Using session As New Session()
            Dim form As MainForm = session.Start()
            form.HelpDocumentationMenuItem.PerformClick()

            ' The documentation item must open exactly one HelpForm, because Single throws if
            ' there are none or several.
            Dim help As HelpForm = Application.OpenForms.OfType(Of HelpForm)().Single()
            Assert.True(help.Visible)
            Assert.Equal("SlideShow-Manager Documentation", help.Text)
            Assert.True(File.Exists(Path.Combine(Application.StartupPath, "Help", "index.html")))
            help.Close()

            Dim about As String = Nothing
            Dim helpOnF1 As Boolean = False
            ' The handler is queued before the About click because ShowDialog blocks; Session's
            ' timer passes the modal AboutForm to this action once it is visible.
            session.OnDialog(Of AboutForm)(
                Sub(dialog)
                    Session.PressKey(dialog.OKButton, Keys.F1)
                    helpOnF1 = Application.OpenForms.OfType(Of HelpForm)().Any(Function(window) window.Visible)
                    about = String.Join(" | ", dialog.LabelProductName.Text, dialog.LabelVersion.Text, dialog.LabelCopyright.Text,
                                        dialog.LabelCompanyName.Text, dialog.TextBoxDescription.Text)
                    ' OnLinkClicked is protected, so reflection raises the click on the URL
                    ' label's first link; the empty message list checked later shows that this
                    ' click raised no error box.
                    GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(
                        dialog.LinkLabelURL, {New LinkLabelLinkClickedEventArgs(dialog.LinkLabelURL.Links(0))})
                    dialog.OKButton.PerformClick()
                End Sub)
            form.HelpAboutMenuItem.PerformClick()

            ' The version, copyright and company are the entry assembly's, which is the test runner here.
            Assert.Matches("^SlideShow-Manager \| Version \d+\.\d+\.\d+\.\d+ \| [^|]+ \| [^|]+ \| " &
                           "Lays out the slideshow images of the signature pads, uploads them to a folder on the remote server and transfers them to the attached pads\.$",
                           about)
            Assert.True(helpOnF1)
            ' After F1 in the About dialog, exactly one visible HelpForm must be open.
            Assert.True(Application.OpenForms.OfType(Of HelpForm)().Single().Visible)

            ' The duration is typed in seconds and must reach LocalSettings.xml in milliseconds:
            ' "7" is saved as "7000" when File > Close saves the settings.
            form.AlphaDurationTextBox.Text = "7"
            form.FileCloseMenuItem.PerformClick()

            Assert.False(form.Visible)
            Assert.Empty(session.Messages)
            Dim local As New XmlDocument()
            local.Load(Session.SettingsFile("LocalSettings.xml"))
            Assert.Equal("7000", local.SelectSingleNode("/Configurations/AlphaConfiguration/Duration").InnerText)
        End Using
    End Sub

End Class
