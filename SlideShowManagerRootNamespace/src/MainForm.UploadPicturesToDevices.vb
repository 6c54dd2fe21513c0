Imports obsanor.STPadLibNet
Imports System.Threading

Partial Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' Uploads the configured slideshow to each of nDevicesCount connected pads, working through
    ''' device indexes from 0. Returns 0 when every device was handled or skipped at the user's
    ''' request. Returns -1 when an unsupported device type is met, in which case the devices after
    ''' it are not processed, or when an exception is caught. With nDevicesCount of 0 the loop does
    ''' not run, 0 is returned, and the Finally block still releases and clears the status labels.
    ''' </summary>
    Private Function UploadPicturesToDevices(ByVal nDevicesCount As Integer) As Integer
        ' Only the Catch block reads sCaller. Its text ends in a colon, and the error box adds a
        ' space, the checkpoint, another space and the exception text. A failure at checkpoint 14
        ' with exception text E therefore reads as the method name with its colon, then 14, then
        ' E.
        Dim sCaller As String = "UploadPicturesToDevices:"
        ' Checkpoint shown in the Catch message to locate the failing stage. Each stage overwrites
        ' it with its own number, so keep the numbers distinct when adding stages. "-1" covers
        ' only the first device up to its occupy step. For later devices, the value left by the
        ' previous device is shown until it is set to "0".
        Dim sErrorDescription As String = "-1"

        ' Every device is handled inside this one Try block, so an exception from any pad or file
        ' operation ends the whole loop. The devices after the failing one are not processed, and
        ' the error box reports only the checkpoint reached on the failing pad.
        Try

            ' Assigning to the function name sets the value that the final Return and the
            ' fall-through after the Catch block hand back. Nothing inside the loop changes it.
            ' Only three values reach the caller: this 0, the explicit Return -1 for an
            ' unsupported type, and the -1 set in the Catch block.
            UploadPicturesToDevices = 0

            ' The For statement overwrites this initial 0 when it starts, so it has no effect on
            ' which devices are visited.
            Dim nDeviceCountIndex As Integer = 0
            ' Int64 holds the type code of the current device. The type dispatch at the top of the
            ' iteration and the upload dispatch both compare it against the same ten
            ' padFactoryType values, two for each of the five models.
            Dim nDeviceType As Int64

            ' One index is shared by every picture loop of every model. The loops that meet a
            ' picture shown at the end advance it by hand inside the For body, which Visual Basic
            ' allows. Because Next then adds one more, the panel position right after the end
            ' picture is never visited by the loop itself.
            Dim nImagesCountIndex As Integer

            ' The serial number and the type are read after DeviceGetInfo with no other assignment
            ' inside the loop, so each iteration works with what that call leaves in them for the
            ' current index. Besides the status label, the serial number is also inserted into the
            ' Omega1 prompt that asks whether to play the slideshow anyway.
            Dim sSerialNumber As String = String.Empty
            ' Filled from DeviceGetVersion for each device. It is always shown in the firmware
            ' label, and only for Omega pads is it also split on dots to choose ePadType.
            Dim sDeviceVersion As String = String.Empty

            ' The label logic below treats 0 as a USB connection and any other value as a VCOM
            ' port number. It has no influence on how the pictures are uploaded.
            Dim nComPort As Int64

            ' Raw return of each store reservation. A return of 1 is turned into -1 before the
            ' value is copied into the model's table, so every table entry written by reservation
            ' is either a returned value other than 1, or -1.
            Dim lSetImageStore As Int64
            ' Dim a(n) gives n + 1 entries (0..n), one more than the loops below use. Each entry
            ' holds the store ID for that panel position, or -1 for none. Every m_Configurations
            ' list must hold at least as many entries as its panel has controls, since both are
            ' indexed by the same position.
            Dim lSetImageStoreAlpha(AlphaSlideShowImagePanel.Controls.Count) As Int64
            Dim lSetImageStoreOmega(OmegaSlideShowImagePanel.Controls.Count) As Int64
            Dim lSetImageStoreGamma(GammaSlideShowImagePanel.Controls.Count) As Int64
            ' No Sigma table exists, because the Sigma case writes its pictures directly with the
            ' standby-image call and never reserves a store.
            Dim lSetImageStoreDelta(DeltaSlideShowImagePanel.Controls.Count) As Int64

            ' nImagesStoreErrors counts every store reservation attempt for the current device.
            ' nImagesStoreErrorCount counts only the failed ones. Both are reset for each device
            ' before the upload starts.
            Dim nImagesStoreErrorCount As Int64
            Dim nImagesStoreErrors As Int64

            ' Set only by the first scan in the matching case, and read only right after that scan
            ' to choose between the no-pictures prompt and the upload.
            Dim bImageFound As Boolean
            ' Becomes the progress bar Maximum for the upload. For the store-based models it is
            ' computed after reservation as attempts minus failures. For Sigma it is counted
            ' during the scan: files at positions 0, 2 and 5 give 3.
            Dim nSelectedImageCount As Integer

            ' Semicolon-separated store IDs for the final slideshow configuration. The four cases
            ' that build this list and sImageDurations clear both before reservation, so nothing a
            ' previous pad left in these shared variables reaches the next pad's lists.
            Dim sImageIDs As String = String.Empty
            Dim sImageDurations As String = String.Empty

            ' Set only for Omega devices, and keeps its last value otherwise. It is read only
            ' inside the Omega case.
            Dim ePadType As MainModule.padOmegaType = MainModule.padOmegaType.POT_Undefined
            ' Set when an Omega1 slideshow uses settings that pad type does not apply. Starts
            ' False once for the whole call.
            Dim bUseIgnoreAdvancedSettings As Boolean = False

            ' The indexes run from 0 to nDevicesCount - 1 and are passed unchanged to every
            ' per-device library call. Each pad is occupied, written and released before the next
            ' index is read, so pads are handled one at a time in index order. A count below 1
            ' leaves the body unvisited.
            For nDeviceCountIndex = 0 To nDevicesCount - 1
                ' The same index is used for the COM port, the version and DeviceOccupy, so all
                ' status labels and the upload refer to one pad.
                m_STPadLib.DeviceGetInfo(sSerialNumber, nDeviceType, nDeviceCountIndex)


                ' Reset for each device so a previous pad's selection does not count.
                bImageFound = False

                ' Each model has two type codes, matching its USB and VCOM status texts. The code
                ' also selects the model's configuration tab: Delta 0, Gamma 1, Omega 2, Alpha 3,
                ' Sigma 4.
                Select Case nDeviceType

                    ' The tab is selected before any prompt for this device. Whenever a message
                    ' box asks about an empty slideshow or about Omega1 settings, the form already
                    ' shows the tab of the model being uploaded.
                    Case padFactoryType.PFT_SigmaUSB
                        TypeLabel.Text = g_LocRM.GetString("STAT_TypeSigmaUSB")
                        PadTypeTabControl.SelectTab(tabCtlType.TCT_Sigma)
                    Case padFactoryType.PFT_SigmaVCOM
                        TypeLabel.Text = g_LocRM.GetString("STAT_TypeSigmaVCOM")
                        PadTypeTabControl.SelectTab(tabCtlType.TCT_Sigma)
                    Case padFactoryType.PFT_OmegaUSB
                        TypeLabel.Text = g_LocRM.GetString("STAT_TypeOmegaUSB")
                        PadTypeTabControl.SelectTab(tabCtlType.TCT_Omega)
                    Case padFactoryType.PFT_OmegaVCOM
                        TypeLabel.Text = g_LocRM.GetString("STAT_TypeOmegaVCOM")
                        PadTypeTabControl.SelectTab(tabCtlType.TCT_Omega)
                    Case padFactoryType.PFT_GammaUSB
                        TypeLabel.Text = g_LocRM.GetString("STAT_TypeGammaUSB")
                        PadTypeTabControl.SelectTab(tabCtlType.TCT_Gamma)
                    Case padFactoryType.PFT_GammaVCOM
                        TypeLabel.Text = g_LocRM.GetString("STAT_TypeGammaVCOM")
                        PadTypeTabControl.SelectTab(tabCtlType.TCT_Gamma)
                    Case padFactoryType.PFT_DeltaUSB
                        TypeLabel.Text = g_LocRM.GetString("STAT_TypeDeltaUSB")
                        PadTypeTabControl.SelectTab(tabCtlType.TCT_Delta)
                    Case padFactoryType.PFT_DeltaVCOM
                        TypeLabel.Text = g_LocRM.GetString("STAT_TypeDeltaVCOM")
                        PadTypeTabControl.SelectTab(tabCtlType.TCT_Delta)
                    Case padFactoryType.PFT_AlphaUSB
                        TypeLabel.Text = g_LocRM.GetString("STAT_TypeAlphaUSB")
                        PadTypeTabControl.SelectTab(tabCtlType.TCT_Alpha)
                    Case padFactoryType.PFT_AlphaVCOM
                        TypeLabel.Text = g_LocRM.GetString("STAT_TypeAlphaVCOM")
                        PadTypeTabControl.SelectTab(tabCtlType.TCT_Alpha)
                    Case Else
                        ' An unsupported type ends the whole call with -1. No device is occupied
                        ' at this point, and the Finally block still resets the labels.
                        MsgBox(g_LocRM.GetString("STR_DeviceIsNotSupported"), MsgBoxStyle.Exclamation, m_sApplicationTitle)
                        Return -1
                End Select

                ' The serial number follows the resource text after one space. This label is set
                ' only after the type check has passed, so an unsupported pad never has its own
                ' serial number shown.
                SerialNumberLabel.Text = g_LocRM.GetString("STAT_SerialNumberFilled") & " " & sSerialNumber

                ' The COM port is read per device index and feeds only the connection label.
                nComPort = m_STPadLib.DeviceGetComPort(nDeviceCountIndex)
                ' A COM port of 0 is shown as a USB connection. Any other value is appended to the
                ' VCOM text, e.g. "3" for port 3.
                If nComPort = 0 Then
                    ConnectionLabel.Text = g_LocRM.GetString("STAT_ConnectionUSB")
                Else
                    ConnectionLabel.Text = g_LocRM.GetString("STAT_ConnectionVCOM") & CStr(nComPort)
                End If

                ' The version is fetched for every model but interpreted only for Omega pads. For
                ' all other models it is only displayed.
                sDeviceVersion = m_STPadLib.DeviceGetVersion(nDeviceCountIndex)

                'Omega
                If (nDeviceType = padFactoryType.PFT_OmegaUSB) Or (nDeviceType = padFactoryType.PFT_OmegaVCOM) Then
                    ' Only Omega pads are told apart by firmware. The part of the version before
                    ' the first dot selects Omega1 or Omega2, e.g. "2.1.5" gives "2" and
                    ' POT_Omega2. That part is compared with integer cases, so a major version
                    ' that is not a number throws and ends in the Catch block.
                    Dim sVersionParts As String() = _
                        Split(sDeviceVersion, ".")
                    Select Case sVersionParts(0)
                        Case 1
                            ' POT_Omega1 later triggers the advanced-settings check, plain IDs for
                            ' begin and end pictures, and DisplayConfigSlideShow as the final
                            ' call.
                            ePadType = MainModule.padOmegaType.POT_Omega1
                        Case 2
                            ePadType = MainModule.padOmegaType.POT_Omega2
                        Case Else
                            ' The later tests only single out POT_Omega1, so an Omega pad whose
                            ' major version is neither 1 nor 2 is encoded and configured exactly
                            ' like an Omega2 pad.
                            ePadType = MainModule.padOmegaType.POT_Undefined
                    End Select
                End If

                FirmwareLabel.Text = g_LocRM.GetString("STAT_FirmwareFilled") & " " & sDeviceVersion

                ' Per-device reset of the progress bar and counters before anything is written to
                ' the pad.
                UploadProgressBar.Value = 0
                nSelectedImageCount = 0
                nImagesStoreErrorCount = 0
                nImagesStoreErrors = 0
                Me.Refresh()

                ' Checkpoint 0 covers the occupy call and the store-table reset, the last steps
                ' before the model's case sets its first checkpoint of its own.
                sErrorDescription = "0"

                ' The pad is occupied before any display call. From here, every way out of this
                ' iteration calls DeviceRelease: directly before Continue For, at the end of the
                ' iteration, or in the Finally block.
                DeviceOccupy(nDeviceCountIndex)

                ' Every slot of this model's store table is marked unreserved (-1) before
                ' reserving. The table is shared by all devices of the same model in this call, so
                ' IDs from the previous pad must not carry over.
                Select Case nDeviceType
                    ' Sigma matches no case in this block and passes through untouched, since it
                    ' has no store table.
                    Case padFactoryType.PFT_AlphaUSB, padFactoryType.PFT_AlphaVCOM

                        For nImagesCountIndex = 0 To AlphaSlideShowImagePanel.Controls.Count - 1
                            lSetImageStoreAlpha(nImagesCountIndex) = -1
                        Next

                    Case padFactoryType.PFT_OmegaUSB, padFactoryType.PFT_OmegaVCOM

                        For nImagesCountIndex = 0 To OmegaSlideShowImagePanel.Controls.Count - 1
                            lSetImageStoreOmega(nImagesCountIndex) = -1
                        Next

                    Case padFactoryType.PFT_GammaUSB, padFactoryType.PFT_GammaVCOM

                        For nImagesCountIndex = 0 To GammaSlideShowImagePanel.Controls.Count - 1
                            lSetImageStoreGamma(nImagesCountIndex) = -1
                        Next

                    Case padFactoryType.PFT_DeltaUSB, padFactoryType.PFT_DeltaVCOM

                        For nImagesCountIndex = 0 To DeltaSlideShowImagePanel.Controls.Count - 1
                            lSetImageStoreDelta(nImagesCountIndex) = -1
                        Next
                End Select

                ' This dispatch needs no Case Else. The first Select already returned for every
                ' code outside the ten listed, so each pad that gets here matches exactly one of
                ' the five cases.
                Select Case nDeviceType
                    Case padFactoryType.PFT_AlphaUSB, padFactoryType.PFT_AlphaVCOM

                        ' Alpha's checkpoints run from 1 to 7 in the order of its steps. Every
                        ' other model uses a separate range, so the number alone tells which
                        ' model's case was running when an exception occurred.
                        sErrorDescription = "1"
                        ' The scan only sets bImageFound and never stops early, so one selected
                        ' picture anywhere in the panel is enough to skip the no-pictures prompt.
                        For nImagesCountIndex = 0 To AlphaSlideShowImagePanel.Controls.Count - 1

                            ' An entry counts as selected only when it has a local file name. The
                            ' same test decides reservation and upload below.
                            If m_AlphaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName <> String.Empty Then

                                bImageFound = True

                            End If

                        Next

                        sErrorDescription = "2"
                        ' With nothing selected, the user chooses between the bundled default
                        ' standby image and none. The pad gets no slideshow change and the loop
                        ' moves on to the next device.
                        If bImageFound = False Then

                            ' The answer is taken before the progress bar moves, so the bar shows
                            ' its first step only after the user has replied.
                            Dim eNoImagesResult As MsgBoxResult = MsgBox(g_LocRM.GetString("STR_AlphaNoImagesSelected"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, m_sApplicationTitle)

                            ' PerformStep does not move Value past Maximum. With Maximum 1, the
                            ' second step taken on Yes leaves the bar where the first one put it.
                            UploadProgressBar.Maximum = 1

                            ' The UI thread is blocked during the whole upload. Refresh is what
                            ' repaints the bar and labels, and the half-second sleep holds each
                            ' state long enough to be seen.
                            UploadProgressBar.PerformStep()
                            Me.Refresh()
                            Thread.Sleep(500)

                            If eNoImagesResult = MsgBoxResult.Yes Then

                                UploadProgressBar.PerformStep()
                                Me.Refresh()
                                Thread.Sleep(500)

                                ' DefaultAlpha comes from the project resources, so this path
                                ' reads no file named in m_AlphaSlideShowConfiguration.
                                m_STPadLib.DisplaySetStandbyImage(My.Resources.DefaultAlpha)

                            Else

                                ' No passes Nothing rather than skipping the call.
                                m_STPadLib.DisplaySetStandbyImage(Nothing)

                            End If

                            ' Release and label reset happen here because Continue For skips the
                            ' shared release at the end of the iteration.
                            DeviceRelease()

                            ' The four labels go back to the same resource texts used at the end
                            ' of each iteration and in the Finally block. The form's idle state is
                            ' therefore identical on every path out of a device.
                            TypeLabel.Text = g_LocRM.GetString("STAT_TypeEmpty")
                            FirmwareLabel.Text = g_LocRM.GetString("STAT_FirmwareEmpty")
                            SerialNumberLabel.Text = g_LocRM.GetString("STAT_SerialNumberEmpty")
                            ConnectionLabel.Text = g_LocRM.GetString("STAT_ConnectionEmpty")

                            ' Value returns to 0 so the next device starts from an empty bar.
                            ' Every path that steps the bar sets its own Maximum first, so no
                            ' range carries over from this pad.
                            UploadProgressBar.Value = 0
                            Me.Refresh()

                            sErrorDescription = "3"

                            Continue For

                        End If

                        ' Checkpoint 4 covers the empty configuration call and the whole
                        ' reservation loop.
                        sErrorDescription = "4"

                        sImageIDs = String.Empty

                        sImageDurations = String.Empty

                        ' Empty ID and duration lists are applied before any store is reserved.
                        ' The real lists are built during the upload and applied at the end of
                        ' this case.
                        m_STPadLib.DisplayConfigSlideShowEx(sImageIDs, sImageDurations)

                        ' After this loop every Alpha table entry holds one of three things. It is
                        ' a store value for a reserved picture, -1 for a failed reservation, or
                        ' the -1 from the reset for a position with no file or one after the first
                        ' selected end picture.
                        For nImagesCountIndex = 0 To AlphaSlideShowImagePanel.Controls.Count - 1

                            ' This is the same selection test as in the scan, so the number of
                            ' attempts equals the number of selected pictures up to and including
                            ' the first selected end picture. Example: files at positions 0, 1, 2
                            ' and 3, with position 1 marked as end, give two attempts, at
                            ' positions 0 and 1.
                            If m_AlphaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName <> String.Empty Then

                                ' Target -1 asks the pad for a free image store, and the returned
                                ' value is used as that store's ID from here on. A return of 1 is
                                ' treated as a failed reservation. It is counted and recorded as
                                ' -1, so the upload loop below leaves that picture out.
                                lSetImageStore = m_STPadLib.DisplaySetTarget(DisplayTarget.NewStandardStore)
                                If lSetImageStore = 1 Then
                                    lSetImageStore = -1
                                    nImagesStoreErrorCount += 1
                                End If

                                lSetImageStoreAlpha(nImagesCountIndex) = lSetImageStore

                                nImagesStoreErrors += 1
                                ' Reservation stops at the first picture marked to show at the
                                ' end. Panel positions after it keep -1, so they are neither
                                ' uploaded nor listed.
                                If m_AlphaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eImageShowType = MainModule.imageShowType.IST_ShowAtEnd Then
                                    Exit For
                                End If

                            End If

                        Next

                        ' Checkpoint 5 covers the count, the memory warning and the upload loop up
                        ' to the first file write.
                        sErrorDescription = "5"

                        ' The progress maximum is the number of stores actually reserved. Example:
                        ' 5 reservation attempts with 2 failures gives Maximum 3. The memory
                        ' message below then gets 3 as its first format argument and 5 as its
                        ' second.
                        nSelectedImageCount = nImagesStoreErrors - nImagesStoreErrorCount
                        ' If every reservation failed, Maximum becomes 0. The upload loop then
                        ' writes nothing, and the configuration call at the end of this case
                        ' receives an empty ID list.
                        UploadProgressBar.Maximum = nSelectedImageCount

                        ' The warning is shown once per pad, only when at least one reservation
                        ' failed, and before anything is written. Its two figures therefore
                        ' describe the upload that is about to run.
                        If nImagesStoreErrorCount > 0 Then

                            MsgBox(String.Format(g_LocRM.GetString("STR_MemorySettingsInTheSTPadStores_ini"), (nImagesStoreErrors - nImagesStoreErrorCount).ToString, nImagesStoreErrors.ToString), MsgBoxStyle.Exclamation, m_sApplicationTitle)

                        End If

                        ' Reservation stopped at the first selected end picture, and every later
                        ' position still holds -1. So every position this loop can upload lies at
                        ' or before that picture.
                        For nImagesCountIndex = 0 To AlphaSlideShowImagePanel.Controls.Count - 1

                            ' Uploads, in panel order, only the pictures that have a file and a
                            ' reserved store. The ID and duration lists follow this order.
                            If m_AlphaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName <> String.Empty And lSetImageStoreAlpha(nImagesCountIndex) <> -1 Then

                                ' The step, repaint and pause come before the picture is written,
                                ' so the bar already counts the picture being uploaded.
                                UploadProgressBar.PerformStep()

                                Me.Refresh()

                                Thread.Sleep(500)

                                ' The file is drawn into the reserved store at its configured
                                ' m_nX, m_nY position.
                                m_STPadLib.DisplaySetTarget(CType(lSetImageStoreAlpha(nImagesCountIndex), DisplayTarget))

                                m_STPadLib.DisplaySetImageFromFile(m_AlphaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_nX, m_AlphaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_nY, m_AlphaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName)

                                ' Checkpoint 6 is set after the first file has been written and is
                                ' never set back to 5. It stays in force for the foreground copy,
                                ' the list building and every later picture of this pad until
                                ' checkpoint 7.
                                sErrorDescription = "6"

                                ' The target is switched back to the foreground buffer before the
                                ' stored picture is copied in. Otherwise the next drawing would
                                ' still go into the store.
                                m_STPadLib.DisplaySetTarget(DisplayTarget.ForegroundBuffer)
                                m_STPadLib.DisplaySetImageFromStore(CType(lSetImageStoreAlpha(nImagesCountIndex), DisplayTarget))

                                ' Alpha lists every store ID unchanged whatever the show type,
                                ' joined by ";" in upload order, e.g. stores 2, 3 and 4 give
                                ' "2;3;4".
                                If sImageIDs = String.Empty Then
                                    Select Case m_AlphaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eImageShowType
                                        Case MainModule.imageShowType.IST_ShowAtBegin
                                            sImageIDs = CStr(lSetImageStoreAlpha(nImagesCountIndex))
                                        Case MainModule.imageShowType.IST_ShowAtRunning
                                            sImageIDs = CStr(lSetImageStoreAlpha(nImagesCountIndex))
                                        Case MainModule.imageShowType.IST_ShowAtEnd
                                            sImageIDs = CStr(lSetImageStoreAlpha(nImagesCountIndex))
                                    End Select
                                Else
                                    sImageIDs &= ";"
                                    Select Case m_AlphaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eImageShowType
                                        Case MainModule.imageShowType.IST_ShowAtBegin
                                            sImageIDs &= CStr(lSetImageStoreAlpha(nImagesCountIndex))
                                        Case MainModule.imageShowType.IST_ShowAtRunning
                                            sImageIDs &= CStr(lSetImageStoreAlpha(nImagesCountIndex))
                                        Case MainModule.imageShowType.IST_ShowAtEnd
                                            sImageIDs &= CStr(lSetImageStoreAlpha(nImagesCountIndex))
                                    End Select
                                End If
                                ' The handling of the position after an end picture sits inside
                                ' both duration branches: the one for the first entry and the one
                                ' that appends. It therefore runs whether or not the end picture
                                ' is the first one listed.
                                If sImageDurations = String.Empty Then
                                    Select Case m_AlphaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eImageShowType
                                        Case MainModule.imageShowType.IST_ShowAtBegin
                                            If m_AlphaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eUseIndividualDuration = CheckState.Checked Then
                                                sImageDurations = CStr(m_AlphaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_lIndividualDuration)
                                            Else
                                                sImageDurations = CStr(m_AlphaSlideShowConfiguration.m_lDuration)
                                            End If

                                        Case MainModule.imageShowType.IST_ShowAtRunning
                                            If m_AlphaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eUseIndividualDuration = CheckState.Checked Then
                                                sImageDurations = CStr(m_AlphaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_lIndividualDuration)
                                            Else
                                                sImageDurations = CStr(m_AlphaSlideShowConfiguration.m_lDuration)
                                            End If

                                        Case MainModule.imageShowType.IST_ShowAtEnd
                                            If m_AlphaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eUseIndividualDuration = CheckState.Checked Then
                                                sImageDurations = CStr(m_AlphaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_lIndividualDuration)
                                            Else
                                                sImageDurations = CStr(m_AlphaSlideShowConfiguration.m_lDuration)
                                            End If

                                            ' After an end picture, the panel position that
                                            ' follows is handled here and the loop index is moved
                                            ' past it, so the For loop does not visit it again.
                                            ' That position is uploaded only if it has a file and
                                            ' a reserved store. Its ID and duration are never
                                            ' added to the lists.
                                            If nImagesCountIndex < AlphaSlideShowImagePanel.Controls.Count - 1 Then

                                                ' The bound check keeps the advanced index at most
                                                ' Count - 1, so the configuration entry and table
                                                ' entry read next always exist. When the end picture
                                                ' is in the last panel position, the index is left
                                                ' alone and the For loop simply ends.
                                                nImagesCountIndex += 1

                                                If m_AlphaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName <> String.Empty And lSetImageStoreAlpha(nImagesCountIndex) <> -1 Then

                                                    UploadProgressBar.PerformStep()

                                                    Me.Refresh()

                                                    Thread.Sleep(500)

                                                    m_STPadLib.DisplaySetTarget(CType(lSetImageStoreAlpha(nImagesCountIndex), DisplayTarget))

                                                    m_STPadLib.DisplaySetImageFromFile(m_AlphaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_nX, m_AlphaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_nY, m_AlphaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName)

                                                    m_STPadLib.DisplaySetTarget(DisplayTarget.ForegroundBuffer)
                                                    m_STPadLib.DisplaySetImageFromStore(CType(lSetImageStoreAlpha(nImagesCountIndex), DisplayTarget))

                                                End If

                                            End If
                                    End Select
                                Else
                                    sImageDurations &= ";"
                                    Select Case m_AlphaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eImageShowType
                                        Case MainModule.imageShowType.IST_ShowAtBegin
                                            If m_AlphaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eUseIndividualDuration = CheckState.Checked Then
                                                sImageDurations &= CStr(m_AlphaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_lIndividualDuration)
                                            Else
                                                sImageDurations &= CStr(m_AlphaSlideShowConfiguration.m_lDuration)
                                            End If
                                        Case MainModule.imageShowType.IST_ShowAtRunning
                                            If m_AlphaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eUseIndividualDuration = CheckState.Checked Then
                                                sImageDurations &= CStr(m_AlphaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_lIndividualDuration)
                                            Else
                                                sImageDurations &= CStr(m_AlphaSlideShowConfiguration.m_lDuration)
                                            End If
                                        Case MainModule.imageShowType.IST_ShowAtEnd
                                            If m_AlphaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eUseIndividualDuration = CheckState.Checked Then
                                                sImageDurations &= CStr(m_AlphaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_lIndividualDuration)
                                            Else
                                                sImageDurations &= CStr(m_AlphaSlideShowConfiguration.m_lDuration)
                                            End If

                                            If nImagesCountIndex < AlphaSlideShowImagePanel.Controls.Count - 1 Then

                                                nImagesCountIndex += 1

                                                If m_AlphaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName <> String.Empty And lSetImageStoreAlpha(nImagesCountIndex) <> -1 Then

                                                    UploadProgressBar.PerformStep()

                                                    Me.Refresh()

                                                    Thread.Sleep(500)

                                                    m_STPadLib.DisplaySetTarget(CType(lSetImageStoreAlpha(nImagesCountIndex), DisplayTarget))

                                                    m_STPadLib.DisplaySetImageFromFile(m_AlphaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_nX, m_AlphaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_nY, m_AlphaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName)

                                                    m_STPadLib.DisplaySetTarget(DisplayTarget.ForegroundBuffer)
                                                    m_STPadLib.DisplaySetImageFromStore(CType(lSetImageStoreAlpha(nImagesCountIndex), DisplayTarget))

                                                End If

                                            End If

                                    End Select
                                End If

                            End If

                        Next

                        ' Checkpoint 7 covers only Alpha's final configuration call.
                        sErrorDescription = "7"

                        ' Alpha pads get the ID list with the one shared m_lDuration through
                        ' DisplayConfigSlideShow.
                        m_STPadLib.DisplayConfigSlideShow(sImageIDs, m_AlphaSlideShowConfiguration.m_lDuration)

                    Case padFactoryType.PFT_OmegaUSB, padFactoryType.PFT_OmegaVCOM

                        ' Omega follows Alpha's step order with checkpoints 8 to 15. Number 11 is
                        ' added for a pad that is skipped at the Omega1 prompt.
                        sErrorDescription = "8"
                        For nImagesCountIndex = 0 To OmegaSlideShowImagePanel.Controls.Count - 1

                            If m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName <> String.Empty Then

                                bImageFound = True

                            End If
                        Next

                        sErrorDescription = "9"
                        If bImageFound = False Then

                            ' This prompt comes before the Omega1 check. An Omega1 pad with
                            ' nothing selected leaves through Continue For and is never asked
                            ' about advanced settings.
                            Dim eNoImagesResult As MsgBoxResult = MsgBox(g_LocRM.GetString("STR_OmegaNoImagesSelected"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, m_sApplicationTitle)

                            UploadProgressBar.Maximum = 1

                            UploadProgressBar.PerformStep()
                            Me.Refresh()
                            Thread.Sleep(500)

                            If eNoImagesResult = MsgBoxResult.Yes Then

                                UploadProgressBar.PerformStep()
                                Me.Refresh()
                                Thread.Sleep(500)

                                ' Yes installs the bundled Omega picture. With either answer, this
                                ' iteration makes no DisplayConfigSlideShow or
                                ' DisplayConfigSlideShowEx call for the pad.
                                m_STPadLib.DisplaySetStandbyImage(My.Resources.DefaultOmega)

                            Else

                                m_STPadLib.DisplaySetStandbyImage(Nothing)

                            End If

                            DeviceRelease()

                            TypeLabel.Text = g_LocRM.GetString("STAT_TypeEmpty")
                            FirmwareLabel.Text = g_LocRM.GetString("STAT_FirmwareEmpty")
                            SerialNumberLabel.Text = g_LocRM.GetString("STAT_SerialNumberEmpty")
                            ConnectionLabel.Text = g_LocRM.GetString("STAT_ConnectionEmpty")

                            UploadProgressBar.Value = 0
                            Me.Refresh()

                            sErrorDescription = "10"

                            Continue For

                        End If

                        ' Omega1 pads receive only plain IDs and one shared duration, as the call
                        ' at the end of this case shows. Begin and end pictures, and individual
                        ' durations on running pictures, therefore have no effect there. The user
                        ' is asked before such a slideshow is uploaded anyway.
                        If ePadType = MainModule.padOmegaType.POT_Omega1 Then

                            ' The scan looks at every selected picture, including those after the
                            ' first end picture that reservation will never reach. A begin picture
                            ' placed after the end picture therefore still triggers the prompt.
                            For nImagesCountIndex = 0 To OmegaSlideShowImagePanel.Controls.Count - 1

                                If m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName <> String.Empty Then

                                    Select Case m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eImageShowType
                                        Case MainModule.imageShowType.IST_ShowAtBegin
                                            ' Nothing in this method sets the flag back to False
                                            ' or changes m_OmegaSlideShowConfiguration. Every
                                            ' Omega1 pad in one call therefore gets the same
                                            ' result from this scan and is prompted alike.
                                            bUseIgnoreAdvancedSettings = True
                                        Case MainModule.imageShowType.IST_ShowAtRunning
                                            ' A running picture with its box unchecked uses
                                            ' m_lDuration, which the Omega1 call passes anyway.
                                            ' Only a checked box sets the flag.
                                            If m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eUseIndividualDuration = CheckState.Checked Then
                                                bUseIgnoreAdvancedSettings = True
                                            End If
                                        Case MainModule.imageShowType.IST_ShowAtEnd
                                            bUseIgnoreAdvancedSettings = True
                                    End Select

                                End If

                            Next

                            If bUseIgnoreAdvancedSettings Then

                                ' Yes falls through to the upload. Any other answer skips this
                                ' pad: it is released, its labels are cleared, and the loop goes
                                ' on to the next device.
                                Select Case MsgBox(String.Format(g_LocRM.GetString("STR_IgnoreAdvancedSettingsPlaySlideshowAnyway"), sSerialNumber), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, m_sApplicationTitle)
                                    ' Yes leaves this Select empty, and execution continues with
                                    ' checkpoint 12 and the upload.
                                    Case MsgBoxResult.Yes
                                    Case Else

                                        DeviceRelease()

                                        TypeLabel.Text = g_LocRM.GetString("STAT_TypeEmpty")
                                        FirmwareLabel.Text = g_LocRM.GetString("STAT_FirmwareEmpty")
                                        SerialNumberLabel.Text = g_LocRM.GetString("STAT_SerialNumberEmpty")
                                        ConnectionLabel.Text = g_LocRM.GetString("STAT_ConnectionEmpty")

                                        UploadProgressBar.Value = 0
                                        Me.Refresh()

                                        sErrorDescription = "11"

                                        Continue For
                                End Select

                            End If

                        End If

                        ' From here on, Omega1 and the other Omega pads share reservation and
                        ' upload. They differ only in how begin and end pictures are written into
                        ' sImageIDs and in which configuration call ends the case.
                        sErrorDescription = "12"

                        sImageIDs = String.Empty

                        sImageDurations = String.Empty

                        ' The empty lists go to the pad through DisplayConfigSlideShowEx for every
                        ' Omega type. That includes Omega1, whose final configuration uses
                        ' DisplayConfigSlideShow instead.
                        m_STPadLib.DisplayConfigSlideShowEx(sImageIDs, sImageDurations)

                        ' Every Omega type, Omega1 included, stops reserving at the first selected
                        ' end picture, even though the Omega1 ID list does not mark end pictures.
                        For nImagesCountIndex = 0 To OmegaSlideShowImagePanel.Controls.Count - 1

                            If m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName <> String.Empty Then

                                ' Same reservation rule as for Alpha: a return of 1 counts as
                                ' failed and is stored as -1.
                                lSetImageStore = m_STPadLib.DisplaySetTarget(DisplayTarget.NewStandardStore)
                                If lSetImageStore = 1 Then
                                    lSetImageStore = -1
                                    nImagesStoreErrorCount += 1
                                End If

                                lSetImageStoreOmega(nImagesCountIndex) = lSetImageStore

                                nImagesStoreErrors += 1
                                ' As for Alpha, pictures after the first end picture are never
                                ' reserved.
                                If m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eImageShowType = MainModule.imageShowType.IST_ShowAtEnd Then
                                    Exit For
                                End If

                            End If

                        Next

                        sErrorDescription = "13"

                        nSelectedImageCount = nImagesStoreErrors - nImagesStoreErrorCount
                        UploadProgressBar.Maximum = nSelectedImageCount

                        If nImagesStoreErrorCount > 0 Then

                            MsgBox(String.Format(g_LocRM.GetString("STR_MemorySettingsInTheSTPadStores_ini"), (nImagesStoreErrors - nImagesStoreErrorCount).ToString, nImagesStoreErrors.ToString), MsgBoxStyle.Exclamation, m_sApplicationTitle)

                        End If

                        ' The upload steps are the same for every Omega type. ePadType is read
                        ' inside this loop only to choose how begin and end pictures enter
                        ' sImageIDs.
                        For nImagesCountIndex = 0 To OmegaSlideShowImagePanel.Controls.Count - 1

                            If m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName <> String.Empty And lSetImageStoreOmega(nImagesCountIndex) <> -1 Then

                                UploadProgressBar.PerformStep()

                                Me.Refresh()

                                Thread.Sleep(500)

                                m_STPadLib.DisplaySetTarget(CType(lSetImageStoreOmega(nImagesCountIndex), DisplayTarget))

                                m_STPadLib.DisplaySetImageFromFile(m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_nX, m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_nY, m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName)

                                sErrorDescription = "14"

                                m_STPadLib.DisplaySetTarget(DisplayTarget.ForegroundBuffer)
                                m_STPadLib.DisplaySetImageFromStore(CType(lSetImageStoreOmega(nImagesCountIndex), DisplayTarget))

                                ' For Omega2 pads the show type is carried in the ID list itself.
                                ' A begin picture is listed with its store ID negated. A running
                                ' picture is listed as it is. An end picture is followed by an
                                ' extra "0" entry. Omega1 pads get every ID unchanged. Example for
                                ' Omega2 with stores 3 (begin), 4 (running) and 5 (end): the list
                                ' becomes "-3;4;5;0".
                                If sImageIDs = String.Empty Then
                                    Select Case m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eImageShowType
                                        Case MainModule.imageShowType.IST_ShowAtBegin
                                            ' An Omega1 pad reaches this branch only after the
                                            ' user answered Yes at the advanced-settings prompt,
                                            ' since any begin picture sets the flag. Its begin
                                            ' pictures are then listed as plain IDs.
                                            If ePadType = MainModule.padOmegaType.POT_Omega1 Then
                                                sImageIDs = CStr(lSetImageStoreOmega(nImagesCountIndex))
                                            Else
                                                sImageIDs = CStr(-(lSetImageStoreOmega(nImagesCountIndex)))
                                            End If
                                        Case MainModule.imageShowType.IST_ShowAtRunning
                                            sImageIDs = CStr(lSetImageStoreOmega(nImagesCountIndex))
                                        Case MainModule.imageShowType.IST_ShowAtEnd
                                            If ePadType = MainModule.padOmegaType.POT_Omega1 Then
                                                sImageIDs = CStr(lSetImageStoreOmega(nImagesCountIndex))
                                            Else
                                                sImageIDs = CStr(lSetImageStoreOmega(nImagesCountIndex))
                                                sImageIDs &= ";"
                                                sImageIDs &= CStr(0)
                                            End If
                                    End Select
                                Else
                                    sImageIDs &= ";"
                                    Select Case m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eImageShowType
                                        Case MainModule.imageShowType.IST_ShowAtBegin
                                            If ePadType = MainModule.padOmegaType.POT_Omega1 Then
                                                sImageIDs &= CStr(lSetImageStoreOmega(nImagesCountIndex))
                                            Else
                                                sImageIDs &= CStr(-(lSetImageStoreOmega(nImagesCountIndex)))
                                            End If
                                        Case MainModule.imageShowType.IST_ShowAtRunning
                                            sImageIDs &= CStr(lSetImageStoreOmega(nImagesCountIndex))
                                        Case MainModule.imageShowType.IST_ShowAtEnd
                                            If ePadType = MainModule.padOmegaType.POT_Omega1 Then
                                                sImageIDs &= CStr(lSetImageStoreOmega(nImagesCountIndex))
                                            Else
                                                sImageIDs &= CStr(lSetImageStoreOmega(nImagesCountIndex))
                                                sImageIDs &= ";"
                                                sImageIDs &= CStr(0)
                                            End If
                                    End Select
                                End If
                                ' Durations run parallel to the pictures. Each picture gets its
                                ' own m_lIndividualDuration when its box is checked, and the
                                ' shared m_lDuration otherwise. The ID list has one entry more
                                ' than this list whenever an end picture is present. Example: with
                                ' m_lDuration 2000 and an individual 5000 on the end picture,
                                ' "-3;4;5;0" is paired with "2000;2000;5000".
                                If sImageDurations = String.Empty Then
                                    Select Case m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eImageShowType
                                        Case MainModule.imageShowType.IST_ShowAtBegin
                                            If m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eUseIndividualDuration = CheckState.Checked Then
                                                sImageDurations = CStr(m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_lIndividualDuration)
                                            Else
                                                sImageDurations = CStr(m_OmegaSlideShowConfiguration.m_lDuration)
                                            End If
                                        Case MainModule.imageShowType.IST_ShowAtRunning
                                            If m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eUseIndividualDuration = CheckState.Checked Then
                                                sImageDurations = CStr(m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_lIndividualDuration)
                                            Else
                                                sImageDurations = CStr(m_OmegaSlideShowConfiguration.m_lDuration)
                                            End If
                                        Case MainModule.imageShowType.IST_ShowAtEnd
                                            If m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eUseIndividualDuration = CheckState.Checked Then
                                                sImageDurations = CStr(m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_lIndividualDuration)
                                            Else
                                                sImageDurations = CStr(m_OmegaSlideShowConfiguration.m_lDuration)
                                            End If

                                            ' Same handling of the position after an end picture
                                            ' as for Alpha: the index moves past it and its ID and
                                            ' duration are not listed.
                                            If nImagesCountIndex < OmegaSlideShowImagePanel.Controls.Count - 1 Then

                                                nImagesCountIndex += 1

                                                If m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName <> String.Empty And lSetImageStoreOmega(nImagesCountIndex) <> -1 Then

                                                    UploadProgressBar.PerformStep()

                                                    Me.Refresh()

                                                    Thread.Sleep(500)

                                                    m_STPadLib.DisplaySetTarget(CType(lSetImageStoreOmega(nImagesCountIndex), DisplayTarget))

                                                    m_STPadLib.DisplaySetImageFromFile(m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_nX, m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_nY, m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName)

                                                    m_STPadLib.DisplaySetTarget(DisplayTarget.ForegroundBuffer)
                                                    m_STPadLib.DisplaySetImageFromStore(CType(lSetImageStoreOmega(nImagesCountIndex), DisplayTarget))

                                                End If

                                            End If
                                    End Select
                                Else
                                    sImageDurations &= ";"
                                    Select Case m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eImageShowType
                                        Case MainModule.imageShowType.IST_ShowAtBegin
                                            If m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eUseIndividualDuration = CheckState.Checked Then
                                                sImageDurations &= CStr(m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_lIndividualDuration)
                                            Else
                                                sImageDurations &= CStr(m_OmegaSlideShowConfiguration.m_lDuration)
                                            End If
                                        Case MainModule.imageShowType.IST_ShowAtRunning
                                            If m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eUseIndividualDuration = CheckState.Checked Then
                                                sImageDurations &= CStr(m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_lIndividualDuration)
                                            Else
                                                sImageDurations &= CStr(m_OmegaSlideShowConfiguration.m_lDuration)
                                            End If
                                        Case MainModule.imageShowType.IST_ShowAtEnd
                                            If m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eUseIndividualDuration = CheckState.Checked Then
                                                sImageDurations &= CStr(m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_lIndividualDuration)
                                            Else
                                                sImageDurations &= CStr(m_OmegaSlideShowConfiguration.m_lDuration)
                                            End If

                                            If nImagesCountIndex < OmegaSlideShowImagePanel.Controls.Count - 1 Then

                                                nImagesCountIndex += 1

                                                If m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName <> String.Empty And lSetImageStoreOmega(nImagesCountIndex) <> -1 Then

                                                    UploadProgressBar.PerformStep()

                                                    Me.Refresh()

                                                    Thread.Sleep(500)

                                                    m_STPadLib.DisplaySetTarget(CType(lSetImageStoreOmega(nImagesCountIndex), DisplayTarget))

                                                    m_STPadLib.DisplaySetImageFromFile(m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_nX, m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_nY, m_OmegaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName)

                                                    m_STPadLib.DisplaySetTarget(DisplayTarget.ForegroundBuffer)
                                                    m_STPadLib.DisplaySetImageFromStore(CType(lSetImageStoreOmega(nImagesCountIndex), DisplayTarget))

                                                End If

                                            End If
                                    End Select
                                End If

                            End If

                        Next

                        ' Checkpoint 15 covers only the final configuration call, whichever of the
                        ' two the pad type selects.
                        sErrorDescription = "15"

                        ' Omega1 pads get only the ID list and the single shared m_lDuration. All
                        ' other Omega pads get the encoded ID list together with the per-picture
                        ' durations.
                        If ePadType = MainModule.padOmegaType.POT_Omega1 Then
                            m_STPadLib.DisplayConfigSlideShow(sImageIDs, m_OmegaSlideShowConfiguration.m_lDuration)
                        Else
                            m_STPadLib.DisplayConfigSlideShowEx(sImageIDs, sImageDurations)
                        End If


                    Case padFactoryType.PFT_GammaUSB, padFactoryType.PFT_GammaVCOM

                        ' Gamma follows Alpha's scan, prompt, reservation and upload step for
                        ' step, using its own panel, configuration, table and DefaultGamma
                        ' picture. Its checkpoints 16 to 22 run in the same order as Alpha's 1 to
                        ' 7.
                        sErrorDescription = "16"
                        For nImagesCountIndex = 0 To GammaSlideShowImagePanel.Controls.Count - 1

                            If m_GammaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName <> String.Empty Then

                                bImageFound = True

                            End If
                        Next

                        sErrorDescription = "17"
                        If bImageFound = False Then

                            Dim eNoImagesResult As MsgBoxResult = MsgBox(g_LocRM.GetString("STR_GammaNoImagesSelected"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, m_sApplicationTitle)

                            UploadProgressBar.Maximum = 1

                            UploadProgressBar.PerformStep()
                            Me.Refresh()
                            Thread.Sleep(500)

                            If eNoImagesResult = MsgBoxResult.Yes Then

                                UploadProgressBar.PerformStep()
                                Me.Refresh()
                                Thread.Sleep(500)

                                m_STPadLib.DisplaySetStandbyImage(My.Resources.DefaultGamma)

                            Else

                                m_STPadLib.DisplaySetStandbyImage(Nothing)

                            End If

                            DeviceRelease()

                            TypeLabel.Text = g_LocRM.GetString("STAT_TypeEmpty")
                            FirmwareLabel.Text = g_LocRM.GetString("STAT_FirmwareEmpty")
                            SerialNumberLabel.Text = g_LocRM.GetString("STAT_SerialNumberEmpty")
                            ConnectionLabel.Text = g_LocRM.GetString("STAT_ConnectionEmpty")

                            UploadProgressBar.Value = 0
                            Me.Refresh()

                            sErrorDescription = "18"

                            Continue For

                        End If

                        sErrorDescription = "19"

                        sImageIDs = String.Empty

                        sImageDurations = String.Empty

                        ' Gamma has no subtype check, so both this empty configuration and the
                        ' final one after the upload go through DisplayConfigSlideShowEx. A pad
                        ' with no selected picture never reaches this call, because the prompt
                        ' path above ends with Continue For.
                        m_STPadLib.DisplayConfigSlideShowEx(sImageIDs, sImageDurations)

                        For nImagesCountIndex = 0 To GammaSlideShowImagePanel.Controls.Count - 1

                            If m_GammaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName <> String.Empty Then

                                ' Same reservation rule: a return of 1 counts as failed and is
                                ' stored as -1.
                                lSetImageStore = m_STPadLib.DisplaySetTarget(DisplayTarget.NewStandardStore)
                                If lSetImageStore = 1 Then
                                    lSetImageStore = -1
                                    nImagesStoreErrorCount += 1
                                End If

                                lSetImageStoreGamma(nImagesCountIndex) = lSetImageStore

                                nImagesStoreErrors += 1
                                ' Reservation stops at the first end picture. Later positions keep
                                ' -1.
                                If m_GammaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eImageShowType = MainModule.imageShowType.IST_ShowAtEnd Then
                                    Exit For
                                End If

                            End If

                        Next

                        sErrorDescription = "20"

                        nSelectedImageCount = nImagesStoreErrors - nImagesStoreErrorCount
                        UploadProgressBar.Maximum = nSelectedImageCount

                        If nImagesStoreErrorCount > 0 Then

                            MsgBox(String.Format(g_LocRM.GetString("STR_MemorySettingsInTheSTPadStores_ini"), (nImagesStoreErrors - nImagesStoreErrorCount).ToString, nImagesStoreErrors.ToString), MsgBoxStyle.Exclamation, m_sApplicationTitle)

                        End If

                        ' Worked example for Gamma. Files at position 0 (begin, shared duration),
                        ' position 1 (running, individual 4000) and position 2 (end, shared
                        ' duration), with m_lDuration 3000, reserve stores 2, 3 and 4. They give
                        ' the IDs "-2;3;4;0" and the durations "3000;4000;3000".
                        For nImagesCountIndex = 0 To GammaSlideShowImagePanel.Controls.Count - 1

                            If m_GammaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName <> String.Empty And lSetImageStoreGamma(nImagesCountIndex) <> -1 Then

                                UploadProgressBar.PerformStep()

                                Me.Refresh()

                                Thread.Sleep(500)

                                m_STPadLib.DisplaySetTarget(CType(lSetImageStoreGamma(nImagesCountIndex), DisplayTarget))

                                m_STPadLib.DisplaySetImageFromFile(m_GammaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_nX, m_GammaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_nY, m_GammaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName)

                                sErrorDescription = "21"

                                m_STPadLib.DisplaySetTarget(DisplayTarget.ForegroundBuffer)
                                m_STPadLib.DisplaySetImageFromStore(CType(lSetImageStoreGamma(nImagesCountIndex), DisplayTarget))

                                ' Gamma pads always use the encoding described for Omega2: a
                                ' negated ID for a begin picture, and a trailing "0" after an end
                                ' picture.
                                If sImageIDs = String.Empty Then
                                    Select Case m_GammaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eImageShowType
                                        Case MainModule.imageShowType.IST_ShowAtBegin
                                            sImageIDs = CStr(-(lSetImageStoreGamma(nImagesCountIndex)))
                                        Case MainModule.imageShowType.IST_ShowAtRunning
                                            sImageIDs = CStr(lSetImageStoreGamma(nImagesCountIndex))
                                        Case MainModule.imageShowType.IST_ShowAtEnd
                                            sImageIDs = CStr(lSetImageStoreGamma(nImagesCountIndex))
                                            sImageIDs &= ";"
                                            sImageIDs &= CStr(0)
                                    End Select
                                Else
                                    sImageIDs &= ";"
                                    Select Case m_GammaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eImageShowType
                                        Case MainModule.imageShowType.IST_ShowAtBegin
                                            sImageIDs &= CStr(-(lSetImageStoreGamma(nImagesCountIndex)))
                                        Case MainModule.imageShowType.IST_ShowAtRunning
                                            sImageIDs &= CStr(lSetImageStoreGamma(nImagesCountIndex))
                                        Case MainModule.imageShowType.IST_ShowAtEnd
                                            sImageIDs &= CStr(lSetImageStoreGamma(nImagesCountIndex))
                                            sImageIDs &= ";"
                                            sImageIDs &= CStr(0)
                                    End Select
                                End If
                                If sImageDurations = String.Empty Then
                                    Select Case m_GammaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eImageShowType
                                        Case MainModule.imageShowType.IST_ShowAtBegin
                                            If m_GammaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eUseIndividualDuration = CheckState.Checked Then
                                                sImageDurations = CStr(m_GammaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_lIndividualDuration)
                                            Else
                                                sImageDurations = CStr(m_GammaSlideShowConfiguration.m_lDuration)
                                            End If
                                        Case MainModule.imageShowType.IST_ShowAtRunning
                                            If m_GammaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eUseIndividualDuration = CheckState.Checked Then
                                                sImageDurations = CStr(m_GammaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_lIndividualDuration)
                                            Else
                                                sImageDurations = CStr(m_GammaSlideShowConfiguration.m_lDuration)
                                            End If
                                        Case MainModule.imageShowType.IST_ShowAtEnd
                                            If m_GammaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eUseIndividualDuration = CheckState.Checked Then
                                                sImageDurations = CStr(m_GammaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_lIndividualDuration)
                                            Else
                                                sImageDurations = CStr(m_GammaSlideShowConfiguration.m_lDuration)
                                            End If

                                            ' The position after an end picture is skipped by the
                                            ' For loop and never added to the lists.
                                            If nImagesCountIndex < GammaSlideShowImagePanel.Controls.Count - 1 Then

                                                nImagesCountIndex += 1

                                                If m_GammaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName <> String.Empty And lSetImageStoreGamma(nImagesCountIndex) <> -1 Then

                                                    UploadProgressBar.PerformStep()

                                                    Me.Refresh()

                                                    Thread.Sleep(500)

                                                    m_STPadLib.DisplaySetTarget(CType(lSetImageStoreGamma(nImagesCountIndex), DisplayTarget))

                                                    m_STPadLib.DisplaySetImageFromFile(m_GammaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_nX, m_GammaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_nY, m_GammaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName)

                                                    m_STPadLib.DisplaySetTarget(DisplayTarget.ForegroundBuffer)
                                                    m_STPadLib.DisplaySetImageFromStore(CType(lSetImageStoreGamma(nImagesCountIndex), DisplayTarget))

                                                End If

                                            End If
                                    End Select
                                Else
                                    sImageDurations &= ";"
                                    Select Case m_GammaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eImageShowType
                                        Case MainModule.imageShowType.IST_ShowAtBegin
                                            If m_GammaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eUseIndividualDuration = CheckState.Checked Then
                                                sImageDurations &= CStr(m_GammaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_lIndividualDuration)
                                            Else
                                                sImageDurations &= CStr(m_GammaSlideShowConfiguration.m_lDuration)
                                            End If
                                        Case MainModule.imageShowType.IST_ShowAtRunning
                                            If m_GammaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eUseIndividualDuration = CheckState.Checked Then
                                                sImageDurations &= CStr(m_GammaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_lIndividualDuration)
                                            Else
                                                sImageDurations &= CStr(m_GammaSlideShowConfiguration.m_lDuration)
                                            End If
                                        Case MainModule.imageShowType.IST_ShowAtEnd
                                            If m_GammaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eUseIndividualDuration = CheckState.Checked Then
                                                sImageDurations &= CStr(m_GammaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_lIndividualDuration)
                                            Else
                                                sImageDurations &= CStr(m_GammaSlideShowConfiguration.m_lDuration)
                                            End If

                                            If nImagesCountIndex < GammaSlideShowImagePanel.Controls.Count - 1 Then

                                                nImagesCountIndex += 1

                                                If m_GammaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName <> String.Empty And lSetImageStoreGamma(nImagesCountIndex) <> -1 Then

                                                    UploadProgressBar.PerformStep()

                                                    Me.Refresh()

                                                    Thread.Sleep(500)

                                                    m_STPadLib.DisplaySetTarget(CType(lSetImageStoreGamma(nImagesCountIndex), DisplayTarget))

                                                    m_STPadLib.DisplaySetImageFromFile(m_GammaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_nX, m_GammaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_nY, m_GammaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName)

                                                    m_STPadLib.DisplaySetTarget(DisplayTarget.ForegroundBuffer)
                                                    m_STPadLib.DisplaySetImageFromStore(CType(lSetImageStoreGamma(nImagesCountIndex), DisplayTarget))

                                                End If

                                            End If
                                    End Select
                                End If

                            End If

                        Next

                        sErrorDescription = "22"

                        ' Replaces the empty configuration applied before reservation with the
                        ' encoded IDs and per-picture durations.
                        m_STPadLib.DisplayConfigSlideShowEx(sImageIDs, sImageDurations)

                    Case padFactoryType.PFT_DeltaUSB, padFactoryType.PFT_DeltaVCOM

                        ' Delta's case matches Gamma's step for step, including the ID encoding
                        ' and the final DisplayConfigSlideShowEx call. It uses its own panel,
                        ' configuration, table and DefaultDelta picture, and checkpoints 23 to 29.
                        sErrorDescription = "23"
                        For nImagesCountIndex = 0 To DeltaSlideShowImagePanel.Controls.Count - 1

                            If m_DeltaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName <> String.Empty Then

                                bImageFound = True

                            End If
                        Next

                        sErrorDescription = "24"
                        If bImageFound = False Then

                            Dim eNoImagesResult As MsgBoxResult = MsgBox(g_LocRM.GetString("STR_DeltaNoImagesSelected"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, m_sApplicationTitle)

                            UploadProgressBar.Maximum = 1

                            UploadProgressBar.PerformStep()
                            Me.Refresh()
                            Thread.Sleep(500)

                            If eNoImagesResult = MsgBoxResult.Yes Then

                                UploadProgressBar.PerformStep()
                                Me.Refresh()
                                Thread.Sleep(500)

                                m_STPadLib.DisplaySetStandbyImage(My.Resources.DefaultDelta)

                            Else

                                m_STPadLib.DisplaySetStandbyImage(Nothing)

                            End If

                            DeviceRelease()

                            TypeLabel.Text = g_LocRM.GetString("STAT_TypeEmpty")
                            FirmwareLabel.Text = g_LocRM.GetString("STAT_FirmwareEmpty")
                            SerialNumberLabel.Text = g_LocRM.GetString("STAT_SerialNumberEmpty")
                            ConnectionLabel.Text = g_LocRM.GetString("STAT_ConnectionEmpty")

                            UploadProgressBar.Value = 0
                            Me.Refresh()

                            sErrorDescription = "25"

                            Continue For

                        End If

                        sErrorDescription = "26"

                        sImageIDs = String.Empty

                        sImageDurations = String.Empty

                        m_STPadLib.DisplayConfigSlideShowEx(sImageIDs, sImageDurations)

                        For nImagesCountIndex = 0 To DeltaSlideShowImagePanel.Controls.Count - 1

                            If m_DeltaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName <> String.Empty Then

                                ' Same reservation rule: a return of 1 counts as failed and is
                                ' stored as -1.
                                lSetImageStore = m_STPadLib.DisplaySetTarget(DisplayTarget.NewStandardStore)
                                If lSetImageStore = 1 Then
                                    lSetImageStore = -1
                                    nImagesStoreErrorCount += 1
                                End If

                                lSetImageStoreDelta(nImagesCountIndex) = lSetImageStore

                                nImagesStoreErrors += 1
                                ' Reservation stops at the first end picture. Later positions keep
                                ' -1.
                                If m_DeltaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eImageShowType = MainModule.imageShowType.IST_ShowAtEnd Then
                                    Exit For
                                End If

                            End If

                        Next

                        sErrorDescription = "27"

                        nSelectedImageCount = nImagesStoreErrors - nImagesStoreErrorCount
                        UploadProgressBar.Maximum = nSelectedImageCount

                        If nImagesStoreErrorCount > 0 Then

                            MsgBox(String.Format(g_LocRM.GetString("STR_MemorySettingsInTheSTPadStores_ini"), (nImagesStoreErrors - nImagesStoreErrorCount).ToString, nImagesStoreErrors.ToString), MsgBoxStyle.Exclamation, m_sApplicationTitle)

                        End If

                        ' Worked example for Delta. A single picture at position 4, shown at the
                        ' end, with store 2 and its box unchecked under m_lDuration 1500, gives
                        ' the IDs "2;0" and the durations "1500". If reservation failed for it
                        ' instead, both lists would stay empty.
                        For nImagesCountIndex = 0 To DeltaSlideShowImagePanel.Controls.Count - 1

                            If m_DeltaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName <> String.Empty And lSetImageStoreDelta(nImagesCountIndex) <> -1 Then

                                UploadProgressBar.PerformStep()

                                Me.Refresh()

                                Thread.Sleep(500)

                                m_STPadLib.DisplaySetTarget(CType(lSetImageStoreDelta(nImagesCountIndex), DisplayTarget))

                                m_STPadLib.DisplaySetImageFromFile(m_DeltaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_nX, m_DeltaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_nY, m_DeltaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName)

                                sErrorDescription = "28"

                                m_STPadLib.DisplaySetTarget(DisplayTarget.ForegroundBuffer)
                                m_STPadLib.DisplaySetImageFromStore(CType(lSetImageStoreDelta(nImagesCountIndex), DisplayTarget))

                                ' Delta pads use the same ID encoding as Gamma: a negated store ID
                                ' for a begin picture, the plain ID for a running picture, and "0"
                                ' appended after an end picture.
                                If sImageIDs = String.Empty Then
                                    Select Case m_DeltaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eImageShowType
                                        Case MainModule.imageShowType.IST_ShowAtBegin
                                            sImageIDs = CStr(-(lSetImageStoreDelta(nImagesCountIndex)))
                                        Case MainModule.imageShowType.IST_ShowAtRunning
                                            sImageIDs = CStr(lSetImageStoreDelta(nImagesCountIndex))
                                        Case MainModule.imageShowType.IST_ShowAtEnd
                                            sImageIDs = CStr(lSetImageStoreDelta(nImagesCountIndex))
                                            sImageIDs &= ";"
                                            sImageIDs &= CStr(0)
                                    End Select
                                Else
                                    sImageIDs &= ";"
                                    Select Case m_DeltaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eImageShowType
                                        Case MainModule.imageShowType.IST_ShowAtBegin
                                            sImageIDs &= CStr(-(lSetImageStoreDelta(nImagesCountIndex)))
                                        Case MainModule.imageShowType.IST_ShowAtRunning
                                            sImageIDs &= CStr(lSetImageStoreDelta(nImagesCountIndex))
                                        Case MainModule.imageShowType.IST_ShowAtEnd
                                            sImageIDs &= CStr(lSetImageStoreDelta(nImagesCountIndex))
                                            sImageIDs &= ";"
                                            sImageIDs &= CStr(0)
                                    End Select
                                End If
                                If sImageDurations = String.Empty Then
                                    Select Case m_DeltaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eImageShowType
                                        Case MainModule.imageShowType.IST_ShowAtBegin
                                            If m_DeltaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eUseIndividualDuration = CheckState.Checked Then
                                                sImageDurations = CStr(m_DeltaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_lIndividualDuration)
                                            Else
                                                sImageDurations = CStr(m_DeltaSlideShowConfiguration.m_lDuration)
                                            End If
                                        Case MainModule.imageShowType.IST_ShowAtRunning
                                            If m_DeltaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eUseIndividualDuration = CheckState.Checked Then
                                                sImageDurations = CStr(m_DeltaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_lIndividualDuration)
                                            Else
                                                sImageDurations = CStr(m_DeltaSlideShowConfiguration.m_lDuration)
                                            End If
                                        Case MainModule.imageShowType.IST_ShowAtEnd
                                            If m_DeltaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eUseIndividualDuration = CheckState.Checked Then
                                                sImageDurations = CStr(m_DeltaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_lIndividualDuration)
                                            Else
                                                sImageDurations = CStr(m_DeltaSlideShowConfiguration.m_lDuration)
                                            End If

                                            ' The position after an end picture is skipped by the
                                            ' For loop and never added to the lists.
                                            If nImagesCountIndex < DeltaSlideShowImagePanel.Controls.Count - 1 Then

                                                nImagesCountIndex += 1

                                                If m_DeltaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName <> String.Empty And lSetImageStoreDelta(nImagesCountIndex) <> -1 Then

                                                    UploadProgressBar.PerformStep()

                                                    Me.Refresh()

                                                    Thread.Sleep(500)

                                                    m_STPadLib.DisplaySetTarget(CType(lSetImageStoreDelta(nImagesCountIndex), DisplayTarget))

                                                    m_STPadLib.DisplaySetImageFromFile(m_DeltaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_nX, m_DeltaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_nY, m_DeltaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName)

                                                    m_STPadLib.DisplaySetTarget(DisplayTarget.ForegroundBuffer)
                                                    m_STPadLib.DisplaySetImageFromStore(CType(lSetImageStoreDelta(nImagesCountIndex), DisplayTarget))

                                                End If

                                            End If
                                    End Select
                                Else
                                    sImageDurations &= ";"
                                    Select Case m_DeltaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eImageShowType
                                        Case MainModule.imageShowType.IST_ShowAtBegin
                                            If m_DeltaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eUseIndividualDuration = CheckState.Checked Then
                                                sImageDurations &= CStr(m_DeltaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_lIndividualDuration)
                                            Else
                                                sImageDurations &= CStr(m_DeltaSlideShowConfiguration.m_lDuration)
                                            End If
                                        Case MainModule.imageShowType.IST_ShowAtRunning
                                            If m_DeltaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eUseIndividualDuration = CheckState.Checked Then
                                                sImageDurations &= CStr(m_DeltaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_lIndividualDuration)
                                            Else
                                                sImageDurations &= CStr(m_DeltaSlideShowConfiguration.m_lDuration)
                                            End If
                                        Case MainModule.imageShowType.IST_ShowAtEnd
                                            If m_DeltaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_eUseIndividualDuration = CheckState.Checked Then
                                                sImageDurations &= CStr(m_DeltaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_lIndividualDuration)
                                            Else
                                                sImageDurations &= CStr(m_DeltaSlideShowConfiguration.m_lDuration)
                                            End If

                                            If nImagesCountIndex < DeltaSlideShowImagePanel.Controls.Count - 1 Then

                                                nImagesCountIndex += 1

                                                If m_DeltaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName <> String.Empty And lSetImageStoreDelta(nImagesCountIndex) <> -1 Then

                                                    UploadProgressBar.PerformStep()

                                                    Me.Refresh()

                                                    Thread.Sleep(500)

                                                    m_STPadLib.DisplaySetTarget(CType(lSetImageStoreDelta(nImagesCountIndex), DisplayTarget))

                                                    m_STPadLib.DisplaySetImageFromFile(m_DeltaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_nX, m_DeltaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_nY, m_DeltaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName)

                                                    m_STPadLib.DisplaySetTarget(DisplayTarget.ForegroundBuffer)
                                                    m_STPadLib.DisplaySetImageFromStore(CType(lSetImageStoreDelta(nImagesCountIndex), DisplayTarget))

                                                End If

                                            End If
                                    End Select
                                End If

                            End If

                        Next

                        sErrorDescription = "29"

                        ' Replaces the empty configuration applied before reservation with the
                        ' encoded IDs and per-picture durations.
                        m_STPadLib.DisplayConfigSlideShowEx(sImageIDs, sImageDurations)

                    ' The store reset block has no Sigma case, so a Sigma pad arrives here with no
                    ' table touched and with nSelectedImageCount still 0 from the per-device
                    ' reset. The count below depends on that reset.
                    Case padFactoryType.PFT_SigmaUSB, padFactoryType.PFT_SigmaVCOM

                        ' Sigma's checkpoints run from 30 to 35. Number 32 marks a pad skipped at
                        ' the no-pictures prompt.
                        sErrorDescription = "30"
                        ' Sigma pads use no image stores. Selected pictures are counted for the
                        ' progress bar, and each one is then written with
                        ' DisplaySetStandbyImageFromFile in panel order. No ID or duration lists
                        ' are built.
                        For nImagesCountIndex = 0 To SigmaSlideShowImagePanel.Controls.Count - 1

                            If m_SigmaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName <> String.Empty Then

                                ' nSelectedImageCount is counted here only for Sigma. For the
                                ' other models it comes from the reservation counts.
                                nSelectedImageCount += 1
                                bImageFound = True

                            End If
                        Next

                        sErrorDescription = "31"
                        If bImageFound = False Then

                            Dim eNoImagesResult As MsgBoxResult = MsgBox(g_LocRM.GetString("STR_SigmaNoImagesSelected"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, m_sApplicationTitle)

                            UploadProgressBar.Maximum = 1

                            UploadProgressBar.PerformStep()
                            Me.Refresh()
                            Thread.Sleep(500)

                            If eNoImagesResult = MsgBoxResult.Yes Then

                                UploadProgressBar.PerformStep()
                                Me.Refresh()
                                Thread.Sleep(500)

                                m_STPadLib.DisplaySetStandbyImage(My.Resources.DefaultSigma)

                            Else

                                m_STPadLib.DisplaySetStandbyImage(Nothing)

                            End If

                            DeviceRelease()

                            TypeLabel.Text = g_LocRM.GetString("STAT_TypeEmpty")
                            FirmwareLabel.Text = g_LocRM.GetString("STAT_FirmwareEmpty")
                            SerialNumberLabel.Text = g_LocRM.GetString("STAT_SerialNumberEmpty")
                            ConnectionLabel.Text = g_LocRM.GetString("STAT_ConnectionEmpty")

                            UploadProgressBar.Value = 0
                            Me.Refresh()

                            sErrorDescription = "32"

                            Continue For

                        End If

                        ' This point is reached only with bImageFound True, so the count is at
                        ' least 1 and Sigma never gets a Maximum of 0.
                        UploadProgressBar.Maximum = nSelectedImageCount

                        sErrorDescription = "33"
                        ' Unlike the store-based models, Sigma applies no end-picture limit, and
                        ' every position with a file is written. Example: files at positions 1 and
                        ' 3 lead to two calls, position 1 first.
                        For nImagesCountIndex = 0 To SigmaSlideShowImagePanel.Controls.Count - 1

                            If m_SigmaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName <> String.Empty Then

                                UploadProgressBar.PerformStep()

                                Me.Refresh()

                                Thread.Sleep(500)

                                ' The checkpoint is set before each write, so a failure while
                                ' writing even the first Sigma file reports 34. Checkpoint 33
                                ' covers only the step, repaint and pause before that first write.
                                sErrorDescription = "34"
                                ' Sigma pictures carry no show type, position or duration. Only
                                ' the file name is passed.
                                m_STPadLib.DisplaySetStandbyImageFromFile(m_SigmaSlideShowConfiguration.m_Configurations(nImagesCountIndex).m_sLocalImageFileName)

                            End If
                        Next

                        ' Checkpoint 35 closes the Sigma case. No slideshow configuration call
                        ' follows for Sigma.
                        sErrorDescription = "35"

                End Select

                ' Checkpoint 36 covers the shared release, the label reset and the final progress
                ' step for every model whose case ran to its end.
                sErrorDescription = "36"

                ' Shared release for devices that reached the end of their case.
                DeviceRelease()

                TypeLabel.Text = g_LocRM.GetString("STAT_TypeEmpty")
                FirmwareLabel.Text = g_LocRM.GetString("STAT_FirmwareEmpty")
                SerialNumberLabel.Text = g_LocRM.GetString("STAT_SerialNumberEmpty")
                ConnectionLabel.Text = g_LocRM.GetString("STAT_ConnectionEmpty")

                ' Final step after all pictures. If Maximum is already reached it changes nothing,
                ' and the pause shows the full bar before it is reset.
                UploadProgressBar.PerformStep()
                Me.Refresh()
                Thread.Sleep(500)

                UploadProgressBar.Value = 0
                Me.Refresh()

                sErrorDescription = "37"

            Next

            ' Checkpoint 38 is reached only after every device index was visited, whether each pad
            ' was uploaded or skipped at a prompt.
            sErrorDescription = "38"

            ' Returns the 0 assigned at the start, since no step of the loop changes the function
            ' value.
            Return UploadPicturesToDevices

        Catch ex As Exception

            ' Restores the default cursor before the error box is shown.
            Me.Cursor = Cursors.Default

            ' The message names the method, the last checkpoint and the exception text.
            MsgBox(sCaller & " " & sErrorDescription & " " & ex.Message, MsgBoxStyle.Critical, m_sApplicationTitle)

            ' -1 is returned after the Finally block runs.
            UploadPicturesToDevices = -1

        Finally

            ' Runs on every exit from the Try block, including Return -1 and after the Catch, so
            ' the status labels always end cleared. After a normal finish this repeats the release
            ' already done in the loop.
            DeviceRelease()

            ' These texts and the zeroed bar match the idle state that each iteration ends with.
            ' The form therefore looks the same whether the call returns 0 or -1.
            TypeLabel.Text = g_LocRM.GetString("STAT_TypeEmpty")
            FirmwareLabel.Text = g_LocRM.GetString("STAT_FirmwareEmpty")
            SerialNumberLabel.Text = g_LocRM.GetString("STAT_SerialNumberEmpty")
            ConnectionLabel.Text = g_LocRM.GetString("STAT_ConnectionEmpty")

            UploadProgressBar.Value = 0
            Me.Refresh()

        End Try

    End Function

End Class
