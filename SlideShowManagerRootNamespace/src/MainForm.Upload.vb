' Copies the slide-show configuration and pictures to a network location, and sends pictures to
' connected devices through the pad library object. The upload handler first counts the pictures
' in the five slide-show panels to size the progress bar. It then reaches the target either
' through a configured drive path or by mapping a free drive letter to a UNC path. On the target
' it clears the old settings files and picture folders, copies the settings files, recreates the
' folders and copies each picture. The changed-configuration flag is shared form state: it decides
' whether ClientSettings.xml is replaced, and it is cleared once that copy succeeds.
Option Explicit On
Option Strict On

Imports System.IO

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works in four stages: validate the target settings, count the pictures, clear and rebuild
    ''' the remote folder layout, then copy the files. The drive-path and UNC-path branches do the
    ''' same steps. The UNC branch first maps a temporary drive letter and releases it again at the
    ''' end, or in the Catch block if an exception occurs. Every exit path puts the cursor back to
    ''' the default.
    ''' </summary>
    Private Sub UploadToRemoteServerButton_Click(sender As System.Object, e As System.EventArgs) Handles UploadToRemoteServerButton.Click
        Const sFunctionName As String = "UploadToRemoteServerButton_Click:"
        Dim sLine As String
        ' Declared as Long, so under Option Strict every array index below needs an explicit CInt,
        ' since a narrowing conversion from Long to Integer is not implicit.
        Dim lIndex As Long

        Dim iTotalAmountOfPictures As Integer
        Dim iAmountOfAlphaPictures As Integer
        Dim iAmountOfOmegaPictures As Integer
        Dim iAmountOfGammaPictures As Integer
        Dim iAmountOfDeltaPictures As Integer
        Dim iAmountOfSigmaPictures As Integer
        Dim sNetworkDriveName As String
        Dim sNetworkPath As String
        ' Holds a character code, not a letter: 90 is Z and 65 is A, and Chr turns it into the
        ' drive letter string.
        Dim iDriveLetter As Int32

        Try

            Cursor = Cursors.WaitCursor

            iAmountOfAlphaPictures = 0
            iAmountOfOmegaPictures = 0
            iAmountOfGammaPictures = 0
            iAmountOfDeltaPictures = 0
            iAmountOfSigmaPictures = 0
            iTotalAmountOfPictures = 0

            ' Runs before the checks below, so the settings are saved even when the upload is then
            ' refused for a missing connection or path.
            SaveSettings()
            ' Nothing is counted or uploaded unless a mapping kind is chosen and the path text box
            ' is filled in; each failed check only shows a message.
            If m_ePathMappingKind = pathMappingKind.PMK_Undefined Then
                MsgBox(g_LocRM.GetString("STR_NoNetworkDriveConnectionIsSelected"), MsgBoxStyle.Exclamation, m_sApplicationTitle)
            ElseIf NetworkPathTextBox.Text = String.Empty Then
                MsgBox(g_LocRM.GetString("STR_NoNetworkPathIsSelected"), MsgBoxStyle.Exclamation, m_sApplicationTitle)
            Else
                ' Walks the panel's control count but reads the configuration array at the same
                ' index, so that array must have at least as many entries as the panel has
                ' controls. Only entries with a local file name count as pictures.
                For lIndex = 0 To AlphaSlideShowImagePanel.Controls.Count - 1
                    If m_AlphaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sLocalImageFileName <> String.Empty Then
                        iAmountOfAlphaPictures += 1
                    End If
                Next lIndex
                For lIndex = 0 To OmegaSlideShowImagePanel.Controls.Count - 1
                    If m_OmegaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sLocalImageFileName <> String.Empty Then
                        iAmountOfOmegaPictures += 1
                    End If
                Next lIndex
                For lIndex = 0 To GammaSlideShowImagePanel.Controls.Count - 1
                    If m_GammaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sLocalImageFileName <> String.Empty Then
                        iAmountOfGammaPictures += 1
                    End If
                Next lIndex
                For lIndex = 0 To DeltaSlideShowImagePanel.Controls.Count - 1
                    If m_DeltaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sLocalImageFileName <> String.Empty Then
                        iAmountOfDeltaPictures += 1
                    End If
                Next lIndex
                For lIndex = 0 To SigmaSlideShowImagePanel.Controls.Count - 1
                    If m_SigmaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sLocalImageFileName <> String.Empty Then
                        iAmountOfSigmaPictures += 1
                    End If
                Next lIndex

                ' For example, 3 Alpha, 0 Omega, 2 Gamma, 0 Delta and 1 Sigma pictures give a
                ' total of 6. That total becomes the progress bar's Maximum, and the copy loops
                ' step the bar once for each of these six entries.
                iTotalAmountOfPictures = iAmountOfAlphaPictures + iAmountOfOmegaPictures + iAmountOfGammaPictures + iAmountOfDeltaPictures + iAmountOfSigmaPictures

                ConfigUploadProgressBar.Maximum = iTotalAmountOfPictures
                ConfigUploadProgressBar.Value = 0
                ' The handler runs on the UI thread without yielding, so an explicit Refresh is
                ' the only way the reset bar and the steps below get painted while the copying
                ' runs.
                Refresh()

                Select Case m_ePathMappingKind
                    Case pathMappingKind.PMK_MappedNetworkDrive
                        ' The configured path gets a trailing backslash so that file and folder
                        ' names can be appended directly. For example, "X:" becomes "X:\".
                        sNetworkDriveName = m_MappedNetworkDriveConfiguration.m_sPath
                        If Not sNetworkDriveName.EndsWith("\") Then
                            sNetworkDriveName = sNetworkDriveName & "\"
                        End If
                        ' Lists only the files directly in the target root. The picture subfolders
                        ' are handled separately below.
                        Dim files As String() = Directory.GetFiles(sNetworkDriveName)


                        ' Delete the files.
                        For lIndex = LBound(files) To UBound(files)
                            ' Rebuilt on each pass because the ClientSettings check below
                            ' overwrites sLine within the same iteration.
                            sLine = sNetworkDriveName & "RemoteSettings.xml"
                            ' This is an exact, case-sensitive match of the file names, since
                            ' GetFiles may join the folder and the name with a separator of its
                            ' own. A differently cased name would not match, and the later copy
                            ' would then throw.
                            If Path.GetFileName(files(CInt(lIndex))) = Path.GetFileName(sLine) Then
                                System.IO.File.Delete(files(CInt(lIndex)))
                            End If
                            ' ClientSettings.xml is removed only when the configuration has
                            ' changed, which matches the copy further down that replaces it under
                            ' the same condition.
                            If m_bRemoteServerConfigChanged Then
                                sLine = sNetworkDriveName & "ClientSettings.xml"
                                If Path.GetFileName(files(CInt(lIndex))) = Path.GetFileName(sLine) Then
                                    System.IO.File.Delete(files(CInt(lIndex)))
                                End If
                            End If
                        Next lIndex

                        ' The folder is emptied before Directory.Delete because the non-recursive
                        ' delete throws on a non-empty folder. A nested subfolder inside it would
                        ' still make the call throw, and the Catch block would then end the
                        ' upload.
                        If Directory.Exists(sNetworkDriveName & "AlphaDirectory\") Then
                            files = Directory.GetFiles(sNetworkDriveName & "AlphaDirectory\")
                            ' Delete the files.
                            For lIndex = LBound(files) To UBound(files)
                                System.IO.File.Delete(files(CInt(lIndex)))
                            Next
                            Directory.Delete(sNetworkDriveName & "AlphaDirectory\")
                        End If

                        If Directory.Exists(sNetworkDriveName & "OmegaDirectory\") Then
                            files = Directory.GetFiles(sNetworkDriveName & "OmegaDirectory\")
                            ' Delete the files.
                            For lIndex = LBound(files) To UBound(files)
                                System.IO.File.Delete(files(CInt(lIndex)))
                            Next
                            Directory.Delete(sNetworkDriveName & "OmegaDirectory\")
                        End If

                        If Directory.Exists(sNetworkDriveName & "GammaDirectory\") Then
                            files = Directory.GetFiles(sNetworkDriveName & "GammaDirectory\")
                            ' Delete the files.
                            For lIndex = LBound(files) To UBound(files)
                                System.IO.File.Delete(files(CInt(lIndex)))
                            Next
                            Directory.Delete(sNetworkDriveName & "GammaDirectory\")
                        End If

                        If Directory.Exists(sNetworkDriveName & "DeltaDirectory\") Then
                            files = Directory.GetFiles(sNetworkDriveName & "DeltaDirectory\")
                            ' Delete the files.
                            For lIndex = LBound(files) To UBound(files)
                                System.IO.File.Delete(files(CInt(lIndex)))
                            Next
                            Directory.Delete(sNetworkDriveName & "DeltaDirectory\")
                        End If

                        If Directory.Exists(sNetworkDriveName & "SigmaDirectory\") Then
                            files = Directory.GetFiles(sNetworkDriveName & "SigmaDirectory\")
                            ' Delete the files.
                            For lIndex = LBound(files) To UBound(files)
                                System.IO.File.Delete(files(CInt(lIndex)))
                            Next
                            Directory.Delete(sNetworkDriveName & "SigmaDirectory\")
                        End If

                        'RemoteSettings.xml wird in jedem Fall ersetzt!!!
                        System.IO.File.Copy(m_sStartupPath & "RemoteSettings.xml", sNetworkDriveName & "RemoteSettings.xml")

                        'ClientSettings.xml wird nur ersetzt, falls die Konfiguration geändert wurde!!!
                        If m_bRemoteServerConfigChanged Then
                            ' File.Copy without the overwrite flag throws if the target exists.
                            ' That is why the old file was deleted above under the same condition.
                            System.IO.File.Copy(m_sStartupPath & "ClientSettings.xml", sNetworkDriveName & "ClientSettings.xml")
                            ' Cleared only after the copy succeeds. If the copy throws, the flag
                            ' stays set, so the next upload deletes and copies ClientSettings.xml
                            ' again.
                            m_bRemoteServerConfigChanged = False
                        End If

                        ' All five folders are recreated empty, even for panels that have no
                        ' pictures, so the remote layout always has the same folders.
                        Directory.CreateDirectory(sNetworkDriveName & "AlphaDirectory\")
                        Directory.CreateDirectory(sNetworkDriveName & "OmegaDirectory\")
                        Directory.CreateDirectory(sNetworkDriveName & "GammaDirectory\")
                        Directory.CreateDirectory(sNetworkDriveName & "DeltaDirectory\")
                        Directory.CreateDirectory(sNetworkDriveName & "SigmaDirectory\")

                        ' Copy for all labels the associated images to the target filenames.
                        For lIndex = 0 To AlphaSlideShowImagePanel.Controls.Count - 1
                            ' Uses the same test as the counting loop, so the number of steps
                            ' taken here equals the Maximum set on the progress bar.
                            If m_AlphaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sLocalImageFileName <> String.Empty Then
                                ' The remote name is joined directly to the root, so any subfolder
                                ' must be part of it. The existence check skips a target that is
                                ' already there, for example when two entries share one remote
                                ' name, because File.Copy without overwrite would throw on it.
                                If Not System.IO.File.Exists(sNetworkDriveName & m_AlphaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sRemoteImageFileName) Then
                                    System.IO.File.Copy(m_AlphaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sLocalImageFileName, sNetworkDriveName & m_AlphaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sRemoteImageFileName)
                                End If
                                ' The bar steps even when the copy was skipped, so it reaches
                                ' Maximum once every counted picture has been handled.
                                ConfigUploadProgressBar.PerformStep()
                                Refresh()
                            End If
                        Next lIndex
                        For lIndex = 0 To OmegaSlideShowImagePanel.Controls.Count - 1
                            If m_OmegaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sLocalImageFileName <> String.Empty Then
                                If Not System.IO.File.Exists(sNetworkDriveName & m_OmegaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sRemoteImageFileName) Then
                                    System.IO.File.Copy(m_OmegaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sLocalImageFileName, sNetworkDriveName & m_OmegaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sRemoteImageFileName)
                                End If
                                ConfigUploadProgressBar.PerformStep()
                                Refresh()
                            End If
                        Next lIndex
                        For lIndex = 0 To GammaSlideShowImagePanel.Controls.Count - 1
                            If m_GammaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sLocalImageFileName <> String.Empty Then
                                If Not System.IO.File.Exists(sNetworkDriveName & m_GammaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sRemoteImageFileName) Then
                                    System.IO.File.Copy(m_GammaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sLocalImageFileName, sNetworkDriveName & m_GammaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sRemoteImageFileName)
                                End If
                                ConfigUploadProgressBar.PerformStep()
                                Refresh()
                            End If
                        Next lIndex
                        For lIndex = 0 To DeltaSlideShowImagePanel.Controls.Count - 1
                            If m_DeltaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sLocalImageFileName <> String.Empty Then
                                If Not System.IO.File.Exists(sNetworkDriveName & m_DeltaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sRemoteImageFileName) Then
                                    System.IO.File.Copy(m_DeltaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sLocalImageFileName, sNetworkDriveName & m_DeltaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sRemoteImageFileName)
                                End If
                                ConfigUploadProgressBar.PerformStep()
                                Refresh()
                            End If
                        Next lIndex
                        For lIndex = 0 To SigmaSlideShowImagePanel.Controls.Count - 1
                            If m_SigmaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sLocalImageFileName <> String.Empty Then
                                If Not System.IO.File.Exists(sNetworkDriveName & m_SigmaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sRemoteImageFileName) Then
                                    System.IO.File.Copy(m_SigmaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sLocalImageFileName, sNetworkDriveName & m_SigmaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sRemoteImageFileName)
                                End If
                                ConfigUploadProgressBar.PerformStep()
                                Refresh()
                            End If
                        Next lIndex

                    ' A UNC path cannot be used here as it stands, so a drive letter is mapped to
                    ' it with the stored user name and password. That letter is then used the same
                    ' way as the configured drive path in the other branch.
                    Case pathMappingKind.PMK_UNCPath
                        sNetworkDriveName = String.Empty
                        ' Letters are tried from Z downward until MapDrive returns True. After a
                        ' failure on A the counter drops to 64 and the loop ends.
                        iDriveLetter = 90 'Z
                        Do
                            sNetworkDriveName = Chr(iDriveLetter)
                            If MainModule.MapDrive(sNetworkDriveName, m_UNCPathConfiguration.m_sPath, m_UNCPathConfiguration.m_sUserName, m_UNCPathConfiguration.m_sUserPassword) = True Then
                                Exit Do
                            End If
                            iDriveLetter = iDriveLetter - 1
                        Loop Until iDriveLetter < 65 'A
                        ' After the loop, a drive name of "A" is read as the sign that no letter
                        ' could be mapped. The user is told which UNC path failed, and the method
                        ' returns.
                        If sNetworkDriveName = "A" Then
                            MsgBox(String.Format(g_LocRM.GetString("STR_TheNetworkDriveConnectionCouldNotBeEstablished"), m_UNCPathConfiguration.m_sPath), MsgBoxStyle.Critical, m_sApplicationTitle)
                            Cursor = Cursors.Default
                            ' Leaves the method from inside the Try, before sNetworkPath is set,
                            ' so no drive letter is released here.
                            Exit Sub
                        End If
                        ' For example, mapping "Y" gives "Y:" and then "Y:\". The drive name never
                        ' ends in a backslash, so the separator is always appended.
                        sNetworkPath = sNetworkDriveName & ":"
                        If Not sNetworkPath.EndsWith("\") Then
                            sNetworkPath = sNetworkPath & "\"
                        End If
                        Dim files As String() = Directory.GetFiles(sNetworkPath)


                        ' Delete the files.
                        For lIndex = LBound(files) To UBound(files)
                            sLine = sNetworkPath & "RemoteSettings.xml"
                            ' Here the whole path returned by GetFiles is compared with the
                            ' composed "Y:\RemoteSettings.xml" style path, rather than just the
                            ' file names as in the drive-path branch.
                            If files(CInt(lIndex)) = sLine Then
                                System.IO.File.Delete(files(CInt(lIndex)))
                            End If
                            If m_bRemoteServerConfigChanged Then
                                sLine = sNetworkPath & "ClientSettings.xml"
                                If files(CInt(lIndex)) = sLine Then
                                    System.IO.File.Delete(files(CInt(lIndex)))
                                End If
                            End If
                        Next lIndex

                        If Directory.Exists(sNetworkPath & "AlphaDirectory\") Then
                            files = Directory.GetFiles(sNetworkPath & "AlphaDirectory\")
                            ' Delete the files.
                            For lIndex = LBound(files) To UBound(files)
                                System.IO.File.Delete(files(CInt(lIndex)))
                            Next
                            Directory.Delete(sNetworkPath & "AlphaDirectory\")
                        End If

                        If Directory.Exists(sNetworkPath & "OmegaDirectory\") Then
                            files = Directory.GetFiles(sNetworkPath & "OmegaDirectory\")
                            ' Delete the files.
                            For lIndex = LBound(files) To UBound(files)
                                System.IO.File.Delete(files(CInt(lIndex)))
                            Next
                            Directory.Delete(sNetworkPath & "OmegaDirectory\")
                        End If

                        If Directory.Exists(sNetworkPath & "GammaDirectory\") Then
                            files = Directory.GetFiles(sNetworkPath & "GammaDirectory\")
                            ' Delete the files.
                            For lIndex = LBound(files) To UBound(files)
                                System.IO.File.Delete(files(CInt(lIndex)))
                            Next
                            Directory.Delete(sNetworkPath & "GammaDirectory\")
                        End If

                        If Directory.Exists(sNetworkPath & "DeltaDirectory\") Then
                            files = Directory.GetFiles(sNetworkPath & "DeltaDirectory\")
                            ' Delete the files.
                            For lIndex = LBound(files) To UBound(files)
                                System.IO.File.Delete(files(CInt(lIndex)))
                            Next
                            Directory.Delete(sNetworkPath & "DeltaDirectory\")
                        End If

                        If Directory.Exists(sNetworkPath & "SigmaDirectory\") Then
                            files = Directory.GetFiles(sNetworkPath & "SigmaDirectory\")
                            ' Delete the files.
                            For lIndex = LBound(files) To UBound(files)
                                System.IO.File.Delete(files(CInt(lIndex)))
                            Next
                            Directory.Delete(sNetworkPath & "SigmaDirectory\")
                        End If

                        'RemoteSettings.xml wird in jedem Fall ersetzt!!!
                        System.IO.File.Copy(m_sStartupPath & "RemoteSettings.xml", sNetworkPath & "RemoteSettings.xml")

                        'ClientSettings.xml wird nur ersetzt, falls die Konfiguration geändert wurde!!!
                        If m_bRemoteServerConfigChanged Then
                            System.IO.File.Copy(m_sStartupPath & "ClientSettings.xml", sNetworkPath & "ClientSettings.xml")
                            m_bRemoteServerConfigChanged = False
                        End If

                        Directory.CreateDirectory(sNetworkPath & "AlphaDirectory\")
                        Directory.CreateDirectory(sNetworkPath & "OmegaDirectory\")
                        Directory.CreateDirectory(sNetworkPath & "GammaDirectory\")
                        Directory.CreateDirectory(sNetworkPath & "DeltaDirectory\")
                        Directory.CreateDirectory(sNetworkPath & "SigmaDirectory\")

                        ' Copy for all labels the associated images to the target filenames.
                        For lIndex = 0 To AlphaSlideShowImagePanel.Controls.Count - 1
                            If m_AlphaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sLocalImageFileName <> String.Empty Then
                                If Not System.IO.File.Exists(sNetworkPath & m_AlphaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sRemoteImageFileName) Then
                                    System.IO.File.Copy(m_AlphaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sLocalImageFileName, sNetworkPath & m_AlphaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sRemoteImageFileName)
                                End If
                                ConfigUploadProgressBar.PerformStep()
                                Refresh()
                            End If
                        Next lIndex
                        For lIndex = 0 To OmegaSlideShowImagePanel.Controls.Count - 1
                            If m_OmegaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sLocalImageFileName <> String.Empty Then
                                If Not System.IO.File.Exists(sNetworkPath & m_OmegaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sRemoteImageFileName) Then
                                    System.IO.File.Copy(m_OmegaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sLocalImageFileName, sNetworkPath & m_OmegaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sRemoteImageFileName)
                                End If
                                ConfigUploadProgressBar.PerformStep()
                                Refresh()
                            End If
                        Next lIndex
                        For lIndex = 0 To GammaSlideShowImagePanel.Controls.Count - 1
                            If m_GammaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sLocalImageFileName <> String.Empty Then
                                If Not System.IO.File.Exists(sNetworkPath & m_GammaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sRemoteImageFileName) Then
                                    System.IO.File.Copy(m_GammaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sLocalImageFileName, sNetworkPath & m_GammaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sRemoteImageFileName)
                                End If
                                ConfigUploadProgressBar.PerformStep()
                                Refresh()
                            End If
                        Next lIndex
                        For lIndex = 0 To DeltaSlideShowImagePanel.Controls.Count - 1
                            If m_DeltaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sLocalImageFileName <> String.Empty Then
                                If Not System.IO.File.Exists(sNetworkPath & m_DeltaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sRemoteImageFileName) Then
                                    System.IO.File.Copy(m_DeltaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sLocalImageFileName, sNetworkPath & m_DeltaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sRemoteImageFileName)
                                End If
                                ConfigUploadProgressBar.PerformStep()
                                Refresh()
                            End If
                        Next lIndex
                        For lIndex = 0 To SigmaSlideShowImagePanel.Controls.Count - 1
                            If m_SigmaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sLocalImageFileName <> String.Empty Then
                                If Not System.IO.File.Exists(sNetworkPath & m_SigmaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sRemoteImageFileName) Then
                                    System.IO.File.Copy(m_SigmaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sLocalImageFileName, sNetworkPath & m_SigmaSlideShowConfiguration.m_Configurations(CInt(lIndex)).m_sRemoteImageFileName)
                                End If
                                ConfigUploadProgressBar.PerformStep()
                                Refresh()
                            End If
                        Next lIndex
                        ' Reached only when no exception occurred. The mapping made above is
                        ' released here, or in the Catch below after an exception.
                        If Not MainModule.UnMapDrive(sNetworkDriveName, True) Then
                            ' A failed release is reported, but the success message below still
                            ' follows, because the files were already copied at this point.
                            MsgBox(String.Format(g_LocRM.GetString("STR_TheNetworkDriveConnectionToXCouldNotBeInterrupted"), sNetworkDriveName, m_UNCPathConfiguration.m_sPath), MsgBoxStyle.Critical, m_sApplicationTitle)
                        End If
                End Select

                ' Shown after either branch completes without an exception. The progress bar is
                ' reset only after the user closes the message.
                MsgBox(g_LocRM.GetString("STR_UploadingOfImagesAndConfigurations"), MsgBoxStyle.Information, m_sApplicationTitle)
                ConfigUploadProgressBar.Value = 0
            End If
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            ' sNetworkPath is set only after a drive letter has been mapped for a UNC path.
            If sNetworkPath <> String.Empty Then
                MainModule.UnMapDrive(sNetworkDriveName, True)
            End If
            ' The function name prefix shows which handler caught the exception, since the message
            ' text alone does not say.
            MsgBox(sFunctionName & " " & ex.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles each character between the lower and upper half of the 0 to 255 code range. Codes
    ''' below 128 get 128 added, codes above 128 get 128 subtracted, and 128 stays as it is. For
    ''' example, "A" (65) becomes Chr(193), and a second call turns Chr(193) back into "A". That
    ''' round trip holds as long as Asc returns the code that Chr was given.
    ''' </summary>
    Public Function SimpleCrypt(ByVal Text As String) As String
        Dim sChar As String = String.Empty
        Dim bAscii As Integer = 0
        Dim i As Integer

        ' Mid and Len are 1-based, so the loop runs from 1 to the length. An empty or Nothing Text
        ' gives a length of 0, so the loop is skipped and Text is returned unchanged.
        For i = 1 To Len(Text)
            sChar = Mid(Text, i, 1)
            bAscii = Asc(sChar)
            If bAscii < 128 Then
                bAscii += 128
                ' The Mid statement replaces one character of the local Text parameter in place.
                ' The caller's variable is not changed because Text is passed ByVal.
                Mid(Text, i, 1) = CChar(Chr(bAscii))
            ElseIf bAscii > 128 Then
                bAscii -= 128
                Mid(Text, i, 1) = CChar(Chr(bAscii))
            Else
                ' Code 128 is written back unchanged, because neither adding nor subtracting 128
                ' applies to it.
                Mid(Text, i, 1) = sChar
            End If
        Next i

        Return Text
    End Function

    ''' <summary>
    ''' Turns the combo box's selected index straight into a kindOfDevices value, so the order of
    ''' the combo items must match the enum values. The cursor is reset on both the normal path and
    ''' the error path.
    ''' </summary>
    Private Sub UploadToAllButton_Click(sender As System.Object, e As System.EventArgs) Handles UploadToAllButton.Click
        Const sFunctionName As String = "UploadToAllButton_Click:"
        Try
            Cursor = Cursors.WaitCursor
            ' CType on an integer gives an enum value even for an index that has no named member,
            ' such as -1 when nothing is selected. Such a value ends up in the Case Else branch
            ' below.
            UploadPicturesToAllDevices(CType(KindOfDevicesComboBox.SelectedIndex, kindOfDevices))
            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            MsgBox(sFunctionName & " " & ex.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Sets a device selection string on the pad library object, reads how many devices it reports,
    ''' and passes that count to UploadPicturesToDevices. When the count is zero, only a message is
    ''' shown.
    ''' </summary>
    Private Sub UploadPicturesToAllDevices(eKindOfDevices As kindOfDevices)
        Const sFunctionName As String = "UploadPicturesToAllDevices:"
        ' Only used to build the error message. It stays "-1" unless UploadPicturesToDevices
        ' returned zero or more, and then it becomes the branch code 0, 1 or 2. An exception
        ' thrown inside UploadPicturesToDevices therefore reports "-1".
        Dim sResult As String = "-1"

        Try
            Select Case eKindOfDevices
                Case kindOfDevices.KOD_USBDevices
                    ' Each branch passes a different selection string ("HID;", "all;" or
                    ' "HID;all;") before DeviceGetCount is read, so the count reflects that
                    ' selection.
                    m_STPadLib.DeviceSetComPort("HID;")
                    Dim lNumberOfHidDevices As Long = m_STPadLib.DeviceGetCount()
                    If lNumberOfHidDevices = 0 Then
                        MsgBox(g_LocRM.GetString("STR_NoPadCouldBeFound"), MsgBoxStyle.Exclamation, m_sApplicationTitle)
                    Else
                        ' A return value of zero or more is treated as success. The Long count is
                        ' narrowed with CInt, which Option Strict requires.
                        If UploadPicturesToDevices(CInt(lNumberOfHidDevices)) >= 0 Then
                            sResult = "0"
                        End If
                    End If

                Case kindOfDevices.KOD_VCOMDevices
                    m_STPadLib.DeviceSetComPort("all;")
                    Dim lNumberOfCOMDevices As Long = m_STPadLib.DeviceGetCount()
                    If lNumberOfCOMDevices = 0 Then
                        MsgBox(g_LocRM.GetString("STR_NoPadCouldBeFound"), MsgBoxStyle.Exclamation, m_sApplicationTitle)
                    Else
                        If UploadPicturesToDevices(CInt(lNumberOfCOMDevices)) >= 0 Then
                            sResult = "1"
                        End If
                    End If

                ' Handles every kindOfDevices value that is not one of the two named cases,
                ' including values cast from an unexpected combo index.
                Case Else
                    m_STPadLib.DeviceSetComPort("HID;all;")
                    Dim lNumberOfAllDevices As Long = m_STPadLib.DeviceGetCount()
                    If lNumberOfAllDevices = 0 Then
                        MsgBox(g_LocRM.GetString("STR_NoPadCouldBeFound"), MsgBoxStyle.Exclamation, m_sApplicationTitle)
                    Else
                        If UploadPicturesToDevices(CInt(lNumberOfAllDevices)) >= 0 Then
                            sResult = "2"
                        End If
                    End If

            End Select
        Catch ex As Exception
            ' The cursor is reset here as well as in the calling handler, so it is restored even
            ' when this method is called from elsewhere.
            Cursor = Cursors.Default
            MsgBox(sFunctionName & " " & sResult & " " & ex.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try
    End Sub

End Class
