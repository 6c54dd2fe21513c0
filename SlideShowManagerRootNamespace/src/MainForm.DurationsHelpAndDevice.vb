' Keeps four slide-show duration text boxes (Alpha, Omega, Gamma, Delta) within per-system limits
' and stores each value in that system's slide-show configuration, and also opens the help page,
' reacts to signature pad disconnects, tracks which pad is held open, and enables or disables an
' image control's inputs. Data for a duration flows from a KeyPress handler that filters typed
' characters, to a TextChanged handler that calls the matching Check*DurationText routine to clamp
' the text, and then converts the corrected text into duration units with CLng times
' G_CL_DURATION_UNITS_IN_A_SECOND. DeviceOccupy and DeviceRelease share m_bDeviceOpen and
' m_nDeviceID, where -1 means no device is held, and both test these fields before closing. Every
' UI event handler sets the wait cursor, restores it on success and on failure, and reports any
' exception in a message box titled with the handler name.
Imports obsanor.STPadLibNet

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    '  SDK-Komponente

    '   
    ' AlphaCheckDurationText
    '
    ' Function: Checks SlideShowInterval of System A and sets it to 1 if empty or < 100 ms and to 300 if > 300000 ms
    '
    ' Inputs: TextBox
    '
    ' Outputs: -

    Public Sub AlphaCheckDurationText(ByVal textBox As TextBox)
        Dim strProhibited As String = String.Format(g_LocRM.GetString("STR_SlideShowIntervalMustBeAtandSetTo"), _
                                                      1.0R, 300.0R, 1.0R)
        ' Assigning a new Text here raises TextChanged again while the outer handler is still
        ' running, so the nested call validates the replacement "1" and stores it before this call
        ' returns.
        If (textBox.Text = String.Empty) Then
            textBox.Text = CStr(1.0R)
            textBox.SelectAll()
        Else

            ' The comparison is made in duration units, not seconds, so the typed seconds are
            ' scaled first; non-numeric text or a number too large for Long makes CLng or the
            ' multiplication throw, and the calling TextChanged handler shows that as a message.
            If CLng(textBox.Text) * G_CL_DURATION_UNITS_IN_A_SECOND < G_CL_ALPHA_MIN_DURATION Then
                ' The text is replaced with whole seconds (CStr(1.0R) gives "1"), and SelectAll
                ' highlights it so the next keystroke overwrites the corrected value.
                textBox.Text = CStr(1.0R)
                textBox.SelectAll()
            End If
            ' This second test re-reads the text, so after a clamp to "1" above it compares 1
            ' second against the maximum rather than the original entry.
            If CLng(textBox.Text) * G_CL_DURATION_UNITS_IN_A_SECOND > G_CL_ALPHA_MAX_DURATION Then
                textBox.Text = CStr(300.0R)
                textBox.SelectAll()
            End If

        End If

    End Sub

    '   
    ' OmegaCheckDurationText
    '
    ' Function: Checks SlideShowInterval of System Omega and sets it to 1 if empty or < 100 ms and to 300 if > 300000 ms
    '
    ' Inputs: TextBox
    '
    ' Outputs: -

    Public Sub OmegaCheckDurationText(ByVal textBox As TextBox)
        Dim strProhibited As String = String.Format(g_LocRM.GetString("STR_SlideShowIntervalMustBeAtandSetTo"), _
                                                      1.0R, 300.0R, 1.0R)
        If (textBox.Text = String.Empty) Then
            textBox.Text = CStr(1.0R)
            textBox.SelectAll()
        Else

            ' Same two-step clamp as the Alpha routine, but against the Omega limits; the upper
            ' replacement is again 300 seconds.
            If CLng(textBox.Text) * G_CL_DURATION_UNITS_IN_A_SECOND < G_CL_OMEGA_MIN_DURATION Then
                textBox.Text = CStr(1.0R)
                textBox.SelectAll()
            End If
            If CLng(textBox.Text) * G_CL_DURATION_UNITS_IN_A_SECOND > G_CL_OMEGA_MAX_DURATION Then
                textBox.Text = CStr(300.0R)
                textBox.SelectAll()
            End If

        End If

    End Sub

    '   
    ' GammaCheckDurationText
    '
    ' Function: Checks SlideShowInterval of System Gamma and sets it to 1 if empty or < 100 ms and to 255 if > 255000 ms
    '
    ' Inputs: TextBox
    '
    ' Outputs: -

    Public Sub GammaCheckDurationText(ByVal textBox As TextBox)
        Dim strProhibited As String = String.Format(g_LocRM.GetString("STR_SlideShowIntervalMustBeAtandSetTo"), _
                                                      1.0R, 255.0R, 1.0R)
        If (textBox.Text = String.Empty) Then
            textBox.Text = CStr(1.0R)
            textBox.SelectAll()
        Else

            ' Gamma uses its own limit constants, and its upper replacement is 255 seconds instead
            ' of 300.
            If CLng(textBox.Text) * G_CL_DURATION_UNITS_IN_A_SECOND < G_CL_GAMMA_MIN_DURATION Then
                textBox.Text = CStr(1.0R)
                textBox.SelectAll()
            End If
            If CLng(textBox.Text) * G_CL_DURATION_UNITS_IN_A_SECOND > G_CL_GAMMA_MAX_DURATION Then
                textBox.Text = CStr(255.0R)
                textBox.SelectAll()
            End If

        End If

    End Sub

    '   
    ' DeltaCheckDurationText
    '
    ' Function: Checks SlideShowInterval of System Delta and sets it to 1 if empty or < 100 ms and to 255 if > 255000 ms
    '
    ' Inputs: TextBox
    '
    ' Outputs: -

    Public Sub DeltaCheckDurationText(ByVal textBox As TextBox)
        Dim strProhibited As String = String.Format(g_LocRM.GetString("STR_SlideShowIntervalMustBeAtandSetTo"), _
                                                      1.0R, 255.0R, 1.0R)
        If (textBox.Text = String.Empty) Then
            textBox.Text = CStr(1.0R)
            textBox.SelectAll()
        Else

            ' Delta is clamped exactly as Gamma, with 255 seconds as the upper replacement.
            If CLng(textBox.Text) * G_CL_DURATION_UNITS_IN_A_SECOND < G_CL_DELTA_MIN_DURATION Then
                textBox.Text = CStr(1.0R)
                textBox.SelectAll()
            End If
            If CLng(textBox.Text) * G_CL_DURATION_UNITS_IN_A_SECOND > G_CL_DELTA_MAX_DURATION Then
                textBox.Text = CStr(255.0R)
                textBox.SelectAll()
            End If

        End If

    End Sub

    '   
    ' HelpHelpMenuItem_Click
    '
    ' Function: start help form with navigating document to help topic
    '
    ' Inputs: Help>Help - Menu entry
    '
    ' Outputs: sub

    Private Sub HelpHelpMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpDocumentationMenuItem.Click
        Const m_sSubTitle As String = "HelpHelpMenuItem_Click:"
        Try
            Cursor = Cursors.WaitCursor
            ' Closing first and showing only after navigation means an already open help window is
            ' not displayed on its old page.
            HelpForm.Close()
            ' Just in case it was already open do not want to
            ' show it again until after it is navigated to the
            ' correct page.
            HelpForm.NavigateToHelpItem("Index")
            HelpForm.Show()
            Cursor = Cursors.Default
        Catch ex As Exception

            Cursor = Cursors.Default
            ' The cursor is reset before the message box so the dialog is not shown under a wait
            ' cursor.
            MsgBox(m_sSubTitle & " " & ex.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try
    End Sub

    Private Sub STPad_DeviceDisconnected(ByVal sender As Object, ByVal e As obsanor.STPadLibNet.DeviceDisconnectedEventArgs)
        ' Invoke runs DeviceDisconnected_Evnt on the thread that owns the form and waits for it to
        ' finish, so the label and progress bar updates happen on the UI thread whichever thread
        ' raised the library event.
        Dim deleg As New DeviceDisconnectedEventHandler(AddressOf DeviceDisconnected_Evnt)
        Me.Invoke(deleg, New Object() {sender, e})
    End Sub

    Private Sub DeviceDisconnected_Evnt(ByVal sender As Object, ByVal e As obsanor.STPadLibNet.DeviceDisconnectedEventArgs)
        Const m_sSubTitle As String = "DeviceDisconnected_Evnt:"
        Try
            Cursor = Cursors.WaitCursor
            ' Each device status label is reset to its localized "empty" text and the upload
            ' progress is zeroed, so no stale device details remain after the pad goes away.
            TypeLabel.Text = g_LocRM.GetString("STAT_TypeEmpty")
            FirmwareLabel.Text = g_LocRM.GetString("STAT_FirmwareEmpty")
            SerialNumberLabel.Text = g_LocRM.GetString("STAT_SerialNumberEmpty")
            ConnectionLabel.Text = g_LocRM.GetString("STAT_ConnectionEmpty")
            UploadProgressBar.Value = 0
            Cursor = Cursors.Default
        Catch ex As Exception

            Cursor = Cursors.Default
            MsgBox(m_sSubTitle & " " & ex.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try
    End Sub

    '  
    ' DeviceOccupy
    '
    ' Function: (Un)Occupies the obsanor-USB-device and saves the device id in m_nDeviceID
    '
    ' Inputs: integer DeviceID
    '
    ' Outputs: sub

    Private Sub DeviceOccupy(ByVal nDeviceID As Integer)
        ' Acts as a toggle: when a device is already held it is closed and the nDeviceID argument
        ' is ignored; otherwise the given device is opened.
        If (m_bDeviceOpen And (m_nDeviceID <> -1)) Then
            m_STPadLib.DeviceClose(m_nDeviceID)
            m_bDeviceOpen = False
            m_nDeviceID = -1
        Else
            ' The flags are updated only after DeviceOpen returns, so if the library throws, the
            ' fields still describe the earlier state.
            m_STPadLib.DeviceOpen(nDeviceID)
            m_bDeviceOpen = True
            m_nDeviceID = nDeviceID
        End If
    End Sub

    '  
    ' DeviceRelease
    '
    ' Function: Releases the obsanor-USB-device, if it is occupied to this process
    '
    ' Inputs: -
    '
    ' Outputs: -

    Private Sub DeviceRelease()
        ' Does nothing when no device is held, so repeated calls close the device only once and
        ' leave m_nDeviceID at -1.
        If (m_bDeviceOpen And (m_nDeviceID <> -1)) Then
            m_STPadLib.DeviceClose(m_nDeviceID)
            m_bDeviceOpen = False
            m_nDeviceID = -1
        End If
    End Sub

    'SDK-Komponente END

    '  
    ' HandlePressedChar
    '
    ' Function: Limit Duration Values only to numbers 0..9 for all SystemX
    '
    ' Inputs: -
    '
    ' Outputs: -

    Public Sub HandlePressedChar(ByVal e As KeyPressEventArgs)
        ' Control characters such as Backspace and clipboard shortcuts pass through unchanged, so
        ' pasted text can still carry non-digits into the box; the TextChanged handlers' CLng then
        ' throws and the error is shown.
        If Char.IsControl(e.KeyChar) Then
        Else
            ' Char.IsDigit accepts any Unicode decimal digit, not just the ASCII 0..9.
            If Char.IsDigit(e.KeyChar) Then
            Else
                ' Setting Handled stops the character from being inserted, so TextChanged never
                ' sees it.
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub DeltaDurationTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles DeltaDurationTextBox.KeyPress

        Const m_sSubTitle As String = "DeltaDurationTextBox_KeyPress:"
        Try
            Cursor = Cursors.WaitCursor

            ' CType throws InvalidCastException if the handler is wired to something other than a
            ' TextBox; the Catch below reports it.
            Dim durationTextBox As TextBox = CType(sender, TextBox)

            ' Delta
            HandlePressedChar(e)

            Cursor = Cursors.Default
        Catch ex As Exception

            Cursor = Cursors.Default
            MsgBox(m_sSubTitle & " " & ex.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try


    End Sub

    Private Sub GammaDurationTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles GammaDurationTextBox.KeyPress
        Const m_sSubTitle As String = "GammaDurationTextBox_KeyPress:"
        Try
            Cursor = Cursors.WaitCursor

            Dim durationTextBox As TextBox = CType(sender, TextBox)

            HandlePressedChar(e)

            Cursor = Cursors.Default
        Catch ex As Exception

            Cursor = Cursors.Default
            MsgBox(m_sSubTitle & " " & ex.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try
    End Sub

    Private Sub OmegaDurationTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles OmegaDurationTextBox.KeyPress
        Const m_sSubTitle As String = "OmegaDurationTextBox_KeyPress:"
        Try
            Cursor = Cursors.WaitCursor

            Dim durationTextBox As TextBox = CType(sender, TextBox)

            HandlePressedChar(e)

            Cursor = Cursors.Default
        Catch ex As Exception

            Cursor = Cursors.Default
            MsgBox(m_sSubTitle & " " & ex.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try
    End Sub

    '  
    ' AlphaDurationTextBox_KeyPress
    '
    ' Function: KeyPressHandling for Duration Values only to numbers 0..9 for System Alpha
    '
    ' Inputs: -
    '
    ' Outputs: -

    Private Sub AlphaDurationTextBox_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles AlphaDurationTextBox.KeyPress
        Const m_sSubTitle As String = "AlphaDurationTextBox_KeyPress:"
        Try
            Cursor = Cursors.WaitCursor

            Dim durationTextBox As TextBox = CType(sender, TextBox)

            HandlePressedChar(e)

            Cursor = Cursors.Default
        Catch ex As Exception

            Cursor = Cursors.Default
            MsgBox(m_sSubTitle & " " & ex.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try
    End Sub

    '  
    ' DeltaDurationTextBox_TextChanged
    '
    ' Function: Manage Transfromation of Presentation-Values to Configuration-Values for SystemDelta
    '
    ' Inputs: Duration Textboxes
    '
    ' Outputs: -

    Private Sub DeltaDurationTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeltaDurationTextBox.TextChanged
        Const m_sSubTitle As String = "DeltaDurationTextBox_TextChanged:"
        Try
            Cursor = Cursors.WaitCursor
            ' The check must run before the conversion, so an empty or out-of-range entry is
            ' replaced before CLng reads it; e.g. an empty box becomes "1", and 1 times
            ' G_CL_DURATION_UNITS_IN_A_SECOND is stored.
            Dim durationTextBox As TextBox = CType(sender, TextBox)
            DeltaCheckDurationText(durationTextBox)
            ' The configuration holds duration units, while the box shows whole seconds.
            m_DeltaSlideShowConfiguration.m_lDuration = CLng(durationTextBox.Text) * G_CL_DURATION_UNITS_IN_A_SECOND
            Cursor = Cursors.Default
        Catch ex As Exception

            Cursor = Cursors.Default
            MsgBox(m_sSubTitle & " " & ex.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try
    End Sub

    '  
    ' GammaDurationTextBox_TextChanged
    '
    ' Function: Manage Transfromation of Presentation-Values to Configuration-Values for System Gamma
    '
    ' Inputs: Duration Textboxes
    '
    ' Outputs: -

    Private Sub GammaDurationTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GammaDurationTextBox.TextChanged
        Const m_sSubTitle As String = "GammaDurationTextBox_TextChanged:"
        Try
            Cursor = Cursors.WaitCursor
            Dim durationTextBox As TextBox = CType(sender, TextBox)
            GammaCheckDurationText(durationTextBox)
            ' Stores the clamped Gamma value in duration units, as the Delta handler does.
            m_GammaSlideShowConfiguration.m_lDuration = CLng(durationTextBox.Text) * G_CL_DURATION_UNITS_IN_A_SECOND
            Cursor = Cursors.Default
        Catch ex As Exception

            Cursor = Cursors.Default
            MsgBox(m_sSubTitle & " " & ex.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try
    End Sub

    '  
    ' OmegaDurationTextBox_TextChanged
    '
    ' Function: Manage Transformation of Presentation-Values to Configuration-Values for System Omega
    '
    ' Inputs: Duration Textboxes
    '
    ' Outputs: -

    Private Sub OmegaDurationTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OmegaDurationTextBox.TextChanged
        Const m_sSubTitle As String = "OmegaDurationTextBox_TextChanged:"
        Try
            Cursor = Cursors.WaitCursor
            Dim durationTextBox As TextBox = CType(sender, TextBox)
            OmegaCheckDurationText(durationTextBox)
            ' Stores the clamped Omega value in duration units.
            m_OmegaSlideShowConfiguration.m_lDuration = CLng(durationTextBox.Text) * G_CL_DURATION_UNITS_IN_A_SECOND
            Cursor = Cursors.Default
        Catch ex As Exception

            Cursor = Cursors.Default
            MsgBox(m_sSubTitle & " " & ex.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try
    End Sub

    '  
    ' AlphaDurationTextBox_TextChanged
    '
    ' Function: Manage Transformation of Presentation-Values to Configuration-Values for System Alpha
    '
    ' Inputs: Duration Textboxes
    '
    ' Outputs: -

    Private Sub AlphaDurationTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AlphaDurationTextBox.TextChanged
        Const m_sSubTitle As String = "AlphaDurationTextBox_KeyPress:"
        Try
            Cursor = Cursors.WaitCursor
            Dim durationTextBox As TextBox = CType(sender, TextBox)
            AlphaCheckDurationText(durationTextBox)
            ' Stores the clamped Alpha value in duration units; any conversion failure leaves the
            ' previous m_lDuration unchanged because the assignment is never reached.
            m_AlphaSlideShowConfiguration.m_lDuration = CLng(durationTextBox.Text) * G_CL_DURATION_UNITS_IN_A_SECOND
            Cursor = Cursors.Default
        Catch ex As Exception

            Cursor = Cursors.Default
            MsgBox(m_sSubTitle & " " & ex.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Turns off every per-image input so that a cleared slot cannot be edited or cleared again
    ''' until an image is loaded.
    ''' </summary>
    Private Sub DisableElementsAfterClear(ByVal imageCtl As SlideShowImageCtl)
        'individualDurationCheckBox, individualDurationTextBox, DeleteButton, ImageShowTypeComboBox
        imageCtl.PreviewPictureBox.Enabled = False
        imageCtl.IndividualDurationCheckBox.Enabled = False
        imageCtl.IndividualDurationLabel.Enabled = False
        imageCtl.IndividualDurationTextBox.Enabled = False
        imageCtl.ImageShowTypeComboBox.Enabled = False
        imageCtl.ClearButton.Enabled = False
    End Sub 'DisableElementsAfterClear

    Private Sub EnableElementsAfterLoad(ByVal imageCtl As SlideShowImageCtl)
        'individualDurationCheckBox, individualDurationTextBox, DeleteButton, ImageShowTypeComboBox
        imageCtl.PreviewPictureBox.Enabled = True
        imageCtl.IndividualDurationCheckBox.Enabled = True
        ' The individual duration label and text box are enabled only when the check box is
        ' checked; when it is unchecked they keep their current state, which is disabled after
        ' DisableElementsAfterClear.
        If imageCtl.IndividualDurationCheckBox.CheckState = CheckState.Checked Then
            imageCtl.IndividualDurationLabel.Enabled = True
            imageCtl.IndividualDurationTextBox.Enabled = True
        End If
        imageCtl.ImageShowTypeComboBox.Enabled = True
        imageCtl.ClearButton.Enabled = True
    End Sub 'EnableElementsAfterLoad

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components held in the components container are disposed only on an explicit Dispose
            ' call, not during finalization.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base form is disposed even if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
