Imports System.Xml

Public Class ServerTests

    <Fact>
    Public Sub TheAccessDialogChecksTheFolderAndOnlyOkChangesTheAccess()
        Using session As New Session()
            Dim form As MainForm = session.Start()
            Dim share As String = Directory.CreateDirectory(Path.Combine(session.Folder, "share")).FullName
            Dim missing As String = Path.Combine(share, "missing")
            ' The first OK, with a folder that does not exist, must fail the write check and keep
            ' the dialog open, so the second OK with the existing share can still be accepted.
            session.OnDialog(Of MappingKindDlg)(
                Sub(dialog)
                    dialog.MappedNetworkDriveRadioButton.PerformClick()
                    dialog.MappedNetworkDriveTextBox.Text = missing
                    dialog.OK_Button.PerformClick()
                    dialog.MappedNetworkDriveTextBox.Text = share
                    dialog.OK_Button.PerformClick()
                End Sub)

            form.SetRemoteServerButton.PerformClick()

            ' Two messages are expected in order: the failed write for the missing folder, then
            ' the notice that the access changed. After the second OK, the label and the path show
            ' the mapped drive.
            Assert.Equal({"A file could not be written to " & missing & ". Please check the path and your permissions there.",
                          "The access to the remote server has changed. The next upload replaces the client settings on the server too."},
                         session.Messages)
            Assert.Equal("Mapped network drive:", form.NetworkPathLabel.Text)
            Assert.Equal(share, form.NetworkPathTextBox.Text)

            ' Choosing UNC, typing a path and pressing F1 before Cancel must change nothing: no
            ' new message, the mapped drive kept, the UNC path still empty and the help window
            ' open.
            session.OnDialog(Of MappingKindDlg)(
                Sub(dialog)
                    dialog.UNCPathRadioButton.PerformClick()
                    dialog.UNCPathTextBox.Text = "\\server\slides"
                    Session.PressKey(dialog.UNCPathTextBox, Keys.F1)
                    dialog.Cancel_Button.PerformClick()
                End Sub)

            form.SetRemoteServerButton.PerformClick()

            Assert.Equal(2, session.Messages.Count)
            Assert.Equal("Mapped network drive:", form.NetworkPathLabel.Text)
            Assert.Equal(share, form.NetworkPathTextBox.Text)
            ' Field reads the private m_UNCPathConfiguration, and m_sPath is then reached
            ' late-bound through Object.
            Assert.Equal("", Session.Field(form, "m_UNCPathConfiguration").m_sPath)
            Assert.True(Application.OpenForms.OfType(Of HelpForm)().Single().Visible)
        End Using
    End Sub

    <Fact>
    Public Sub UploadIsRefusedWithoutAKindOrAPathAndTheUncKindEndsInTheProgramsMessage()
        Using session As New Session()
            ' Fresh settings leave the mapping kind undefined, so the first upload is refused
            ' because no kind is selected.
            session.Start().UploadToRemoteServerButton.PerformClick()
            ' Kind 0 selects the mapped network drive, here with no path, so the upload is refused
            ' because no folder is selected.
            session.PrepareSettings(Sub(local, client) client.SelectSingleNode("/Configurations/PathMappingKind").InnerText = "0")
            session.Start().UploadToRemoteServerButton.PerformClick()
            session.PrepareSettings(
                Sub(local, client)
                    client.SelectSingleNode("/Configurations/PathMappingKind").InnerText = "1"
                    client.SelectSingleNode("/Configurations/UNCPath/@Path").Value = "\\server\slides"
                End Sub)
            session.Start().UploadToRemoteServerButton.PerformClick()

            Assert.Equal(3, session.Messages.Count)
            Assert.Equal("No kind of access to the remote server is selected.", session.Messages(0))
            Assert.Equal("No folder on the remote server is selected.", session.Messages(1))
            Assert.StartsWith("UploadToRemoteServerButton_Click: ", session.Messages(2))
            ' The UNC upload ends in an exception caught by the click handler, and its text names
            ' the Windows networking library mpr.dll.
            Assert.Contains("mpr.dll", session.Messages(2))
        End Using
    End Sub

    <Fact>
    Public Sub UploadReplacesTheSettingsAndTheModelFoldersOnTheServer()
        Using session As New Session()
            Dim share As String = Directory.CreateDirectory(Path.Combine(session.Folder, "share")).FullName
            ' Stale content on the share, an old picture and an old RemoteSettings.xml, must be
            ' replaced by the upload, not merged with it.
            Directory.CreateDirectory(Path.Combine(share, "AlphaDirectory"))
            File.WriteAllText(Path.Combine(share, "AlphaDirectory", "old.png"), "old")
            File.WriteAllText(Path.Combine(share, "RemoteSettings.xml"), "old")
            Dim alpha As String = session.Picture("alpha.png", 768, 1366, Color.Red)
            Dim gamma As String = session.Picture("gamma.png", 800, 480, Color.Green)
            Dim sigma As String = session.Picture("sigma.png", 320, 160, Color.Blue)
            session.PrepareSettings(
                Sub(local, client)
                    client.SelectSingleNode("/Configurations/PathMappingKind").InnerText = "0"
                    client.SelectSingleNode("/Configurations/MappedNetworkDrive/@Path").Value = share
                    ' XPath counts from 1, so Image[2] is Alpha's second slot, while Gamma and
                    ' Sigma use their first.
                    local.SelectSingleNode("/Configurations/AlphaConfiguration/Image[2]/@LocalImageFileName").Value = alpha
                    local.SelectSingleNode("/Configurations/GammaConfiguration/Image[1]/@LocalImageFileName").Value = gamma
                    local.SelectSingleNode("/Configurations/SigmaConfiguration/Image[1]/@LocalImageFileName").Value = sigma
                End Sub)
            Dim form As MainForm = session.Start()
            Dim progress As New List(Of Integer)
            ' OnMessage runs before the box is answered, so it records the progress bar value at
            ' the moment each success message appears.
            session.OnMessage = Sub(text) progress.Add(form.ConfigUploadProgressBar.Value)

            form.UploadToRemoteServerButton.PerformClick()
            ' A second upload over the result of the first must succeed in the same way.
            form.UploadToRemoteServerButton.PerformClick()

            Assert.Equal({"The images and configurations have been uploaded.", "The images and configurations have been uploaded."}, session.Messages)
            Assert.Equal({3, 3}, progress)
            Assert.Equal(File.ReadAllBytes(Session.SettingsFile("RemoteSettings.xml")), File.ReadAllBytes(Path.Combine(share, "RemoteSettings.xml")))
            Assert.True(File.Exists(Path.Combine(share, "ClientSettings.xml")))
            ' Each folder is listed as its name plus "/file" for each file, sorted. Models without
            ' a picture get an empty folder, and old.png is gone.
            Assert.Equal({"AlphaDirectory/alpha.png", "DeltaDirectory", "GammaDirectory/gamma.png", "OmegaDirectory", "SigmaDirectory/sigma.png"},
                         Directory.GetDirectories(share).Select(Function(folder) Path.GetFileName(folder) &
                             String.Concat(Directory.GetFiles(folder).Select(Function(picture) "/" & Path.GetFileName(picture)))).OrderBy(Function(entry) entry))
            Dim remote As New XmlDocument()
            remote.Load(Path.Combine(share, "RemoteSettings.xml"))
            ' The remote file name is the model folder and the file joined with a backslash,
            ' relative to the share.
            Assert.Equal("AlphaDirectory\alpha.png", remote.SelectSingleNode("/Configurations/AlphaConfiguration/Image[2]/@RemoteImageFileName").Value)
        End Using
    End Sub

End Class
