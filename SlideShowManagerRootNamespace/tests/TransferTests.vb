Imports System.Xml

Public Class TransferTests

    ''' <summary>
    ''' Writes a file and a show type into one Image element of a model's list before the start. The
    ''' slot is an XPath position, so it counts from 1 and slot 1 is the first Image.
    ''' </summary>
    Private Shared Sub SetImage(ByVal local As XmlDocument, ByVal model As String, ByVal slot As Integer, ByVal file As String, ByVal showType As Integer)
        Dim image As XmlNode = local.SelectSingleNode("/Configurations/" & model & "Configuration/Image[" & slot & "]")
        image.Attributes("LocalImageFileName").Value = file
        image.Attributes("ImageShowType").Value = CStr(showType)
    End Sub

    ''' <summary>
    ''' Joins the four status labels into one string, so a single comparison shows which pad the
    ''' form is displaying.
    ''' </summary>
    Private Shared Function Labels(ByVal form As MainForm) As String
        Return String.Join(" | ", form.TypeLabel.Text, form.SerialNumberLabel.Text, form.FirmwareLabel.Text, form.ConnectionLabel.Text)
    End Function

    <Fact>
    Public Sub EachPadGetsItsModelsSlideshowAndTheLabelsFollowThePadBeingWorkedOn()
        Using session As New Session(Session.AlphaUsb, Session.Omega2Usb, Session.GammaVcom, Session.DeltaUsb, Session.SigmaVcom)
            Dim alpha As String = session.Picture("alpha.png", 768, 1366, Color.Red)
            Dim omega As String = session.Picture("omega.png", 640, 480, Color.Green)
            Dim sigma As String = session.Picture("sigma.png", 320, 160, Color.Blue)
            ' Alpha gets two images, and Omega gets three with show types 0, 1 and 2. Sigma only
            ' gets a file, while Gamma and Delta get none, which is what leads to the two standby
            ' questions checked below.
            session.PrepareSettings(
                Sub(local, client)
                    SetImage(local, "Alpha", 1, alpha, 1)
                    SetImage(local, "Alpha", 2, alpha, 1)
                    SetImage(local, "Omega", 1, omega, 0)
                    SetImage(local, "Omega", 2, omega, 1)
                    SetImage(local, "Omega", 3, omega, 2)
                    local.SelectSingleNode("/Configurations/SigmaConfiguration/Image[1]/@LocalImageFileName").Value = sigma
                End Sub)
            Dim form As MainForm = session.Start()
            Dim labelsAtQuestion As New List(Of String)
            ' Takes a snapshot of the labels at the moment each message appears, recording which
            ' pad is being worked on when the question is asked.
            session.OnMessage = Sub(text) labelsAtQuestion.Add(Labels(form))
            ' Answers are queued in the order the questions come: Yes for Gamma, which then gets
            ' DisplaySetStandbyImage 800x480, and No for Delta, which gets none.
            session.AnswerQuestion(DialogResult.Yes)
            session.AnswerQuestion(DialogResult.No)
            ' Index 2 is All pads, so both the USB and the VCOM pads take part.
            form.KindOfDevicesComboBox.SelectedIndex = 2

            form.UploadToAllButton.PerformClick()

            Assert.Equal({"No images are selected for the Gamma pads. Show the default standby image on them?",
                          "No images are selected for the Delta pads. Show the default standby image on them?"}, session.Messages)
            Assert.Equal({"Type: Gamma (VCOM) | Serial number: G1000003 | Firmware: 1.3.0 | Connection: COM3",
                          "Type: Delta (USB) | Serial number: D1000004 | Firmware: 1.0.7 | Connection: USB"}, labelsAtQuestion)
            ' Once the upload ends, the labels are reset to dashes.
            Assert.Equal("Type: - | Serial number: - | Firmware: - | Connection: -", Labels(form))
            Dim log() As String = session.PadLog
            Assert.Contains("A1000001 DisplayConfigSlideShow ""3;4"" 1000", log)
            ' The Omega 2 receives the Ex command with a list of intervals, while the Alpha gets
            ' the plain command.
            Assert.Contains("O1000002 DisplayConfigSlideShowEx ""-3;4;5;0"" ""1000;1000;1000""", log)
            Assert.Contains("G1000003 DisplaySetStandbyImage 800x480", log)
            Assert.Contains("D1000004 DisplaySetStandbyImage none", log)
            ' Sigma's single image is sent as a standby image from its file rather than as a
            ' slideshow.
            Assert.Contains("S1000005 DisplaySetStandbyImageFromFile """ & sigma & """", log)
            Assert.Equal(2, log.Count(Function(line) line.StartsWith("A1000001 DisplaySetImageFromFile ")))
        End Using
    End Sub

    <Fact>
    Public Sub AnOmega1IsAskedBeforeAdvancedSettingsAndTheFilterMayFindNoPad()
        Using session As New Session(Session.Omega1Usb, Session.AlphaUsb)
            Dim omega As String = session.Picture("omega.png", 640, 480, Color.Green)
            session.PrepareSettings(
                Sub(local, client)
                    SetImage(local, "Omega", 1, omega, 0)
                    SetImage(local, "Omega", 2, omega, 1)
                End Sub)
            Dim form As MainForm = session.Start()
            ' Index 0 keeps only USB pads, so both attached pads are in play.
            form.KindOfDevicesComboBox.SelectedIndex = 0
            ' First upload: No to the Omega 1 warning and No to the Alpha standby question.
            session.AnswerQuestion(DialogResult.No)
            session.AnswerQuestion(DialogResult.No)
            form.UploadToAllButton.PerformClick()
            ' Second upload: Yes to the warning, so only this run configures the Omega 1.
            session.AnswerQuestion(DialogResult.Yes)
            session.AnswerQuestion(DialogResult.No)
            form.UploadToAllButton.PerformClick()
            ' Index 1 keeps only VCOM pads, and with none attached the upload reports that no pad
            ' could be found.
            form.KindOfDevicesComboBox.SelectedIndex = 1
            form.UploadToAllButton.PerformClick()

            Assert.Equal({"The pad O1000012 is an Omega 1: it ignores images shown at the beginning or the end and individual intervals. Play the slideshow anyway?",
                          "No images are selected for the Alpha pads. Show the default standby image on them?",
                          "The pad O1000012 is an Omega 1: it ignores images shown at the beginning or the end and individual intervals. Play the slideshow anyway?",
                          "No images are selected for the Alpha pads. Show the default standby image on them?",
                          "No signature pad could be found."}, session.Messages)
            ' There is exactly one slideshow line for the Omega 1, because the declined first run
            ' sent none. It is the plain command with "3;4", not the Ex form that the Omega 2 got
            ' in the previous test.
            Assert.Equal({"O1000012 DisplayConfigSlideShow ""3;4"" 1000"},
                         session.PadLog.Where(Function(line) line.StartsWith("O1000012 DisplayConfigSlideShow ")))
        End Using
    End Sub

    <Fact>
    Public Sub APadRemovedWhileHeldClearsTheLabels()
        Using session As New Session(Session.AlphaUsb)
            Dim form As MainForm = session.Start()
            Dim labelsAfterRemoval As String = Nothing
            ' On the first message, the pads are taken away while the upload is still running. The
            ' Nothing check keeps later messages from repeating this.
            session.OnMessage =
                Sub(text)
                    If labelsAfterRemoval Is Nothing Then
                        session.SetPads()
                        ' The labels are expected to clear only after the removal is noticed, so
                        ' the handler waits for that before reading them.
                        Session.WaitFor(Function() form.TypeLabel.Text = "Type: -")
                        labelsAfterRemoval = Labels(form)
                    End If
                End Sub

            form.UploadToAllButton.PerformClick()

            Assert.Equal("Type: - | Serial number: - | Firmware: - | Connection: -", labelsAfterRemoval)
            ' There are two messages: the one that set off the removal, and the upload's error
            ' report, which names UploadPicturesToDevices and the disconnection.
            Assert.Equal(2, session.Messages.Count)
            Assert.StartsWith("UploadPicturesToDevices: 2 ", session.Messages(1))
            Assert.Contains("disconnected", session.Messages(1))
        End Using
    End Sub

End Class
