''' <summary>
''' Works the image slots and duration boxes of a started MainForm and checks the configuration
''' objects behind them. Slot 0 of each of the five model tabs is loaded, re-opened with a cancelled
''' dialog and then cleared. A Gamma slot's individual duration is checked for clamping, and its
''' show type for disabling the slots after an end slot. Each model's duration box is checked for
''' its range.
''' </summary>
Public Class SlotTests

    <Fact>
    Public Sub ALoadedImageIsPreviewedAndNamedForTheServerUntilItIsCleared()
        Using session As New Session()
            Dim form As MainForm = session.Start()
            Dim file As String = session.Picture("slide.png", 400, 200, Color.Red)

            For Each model As String In {"Alpha", "Omega", "Gamma", "Delta", "Sigma"}
                form.PadTypeTabControl.SelectedTab = Session.Field(form, model & "TabPage")
                Dim slot As SlideShowImageCtl = Session.LoadSlot(form, model, 0, file)
                ' This is declared Object because each model has its own configuration field, so
                ' the late-bound member accesses below let one loop body serve all five models.
                Dim configuration As Object = Session.Field(form, "m_" & model & "SlideShowConfiguration").m_Configurations(0)
                Dim box As PictureBox = slot.PreviewPictureBox
                ' a second Open whose file dialog is cancelled keeps the slot as it was
                session.OnDialog(Of Form)(Sub(dialog) dialog.DialogResult = DialogResult.Cancel)
                slot.OpenFileButton.PerformClick()

                Assert.Equal(file, configuration.m_sLocalImageFileName)
                Assert.Equal(model & "Directory\slide.png", configuration.m_sRemoteImageFileName)
                Assert.Equal(file, form.ImagePathToolTip.GetToolTip(box))
                Assert.True(slot.ClearButton.Enabled)
                Select Case model
                    Case "Alpha"
                        ' the preview keeps the image's size against the pad's 768 x 1366 display
                        Assert.Equal(New Size(CInt(400 * box.Width / 768), CInt(200 * box.Height / 1366)), box.Image.Size)
                        ' The numbers match centring the 400 x 200 image on the 768 x 1366
                        ' display: (768 - 400) / 2 = 184 and (1366 - 200) / 2 = 583.
                        Assert.Equal({184, 583}, {configuration.m_nX, configuration.m_nY})
                    Case "Delta"
                        Assert.Equal({440, 300}, {configuration.m_nX, configuration.m_nY})
                End Select

                slot.ClearButton.PerformClick()

                Assert.Null(box.Image)
                Assert.Equal("", configuration.m_sLocalImageFileName)
                Assert.Equal("", configuration.m_sRemoteImageFileName)
                Assert.Equal("", form.ImagePathToolTip.GetToolTip(box))
                Assert.False(slot.ClearButton.Enabled)
            Next
            ' No message box may have appeared for any of the five models, including the cancelled
            ' Open.
            Assert.Empty(session.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub SlotOptionsKeepTheModelsRangeAndAnEndSlotDisablesTheSlotsAfterIt()
        Using session As New Session()
            Dim form As MainForm = session.Start()
            Dim file As String = session.Picture("slide.png", 800, 480, Color.Green)
            Dim slots As SlideShowImageCtl() = {0, 1, 2}.Select(Function(i) Session.LoadSlot(form, "Gamma", i, file)).ToArray()
            Dim configurations As MainModule.CImageConfiguration() = form.m_GammaSlideShowConfiguration.m_Configurations

            slots(1).IndividualDurationCheckBox.Checked = True
            Assert.True(slots(1).IndividualDurationTextBox.Enabled)
            ' TypeRefused reports whether the box rejects a typed character: a letter is refused
            ' and a digit is accepted.
            Assert.True(Session.TypeRefused(slots(1).IndividualDurationTextBox, "x"c))
            Assert.False(Session.TypeRefused(slots(1).IndividualDurationTextBox, "7"c))
            slots(1).IndividualDurationTextBox.Text = "400"

            ' 400 is over the 255 limit, so the box rewrites itself to 255, and the configuration
            ' stores 255 × 1000 = 255000 ms.
            Assert.Equal("255", slots(1).IndividualDurationTextBox.Text)
            Assert.Equal(CheckState.Checked, configurations(1).m_eUseIndividualDuration)
            Assert.Equal(255000L, configurations(1).m_lIndividualDuration)

            slots(1).ImageShowTypeComboBox.SelectedIndex = 2

            Assert.Equal(MainModule.imageShowType.IST_ShowAtEnd, configurations(1).m_eImageShowType)
            ' Index 2 makes slot 1 the end slot. It and slot 0 stay enabled, while the panel's
            ' third and fourth controls are disabled.
            Assert.Equal({True, True, False, False}, form.GammaSlideShowImagePanel.Controls.Cast(Of Control)().Take(4).Select(Function(slot) slot.Enabled))

            slots(1).ImageShowTypeComboBox.SelectedIndex = 0

            Assert.Equal(MainModule.imageShowType.IST_ShowAtBegin, configurations(1).m_eImageShowType)
            ' Going back to a begin slot re-enables every control in the panel.
            Assert.True(form.GammaSlideShowImagePanel.Controls.Cast(Of Control)().All(Function(slot) slot.Enabled))
        End Using
    End Sub

    <Fact>
    Public Sub ModelDurationsTakeDigitsOnlyAndStayInTheirRange()
        Using session As New Session()
            Dim form As MainForm = session.Start()

            Assert.True(Session.TypeRefused(form.DeltaDurationTextBox, "a"c))
            form.DeltaDurationTextBox.Text = ""
            ' An empty or zero duration is raised to 1, the lowest allowed value.
            Assert.Equal("1", form.DeltaDurationTextBox.Text)
            form.DeltaDurationTextBox.Text = "0"
            Assert.Equal("1", form.DeltaDurationTextBox.Text)
            form.DeltaDurationTextBox.Text = "256"
            Assert.Equal("255", form.DeltaDurationTextBox.Text)
            ' 256 is clamped to Delta's 255 and stored as 255000 ms.
            Assert.Equal(255000L, form.m_DeltaSlideShowConfiguration.m_lDuration)

            form.OmegaDurationTextBox.Text = "301"
            ' Omega's upper bound is 300 rather than 255, so the range differs by model.
            Assert.Equal("300", form.OmegaDurationTextBox.Text)
            Assert.Equal(300000L, form.m_OmegaSlideShowConfiguration.m_lDuration)

            form.AlphaDurationTextBox.Text = "12"
            ' An in-range value is kept and stored in milliseconds, so 12 becomes 12000.
            Assert.Equal(12000L, form.m_AlphaSlideShowConfiguration.m_lDuration)
        End Using
    End Sub

End Class
