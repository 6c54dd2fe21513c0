''' <summary>
''' Starts the form with one Alpha USB pad and checks what a first start produces. The three
''' settings files must exist. The slot panels must hold 10, 10, 10, 31 and 1 slots for Alpha,
''' Omega, Gamma, Delta and Sigma, and the tabs must run from Delta to Sigma. The durations must
''' read 1, and the device filter must offer USB, VCOM and all pads. After Close, a second start
''' reads the written settings back, again with 10 Alpha slots and no message shown.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub FirstStartWritesTheSettingsAndTheNextReadsThemBack()
        Using session As New Session(Session.AlphaUsb)
            Dim form As MainForm = session.Start()

            For Each name As String In {"LocalSettings.xml", "ClientSettings.xml", "RemoteSettings.xml"}
                Assert.True(File.Exists(Session.SettingsFile(name)), name)
            Next
            Assert.Equal({10, 10, 10, 31, 1}, {form.AlphaSlideShowImagePanel.Controls.Count, form.OmegaSlideShowImagePanel.Controls.Count,
                                               form.GammaSlideShowImagePanel.Controls.Count, form.DeltaSlideShowImagePanel.Controls.Count,
                                               form.SigmaSlideShowImagePanel.Controls.Count})
            Assert.Equal({"Delta", "Gamma", "Omega", "Alpha", "Sigma"}, form.PadTypeTabControl.TabPages.Cast(Of TabPage)().Select(Function(page) page.Text))
            Assert.Equal({"1", "1", "1", "1"}, {form.AlphaDurationTextBox.Text, form.OmegaDurationTextBox.Text, form.GammaDurationTextBox.Text, form.DeltaDurationTextBox.Text})
            Assert.Equal({"USB pads", "VCOM pads", "All pads"}, form.KindOfDevicesComboBox.Items.Cast(Of String)())
            Assert.Equal("&File", form.FileMenuItem.Text)
            Assert.Equal("SlideShow-Manager", form.Text)
            form.Close()

            Dim second As MainForm = session.Start()

            Assert.Equal(10, second.AlphaSlideShowImagePanel.Controls.Count)
            Assert.Empty(session.Messages)
        End Using
    End Sub

End Class
