' Writes the in-memory settings of the five slide shows (Alpha, Omega, Gamma, Delta, Sigma) to
' three XML files, and handles choosing a picture for a slot of any show. Each show's click
' handler finds which slot's button was pressed and calls LoadPicture, which picks a file,
' computes a centering offset and builds a scaled preview. The handler then stores the local path
' and calls that show's Set method to derive the remote name and, except for Sigma, keep the
' offset. SaveSettings later reads these same configuration fields: local names go to
' LocalSettings.xml, remote names and offsets go to RemoteSettings.xml, and path mapping and UNC
' settings go to ClientSettings.xml. Every method catches its own exceptions, resets the cursor
' and reports the error in a critical message box prefixed with the method name.
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the three files in a fixed order: local, then client, then remote. If any step
    ''' throws, the catch shows the message and the files after that point are not written in this
    ''' call.
    ''' </summary>
    Private Sub SaveSettings()
        Dim sSubName As String = "SaveSettings:"
        Try
            ' One UnicodeEncoding instance serves all three writers, so every file is written as
            ' UTF-16 and its XML declaration states that encoding.
            Dim encNorm As New System.Text.UnicodeEncoding
            ' Local Settings'
            Dim sLocalSettingsFile As String = m_sStartupPath + "LocalSettings.xml"
            ' The path is m_sStartupPath followed directly by the file name, so m_sStartupPath
            ' must already end in a separator. The writer creates the file or overwrites an
            ' existing one.
            Dim LocalSettingsWriter As New System.Xml.XmlTextWriter(sLocalSettingsFile, encNorm)
            LocalSettingsWriter.Formatting = Xml.Formatting.Indented
            LocalSettingsWriter.Indentation = 4
            LocalSettingsWriter.WriteStartDocument()
            ' The root Configurations element holds one element per show. Each show element
            ' contains its Image elements in slot order, followed by a Duration element, except
            ' Sigma, which has one Image and no Duration.
            LocalSettingsWriter.WriteStartElement("Configurations")
            LocalSettingsWriter.WriteStartElement("AlphaConfiguration")
            ' The loop bound fixes ten Alpha slots, so m_Configurations must have at least ten
            ' entries; otherwise the index throws and the save stops here. Attribute values that
            ' are not strings go through Visual Basic's implicit conversion to text.
            For i As Integer = 0 To 9
                LocalSettingsWriter.WriteStartElement("Image")
                LocalSettingsWriter.WriteAttributeString("LocalImageFileName", m_AlphaSlideShowConfiguration.m_Configurations(i).m_sLocalImageFileName)
                LocalSettingsWriter.WriteAttributeString("UseIndividualDuration", m_AlphaSlideShowConfiguration.m_Configurations(i).m_eUseIndividualDuration)
                LocalSettingsWriter.WriteAttributeString("IndividualDuration", m_AlphaSlideShowConfiguration.m_Configurations(i).m_lIndividualDuration)
                LocalSettingsWriter.WriteAttributeString("ImageShowType", m_AlphaSlideShowConfiguration.m_Configurations(i).m_eImageShowType)
                LocalSettingsWriter.WriteEndElement()
            Next i
            ' The show-wide duration is written as a child element, not an attribute, after all
            ' ten Image elements.
            LocalSettingsWriter.WriteElementString("Duration", m_AlphaSlideShowConfiguration.m_lDuration)
            LocalSettingsWriter.WriteEndElement()
            ' Omega and Gamma repeat the Alpha block with their own configuration objects, ten
            ' slots each.
            LocalSettingsWriter.WriteStartElement("OmegaConfiguration")
            For i As Integer = 0 To 9
                LocalSettingsWriter.WriteStartElement("Image")
                LocalSettingsWriter.WriteAttributeString("LocalImageFileName", m_OmegaSlideShowConfiguration.m_Configurations(i).m_sLocalImageFileName)
                LocalSettingsWriter.WriteAttributeString("UseIndividualDuration", m_OmegaSlideShowConfiguration.m_Configurations(i).m_eUseIndividualDuration)
                LocalSettingsWriter.WriteAttributeString("IndividualDuration", m_OmegaSlideShowConfiguration.m_Configurations(i).m_lIndividualDuration)
                LocalSettingsWriter.WriteAttributeString("ImageShowType", m_OmegaSlideShowConfiguration.m_Configurations(i).m_eImageShowType)
                LocalSettingsWriter.WriteEndElement()
            Next i
            LocalSettingsWriter.WriteElementString("Duration", m_OmegaSlideShowConfiguration.m_lDuration)
            LocalSettingsWriter.WriteEndElement()
            LocalSettingsWriter.WriteStartElement("GammaConfiguration")
            For i As Integer = 0 To 9
                LocalSettingsWriter.WriteStartElement("Image")
                LocalSettingsWriter.WriteAttributeString("LocalImageFileName", m_GammaSlideShowConfiguration.m_Configurations(i).m_sLocalImageFileName)
                LocalSettingsWriter.WriteAttributeString("UseIndividualDuration", m_GammaSlideShowConfiguration.m_Configurations(i).m_eUseIndividualDuration)
                LocalSettingsWriter.WriteAttributeString("IndividualDuration", m_GammaSlideShowConfiguration.m_Configurations(i).m_lIndividualDuration)
                LocalSettingsWriter.WriteAttributeString("ImageShowType", m_GammaSlideShowConfiguration.m_Configurations(i).m_eImageShowType)
                LocalSettingsWriter.WriteEndElement()
            Next i
            LocalSettingsWriter.WriteElementString("Duration", m_GammaSlideShowConfiguration.m_lDuration)
            LocalSettingsWriter.WriteEndElement()
            LocalSettingsWriter.WriteStartElement("DeltaConfiguration")
            ' Delta writes 31 slots, indexes 0 through 30, so its configuration array needs at
            ' least 31 entries.
            For i As Integer = 0 To 30
                LocalSettingsWriter.WriteStartElement("Image")
                LocalSettingsWriter.WriteAttributeString("LocalImageFileName", m_DeltaSlideShowConfiguration.m_Configurations(i).m_sLocalImageFileName)
                LocalSettingsWriter.WriteAttributeString("UseIndividualDuration", m_DeltaSlideShowConfiguration.m_Configurations(i).m_eUseIndividualDuration)
                LocalSettingsWriter.WriteAttributeString("IndividualDuration", m_DeltaSlideShowConfiguration.m_Configurations(i).m_lIndividualDuration)
                LocalSettingsWriter.WriteAttributeString("ImageShowType", m_DeltaSlideShowConfiguration.m_Configurations(i).m_eImageShowType)
                LocalSettingsWriter.WriteEndElement()
            Next i
            LocalSettingsWriter.WriteElementString("Duration", m_DeltaSlideShowConfiguration.m_lDuration)
            LocalSettingsWriter.WriteEndElement()
            LocalSettingsWriter.WriteStartElement("SigmaConfiguration")
            ' Sigma has a single slot, and only its file name is written; no Duration element
            ' follows it.
            For i As Integer = 0 To 0
                LocalSettingsWriter.WriteStartElement("Image")
                LocalSettingsWriter.WriteAttributeString("LocalImageFileName", m_SigmaSlideShowConfiguration.m_Configurations(i).m_sLocalImageFileName)
                LocalSettingsWriter.WriteEndElement()
            Next i
            ' This call closes SigmaConfiguration; the next one closes the root Configurations
            ' element.
            LocalSettingsWriter.WriteEndElement()
            LocalSettingsWriter.WriteEndElement()
            ' Close flushes the buffered XML and releases the file; until then the content on disk
            ' may be incomplete.
            LocalSettingsWriter.Close()
            LocalSettingsWriter = Nothing
            ' Client Settings'
            Dim sClientSettingsFile As String = m_sStartupPath + "ClientSettings.xml"
            Dim ClientSettingsWriter As New System.Xml.XmlTextWriter(sClientSettingsFile, encNorm)
            ClientSettingsWriter.Formatting = Xml.Formatting.Indented
            ClientSettingsWriter.Indentation = 4
            ClientSettingsWriter.WriteStartDocument()
            ClientSettingsWriter.WriteStartElement("Configurations")
            ' Both the mapped-drive element and the UNC element are written every time, whichever
            ' mapping kind is stored here.
            ClientSettingsWriter.WriteElementString("PathMappingKind", m_ePathMappingKind)

            ClientSettingsWriter.WriteStartElement("MappedNetworkDrive")
            ClientSettingsWriter.WriteAttributeString("Path", m_MappedNetworkDriveConfiguration.m_sPath)
            ClientSettingsWriter.WriteEndElement()

            ClientSettingsWriter.WriteStartElement("UNCPath")
            ClientSettingsWriter.WriteAttributeString("Path", m_UNCPathConfiguration.m_sPath)
            ClientSettingsWriter.WriteAttributeString("UserName", m_UNCPathConfiguration.m_sUserName)
            ' Only the password passes through SimpleCrypt before it is written; the path and user
            ' name go in as stored.
            ClientSettingsWriter.WriteAttributeString("UserPassword", SimpleCrypt(m_UNCPathConfiguration.m_sUserPassword))
            ClientSettingsWriter.WriteEndElement()

            ClientSettingsWriter.WriteEndElement()
            ClientSettingsWriter.Close()

            ' Remote Settings  
            Dim sRemoteSettingsFile As String = m_sStartupPath + "RemoteSettings.xml"
            ' The remote file has the same per-show shape as the local one, but it carries remote
            ' names and X/Y offsets instead of local names, and it opens with a GMTTime element.
            Dim RemoteSettingsWriter As New System.Xml.XmlTextWriter(sRemoteSettingsFile, encNorm)
            RemoteSettingsWriter.Formatting = Xml.Formatting.Indented
            RemoteSettingsWriter.Indentation = 4
            RemoteSettingsWriter.WriteStartDocument()
            RemoteSettingsWriter.WriteStartElement("Configurations")
            ' This is the current UTC time from DateTime.ToString() with no format given, so its
            ' text follows the current culture's default date and time pattern.
            RemoteSettingsWriter.WriteElementString("GMTTime", My.Computer.Clock.GmtTime.ToString())
            RemoteSettingsWriter.WriteStartElement("AlphaConfiguration")
            For i As Integer = 0 To 9
                RemoteSettingsWriter.WriteStartElement("Image")
                RemoteSettingsWriter.WriteAttributeString("RemoteImageFileName", m_AlphaSlideShowConfiguration.m_Configurations(i).m_sRemoteImageFileName)
                ' X and Y are the centering offsets that AlphaSetRemoteNameAndOffset stored when
                ' the picture was chosen. Slots that were never loaded keep whatever values the
                ' configuration held before.
                RemoteSettingsWriter.WriteAttributeString("X", m_AlphaSlideShowConfiguration.m_Configurations(i).m_nX)
                RemoteSettingsWriter.WriteAttributeString("Y", m_AlphaSlideShowConfiguration.m_Configurations(i).m_nY)
                RemoteSettingsWriter.WriteAttributeString("UseIndividualDuration", m_AlphaSlideShowConfiguration.m_Configurations(i).m_eUseIndividualDuration)
                RemoteSettingsWriter.WriteAttributeString("IndividualDuration", m_AlphaSlideShowConfiguration.m_Configurations(i).m_lIndividualDuration)
                RemoteSettingsWriter.WriteAttributeString("ImageShowType", m_AlphaSlideShowConfiguration.m_Configurations(i).m_eImageShowType)
                RemoteSettingsWriter.WriteEndElement()
            Next i
            RemoteSettingsWriter.WriteElementString("Duration", m_AlphaSlideShowConfiguration.m_lDuration)
            RemoteSettingsWriter.WriteEndElement()
            RemoteSettingsWriter.WriteStartElement("OmegaConfiguration")
            For i As Integer = 0 To 9
                RemoteSettingsWriter.WriteStartElement("Image")
                RemoteSettingsWriter.WriteAttributeString("RemoteImageFileName", m_OmegaSlideShowConfiguration.m_Configurations(i).m_sRemoteImageFileName)
                RemoteSettingsWriter.WriteAttributeString("X", m_OmegaSlideShowConfiguration.m_Configurations(i).m_nX)
                RemoteSettingsWriter.WriteAttributeString("Y", m_OmegaSlideShowConfiguration.m_Configurations(i).m_nY)
                RemoteSettingsWriter.WriteAttributeString("UseIndividualDuration", m_OmegaSlideShowConfiguration.m_Configurations(i).m_eUseIndividualDuration)
                RemoteSettingsWriter.WriteAttributeString("IndividualDuration", m_OmegaSlideShowConfiguration.m_Configurations(i).m_lIndividualDuration)
                RemoteSettingsWriter.WriteAttributeString("ImageShowType", m_OmegaSlideShowConfiguration.m_Configurations(i).m_eImageShowType)
                RemoteSettingsWriter.WriteEndElement()
            Next i
            RemoteSettingsWriter.WriteElementString("Duration", m_OmegaSlideShowConfiguration.m_lDuration)
            RemoteSettingsWriter.WriteEndElement()
            RemoteSettingsWriter.WriteStartElement("GammaConfiguration")
            For i As Integer = 0 To 9
                RemoteSettingsWriter.WriteStartElement("Image")
                RemoteSettingsWriter.WriteAttributeString("RemoteImageFileName", m_GammaSlideShowConfiguration.m_Configurations(i).m_sRemoteImageFileName)
                RemoteSettingsWriter.WriteAttributeString("X", m_GammaSlideShowConfiguration.m_Configurations(i).m_nX)
                RemoteSettingsWriter.WriteAttributeString("Y", m_GammaSlideShowConfiguration.m_Configurations(i).m_nY)
                RemoteSettingsWriter.WriteAttributeString("UseIndividualDuration", m_GammaSlideShowConfiguration.m_Configurations(i).m_eUseIndividualDuration)
                RemoteSettingsWriter.WriteAttributeString("IndividualDuration", m_GammaSlideShowConfiguration.m_Configurations(i).m_lIndividualDuration)
                RemoteSettingsWriter.WriteAttributeString("ImageShowType", m_GammaSlideShowConfiguration.m_Configurations(i).m_eImageShowType)
                RemoteSettingsWriter.WriteEndElement()
            Next i
            RemoteSettingsWriter.WriteElementString("Duration", m_GammaSlideShowConfiguration.m_lDuration)
            RemoteSettingsWriter.WriteEndElement()
            RemoteSettingsWriter.WriteStartElement("DeltaConfiguration")
            For i As Integer = 0 To 30
                RemoteSettingsWriter.WriteStartElement("Image")
                RemoteSettingsWriter.WriteAttributeString("RemoteImageFileName", m_DeltaSlideShowConfiguration.m_Configurations(i).m_sRemoteImageFileName)
                RemoteSettingsWriter.WriteAttributeString("X", m_DeltaSlideShowConfiguration.m_Configurations(i).m_nX)
                RemoteSettingsWriter.WriteAttributeString("Y", m_DeltaSlideShowConfiguration.m_Configurations(i).m_nY)
                RemoteSettingsWriter.WriteAttributeString("UseIndividualDuration", m_DeltaSlideShowConfiguration.m_Configurations(i).m_eUseIndividualDuration)
                RemoteSettingsWriter.WriteAttributeString("IndividualDuration", m_DeltaSlideShowConfiguration.m_Configurations(i).m_lIndividualDuration)
                RemoteSettingsWriter.WriteAttributeString("ImageShowType", m_DeltaSlideShowConfiguration.m_Configurations(i).m_eImageShowType)
                RemoteSettingsWriter.WriteEndElement()
            Next i
            RemoteSettingsWriter.WriteElementString("Duration", m_DeltaSlideShowConfiguration.m_lDuration)
            RemoteSettingsWriter.WriteEndElement()
            RemoteSettingsWriter.WriteStartElement("SigmaConfiguration")
            For i As Integer = 0 To 0
                RemoteSettingsWriter.WriteStartElement("Image")
                ' Sigma gets only a remote name, because SigmaSetRemoteName stores no offset.
                RemoteSettingsWriter.WriteAttributeString("RemoteImageFileName", m_SigmaSlideShowConfiguration.m_Configurations(i).m_sRemoteImageFileName)
                RemoteSettingsWriter.WriteEndElement()
            Next i
            RemoteSettingsWriter.WriteEndElement()
            RemoteSettingsWriter.WriteEndElement()
            RemoteSettingsWriter.Close()
            RemoteSettingsWriter = Nothing
        Catch exc As Exception
            ' The exception is not rethrown, so callers carry on normally after the message box
            ' closes.
            Me.Cursor = Cursors.Default
            MsgBox(sSubName + " " + exc.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the slot from the sender button rather than from a fixed index, so this one method can
    ''' serve any slot button in the Alpha panel.
    ''' </summary>
    Private Sub AlphaLoadImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sSubName As String = "AlphaLoadImage_Click:"
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim imageCtl As SlideShowImageCtl = Nothing
            Dim pressedButton As Button = CType(sender, Button)
            Dim nIndex As Integer = -1
            Dim sImageFileName As String = String.Empty
            ' The position in the panel's Controls collection is used directly as the index into
            ' m_Configurations, so the controls must sit in the panel in the same order as the
            ' configuration slots. Every control in the panel must be a SlideShowImageCtl, or
            ' CType throws and the catch reports it.
            For ctrlIndex As Integer = 0 To AlphaSlideShowImagePanel.Controls.Count - 1
                imageCtl = CType(AlphaSlideShowImagePanel.Controls.Item(ctrlIndex), SlideShowImageCtl)
                ' Is compares references, so only the exact button instance that raised the click
                ' matches.
                If imageCtl.OpenFileButton Is pressedButton Then
                    nIndex = ctrlIndex
                    Exit For
                End If
            Next ctrlIndex
            ' If no control owns the button, nIndex stays -1 and nothing is changed. imageCtl then
            ' refers to the last control checked, but it is not used.
            If nIndex <> -1 Then
                Dim displaySize As Size
                Dim offset As Point
                ' The Alpha display size drives both the centering offset and the preview scale
                ' that LoadPicture computes.
                displaySize.Width = G_CN_ALPHA_WIDTH
                displaySize.Height = G_CN_ALPHA_HEIGHT
                ' sImageFileName is empty here, so LoadPicture always shows the file dialog. On
                ' cancel it stays empty, and the slot keeps its image and both names. If the
                ' chosen file cannot be opened as a picture, LoadPicture reports that itself and
                ' still returns the chosen name with offset (0, 0), and both are stored.
                LoadPicture(imageCtl, displaySize, sImageFileName, offset)
                If sImageFileName <> String.Empty Then
                    m_AlphaSlideShowConfiguration.m_Configurations(nIndex).m_sLocalImageFileName = sImageFileName
                    ' The local path is stored first, and the remote name and offset are derived
                    ' from that same path.
                    AlphaSetRemoteNameAndOffset(nIndex, sImageFileName, offset)
                End If
            End If
            Me.Cursor = Cursors.Default
        Catch exc As Exception
            Me.Cursor = Cursors.Default
            MsgBox(sSubName + " " + exc.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as AlphaLoadImage_Click, applied to the Omega panel, display size and
    ''' configuration, so the slot order in OmegaSlideShowImagePanel must match
    ''' m_OmegaSlideShowConfiguration.
    ''' </summary>
    Private Sub OmegaLoadImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sSubName As String = "OmegaLoadImage_Click:"
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim imageCtl As SlideShowImageCtl = Nothing
            Dim pressedButton As Button = CType(sender, Button)
            Dim nIndex As Integer = -1
            Dim sImageFileName As String = String.Empty
            For ctrlIndex As Integer = 0 To OmegaSlideShowImagePanel.Controls.Count - 1
                imageCtl = CType(OmegaSlideShowImagePanel.Controls.Item(ctrlIndex), SlideShowImageCtl)
                If imageCtl.OpenFileButton Is pressedButton Then
                    nIndex = ctrlIndex
                    Exit For
                End If
            Next ctrlIndex
            If nIndex <> -1 Then
                Dim displaySize As Size
                Dim offset As Point
                displaySize.Width = G_CN_OMEGA_WIDTH
                displaySize.Height = G_CN_OMEGA_HEIGHT
                LoadPicture(imageCtl, displaySize, sImageFileName, offset)
                If sImageFileName <> String.Empty Then
                    m_OmegaSlideShowConfiguration.m_Configurations(nIndex).m_sLocalImageFileName = sImageFileName
                    OmegaSetRemoteNameAndOffset(nIndex, sImageFileName, offset)
                End If
            End If
            Me.Cursor = Cursors.Default
        Catch exc As Exception
            Me.Cursor = Cursors.Default
            MsgBox(sSubName + " " + exc.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as AlphaLoadImage_Click, applied to the Gamma panel, display size and
    ''' configuration.
    ''' </summary>
    Private Sub GammaLoadImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sSubName As String = "GammaLoadImage_Click:"
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim imageCtl As SlideShowImageCtl = Nothing
            Dim pressedButton As Button = CType(sender, Button)
            Dim nIndex As Integer = -1
            Dim sImageFileName As String = String.Empty
            For ctrlIndex As Integer = 0 To GammaSlideShowImagePanel.Controls.Count - 1
                imageCtl = CType(GammaSlideShowImagePanel.Controls.Item(ctrlIndex), SlideShowImageCtl)
                If imageCtl.OpenFileButton Is pressedButton Then
                    nIndex = ctrlIndex
                    Exit For
                End If
            Next ctrlIndex
            If nIndex <> -1 Then
                Dim displaySize As Size
                Dim offset As Point
                displaySize.Width = G_CN_GAMMA_WIDTH
                displaySize.Height = G_CN_GAMMA_HEIGHT
                LoadPicture(imageCtl, displaySize, sImageFileName, offset)
                If sImageFileName <> String.Empty Then
                    m_GammaSlideShowConfiguration.m_Configurations(nIndex).m_sLocalImageFileName = sImageFileName
                    GammaSetRemoteNameAndOffset(nIndex, sImageFileName, offset)
                End If
            End If
            Me.Cursor = Cursors.Default
        Catch exc As Exception
            Me.Cursor = Cursors.Default
            MsgBox(sSubName + " " + exc.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as AlphaLoadImage_Click for Delta. The panel index found here addresses the same
    ''' slots that SaveSettings writes for indexes 0 through 30.
    ''' </summary>
    Private Sub DeltaLoadImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sSubName As String = "DeltaLoadImage_Click:"
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim imageCtl As SlideShowImageCtl = Nothing
            Dim pressedButton As Button = CType(sender, Button)
            Dim nIndex As Integer = -1
            Dim sImageFileName As String = String.Empty
            For ctrlIndex As Integer = 0 To DeltaSlideShowImagePanel.Controls.Count - 1
                imageCtl = CType(DeltaSlideShowImagePanel.Controls.Item(ctrlIndex), SlideShowImageCtl)
                If imageCtl.OpenFileButton Is pressedButton Then
                    nIndex = ctrlIndex
                    Exit For
                End If
            Next ctrlIndex
            If nIndex <> -1 Then
                Dim displaySize As Size
                Dim offset As Point
                displaySize.Width = G_CN_DELTA_WIDTH
                displaySize.Height = G_CN_DELTA_HEIGHT
                LoadPicture(imageCtl, displaySize, sImageFileName, offset)
                If sImageFileName <> String.Empty Then
                    m_DeltaSlideShowConfiguration.m_Configurations(nIndex).m_sLocalImageFileName = sImageFileName
                    DeltaSetRemoteNameAndOffset(nIndex, sImageFileName, offset)
                End If
            End If
            Me.Cursor = Cursors.Default
        Catch exc As Exception
            Me.Cursor = Cursors.Default
            MsgBox(sSubName + " " + exc.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Same search and load as the other handlers, but the offset LoadPicture returns is not kept,
    ''' because only a remote name is derived for Sigma.
    ''' </summary>
    Private Sub SigmaLoadImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim sSubName As String = "SigmaLoadImage_Click:"
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim imageCtl As SlideShowImageCtl = Nothing
            Dim pressedButton As Button = CType(sender, Button)
            Dim nIndex As Integer = -1
            Dim sImageFileName As String = String.Empty
            For ctrlIndex As Integer = 0 To SigmaSlideShowImagePanel.Controls.Count - 1

                imageCtl = CType(SigmaSlideShowImagePanel.Controls.Item(ctrlIndex), SlideShowImageCtl)
                If imageCtl.OpenFileButton Is pressedButton Then
                    nIndex = ctrlIndex
                    Exit For
                End If
            Next ctrlIndex
            If nIndex <> -1 Then
                Dim displaySize As Size
                Dim offset As Point
                displaySize.Width = G_CN_SIGMA_WIDTH
                displaySize.Height = G_CN_SIGMA_HEIGHT
                LoadPicture(imageCtl, displaySize, sImageFileName, offset)
                If sImageFileName <> String.Empty Then
                    m_SigmaSlideShowConfiguration.m_Configurations(nIndex).m_sLocalImageFileName = sImageFileName
                    SigmaSetRemoteName(nIndex, sImageFileName)
                End If
            End If
            Me.Cursor = Cursors.Default
        Catch exc As Exception
            Me.Cursor = Cursors.Default
            MsgBox(sSubName + " " + exc.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' When sImageFileName is empty, lets the user pick a file; otherwise loads the given path
    ''' directly. On success it returns, through the ByRef parameters, the path and the offset that
    ''' centers the full image in displaySize, and it places a scaled copy in the control's preview.
    ''' </summary>
    Private Sub LoadPicture(ByVal imageCtl As SlideShowImageCtl, ByVal displaySize As Size, ByRef sImageFileName As String, _
    ByRef offset As Point)
        Dim sSubName As String = "LoadPicture:"
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim openFileDialog As New OpenFileDialog
            ' A non-empty incoming name skips the dialog and reloads that path without prompting.
            If sImageFileName = String.Empty Then
                ' The filter text comes from the localized resource STR_OpenFileImages and must
                ' follow OpenFileDialog filter syntax, or setting it throws.
                openFileDialog.Filter = g_LocRM.GetString("STR_OpenFileImages")
                openFileDialog.FilterIndex = 1
                openFileDialog.RestoreDirectory = True
                openFileDialog.SupportMultiDottedExtensions = False
                ' CheckFileExists makes the dialog refuse names of missing files, so a returned
                ' name pointed at an existing file when it was chosen.
                openFileDialog.CheckFileExists = True
                ' On Cancel, sImageFileName stays empty and the rest of the method does nothing.
                If openFileDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    sImageFileName = openFileDialog.FileName
                End If
            End If
            If sImageFileName <> String.Empty Then
                Dim maxImage As New Bitmap(sImageFileName)
                ' (display minus image) / 2 centers the image. The / operator gives a Double,
                ' which is rounded to Integer on assignment, with halves going to the even number.
                ' Example: a display 800 wide and an image 1001 wide give -100.5, stored as -100.
                ' An image larger than the display gives a negative offset.
                offset.X = (displaySize.Width - maxImage.Width) / 2
                offset.Y = (displaySize.Height - maxImage.Height) / 2
                Dim minifiedImage As Bitmap
                ' These factors map display pixels to preview pixels, and the image is scaled by
                ' the same factors, so the preview shows the picture at its true size relative to
                ' the display. Example: a preview 160 wide and a display 800 wide give 0.2, so an
                ' image 1000 pixels wide becomes 200 pixels and overflows the preview.
                Dim widthFactor As Single = 1.0 * imageCtl.PreviewPictureBox.Width / displaySize.Width
                Dim heightFactor As Single = 1.0 * imageCtl.PreviewPictureBox.Height / displaySize.Height
                ' CInt rounds each dimension. A result of 0, such as 0.2 times a 2-pixel image
                ' giving 0.4, makes the Bitmap constructor throw. The catch then reports it after
                ' offset is already set, and the old preview stays in place.
                minifiedImage = New Bitmap(CInt(maxImage.Width * widthFactor), CInt(maxImage.Height * heightFactor))
                Dim graph As Graphics = Graphics.FromImage(minifiedImage)
                graph.DrawImage(maxImage, 0, 0, minifiedImage.Width, minifiedImage.Height)
                graph.Dispose()
                ' Releases the picture file, which the full-size bitmap keeps open.
                maxImage.Dispose()
                ' CenterImage shows the thumbnail unscaled and centered, clipping it when it is
                ' larger than the box, so the preview mirrors where the full image sits on the
                ' display.
                imageCtl.PreviewPictureBox.SizeMode = PictureBoxSizeMode.CenterImage
                ' The previous image is taken before the swap and disposed only after the box
                ' holds the new one, so the box never paints a disposed image.
                Dim replacedImage As Image = imageCtl.PreviewPictureBox.Image
                imageCtl.PreviewPictureBox.Image = minifiedImage
                If replacedImage IsNot Nothing Then
                    replacedImage.Dispose()
                End If
                ' The tooltip shows the full local path of the loaded picture.
                ImagePathToolTip.SetToolTip(imageCtl.PreviewPictureBox, sImageFileName)
                ' Reached only after a successful load and preview swap.
                EnableElementsAfterLoad(imageCtl)
            End If
            Me.Cursor = Cursors.Default
        Catch exc As Exception
            Me.Cursor = Cursors.Default
            MsgBox(sSubName + " " + exc.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the slot's remote name and the centering offset that SaveSettings writes to
    ''' RemoteSettings.xml.
    ''' </summary>
    Private Sub AlphaSetRemoteNameAndOffset(ByVal i As Integer, ByVal sImageFileName As String, ByVal offset As Point)
        Dim sSubName As String = "AlphaSetRemoteNameAndOffset:"
        Try
            ' The file name is the text after the last backslash or slash, and the folder is
            ' dropped. Two images with the same file name from different folders therefore get the
            ' same remote name. A path with neither is used whole, and an empty path gives just
            ' "AlphaDirectory\".
            Dim sArr() As String = sImageFileName.Split("\"c, "/"c)
            ' Split returns at least one element for any non-null string, so indexing at UBound is
            ' always in range. Example: "C:\Pics\sun.png" splits into "C:", "Pics", "sun.png", and
            ' the last one is kept.
            Dim sFileName As String = sArr(UBound(sArr))
            ' The remote name always uses a backslash, whatever separator the local path had, so
            ' "C:/Pics/sun.png" becomes "AlphaDirectory\sun.png".
            m_AlphaSlideShowConfiguration.m_Configurations(i).m_sRemoteImageFileName = "AlphaDirectory" + "\" + sFileName
            ' The offset is copied as given; the Alpha handler passes the value LoadPicture
            ' computed for the Alpha display size.
            m_AlphaSlideShowConfiguration.m_Configurations(i).m_nX = offset.X
            m_AlphaSlideShowConfiguration.m_Configurations(i).m_nY = offset.Y
        Catch exc As Exception
            Me.Cursor = Cursors.Default
            MsgBox(sSubName + " " + exc.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Same derivation as the Alpha version, under the OmegaDirectory prefix: a chosen path such as
    ''' "D:\Shows\a.jpg" becomes "OmegaDirectory\a.jpg".
    ''' </summary>
    Private Sub OmegaSetRemoteNameAndOffset(ByVal i As Integer, ByVal sImageFileName As String, ByVal offset As Point)
        Dim sSubName As String = "OmegaSetRemoteNameAndOffset:"
        Try
            Dim sArr() As String = sImageFileName.Split("\"c, "/"c)
            Dim sFileName As String = sArr(UBound(sArr))
            m_OmegaSlideShowConfiguration.m_Configurations(i).m_sRemoteImageFileName = "OmegaDirectory" + "\" + sFileName
            m_OmegaSlideShowConfiguration.m_Configurations(i).m_nX = offset.X
            m_OmegaSlideShowConfiguration.m_Configurations(i).m_nY = offset.Y
        Catch exc As Exception
            Me.Cursor = Cursors.Default
            MsgBox(sSubName + " " + exc.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Same derivation as the Alpha version, under the GammaDirectory prefix, and it also keeps the
    ''' offset.
    ''' </summary>
    Private Sub GammaSetRemoteNameAndOffset(ByVal i As Integer, ByVal sImageFileName As String, ByVal offset As Point)
        Dim sSubName As String = "GammaSetRemoteNameAndOffset:"
        Try
            Dim sArr() As String = sImageFileName.Split("\"c, "/"c)
            Dim sFileName As String = sArr(UBound(sArr))
            m_GammaSlideShowConfiguration.m_Configurations(i).m_sRemoteImageFileName = "GammaDirectory" + "\" + sFileName
            m_GammaSlideShowConfiguration.m_Configurations(i).m_nX = offset.X
            m_GammaSlideShowConfiguration.m_Configurations(i).m_nY = offset.Y
        Catch exc As Exception
            Me.Cursor = Cursors.Default
            MsgBox(sSubName + " " + exc.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Same derivation as the Alpha version, under the DeltaDirectory prefix, for any of the 31
    ''' Delta slots.
    ''' </summary>
    Private Sub DeltaSetRemoteNameAndOffset(ByVal i As Integer, ByVal sImageFileName As String, ByVal offset As Point)
        Dim sSubName As String = "DeltaSetRemoteNameAndOffset:"
        Try
            Dim sArr() As String = sImageFileName.Split("\"c, "/"c)
            Dim sFileName As String = sArr(UBound(sArr))
            m_DeltaSlideShowConfiguration.m_Configurations(i).m_sRemoteImageFileName = "DeltaDirectory" + "\" + sFileName
            m_DeltaSlideShowConfiguration.m_Configurations(i).m_nX = offset.X
            m_DeltaSlideShowConfiguration.m_Configurations(i).m_nY = offset.Y
        Catch exc As Exception
            Me.Cursor = Cursors.Default
            MsgBox(sSubName + " " + exc.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Derives only the remote name, under the SigmaDirectory prefix. No offset is kept, which
    ''' matches SaveSettings writing only RemoteImageFileName for Sigma.
    ''' </summary>
    Private Sub SigmaSetRemoteName(ByVal i As Integer, ByVal sImageFileName As String)
        Dim sSubName As String = "SigmaSetRemoteName:"
        Try
            Dim sArr() As String = sImageFileName.Split("\"c, "/"c)
            Dim sFileName As String = sArr(UBound(sArr))
            m_SigmaSlideShowConfiguration.m_Configurations(i).m_sRemoteImageFileName = "SigmaDirectory" + "\" + sFileName
        Catch exc As Exception
            Me.Cursor = Cursors.Default
            MsgBox(sSubName + " " + exc.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try
    End Sub

End Class
