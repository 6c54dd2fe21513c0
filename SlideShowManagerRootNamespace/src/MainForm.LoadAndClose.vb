' Sets up the main form when it loads and saves settings when it closes. On load it applies
' localized captions, then reads LocalSettings.xml into the five per-pad slide-show configuration
' fields and ClientSettings.xml into the server path fields. It then builds a chain of
' SlideShowImageCtl controls for each pad type from those fields and lays out the scrolling panels
' and duration boxes. The XML must be read before the control loops run, because each loop takes
' its file names and durations from the m_Configurations arrays that the parsing fills. On close
' it calls SaveSettings.
Imports System.IO
Imports System.Xml

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every step runs inside one Try, so the first exception ends the whole load: later pads'
    ''' controls, panel sizing and the device combo box are then left unset, and only a message box
    ''' reports the failure.
    ''' </summary>
    Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sMainFormLoad As String = "MainForm_Load:"

        Try
            ' The wait cursor is reset in both the normal path and the Catch block, so a failed
            ' load does not leave it showing.
            Me.Cursor = Cursors.WaitCursor

            Dim i As Integer = 0

            Me.Text = m_sApplicationTitle

            ' The progress bars count in single steps from zero. Their Maximum is not set here.
            UploadProgressBar.Step = 1
            UploadProgressBar.Minimum = 0
            ConfigUploadProgressBar.Step = 1
            ConfigUploadProgressBar.Minimum = 0

            ' Menu, tab and group captions are looked up in g_LocRM by resource key, so changing a
            ' key here also requires a matching resource entry.
            FileMenuItem.Text = g_LocRM.GetString("MNU_File")
            FileCloseMenuItem.Text = g_LocRM.GetString("MNU_Exit")
            HelpMenuItem.Text = g_LocRM.GetString("MNU_Help")
            HelpDocumentationMenuItem.Text = g_LocRM.GetString("MNU_HelpDocumentation")
            ' The About caption joins the localized word, a space, the application title and an
            ' ellipsis.
            HelpAboutMenuItem.Text = g_LocRM.GetString("MNU_About") & " " & m_sApplicationTitle & "..."

            AlphaTabPage.Text = g_LocRM.GetString("TABCTL_Alpha")
            OmegaTabPage.Text = g_LocRM.GetString("TABCTL_Omega")
            GammaTabPage.Text = g_LocRM.GetString("TABCTL_Gamma")
            DeltaTabPage.Text = g_LocRM.GetString("TABCTL_Delta")
            SigmaTabPage.Text = g_LocRM.GetString("TABCTL_Sigma")

            AlphaPicturesGroupBox.Text = g_LocRM.GetString("FRM_SignaturePadAlpha")
            ' All four duration labels use the same resource key. The Sigma tab gets no duration
            ' label caption, and no duration is ever shown for it.
            AlphaDurationLabel.Text = g_LocRM.GetString("STAT_DisplayDuration")

            OmegaPicturesGroupBox.Text = g_LocRM.GetString("FRM_SignaturePadOmega")
            OmegaDurationLabel.Text = g_LocRM.GetString("STAT_DisplayDuration")

            GammaPicturesGroupBox.Text = g_LocRM.GetString("FRM_SignaturePadGamma")
            GammaDurationLabel.Text = g_LocRM.GetString("STAT_DisplayDuration")

            DeltaPicturesGroupBox.Text = g_LocRM.GetString("FRM_SignaturePadDelta")
            DeltaDurationLabel.Text = g_LocRM.GetString("STAT_DisplayDuration")

            SigmaPicturesGroupBox.Text = g_LocRM.GetString("FRM_SignaturePadSigma")

            DeviceGroupBox.Text = g_LocRM.GetString("FRM_LocalSignaturePads")
            UploadToAllButton.Text = g_LocRM.GetString("BTN_TransferSlideShow")
            TypeLabel.Text = g_LocRM.GetString("STAT_TypeEmpty")
            FirmwareLabel.Text = g_LocRM.GetString("STAT_FirmwareEmpty")
            SerialNumberLabel.Text = g_LocRM.GetString("STAT_SerialNumberEmpty")
            ConnectionLabel.Text = g_LocRM.GetString("STAT_ConnectionEmpty")

            RemoteServerGroupBox.Text = g_LocRM.GetString("FRM_TransferSlideShowConfigurationToServer")
            NetworkPathLabel.Text = g_LocRM.GetString("STAT_MappedNetworkDrive")
            SetRemoteServerButton.Text = g_LocRM.GetString("BTN_ConfigureServerAccess")
            UploadToRemoteServerButton.Text = g_LocRM.GetString("BTN_UploadConfiguration")

            '
            ' Load the slide show configuration from a local XML file
            Dim _XMLDoc As New XmlDocument
            ' The file is read from m_sStartupPath with the name simply appended, so that path
            ' must already end in a separator.
            _XMLDoc.Load(m_sStartupPath & "LocalSettings.xml")

            Dim _MainNode As XmlNode
            Dim _SubNode As XmlNode
            Dim _Attributes As XmlAttributeCollection
            Dim j As Integer

            ' Each per-pad section below uses SelectSingleNode. If the element is missing it
            ' returns Nothing, and the ChildNodes access that follows throws. The Catch block then
            ' reports the error and the rest of the load is skipped.
            _MainNode = _XMLDoc.DocumentElement
            '
            ' Alpha
            _SubNode = _MainNode.SelectSingleNode("AlphaConfiguration")
            ' The array slot written is i, the child's position among all children of the
            ' configuration node, not a count of Image elements. If a Duration element or any
            ' other node comes before the images, every image lands one slot later, and the array
            ' must have a slot for the highest such position.
            For i = 0 To _SubNode.ChildNodes.Count - 1
                Select Case _SubNode.ChildNodes(i).Name
                    Case "Image"
                        _Attributes = _SubNode.ChildNodes(i).Attributes
                        ' Attributes are matched by name, so their order in the file does not
                        ' matter. Unknown attributes are ignored, and a missing one leaves that
                        ' slot's previous value in place.
                        For j = 0 To _Attributes.Count - 1
                            Select Case _Attributes.Item(j).Name
                                Case "LocalImageFileName"
                                    m_AlphaSlideShowConfiguration.m_Configurations(i).m_sLocalImageFileName = _Attributes.Item(j).InnerText
                                Case "UseIndividualDuration"
                                    ' Converting a String to an enum goes through its underlying
                                    ' integer, so the attribute must hold a number such as 1. A
                                    ' name such as Checked would throw.
                                    m_AlphaSlideShowConfiguration.m_Configurations(i).m_eUseIndividualDuration = CType(_Attributes.Item(j).InnerText, CheckState)
                                Case "IndividualDuration"
                                    ' The text is converted to the numeric field implicitly. A
                                    ' non-numeric value throws and aborts the load.
                                    m_AlphaSlideShowConfiguration.m_Configurations(i).m_lIndividualDuration = _Attributes.Item(j).InnerText
                                Case "ImageShowType"
                                    m_AlphaSlideShowConfiguration.m_Configurations(i).m_eImageShowType = CType(_Attributes.Item(j).InnerText, imageShowType)
                            End Select
                        Next j
                    Case "Duration"
                        ' The slide-show-wide duration is the element's text, stored in the same
                        ' raw units that are later divided by G_CL_DURATION_UNITS_IN_A_SECOND for
                        ' display.
                        m_AlphaSlideShowConfiguration.m_lDuration = _SubNode.ChildNodes(i).InnerText
                End Select
            Next i
            '
            ' Omega
            _SubNode = _MainNode.SelectSingleNode("OmegaConfiguration")
            ' Omega follows the same parsing rules as Alpha, including the slot index being the
            ' child's position.
            For i = 0 To _SubNode.ChildNodes.Count - 1
                Select Case _SubNode.ChildNodes(i).Name
                    Case "Image"
                        _Attributes = _SubNode.ChildNodes(i).Attributes
                        For j = 0 To _Attributes.Count - 1
                            Select Case _Attributes.Item(j).Name
                                Case "LocalImageFileName"
                                    m_OmegaSlideShowConfiguration.m_Configurations(i).m_sLocalImageFileName = _Attributes.Item(j).InnerText
                                Case "UseIndividualDuration"
                                    m_OmegaSlideShowConfiguration.m_Configurations(i).m_eUseIndividualDuration = CType(_Attributes.Item(j).InnerText, CheckState)
                                Case "IndividualDuration"
                                    m_OmegaSlideShowConfiguration.m_Configurations(i).m_lIndividualDuration = _Attributes.Item(j).InnerText
                                Case "ImageShowType"
                                    m_OmegaSlideShowConfiguration.m_Configurations(i).m_eImageShowType = CType(_Attributes.Item(j).InnerText, imageShowType)
                            End Select
                        Next j
                    Case "Duration"
                        m_OmegaSlideShowConfiguration.m_lDuration = _SubNode.ChildNodes(i).InnerText
                End Select
            Next i
            '
            ' Gamma
            _SubNode = _MainNode.SelectSingleNode("GammaConfiguration")
            ' Gamma follows the same parsing rules as Alpha.
            For i = 0 To _SubNode.ChildNodes.Count - 1
                Select Case _SubNode.ChildNodes(i).Name
                    Case "Image"
                        _Attributes = _SubNode.ChildNodes(i).Attributes
                        For j = 0 To _Attributes.Count - 1
                            Select Case _Attributes.Item(j).Name
                                Case "LocalImageFileName"
                                    m_GammaSlideShowConfiguration.m_Configurations(i).m_sLocalImageFileName = _Attributes.Item(j).InnerText
                                Case "UseIndividualDuration"
                                    m_GammaSlideShowConfiguration.m_Configurations(i).m_eUseIndividualDuration = CType(_Attributes.Item(j).InnerText, CheckState)
                                Case "IndividualDuration"
                                    m_GammaSlideShowConfiguration.m_Configurations(i).m_lIndividualDuration = _Attributes.Item(j).InnerText
                                Case "ImageShowType"
                                    m_GammaSlideShowConfiguration.m_Configurations(i).m_eImageShowType = CType(_Attributes.Item(j).InnerText, imageShowType)
                            End Select
                        Next j
                    Case "Duration"
                        m_GammaSlideShowConfiguration.m_lDuration = _SubNode.ChildNodes(i).InnerText
                End Select
            Next i
            '
            ' Delta
            _SubNode = _MainNode.SelectSingleNode("DeltaConfiguration")
            ' Delta follows the same parsing rules. Its array is indexed by child position up to
            ' 30, because 31 controls read it later.
            For i = 0 To _SubNode.ChildNodes.Count - 1
                Select Case _SubNode.ChildNodes(i).Name
                    Case "Image"
                        _Attributes = _SubNode.ChildNodes(i).Attributes
                        For j = 0 To _Attributes.Count - 1
                            Select Case _Attributes.Item(j).Name
                                Case "LocalImageFileName"
                                    m_DeltaSlideShowConfiguration.m_Configurations(i).m_sLocalImageFileName = _Attributes.Item(j).InnerText
                                Case "UseIndividualDuration"
                                    m_DeltaSlideShowConfiguration.m_Configurations(i).m_eUseIndividualDuration = CType(_Attributes.Item(j).InnerText, CheckState)
                                Case "IndividualDuration"
                                    m_DeltaSlideShowConfiguration.m_Configurations(i).m_lIndividualDuration = _Attributes.Item(j).InnerText
                                Case "ImageShowType"
                                    m_DeltaSlideShowConfiguration.m_Configurations(i).m_eImageShowType = CType(_Attributes.Item(j).InnerText, imageShowType)
                            End Select
                        Next j
                    Case "Duration"
                        m_DeltaSlideShowConfiguration.m_lDuration = _SubNode.ChildNodes(i).InnerText
                End Select
            Next i
            '
            ' Sigma
            _SubNode = _MainNode.SelectSingleNode("SigmaConfiguration")
            ' For Sigma only the file name attribute is read. There is no Duration element and no
            ' per-image duration or show type.
            For i = 0 To _SubNode.ChildNodes.Count - 1
                Select Case _SubNode.ChildNodes(i).Name
                    Case "Image"
                        _Attributes = _SubNode.ChildNodes(i).Attributes
                        For j = 0 To _Attributes.Count - 1
                            Select Case _Attributes.Item(j).Name
                                Case "LocalImageFileName"
                                    m_SigmaSlideShowConfiguration.m_Configurations(i).m_sLocalImageFileName = _Attributes.Item(j).InnerText
                            End Select
                        Next j
                End Select
            Next i

            '
            ' Load the server path configuration from the local XML file
            _XMLDoc.Load(m_sStartupPath & "ClientSettings.xml")

            ' _XMLDoc was reloaded from ClientSettings.xml just above, so DocumentElement now
            ' refers to the new file's root.
            _MainNode = _XMLDoc.DocumentElement
            _SubNode = _MainNode.SelectSingleNode("PathMappingKind")
            ' PathMappingKind must be numeric text, for the same reason as the enum conversions
            ' above.
            m_ePathMappingKind = CType(_SubNode.InnerText, pathMappingKind)
            _SubNode = _MainNode.SelectSingleNode("MappedNetworkDrive")
            _Attributes = _SubNode.Attributes
            ' Only the Path attribute of the MappedNetworkDrive element is taken. Other attributes
            ' are skipped.
            For j = 0 To _Attributes.Count - 1
                Select Case _Attributes.Item(j).Name
                    Case "Path"
                        m_MappedNetworkDriveConfiguration.m_sPath = _Attributes.Item(j).InnerText
                End Select
            Next j
            _SubNode = _MainNode.SelectSingleNode("UNCPath")
            _Attributes = _SubNode.Attributes
            For j = 0 To _Attributes.Count - 1
                Select Case _Attributes.Item(j).Name
                    Case "Path"
                        m_UNCPathConfiguration.m_sPath = _Attributes.Item(j).InnerText
                    Case "UserName"
                        m_UNCPathConfiguration.m_sUserName = _Attributes.Item(j).InnerText
                    Case "UserPassword"
                        ' The stored password is the attribute text passed through SimpleCrypt,
                        ' not the raw text.
                        m_UNCPathConfiguration.m_sUserPassword = SimpleCrypt(_Attributes.Item(j).InnerText)
                End Select
            Next j
            ' The label and text box show whichever path the chosen mapping kind selects. Any
            ' other value blanks both.
            Select Case m_ePathMappingKind
                Case pathMappingKind.PMK_MappedNetworkDrive
                    NetworkPathLabel.Text = g_LocRM.GetString("STAT_MappedNetworkDrive")
                    NetworkPathTextBox.Text = m_MappedNetworkDriveConfiguration.m_sPath
                Case pathMappingKind.PMK_UNCPath
                    NetworkPathLabel.Text = g_LocRM.GetString("STAT_MappedUNCPath")
                    NetworkPathTextBox.Text = m_UNCPathConfiguration.m_sPath
                Case Else
                    NetworkPathLabel.Text = String.Empty
                    NetworkPathTextBox.Text = String.Empty
            End Select

            Dim PreviousCtl As SlideShowImageCtl
            Dim SlideShowImageCtl As SlideShowImageCtl
            Dim SlideShowImageCtlOffset As Point
            Dim ActualSize As Size

            '
            ' Create the image controls of each pad type and load their images
            ' Alpha
            PreviousCtl = Nothing
            ' Do...Loop While runs the body before it tests, so each pad gets at least one
            ' control. Alpha, Omega and Gamma get ten (indexes 0 to 9), Delta gets 31 and Sigma
            ' gets one.
            i = 0
            Do
                ' The index passed to the constructor is the same i that selects this control's
                ' m_Configurations slot.
                SlideShowImageCtl = New SlideShowImageCtl(i)
                ' Controls are linked both ways into a chain as they are created. The first
                ' control has no PreviousCtl and the last has no NextCtl.
                If PreviousCtl IsNot Nothing Then
                    PreviousCtl.NextCtl = SlideShowImageCtl
                    SlideShowImageCtl.PreviousCtl = PreviousCtl
                End If
                With SlideShowImageCtl
                    .PadFactoryType = padFactoryType.PFT_AlphaUSB
                    ' Controls sit side by side in one row, each shifted by its own width. With a
                    ' width of 100, control 3 starts at x = 300.
                    .Location = New Point(i * .Width, 0)
                    AddHandler .OpenFileButton.Click, New System.EventHandler(AddressOf AlphaLoadImage_Click)
                    AddHandler .ClearButton.Click, New System.EventHandler(AddressOf AlphaClearImage_Click)
                End With
                ' And evaluates both sides, but File.Exists returns False for an empty string, so
                ' the outcome equals the empty check alone. A configured file that no longer
                ' exists is treated like an empty slot.
                If m_AlphaSlideShowConfiguration.m_Configurations(i).m_sLocalImageFileName <> String.Empty And File.Exists(m_AlphaSlideShowConfiguration.m_Configurations(i).m_sLocalImageFileName) Then
                    ActualSize.Width = G_CN_ALPHA_WIDTH
                    ActualSize.Height = G_CN_ALPHA_HEIGHT
                    ' The pad's native size is passed to LoadPicture together with
                    ' SlideShowImageCtlOffset, and the same offset variable is then handed to
                    ' AlphaSetRemoteNameAndOffset with the file name.
                    LoadPicture(SlideShowImageCtl, ActualSize, m_AlphaSlideShowConfiguration.m_Configurations(i).m_sLocalImageFileName, SlideShowImageCtlOffset)
                    AlphaSetRemoteNameAndOffset(i, m_AlphaSlideShowConfiguration.m_Configurations(i).m_sLocalImageFileName, SlideShowImageCtlOffset)

                    ' Duration and show type are copied to the control only when an image was
                    ' loaded. Empty slots keep whatever AlphaClearImage leaves.
                    SlideShowImageCtl.UseIndividualDuration = m_AlphaSlideShowConfiguration.m_Configurations(i).m_eUseIndividualDuration
                    SlideShowImageCtl.IndividualDuration = m_AlphaSlideShowConfiguration.m_Configurations(i).m_lIndividualDuration
                    SlideShowImageCtl.ImageShowType = m_AlphaSlideShowConfiguration.m_Configurations(i).m_eImageShowType
                Else
                    AlphaClearImage(SlideShowImageCtl, False)
                End If

                ' Adding the control to the panel after setup keeps the panel's Controls
                ' collection in index order, and the sizing code below relies on Controls(0).
                AlphaSlideShowImagePanel.Controls.Add(SlideShowImageCtl)
                PreviousCtl = SlideShowImageCtl

                i += 1
            Loop While i <= 9
            ' The / operator yields a Double, so the box can show fractions. A stored duration of
            ' two and a half units-per-second displays as 2.5.
            AlphaDurationTextBox.Text = m_AlphaSlideShowConfiguration.m_lDuration / G_CL_DURATION_UNITS_IN_A_SECOND
            ' Omega
            PreviousCtl = Nothing
            i = 0
            Do
                ' Omega builds its ten controls exactly as Alpha does, using Omega's size
                ' constants and handlers.
                SlideShowImageCtl = New SlideShowImageCtl(i)
                If PreviousCtl IsNot Nothing Then
                    PreviousCtl.NextCtl = SlideShowImageCtl
                    SlideShowImageCtl.PreviousCtl = PreviousCtl
                End If
                With SlideShowImageCtl
                    .PadFactoryType = padFactoryType.PFT_OmegaUSB
                    .Location = New Point(i * .Width, 0)
                    AddHandler .OpenFileButton.Click, New System.EventHandler(AddressOf OmegaLoadImage_Click)
                    AddHandler .ClearButton.Click, New System.EventHandler(AddressOf OmegaClearImage_Click)
                End With
                If m_OmegaSlideShowConfiguration.m_Configurations(i).m_sLocalImageFileName <> String.Empty And File.Exists(m_OmegaSlideShowConfiguration.m_Configurations(i).m_sLocalImageFileName) Then
                    ActualSize.Width = G_CN_OMEGA_WIDTH
                    ActualSize.Height = G_CN_OMEGA_HEIGHT
                    LoadPicture(SlideShowImageCtl, ActualSize, m_OmegaSlideShowConfiguration.m_Configurations(i).m_sLocalImageFileName, SlideShowImageCtlOffset)
                    OmegaSetRemoteNameAndOffset(i, m_OmegaSlideShowConfiguration.m_Configurations(i).m_sLocalImageFileName, SlideShowImageCtlOffset)

                    SlideShowImageCtl.UseIndividualDuration = m_OmegaSlideShowConfiguration.m_Configurations(i).m_eUseIndividualDuration
                    SlideShowImageCtl.IndividualDuration = m_OmegaSlideShowConfiguration.m_Configurations(i).m_lIndividualDuration
                    SlideShowImageCtl.ImageShowType = m_OmegaSlideShowConfiguration.m_Configurations(i).m_eImageShowType
                Else
                    OmegaClearImage(SlideShowImageCtl, False)
                End If

                OmegaSlideShowImagePanel.Controls.Add(SlideShowImageCtl)
                PreviousCtl = SlideShowImageCtl

                i += 1
            Loop While i <= 9
            OmegaDurationTextBox.Text = m_OmegaSlideShowConfiguration.m_lDuration / G_CL_DURATION_UNITS_IN_A_SECOND
            ' Gamma
            PreviousCtl = Nothing
            i = 0
            Do
                ' Gamma builds its ten controls exactly as Alpha does, using Gamma's size
                ' constants and handlers.
                SlideShowImageCtl = New SlideShowImageCtl(i)
                If PreviousCtl IsNot Nothing Then
                    PreviousCtl.NextCtl = SlideShowImageCtl
                    SlideShowImageCtl.PreviousCtl = PreviousCtl
                End If
                With SlideShowImageCtl
                    .PadFactoryType = padFactoryType.PFT_GammaUSB
                    .Location = New Point(i * .Width, 0)
                    AddHandler .OpenFileButton.Click, New System.EventHandler(AddressOf GammaLoadImage_Click)
                    AddHandler .ClearButton.Click, New System.EventHandler(AddressOf GammaClearImage_Click)
                End With
                If m_GammaSlideShowConfiguration.m_Configurations(i).m_sLocalImageFileName <> String.Empty And File.Exists(m_GammaSlideShowConfiguration.m_Configurations(i).m_sLocalImageFileName) Then
                    ActualSize.Width = G_CN_GAMMA_WIDTH
                    ActualSize.Height = G_CN_GAMMA_HEIGHT
                    LoadPicture(SlideShowImageCtl, ActualSize, m_GammaSlideShowConfiguration.m_Configurations(i).m_sLocalImageFileName, SlideShowImageCtlOffset)
                    GammaSetRemoteNameAndOffset(i, m_GammaSlideShowConfiguration.m_Configurations(i).m_sLocalImageFileName, SlideShowImageCtlOffset)

                    SlideShowImageCtl.UseIndividualDuration = m_GammaSlideShowConfiguration.m_Configurations(i).m_eUseIndividualDuration
                    SlideShowImageCtl.IndividualDuration = m_GammaSlideShowConfiguration.m_Configurations(i).m_lIndividualDuration
                    SlideShowImageCtl.ImageShowType = m_GammaSlideShowConfiguration.m_Configurations(i).m_eImageShowType
                Else
                    GammaClearImage(SlideShowImageCtl, False)
                End If

                GammaSlideShowImagePanel.Controls.Add(SlideShowImageCtl)
                PreviousCtl = SlideShowImageCtl

                i += 1
            Loop While i <= 9
            GammaDurationTextBox.Text = m_GammaSlideShowConfiguration.m_lDuration / G_CL_DURATION_UNITS_IN_A_SECOND
            ' Delta
            PreviousCtl = Nothing
            i = 0
            Do
                ' Delta builds 31 controls in one row, so its panel scrolls furthest horizontally.
                SlideShowImageCtl = New SlideShowImageCtl(i)
                If PreviousCtl IsNot Nothing Then
                    PreviousCtl.NextCtl = SlideShowImageCtl
                    SlideShowImageCtl.PreviousCtl = PreviousCtl
                End If
                With SlideShowImageCtl
                    .PadFactoryType = padFactoryType.PFT_DeltaUSB
                    .Location = New Point(i * .Width, 0)
                    AddHandler .OpenFileButton.Click, New System.EventHandler(AddressOf DeltaLoadImage_Click)
                    AddHandler .ClearButton.Click, New System.EventHandler(AddressOf DeltaClearImage_Click)
                End With
                If m_DeltaSlideShowConfiguration.m_Configurations(i).m_sLocalImageFileName <> String.Empty And File.Exists(m_DeltaSlideShowConfiguration.m_Configurations(i).m_sLocalImageFileName) Then
                    ActualSize.Width = G_CN_DELTA_WIDTH
                    ActualSize.Height = G_CN_DELTA_HEIGHT
                    LoadPicture(SlideShowImageCtl, ActualSize, m_DeltaSlideShowConfiguration.m_Configurations(i).m_sLocalImageFileName, SlideShowImageCtlOffset)
                    DeltaSetRemoteNameAndOffset(i, m_DeltaSlideShowConfiguration.m_Configurations(i).m_sLocalImageFileName, SlideShowImageCtlOffset)

                    SlideShowImageCtl.UseIndividualDuration = m_DeltaSlideShowConfiguration.m_Configurations(i).m_eUseIndividualDuration
                    SlideShowImageCtl.IndividualDuration = m_DeltaSlideShowConfiguration.m_Configurations(i).m_lIndividualDuration
                    SlideShowImageCtl.ImageShowType = m_DeltaSlideShowConfiguration.m_Configurations(i).m_eImageShowType
                Else
                    DeltaClearImage(SlideShowImageCtl, False)
                End If

                DeltaSlideShowImagePanel.Controls.Add(SlideShowImageCtl)
                PreviousCtl = SlideShowImageCtl

                i += 1
            Loop While i <= 30
            DeltaDurationTextBox.Text = m_DeltaSlideShowConfiguration.m_lDuration / G_CL_DURATION_UNITS_IN_A_SECOND
            ' Sigma
            PreviousCtl = Nothing
            i = 0
            Do
                ' The loop condition i <= 0 fails after the first pass, so Sigma gets exactly one
                ' control, at index 0.
                SlideShowImageCtl = New SlideShowImageCtl(i)
                If PreviousCtl IsNot Nothing Then
                    PreviousCtl.NextCtl = SlideShowImageCtl
                    SlideShowImageCtl.PreviousCtl = PreviousCtl
                End If
                With SlideShowImageCtl
                    .PadFactoryType = padFactoryType.PFT_SigmaUSB
                    .Location = New Point(i * .Width, 0)
                    AddHandler .OpenFileButton.Click, New System.EventHandler(AddressOf SigmaLoadImage_Click)
                    AddHandler .ClearButton.Click, New System.EventHandler(AddressOf SigmaClearImage_Click)
                End With
                If m_SigmaSlideShowConfiguration.m_Configurations(i).m_sLocalImageFileName <> String.Empty And File.Exists(m_SigmaSlideShowConfiguration.m_Configurations(i).m_sLocalImageFileName) Then
                    ActualSize.Width = G_CN_SIGMA_WIDTH
                    ActualSize.Height = G_CN_SIGMA_HEIGHT
                    LoadPicture(SlideShowImageCtl, ActualSize, m_SigmaSlideShowConfiguration.m_Configurations(i).m_sLocalImageFileName, SlideShowImageCtlOffset)
                    ' Sigma uses SigmaSetRemoteName, which takes no offset, and copies no duration
                    ' settings to the control.
                    SigmaSetRemoteName(i, m_SigmaSlideShowConfiguration.m_Configurations(i).m_sLocalImageFileName)
                Else
                    SigmaClearImage(SlideShowImageCtl, False)
                End If

                SigmaSlideShowImagePanel.Controls.Add(SlideShowImageCtl)
                PreviousCtl = SlideShowImageCtl

                i += 1
            Loop While i <= 0

            ' position and resize the scrollable image panels
            Dim ScrollablePanelOffset As Point
            Dim ScrollablePanelSize As Size

            With ScrollablePanelOffset
                .X = 3 ' must have for the control NOT to disappear when scrollbar is present
                .Y = 20 ' must have, otherwise the first row of controls will not be visible
            End With
            AlphaSlideShowImagePanel.Location = ScrollablePanelOffset
            OmegaSlideShowImagePanel.Location = ScrollablePanelOffset
            GammaSlideShowImagePanel.Location = ScrollablePanelOffset
            DeltaSlideShowImagePanel.Location = ScrollablePanelOffset
            SigmaSlideShowImagePanel.Location = ScrollablePanelOffset
            ' the width is based on the container's width minus the left/right offset times 2
            ' the height is based on the tallest image control plus the horizontal scrollbar
            With ScrollablePanelSize
                ' The shared height is the tallest first control across the five panels, plus room
                ' for a horizontal scrollbar. Each panel has at least one control from the loops
                ' above, so Controls(0) exists.
                .Height = System.Math.Max(AlphaSlideShowImagePanel.Controls(0).Height, _
                                          System.Math.Max(OmegaSlideShowImagePanel.Controls(0).Height, _
                                                          System.Math.Max(GammaSlideShowImagePanel.Controls(0).Height, _
                                                                          System.Math.Max(DeltaSlideShowImagePanel.Controls(0).Height, _
                                                                                          SigmaSlideShowImagePanel.Controls(0).Height)))) _
                            + SystemInformation.HorizontalScrollBarHeight
                ' The width comes from the Alpha group box alone and is applied to every panel. A
                ' 600-wide group box gives 600 − 2 × 3 = 594.
                .Width = AlphaPicturesGroupBox.Width - ScrollablePanelOffset.X * 2
            End With
            ' we are initializing ALL containers now
            AlphaSlideShowImagePanel.Size = ScrollablePanelSize
            OmegaSlideShowImagePanel.Size = ScrollablePanelSize
            GammaSlideShowImagePanel.Size = ScrollablePanelSize
            DeltaSlideShowImagePanel.Size = ScrollablePanelSize
            SigmaSlideShowImagePanel.Size = ScrollablePanelSize

            ' position the duration label and textbox controls
            ScrollablePanelOffset.Y += ScrollablePanelSize.Height
            ' The duration row starts 10 pixels below the panel, at 20 + panel height + 10.
            ScrollablePanelOffset.Y += 10
            AlphaDurationLabel.Location = ScrollablePanelOffset
            OmegaDurationLabel.Location = ScrollablePanelOffset
            GammaDurationLabel.Location = ScrollablePanelOffset
            DeltaDurationLabel.Location = ScrollablePanelOffset
            ' The text boxes go just right of the labels and are centred against them vertically.
            ScrollablePanelOffset.X += AlphaDurationLabel.Width
            ' The halved difference is a Double and is rounded to the Integer Y. A label of height
            ' 23 and a box of height 20 give 1.5, which rounds to 2.
            ScrollablePanelOffset.Y += (AlphaDurationLabel.Size.Height - AlphaDurationTextBox.Size.Height) / 2
            AlphaDurationTextBox.Location = ScrollablePanelOffset
            OmegaDurationTextBox.Location = ScrollablePanelOffset
            GammaDurationTextBox.Location = ScrollablePanelOffset
            DeltaDurationTextBox.Location = ScrollablePanelOffset

            ' Items are added in a fixed order (USB, VCOM, all), so their indexes are what code
            ' reading the selection sees. Setting index 0 selects USB devices at start-up.
            KindOfDevicesComboBox.Items.Add(g_LocRM.GetString("STR_USBDevices"))
            KindOfDevicesComboBox.Items.Add(g_LocRM.GetString("STR_VCOMDevices"))
            KindOfDevicesComboBox.Items.Add(g_LocRM.GetString("STR_AllDevices"))
            KindOfDevicesComboBox.SelectedIndex = 0

            Me.Cursor = Cursors.Default
        Catch ex As Exception
            ' The cursor is restored before the modal message box, so the user is not left with a
            ' wait cursor while reading it.
            Me.Cursor = Cursors.Default
            MsgBox(sMainFormLoad & " " & ex.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Runs after the form has closed. Any exception from SaveSettings is caught and shown in a
    ''' critical message box instead of propagating.
    ''' </summary>
    Private Sub MainForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim MainFormFormClosed As String = "MainForm_FormClosed:"

        Try
            Me.Cursor = Cursors.WaitCursor

            ' SaveSettings runs while the form's fields still hold the values edited during the
            ' session.
            SaveSettings()

            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(MainFormFormClosed & " " & ex.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try
    End Sub

End Class
