Imports System.Xml

Public Class SettingsTests

    <Fact>
    Public Sub ClosingTheWindowSavesWhatTheNextStartReadsBack()
        Using session As New Session()
            Dim form As MainForm = session.Start()
            Dim share As String = Directory.CreateDirectory(Path.Combine(session.Folder, "share")).FullName
            Dim file As String = session.Picture("slide.png", 640, 480, Color.Blue)
            ' Slot 0 of the Omega list gets the picture; the individual duration 5 and show type
            ' index 0 set on it must come back from the second start as 5000 ms and
            ' IST_ShowAtBegin.
            Dim slot As SlideShowImageCtl = Session.LoadSlot(form, "Omega", 0, file)
            slot.IndividualDurationCheckBox.Checked = True
            slot.IndividualDurationTextBox.Text = "5"
            slot.ImageShowTypeComboBox.SelectedIndex = 0
            form.OmegaDurationTextBox.Text = "12"
            ' The handler is set up before SetRemoteServerButton is clicked, which is the click
            ' expected to bring up the mapping dialog. It fills the dialog as a mapped drive on
            ' share with a UNC path and credentials.
            session.OnDialog(Of MappingKindDlg)(
                Sub(dialog)
                    dialog.MappedNetworkDriveRadioButton.PerformClick()
                    dialog.MappedNetworkDriveTextBox.Text = share
                    dialog.UNCPathTextBox.Text = "\\server\slides"
                    dialog.UserNameTextBox.Text = "pads"
                    dialog.UserPasswordTextBox.Text = "secret"
                    dialog.OK_Button.PerformClick()
                End Sub)
            form.SetRemoteServerButton.PerformClick()

            ' Closing is what writes the settings, and both assertion blocks below depend on it.
            form.Close()

            Dim client As New XmlDocument()
            client.Load(Session.SettingsFile("ClientSettings.xml"))
            Dim password As String = client.SelectSingleNode("/Configurations/UNCPath/@UserPassword").Value
            Assert.NotEqual("secret", password)
            ' The stored password must differ from the plain text, and SimpleCrypt applied to the
            ' stored value must give back "secret".
            Assert.Equal("secret", form.SimpleCrypt(password))

            Dim second As MainForm = session.Start()
            Dim image As MainModule.CImageConfiguration = second.m_OmegaSlideShowConfiguration.m_Configurations(0)

            ' The remote name is the model name plus Directory and the file name, so slide.png in
            ' the Omega list becomes OmegaDirectory\slide.png.
            Assert.Equal({file, "OmegaDirectory\slide.png"}, {image.m_sLocalImageFileName, image.m_sRemoteImageFileName})
            Assert.Equal(CheckState.Checked, image.m_eUseIndividualDuration)
            Assert.Equal(5000L, image.m_lIndividualDuration)
            Assert.Equal(MainModule.imageShowType.IST_ShowAtBegin, image.m_eImageShowType)
            Assert.Equal("12", second.OmegaDurationTextBox.Text)
            Assert.Equal(share, second.NetworkPathTextBox.Text)
            Dim unc As MainModule.CUNCPath = Session.Field(second, "m_UNCPathConfiguration")
            Assert.Equal({"\\server\slides", "pads", "secret"}, {unc.m_sPath, unc.m_sUserName, unc.m_sUserPassword})
        End Using
    End Sub

End Class
