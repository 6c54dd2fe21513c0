' Handles the per-image clear buttons and duration text boxes of the five slideshow panels (Alpha,
' Omega, Gamma, Delta, Sigma), and the dialog that edits remote server access. Each clear-button
' handler finds, by reference, the SlideShowImageCtl in its panel that owns the clicked button and
' passes it to the matching clear routine. That routine empties the preview and tooltip, resets
' the configuration entry for the control's Index and then calls DisableElementsAfterClear. The
' server-access handler passes the current mapping kind, mapped-drive and UNC settings to
' MappingKindDlg; on OK it compares the returned values with the stored ones, sets
' m_bRemoteServerConfigChanged on any difference, stores the new values and relabels the network
' path fields. Every handler shows a wait cursor while working and, on an exception, restores the
' cursor and shows a critical message box titled m_sApplicationTitle instead of letting the
' exception escape.
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ' Ein Deklarationsabschnitt, der alle dynamischen Bildfläche-Konfigurationsobjekte
    ' enthält, die zu den verschiedenen Slideshowfächern gehören.
    ' Ein Fach, das nicht von einer Slideshow verwendet wird, enthält ebenso die Standard-Konfigurationsdaten.

    ' Die folgenden Konfigurationsdaten gelten für alle Slideshows, die auf diesem
    ' Server gestartet werden sollen; sie enthalten die folgenden Angaben:

    Private Sub AlphaClearImage_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Prefix for the error message box, so the user can see which routine failed.
        Dim sCaption As String = "AlphaClearImage_Click:"

        Try
            Me.Cursor = Cursors.WaitCursor

            Dim actualImageCtl As SlideShowImageCtl = Nothing
            ' A sender that is not a Button throws InvalidCastException here, which the Catch
            ' below reports.
            Dim ClearButtonCtl As Button = DirectCast(sender, Button)
            Dim iControlArrayIndex As Integer = (-1)

            ' Every child of the panel is cast to SlideShowImageCtl, so any other kind of child
            ' aborts the search with an exception. An empty panel skips the loop and leaves the
            ' index at -1, so nothing is cleared.
            For i As Integer = 0 To AlphaSlideShowImagePanel.Controls.Count - 1
                actualImageCtl = DirectCast(Me.AlphaSlideShowImagePanel.Controls.Item(i), SlideShowImageCtl)
                If Object.ReferenceEquals(actualImageCtl.ClearButton, ClearButtonCtl) Then
                    iControlArrayIndex = i
                    Exit For
                End If
            Next

            ' The index check is needed because actualImageCtl still points at the last child
            ' examined when no button matched. Example: with three children where the clicked
            ' button belongs to the second one, the loop stops at i = 1 and actualImageCtl is that
            ' second control.
            If iControlArrayIndex <> (-1) Then
                ' Passing True makes the clear routine refresh the control through UpdateControl.
                ' Failures inside AlphaClearImage are caught and reported there, so they never
                ' reach this handler's Catch.
                AlphaClearImage(actualImageCtl, True)
            End If

            ' AlphaClearImage has already restored the default cursor at its own end; this line
            ' covers the case where no control matched.
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(sCaption & " " & ex.Message, MsgBoxStyle.Critical, Me.m_sApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Clears one image slot of the Alpha slideshow, both on screen and in
    ''' m_AlphaSlideShowConfiguration. The configuration entry is chosen by imageCtl.Index, not by
    ''' the control's position in the panel. With bUpdateControl set to False the control's
    ''' properties are still reset, but it is not redrawn.
    ''' </summary>
    Private Sub AlphaClearImage(ByVal imageCtl As SlideShowImageCtl, ByVal bUpdateControl As Boolean)
        Dim sCaption As String = "AlphaClearImage:"

        Try
            Me.Cursor = Cursors.WaitCursor

            imageCtl.PreviewPictureBox.Image = Nothing
            Me.ImagePathToolTip.SetToolTip(imageCtl.PreviewPictureBox, String.Empty)
            ' The reset must come before the next three lines, because they read their values back
            ' from the entry that has just been reset; swapping the order would copy the old
            ' settings into the control.
            Me.m_AlphaSlideShowConfiguration.ResetImageConfiguration(imageCtl.Index)

            ' Copying the reset values into the control keeps the control's individual-duration
            ' flag, duration and show type in step with the stored configuration.
            imageCtl.UseIndividualDuration = m_AlphaSlideShowConfiguration.m_Configurations(imageCtl.Index).m_eUseIndividualDuration
            imageCtl.IndividualDuration = m_AlphaSlideShowConfiguration.m_Configurations(imageCtl.Index).m_lIndividualDuration
            imageCtl.ImageShowType = m_AlphaSlideShowConfiguration.m_Configurations(imageCtl.Index).m_eImageShowType

            ' UpdateControl runs only after the properties are assigned, so the refreshed control
            ' shows the reset values.
            If bUpdateControl Then
                imageCtl.UpdateControl()
            End If

            ' Called last, once both the configuration and the control hold the cleared state.
            DisableElementsAfterClear(imageCtl)

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(sCaption & " " & ex.Message, MsgBoxStyle.Critical, Me.m_sApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Same search-and-clear flow as AlphaClearImage_Click, applied to the Omega panel and its
    ''' configuration.
    ''' </summary>
    Private Sub OmegaClearImage_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sCaption As String = "OmegaClearImage_Click:"

        Try
            Me.Cursor = Cursors.WaitCursor

            Dim actualImageCtl As SlideShowImageCtl = Nothing
            Dim ClearButtonCtl As Button = DirectCast(sender, Button)
            Dim iControlArrayIndex As Integer = (-1)

            For i As Integer = 0 To OmegaSlideShowImagePanel.Controls.Count - 1
                actualImageCtl = DirectCast(Me.OmegaSlideShowImagePanel.Controls.Item(i), SlideShowImageCtl)
                If Object.ReferenceEquals(actualImageCtl.ClearButton, ClearButtonCtl) Then
                    iControlArrayIndex = i
                    Exit For
                End If
            Next

            If iControlArrayIndex <> (-1) Then
                OmegaClearImage(actualImageCtl, True)
            End If

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(sCaption & " " & ex.Message, MsgBoxStyle.Critical, Me.m_sApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as AlphaClearImage, applied to m_OmegaSlideShowConfiguration. The entry is
    ''' selected by imageCtl.Index.
    ''' </summary>
    Private Sub OmegaClearImage(ByVal imageCtl As SlideShowImageCtl, ByVal bUpdateControl As Boolean)
        Dim sCaption As String = "OmagaClearImage:"

        Try
            Me.Cursor = Cursors.WaitCursor

            imageCtl.PreviewPictureBox.Image = Nothing
            Me.ImagePathToolTip.SetToolTip(imageCtl.PreviewPictureBox, String.Empty)
            Me.m_OmegaSlideShowConfiguration.ResetImageConfiguration(imageCtl.Index)

            imageCtl.UseIndividualDuration = m_OmegaSlideShowConfiguration.m_Configurations(imageCtl.Index).m_eUseIndividualDuration
            imageCtl.IndividualDuration = m_OmegaSlideShowConfiguration.m_Configurations(imageCtl.Index).m_lIndividualDuration
            imageCtl.ImageShowType = m_OmegaSlideShowConfiguration.m_Configurations(imageCtl.Index).m_eImageShowType

            If bUpdateControl Then
                imageCtl.UpdateControl()
            End If

            DisableElementsAfterClear(imageCtl)

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(sCaption & " " & ex.Message, MsgBoxStyle.Critical, Me.m_sApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Same search as the Alpha handler, but on the Gamma panel. After clearing, it also resets a
    ''' configuration entry by the control's position in the panel.
    ''' </summary>
    Private Sub GammaClearImage_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sCaption As String = "GammaClearImage_Click:"

        Try
            Me.Cursor = Cursors.WaitCursor

            Dim actualImageCtl As SlideShowImageCtl = Nothing
            Dim clearButtonCtl As Button = DirectCast(sender, Button)
            Dim iControlArrayIndex As Integer = (-1)

            For i As Integer = 0 To GammaSlideShowImagePanel.Controls.Count - 1
                actualImageCtl = DirectCast(Me.GammaSlideShowImagePanel.Controls.Item(i), SlideShowImageCtl)
                If Object.ReferenceEquals(actualImageCtl.ClearButton, clearButtonCtl) Then
                    iControlArrayIndex = i
                    Exit For
                End If
            Next

            If iControlArrayIndex <> (-1) Then
                GammaClearImage(actualImageCtl, True)
                ' This reset uses the panel position iControlArrayIndex, whereas GammaClearImage
                ' has already reset the entry for imageCtl.Index. It still runs when
                ' GammaClearImage caught an error internally, because that error is not passed
                ' back.
                Me.m_GammaSlideShowConfiguration.ResetImageConfiguration(iControlArrayIndex)
            End If

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(sCaption & " " & ex.Message, MsgBoxStyle.Critical, Me.m_sApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as AlphaClearImage, applied to m_GammaSlideShowConfiguration. The entry is
    ''' selected by imageCtl.Index.
    ''' </summary>
    Private Sub GammaClearImage(ByVal imageCtl As SlideShowImageCtl, ByVal bUpdateControl As Boolean)
        Dim sCaption As String = "GammaClearImage:"

        Try
            Me.Cursor = Cursors.WaitCursor

            imageCtl.PreviewPictureBox.Image = Nothing
            ImagePathToolTip.SetToolTip(imageCtl.PreviewPictureBox, String.Empty)
            Me.m_GammaSlideShowConfiguration.ResetImageConfiguration(imageCtl.Index)

            imageCtl.UseIndividualDuration = m_GammaSlideShowConfiguration.m_Configurations(imageCtl.Index).m_eUseIndividualDuration
            imageCtl.IndividualDuration = m_GammaSlideShowConfiguration.m_Configurations(imageCtl.Index).m_lIndividualDuration
            imageCtl.ImageShowType = m_GammaSlideShowConfiguration.m_Configurations(imageCtl.Index).m_eImageShowType

            If bUpdateControl Then
                imageCtl.UpdateControl()
            End If

            DisableElementsAfterClear(imageCtl)

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(sCaption & " " & ex.Message, MsgBoxStyle.Critical, Me.m_sApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Same search-and-clear flow as the Gamma handler, applied to the Delta panel and
    ''' m_DeltaSlideShowConfiguration.
    ''' </summary>
    Private Sub DeltaClearImage_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sCaption As String = "DeltaClearImage_Click:"

        Try
            Me.Cursor = Cursors.WaitCursor

            Dim actualImageCtl As SlideShowImageCtl = Nothing
            Dim clearButtonCtl As Button = DirectCast(sender, Button)
            Dim iControlArrayIndex As Integer = (-1)

            For i As Integer = 0 To DeltaSlideShowImagePanel.Controls.Count - 1
                actualImageCtl = DirectCast(Me.DeltaSlideShowImagePanel.Controls.Item(i), SlideShowImageCtl)
                If Object.ReferenceEquals(actualImageCtl.ClearButton, clearButtonCtl) Then
                    iControlArrayIndex = i
                    Exit For
                End If
            Next

            If iControlArrayIndex <> (-1) Then
                DeltaClearImage(actualImageCtl, True)
                ' Resets the entry at the panel position after DeltaClearImage has reset the entry
                ' for imageCtl.Index.
                Me.m_DeltaSlideShowConfiguration.ResetImageConfiguration(iControlArrayIndex)
            End If

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(sCaption & " " & ex.Message, MsgBoxStyle.Critical, Me.m_sApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as AlphaClearImage, applied to m_DeltaSlideShowConfiguration. The entry is
    ''' selected by imageCtl.Index.
    ''' </summary>
    Private Sub DeltaClearImage(ByVal imageCtl As SlideShowImageCtl, ByVal bUpdateControl As Boolean)
        Dim sCaption As String = "DeltaClearImage:"

        Try
            Me.Cursor = Cursors.WaitCursor

            imageCtl.PreviewPictureBox.Image = Nothing
            Me.ImagePathToolTip.SetToolTip(imageCtl.PreviewPictureBox, String.Empty)
            Me.m_DeltaSlideShowConfiguration.ResetImageConfiguration(imageCtl.Index)

            imageCtl.UseIndividualDuration = m_DeltaSlideShowConfiguration.m_Configurations(imageCtl.Index).m_eUseIndividualDuration
            imageCtl.IndividualDuration = m_DeltaSlideShowConfiguration.m_Configurations(imageCtl.Index).m_lIndividualDuration
            imageCtl.ImageShowType = m_DeltaSlideShowConfiguration.m_Configurations(imageCtl.Index).m_eImageShowType

            If bUpdateControl Then
                imageCtl.UpdateControl()
            End If

            DisableElementsAfterClear(imageCtl)

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(sCaption & " " & ex.Message, MsgBoxStyle.Critical, Me.m_sApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Same search-and-clear flow as the Gamma handler, applied to the Sigma panel and
    ''' m_SigmaSlideShowConfiguration.
    ''' </summary>
    Private Sub SigmaClearImage_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sCaption As String = "SigmaClearImage_Click:"

        Try
            Me.Cursor = Cursors.WaitCursor

            Dim actualImageCtl As SlideShowImageCtl = Nothing
            Dim clearButtonCtl As Button = DirectCast(sender, Button)
            Dim iControlArrayIndex As Integer = (-1)

            For i As Integer = 0 To SigmaSlideShowImagePanel.Controls.Count - 1
                actualImageCtl = DirectCast(Me.SigmaSlideShowImagePanel.Controls.Item(i), SlideShowImageCtl)
                If Object.ReferenceEquals(actualImageCtl.ClearButton, clearButtonCtl) Then
                    iControlArrayIndex = i
                    Exit For
                End If
            Next

            If iControlArrayIndex <> (-1) Then
                SigmaClearImage(actualImageCtl, True)
                ' Resets the entry at the panel position after SigmaClearImage has reset the entry
                ' for imageCtl.Index.
                Me.m_SigmaSlideShowConfiguration.ResetImageConfiguration(iControlArrayIndex)
            End If

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(sCaption & " " & ex.Message, MsgBoxStyle.Critical, Me.m_sApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the preview and tooltip and resets the Sigma configuration entry for imageCtl.Index.
    ''' </summary>
    Private Sub SigmaClearImage(ByVal imageCtl As SlideShowImageCtl, ByVal bUpdateControl As Boolean)
        Dim sCaption As String = "SigmaClearImage:"

        Try
            Me.Cursor = Cursors.WaitCursor

            imageCtl.PreviewPictureBox.Image = Nothing
            Me.ImagePathToolTip.SetToolTip(imageCtl.PreviewPictureBox, String.Empty)
            ' In this routine the control's UseIndividualDuration, IndividualDuration and
            ' ImageShowType are not reassigned afterwards. UpdateControl therefore shows whatever
            ' values the control already held for them.
            Me.m_SigmaSlideShowConfiguration.ResetImageConfiguration(imageCtl.Index)

            If bUpdateControl Then
                imageCtl.UpdateControl()
            End If

            DisableElementsAfterClear(imageCtl)

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(sCaption & " " & ex.Message, MsgBoxStyle.Critical, Me.m_sApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Attached to the Enter event despite its name. Selecting all the text lets a newly typed
    ''' duration replace the old one instead of being inserted into it.
    ''' </summary>
    Private Sub AlphaDurationTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles AlphaDurationTextBox.Enter
        Dim sCaption As String = "AlphaDurationTextBox_GotFocus:"
        Try
            Me.Cursor = Cursors.WaitCursor
            Me.AlphaDurationTextBox.SelectAll()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(sCaption & " " & ex.Message, MsgBoxStyle.Critical, Me.m_sApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Same select-on-enter behaviour for the Omega duration field.
    ''' </summary>
    Private Sub OmegaDurationTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles OmegaDurationTextBox.Enter
        Dim sCaption As String = "OmegaDurationTextBox_GotFocus:"
        Try
            Me.Cursor = Cursors.WaitCursor
            Me.OmegaDurationTextBox.SelectAll()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(sCaption & " " & ex.Message, MsgBoxStyle.Critical, Me.m_sApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Same select-on-enter behaviour for the Gamma duration field.
    ''' </summary>
    Private Sub GammaDurationTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles GammaDurationTextBox.Enter
        Dim sCaption As String = "GammaDurationTextBox_GotFocus:"
        Try
            Me.Cursor = Cursors.WaitCursor
            Me.GammaDurationTextBox.SelectAll()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(sCaption & " " & ex.Message, MsgBoxStyle.Critical, Me.m_sApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Same select-on-enter behaviour for the Delta duration field.
    ''' </summary>
    Private Sub DeltaDurationTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeltaDurationTextBox.Enter
        Dim sCaption As String = "DeltaDurationTextBox_GotFocus:"
        Try
            Me.Cursor = Cursors.WaitCursor
            Me.DeltaDurationTextBox.SelectAll()
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(sCaption & " " & ex.Message, MsgBoxStyle.Critical, Me.m_sApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user edit how the remote server is reached, through MappingKindDlg. Cancelling
    ''' leaves the stored settings and the network path display unchanged.
    ''' </summary>
    Private Sub SetRemoteServerButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SetRemoteServerButton.Click
        Dim sCaption As String = "SetRemoteServerButton_Click:"

        Try
            Me.Cursor = Cursors.WaitCursor

            ' These initial values are replaced a few lines below, before anything reads them.
            Dim eActivePathMappingKind As pathMappingKind = pathMappingKind.PMK_Undefined
            Dim MappedNetworkDriveConfiguration As CMappedNetworkDrive = New CMappedNetworkDrive()
            Dim UNCPathConfiguration As CUNCPath = New CUNCPath()

            ' The dialog is disposed explicitly after use, because a form shown with ShowDialog is
            ' not disposed when it closes.
            Dim DialogForm As MappingKindDlg = New MappingKindDlg()

            ' Die privaten Formularvariablen mit den eigentlichen Konfigurationsdaten füllen.
            eActivePathMappingKind = m_ePathMappingKind
            ' The locals now hold the form's current settings; on OK, DataDownload fills them with
            ' the dialog's values.
            MappedNetworkDriveConfiguration = m_MappedNetworkDriveConfiguration
            UNCPathConfiguration = m_UNCPathConfiguration

            ' Die soeben gefüllten Formularvariablen in den Dialog hochladen.
            DialogForm.DataUpload(m_ePathMappingKind, m_MappedNetworkDriveConfiguration, m_UNCPathConfiguration)

            ' Das anwendungsdefinierte Dialogfeld models zeigen und warten, solange es vom Anwender wahrgenommen wird.
            Dim ModalResult As Windows.Forms.DialogResult = DialogForm.ShowDialog(Me)

            ' Prüfen, ob das Formular mit dem Auslöser Pushbutton "models verlassen wurde.
            If ModalResult = Windows.Forms.DialogResult.OK Then
                ' The comparison that follows must run before the form's fields are overwritten
                ' below; afterwards both sides would hold the same data. Because it uses Or rather
                ' than OrElse, all five comparisons are always evaluated. Any single difference in
                ' mapping kind, drive path, UNC path, user name or password counts as a change.
                DialogForm.DataDownload(eActivePathMappingKind, MappedNetworkDriveConfiguration, UNCPathConfiguration)

                ' Prüfen, ob ein Konfigutationsdatum geändert wurde, dass sich auf den Serverzugriff bezieht.
                If (Not (Me.m_ePathMappingKind.Equals(eActivePathMappingKind)) Or _
                    (Not (Me.m_MappedNetworkDriveConfiguration.m_sPath = MappedNetworkDriveConfiguration.m_sPath)) Or _
                    (Not (Me.m_UNCPathConfiguration.m_sPath = UNCPathConfiguration.m_sPath)) Or _
                    (Not (Me.m_UNCPathConfiguration.m_sUserName = UNCPathConfiguration.m_sUserName)) Or _
                    (Not (Me.m_UNCPathConfiguration.m_sUserPassword = UNCPathConfiguration.m_sUserPassword))) Then
                    ' Die Remote-Serverkonfigurationsdaten wurden geändert; sie müssen somit neu gesichert werden.
                    Me.m_bRemoteServerConfigChanged = True

                    ' Tells the user, in the localized text, that the way the server is accessed
                    ' has changed. The change flag stays set for later code to act on.
                    MessageBox.Show(Me, g_LocRM.GetString("STR_ChangedTheProcessOfAccessing"), Me.m_sApplicationTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If

                ' Die privaten Variable der Klasse MainForm mit den geänderten Konfigurationsdaten füllen.
                m_ePathMappingKind = eActivePathMappingKind
                ' The dialog's values are stored whenever OK was pressed, even if nothing
                ' differed.
                m_MappedNetworkDriveConfiguration = MappedNetworkDriveConfiguration
                m_UNCPathConfiguration = UNCPathConfiguration

                ' Das Bezeichnungsfeld "NetworkPathLabel" sowie das Textfeld "NetworkPathTextBox" entsprechend der 
                ' Konfigurationsdaten des verwendeten Serverzugriffes neu beschriften.

                Select Case Me.m_ePathMappingKind
                    ' A mapped network drive shows the drive path from
                    ' m_MappedNetworkDriveConfiguration.
                    Case pathMappingKind.PMK_MappedNetworkDrive
                        NetworkPathLabel.Text = g_LocRM.GetString("STAT_MappedNetworkDrive")
                        NetworkPathTextBox.Text = Me.m_MappedNetworkDriveConfiguration.m_sPath

                    ' A UNC mapping shows only the path; the user name and password are never
                    ' displayed.
                    Case pathMappingKind.PMK_UNCPath
                        NetworkPathLabel.Text = g_LocRM.GetString("STAT_MappedUNCPath")
                        NetworkPathTextBox.Text = m_UNCPathConfiguration.m_sPath

                    ' PMK_Undefined, or any other value, blanks both the label and the text box.
                    Case Else
                        NetworkPathLabel.Text = String.Empty
                        NetworkPathTextBox.Text = String.Empty

                End Select

            End If

            ' Das anwendungsdefinierte Dialogfeld explizit disposen.
            DialogForm.Dispose()

            ' Only reached when nothing threw; on an exception the Catch restores the cursor
            ' instead.
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(sCaption & " " & ex.Message, MsgBoxStyle.Critical, Me.m_sApplicationTitle)
        End Try
    End Sub

End Class
