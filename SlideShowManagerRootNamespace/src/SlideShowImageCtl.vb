''' <summary>
''' Provides one image tile of a slide show editor: a button to load an image, a preview, an
''' optional per-image duration, a show-type choice and a clear button. The tile keeps these values
''' in its own fields and copies them into the parent MainForm's configuration entry at Index for
''' the device family set in PadFactoryType. Tiles are chained through NextCtl and PreviousCtl, and
''' setting ImageShowType enables or disables the tiles that follow it. Setting PadFactoryType lays
''' out and sizes the children; Load then calls UpdateControl, and from there each child's change
''' event writes the edited value back through UpdateParent.
''' </summary>
Public Class SlideShowImageCtl
    ''' <summary>
    ''' Position of this tile's entry in the parent's m_Configurations array; UpdateParent uses it
    ''' as the array index.
    ''' </summary>
    Private m_index As Integer
    ''' <summary>
    ''' While this stays undefined, no layout is applied, and UpdateParent and TextChanged match no
    ''' case, so nothing is written back or validated.
    ''' </summary>
    Private m_padFactoryType As padFactoryType = padFactoryType.PFT_Undefined
    ''' <summary>
    ''' Forward link in the tile chain; ImageShowType walks these links until it reaches Nothing, so
    ''' the chain must end in Nothing rather than loop back.
    ''' </summary>
    Private m_nextCtl As SlideShowImageCtl
    Private m_previousCtl As SlideShowImageCtl

    ''' <summary>
    ''' Only Checked and Unchecked change the enabled state of the duration label and box;
    ''' Indeterminate leaves them as they were.
    ''' </summary>
    Private m_useIndividualDuration As CheckState = CheckState.Unchecked
    ''' <summary>
    ''' Kept in duration units, not seconds; the text box shows and accepts seconds, and the
    ''' conversion uses G_CL_DURATION_UNITS_IN_A_SECOND.
    ''' </summary>
    Private m_individualDuration As Int64 = G_CL_DEFAULT_INDIVIDUAL_DURATION
    ''' <summary>
    ''' The enum value doubles as the combo index in both directions, so the enum order must match
    ''' the order in which the constructor adds the three items.
    ''' </summary>
    Private m_imageShowType As imageShowType = imageShowType.IST_ShowAtRunning

    ''' <summary>
    ''' Prefix for each method tag and the title of every error message box.
    ''' </summary>
    Private m_sSlideShowImageCtl As String = "SlideShowImageCtl"

    ''' <summary>
    ''' Index is assigned before InitializeComponent. Any exception is shown in a message box and
    ''' not rethrown, so the tile can end up only partly set up.
    ''' </summary>
    Public Sub New(ByVal i As Integer)
        Dim method As String = m_sSlideShowImageCtl + "_New:"
        Try
            Index = i
            'Required for Windows Form Designer support
            InitializeComponent()

            'Set the localized texts
            'This has to be done AFTER InitializeComponent() to make it work
            With Me
                .OpenFileButton.Text = g_LocRM.GetString("BTN_LoadImage")
                .ClearButton.Text = g_LocRM.GetString("BTN_Clear")
                .IndividualDurationCheckBox.Text = g_LocRM.GetString("STR_DurationCheckBox")
                .IndividualDurationLabel.Text = g_LocRM.GetString("STAT_DisplayDuration")

                ' The order of these items (begin, running, end) fixes which enum value each combo
                ' index maps to.
                .ImageShowTypeComboBox.Items.Add(g_LocRM.GetString("STR_ShowAtBegin"))
                .ImageShowTypeComboBox.Items.Add(g_LocRM.GetString("STR_ShowAtRunning"))
                .ImageShowTypeComboBox.Items.Add(g_LocRM.GetString("STR_ShowAtEnd"))
            End With

        Catch ex As Exception
            MsgBox(method + " " + ex.Message, MsgBoxStyle.Critical, m_sSlideShowImageCtl)
        End Try
    End Sub

    Public Property NextCtl() As SlideShowImageCtl
        Get
            Return m_nextCtl
        End Get
        Set(value As SlideShowImageCtl)
            m_nextCtl = value
        End Set
    End Property

    Public Property PreviousCtl() As SlideShowImageCtl
        Get
            Return m_previousCtl
        End Get
        Set(value As SlideShowImageCtl)
            m_previousCtl = value
        End Set
    End Property

    ''' <summary>
    ''' No range check is done; an index outside the parent's m_Configurations makes UpdateParent
    ''' throw, and that error is reported in a message box.
    ''' </summary>
    Public Property Index() As Integer
        Get
            Return m_index
        End Get
        Set(value As Integer)
            m_index = value
        End Set
    End Property

    Public Property UseIndividualDuration() As CheckState
        Get
            Return m_useIndividualDuration
        End Get
        Set(value As CheckState)
            m_useIndividualDuration = value
            ' Applies the new state straight to the child controls, so callers only need to set
            ' this property.
            If (m_useIndividualDuration = CheckState.Unchecked) Then
                IndividualDurationLabel.Enabled = False
                IndividualDurationTextBox.Enabled = False
            ElseIf (m_useIndividualDuration = CheckState.Checked) Then
                IndividualDurationLabel.Enabled = True
                IndividualDurationTextBox.Enabled = True
            End If
        End Set
    End Property

    Public Property IndividualDuration() As Int64
        Get
            Return m_individualDuration
        End Get
        Set(value As Int64)
            m_individualDuration = value
        End Set
    End Property

    Public Property ImageShowType() As imageShowType
        Get
            Return m_imageShowType
        End Get
        Set(value As imageShowType)
            ' The value is stored before the chain is walked, so tiles that read this one's
            ' ImageShowType see the new value.
            m_imageShowType = value

            ' first we WIPE all CTLs if ImageShowType is IST_ShowAtEnd
            ' if the next CTL is not IST_ShowAtEnd then turn Enabled ON
            Dim FollowingCtl As SlideShowImageCtl = NextCtl
            ' At the end, every later tile in the chain is disabled, whatever its own show type
            ' is.
            If (m_imageShowType = imageShowType.IST_ShowAtEnd) Then
                ' The next m_ImageShowType MUST be IST_ShowAtEnd ==> every CTL behind MUST be cleared !!!
                While (Not (FollowingCtl Is Nothing))
                    FollowingCtl.Enabled = False
                    FollowingCtl = FollowingCtl.NextCtl
                End While
            Else
                ' Otherwise later tiles are enabled until one that is itself at the end; that tile
                ' is enabled too and the walk stops. Example: chain A,B,C,D with C at the end and
                ' A set to running: B and C are enabled, and D is left as it was.
                While (Not (FollowingCtl Is Nothing))
                    FollowingCtl.Enabled = True
                    If (FollowingCtl.ImageShowType = imageShowType.IST_ShowAtEnd) Then
                        Exit While
                    End If
                    FollowingCtl = FollowingCtl.NextCtl
                End While
            End If

            ' The precedent CTL MUST NOT be IST_ShowAtEnd !!! So UNCHECK all precedent CTLs with ShowAtEnd
            Dim PrecedentCtl As SlideShowImageCtl = PreviousCtl
            ' Only the immediate predecessor is checked. The Or is safe to evaluate fully because
            ' the AndAlso has already ruled out Nothing.
            If ((Not PrecedentCtl Is Nothing) AndAlso
                ((Not PrecedentCtl.Enabled) Or
                (PrecedentCtl.ImageShowType = imageShowType.IST_ShowAtEnd))) Then
                ' This tile's own Enabled turns off, which greys out all of its children.
                Enabled = False
            End If
        End Set
    End Property

    Public Property PadFactoryType() As padFactoryType
        Get
            Return m_padFactoryType
        End Get
        Set(value As padFactoryType)
            Dim method As String = m_sSlideShowImageCtl + "_PadFactoryTypeSet:"
            Try
                m_padFactoryType = value
                ' Each family gets its own preview height at a fixed width of 100. The Alpha and
                ' Sigma families also hide the duration and show-type controls.
                Select Case m_padFactoryType
                    Case padFactoryType.PFT_AlphaUSB, padFactoryType.PFT_AlphaVCOM
                        ResizeControl(100, 178)
                        IndividualDurationCheckBox.Visible = False
                        IndividualDurationLabel.Visible = False
                        IndividualDurationTextBox.Visible = False
                        ImageShowTypeComboBox.Visible = False
                    Case padFactoryType.PFT_OmegaUSB, padFactoryType.PFT_OmegaVCOM
                        ResizeControl(100, 75)
                    Case padFactoryType.PFT_GammaUSB, padFactoryType.PFT_GammaVCOM
                        ResizeControl(100, 60)
                    Case padFactoryType.PFT_DeltaUSB, padFactoryType.PFT_DeltaVCOM
                        ResizeControl(100, 63)
                    Case padFactoryType.PFT_SigmaUSB, padFactoryType.PFT_SigmaVCOM
                        ResizeControl(100, 50)
                        IndividualDurationCheckBox.Visible = False
                        IndividualDurationLabel.Visible = False
                        IndividualDurationTextBox.Visible = False
                        ImageShowTypeComboBox.Visible = False
                End Select
            Catch ex As Exception
                MsgBox(method + " " + ex.Message, MsgBoxStyle.Critical, m_sSlideShowImageCtl)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Copies the stored values into the children. Setting SelectedIndex raises
    ''' SelectedIndexChanged, and changing the text or check state raises their handlers too, so
    ''' this call can also run the chain update and UpdateParent.
    ''' </summary>
    Public Sub UpdateControl()
        Dim method As String = m_sSlideShowImageCtl + "_UpdateControl:"
        Try
            IndividualDurationCheckBox.CheckState = UseIndividualDuration
            ' The / operator divides as floating point, so a duration that is not a whole number
            ' of seconds shows a fraction, such as 2.5.
            IndividualDurationTextBox.Text = CStr(IndividualDuration / G_CL_DURATION_UNITS_IN_A_SECOND)
            ImageShowTypeComboBox.SelectedIndex = ImageShowType
        Catch ex As Exception
            MsgBox(method + " " + ex.Message, MsgBoxStyle.Critical, m_sSlideShowImageCtl)
        End Try
    End Sub

    ''' <summary>
    ''' Needs the tile to be hosted on a MainForm: a different parent makes the DirectCast throw,
    ''' and no parent gives Nothing, which fails on first use; both errors go to the message box.
    ''' The Sigma case writes nothing.
    ''' </summary>
    Private Sub UpdateParent()
        Dim method As String = m_sSlideShowImageCtl + "_UpdateParent:"
        Try
            Dim ParentMainForm As MainForm = DirectCast(Me.ParentForm, MainForm)
            Select Case PadFactoryType
                Case padFactoryType.PFT_AlphaUSB, padFactoryType.PFT_AlphaVCOM
                    With ParentMainForm
                        .m_AlphaSlideShowConfiguration.m_Configurations(Index).m_eUseIndividualDuration = UseIndividualDuration
                        .m_AlphaSlideShowConfiguration.m_Configurations(Index).m_lIndividualDuration = IndividualDuration
                        .m_AlphaSlideShowConfiguration.m_Configurations(Index).m_eImageShowType = ImageShowType
                    End With
                Case padFactoryType.PFT_OmegaUSB, padFactoryType.PFT_OmegaVCOM
                    With ParentMainForm
                        .m_OmegaSlideShowConfiguration.m_Configurations(Index).m_eUseIndividualDuration = UseIndividualDuration
                        .m_OmegaSlideShowConfiguration.m_Configurations(Index).m_lIndividualDuration = IndividualDuration
                        .m_OmegaSlideShowConfiguration.m_Configurations(Index).m_eImageShowType = ImageShowType
                    End With
                Case padFactoryType.PFT_GammaUSB, padFactoryType.PFT_GammaVCOM
                    With ParentMainForm
                        .m_GammaSlideShowConfiguration.m_Configurations(Index).m_eUseIndividualDuration = UseIndividualDuration
                        .m_GammaSlideShowConfiguration.m_Configurations(Index).m_lIndividualDuration = IndividualDuration
                        .m_GammaSlideShowConfiguration.m_Configurations(Index).m_eImageShowType = ImageShowType
                    End With
                Case padFactoryType.PFT_DeltaUSB, padFactoryType.PFT_DeltaVCOM
                    With ParentMainForm
                        .m_DeltaSlideShowConfiguration.m_Configurations(Index).m_eUseIndividualDuration = UseIndividualDuration
                        .m_DeltaSlideShowConfiguration.m_Configurations(Index).m_lIndividualDuration = IndividualDuration
                        .m_DeltaSlideShowConfiguration.m_Configurations(Index).m_eImageShowType = ImageShowType
                    End With
                Case padFactoryType.PFT_SigmaUSB, padFactoryType.PFT_SigmaVCOM
            End Select
        Catch ex As Exception
            MsgBox(method + " " + ex.Message, MsgBoxStyle.Critical, m_sSlideShowImageCtl)
        End Try
    End Sub

    ''' <summary>
    ''' Stacks the children top to bottom from y = 0 with a 2-pixel gap between them, then sizes the
    ''' tile around them. Example with (100, 75): the open button sits at 0 with height 25, the
    ''' preview at 27 with height 75, and the check box at 104.
    ''' </summary>
    Private Sub ResizeControl(ByVal nControlWidth As Integer, ByVal nControlHeight As Integer)
        Dim method As String = m_sSlideShowImageCtl + "_ResizeControl:"
        Try
            Dim ctlSize As New Size
            Dim ctlLocation As New Point
            Dim nLastPosY As Integer
            Dim fSlideShowImageCtlGap As Integer = 2

            ' set ImageBtnControlSize 
            ctlSize.Width = nControlWidth
            ' Both buttons have a fixed height of 25, whatever nControlHeight is.
            ctlSize.Height = 25
            OpenFileButton.Size = ctlSize
            ' set ImageBtnControl
            ctlLocation.X = 0
            ctlLocation.Y = nLastPosY
            OpenFileButton.Location = ctlLocation

            ' move the pointer to the next control
            nLastPosY += ctlSize.Height
            nLastPosY += fSlideShowImageCtlGap

            ' now resize image preview
            ctlSize.Width = nControlWidth
            ctlSize.Height = nControlHeight
            PreviewPictureBox.Size = ctlSize
            ' set ImagePreviewControl
            ctlLocation.X = 0
            ctlLocation.Y = nLastPosY
            PreviewPictureBox.Location = ctlLocation

            ' move the pointer to the next control
            nLastPosY += ctlSize.Height
            nLastPosY += fSlideShowImageCtlGap

            ' now resize individual duration checkbox and textfield
            ctlLocation.X = 0
            ctlLocation.Y = nLastPosY
            ' Only the check box position is set; its own designer size decides how far the next
            ' row moves down.
            IndividualDurationCheckBox.Location = ctlLocation
            ' ==> an IndividualDurationCheckBox.Height has no meaning here but only the width
            ' we use heigth anyway ==> a checkbox has always three rows of text 

            ' move the pointer to the next control
            nLastPosY += IndividualDurationCheckBox.Size.Height
            nLastPosY += fSlideShowImageCtlGap

            ' set label location
            ctlLocation.X = 0
            ctlLocation.Y = nLastPosY
            IndividualDurationLabel.Location = ctlLocation

            ' set actual size again 
            ctlSize.Width = nControlWidth - IndividualDurationLabel.Width
            IndividualDurationTextBox.Size = ctlSize
            ' set actual location again
            ctlLocation.X = IndividualDurationLabel.Width
            ' Centres the text box vertically on the label. Example: a label 20 high and a box 14
            ' high give an offset of 3. A box taller than the label gives a negative offset.
            ctlLocation.Y = nLastPosY + (IndividualDurationLabel.Size.Height - IndividualDurationTextBox.Size.Height) / 2
            IndividualDurationTextBox.Location = ctlLocation

            ' move the pointer to the next control
            nLastPosY += Math.Max(IndividualDurationTextBox.Size.Height, IndividualDurationLabel.Size.Height)
            nLastPosY += fSlideShowImageCtlGap

            ' now resize image text description combo
            ctlSize.Width = nControlWidth
            ImageShowTypeComboBox.Size = ctlSize
            ' set ImagePositionsControl
            ctlLocation.X = 0
            ctlLocation.Y = nLastPosY
            ImageShowTypeComboBox.Location = ctlLocation

            ' move the pointer to the next control
            nLastPosY += ImageShowTypeComboBox.Size.Height
            nLastPosY += fSlideShowImageCtlGap

            ' now resize clear button
            ctlSize.Width = nControlWidth
            ctlSize.Height = 25
            ClearButton.Size = ctlSize
            ' set ClearBtnControl
            ctlLocation.X = 0
            ctlLocation.Y = nLastPosY
            ClearButton.Location = ctlLocation

            ' move the pointer to the next control
            nLastPosY += ctlSize.Height
            nLastPosY += fSlideShowImageCtlGap

            ' set control size
            ctlSize.Width = Math.Max(OpenFileButton.Size.Width,
                                     Math.Max(PreviewPictureBox.Size.Width,
                                              Math.Max(ClearButton.Size.Width,
                                                       Math.Max(IndividualDurationCheckBox.Size.Width,
                                                                Math.Max(IndividualDurationLabel.Size.Width + IndividualDurationTextBox.Size.Width,
                                                                         ImageShowTypeComboBox.Size.Width)))))
            ' The height includes the gap after the clear button, so chained tiles placed one
            ' after another keep a small space between them.
            ctlSize.Height = nLastPosY
            Size = ctlSize
        Catch ex As Exception
            MsgBox(method + " " + ex.Message, MsgBoxStyle.Critical, m_sSlideShowImageCtl)
        End Try
    End Sub

    ''' <summary>
    ''' Shows values that were set on the properties before the tile was displayed.
    ''' </summary>
    Private Sub SlideShowImageCtl_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim method As String = m_sSlideShowImageCtl + "_Load:"
        Try
            UpdateControl()
        Catch ex As Exception
            MsgBox(method + " " + ex.Message, MsgBoxStyle.Critical, m_sSlideShowImageCtl)
        End Try
    End Sub

    ''' <summary>
    ''' The property setter updates the enabled state of the duration controls before the new value
    ''' is sent to the parent.
    ''' </summary>
    Private Sub IndividualDurationCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles IndividualDurationCheckBox.CheckedChanged
        Dim method As String = m_sSlideShowImageCtl + "_IndividualDurationCheckBox_CheckedChanged:"
        Try
            Dim ModCtl As CheckBox = DirectCast(sender, CheckBox)
            UseIndividualDuration = ModCtl.CheckState

            UpdateParent()
        Catch ex As Exception
            MsgBox(method + " " + ex.Message, MsgBoxStyle.Critical, m_sSlideShowImageCtl)
        End Try
    End Sub

    Private Sub ImageShowType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ImageShowTypeComboBox.SelectedIndexChanged
        Dim method As String = m_sSlideShowImageCtl + "_ImageShowType_SelectedIndexChanged:"
        Try
            Dim ModCtl As ComboBox = DirectCast(sender, ComboBox)
            ' Converts the combo index back into the enum. Going through the property setter
            ' updates the tile chain before UpdateParent stores the value.
            ImageShowType = CType(ModCtl.SelectedIndex, imageShowType)

            UpdateParent()
        Catch ex As Exception
            MsgBox(method + " " + ex.Message, MsgBoxStyle.Critical, m_sSlideShowImageCtl)
        End Try
    End Sub

    ''' <summary>
    ''' Key filtering is left to MainForm.HandlePressedChar, which gets the event args and so can
    ''' set Handled to reject the key.
    ''' </summary>
    Private Sub IndividualDurationTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles IndividualDurationTextBox.KeyPress
        Dim method As String = m_sSlideShowImageCtl + "_IndividualDurationTextBox_KeyPress:"
        Try
            Dim ParentMainForm As MainForm = DirectCast(Me.ParentForm, MainForm)

            Dim ModCtl As TextBox = DirectCast(sender, TextBox)
            ParentMainForm.HandlePressedChar(e)
        Catch ex As Exception
            MsgBox(method + " " + ex.Message, MsgBoxStyle.Critical, m_sSlideShowImageCtl)
        End Try
    End Sub

    Private Sub IndividualDurationTextBox_TextChanged(sender As Object, e As EventArgs) Handles IndividualDurationTextBox.TextChanged
        Dim method As String = m_sSlideShowImageCtl + "_IndividualDurationTextBox_TextChanged:"
        Try
            Dim ParentMainForm As MainForm = DirectCast(Me.ParentForm, MainForm)
            Dim ModCtl As TextBox = DirectCast(sender, TextBox)

            ' Each family's check method in MainForm gets the text box and may change its text
            ' before it is parsed. The Sigma family has no check.
            Select Case PadFactoryType
                Case padFactoryType.PFT_AlphaUSB, padFactoryType.PFT_AlphaVCOM
                    ParentMainForm.AlphaCheckDurationText(ModCtl)
                Case padFactoryType.PFT_OmegaUSB, padFactoryType.PFT_OmegaVCOM
                    ParentMainForm.OmegaCheckDurationText(ModCtl)
                Case padFactoryType.PFT_GammaUSB, padFactoryType.PFT_GammaVCOM
                    ParentMainForm.GammaCheckDurationText(ModCtl)
                Case padFactoryType.PFT_DeltaUSB, padFactoryType.PFT_DeltaVCOM
                    ParentMainForm.DeltaCheckDurationText(ModCtl)
                Case padFactoryType.PFT_SigmaUSB, padFactoryType.PFT_SigmaVCOM
            End Select
            ' CLng rounds any fractional text to a whole number of seconds before it is scaled to
            ' units. Empty or non-numeric text throws, so IndividualDuration stays unchanged and
            ' the error is shown.
            IndividualDuration = CLng(ModCtl.Text) * G_CL_DURATION_UNITS_IN_A_SECOND

            UpdateParent()
        Catch ex As Exception
            MsgBox(method + " " + ex.Message, MsgBoxStyle.Critical, m_sSlideShowImageCtl)
        End Try
    End Sub

End Class
