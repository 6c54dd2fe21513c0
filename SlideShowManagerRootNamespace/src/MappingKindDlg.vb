Imports System.IO

''' <summary>
''' Dialog for the upload target. Call DataUpload before showing it and DataDownload after it has
''' closed. The Load handler reads both configuration objects, so without DataUpload it fails into
''' its message box.
''' </summary>
Public Class MappingKindDlg

#Region "Class variables"

    ''' <summary>
    ''' Kept in step with the two radio buttons. It is PMK_Undefined when the last change unchecked
    ''' a button.
    ''' </summary>
    Private m_ePathMappingKind As pathMappingKind
    Private m_MappedNetworkDriveConfiguration As CMappedNetworkDrive
    Private m_UNCPathConfiguration As CUNCPath
    Private m_sApplicationTitle As String ' Application Name (see AssemblyInfo)


#End Region


#Region "Construction and Destruction"

    Public Sub New()

        Dim sFunctionName As String

        sFunctionName = "Constructor for MappingKind Window."

        ' The title is read before InitializeComponent so that it is already set as the caption
        ' for every later message box.
        Try

            'Save ApplicationTitle
            m_sApplicationTitle = g_LocRM.GetString("STR_AssemblyTitle")

            ' This call is required by the designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.

        Catch ex As Exception
            MsgBox(sFunctionName + " " + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "InitializeComponent() for MappingKind Window")
        End Try

    End Sub

#End Region

#Region "Form event handlers"

    Private Sub MappingKindDlg_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        Const sFunctionName As String = "MappingKindDlg_Load:"

        Try

            'Set the Text property of the Window
            Me.Text = g_LocRM.GetString("STR_RemoteServer")
            MappedNetworkDriveRadioButton.Text = g_LocRM.GetString("RADIOB_MappedNetworkDrive")
            NetworkDriveLabel.Text = g_LocRM.GetString("STAT_NetworkDrive")
            UNCPathRadioButton.Text = g_LocRM.GetString("RADIOB_UNCPath")
            UNCPathLabel.Text = g_LocRM.GetString("STAT_UNCPath")
            UserNameLabel.Text = g_LocRM.GetString("STAT_UserName")
            UserPasswordLabel.Text = g_LocRM.GetString("STAT_UserPassword")
            Cancel_Button.Text = g_LocRM.GetString("BTN_Cancel")

            ' Only the two known kinds select a radio button. For any other value the buttons keep
            ' their designer state and the kind is kept as passed.
            Select Case m_ePathMappingKind
                Case pathMappingKind.PMK_MappedNetworkDrive
                    MappedNetworkDriveRadioButton.Checked = True
                Case pathMappingKind.PMK_UNCPath
                    UNCPathRadioButton.Checked = True
                Case Else
                    ' Do nothing.
            End Select

            ' If DataUpload was not called first, these objects are Nothing, and the
            ' NullReferenceException is reported by the catch below.
            MappedNetworkDriveTextBox.Text = m_MappedNetworkDriveConfiguration.m_sPath
            UNCPathTextBox.Text = m_UNCPathConfiguration.m_sPath
            UserNameTextBox.Text = m_UNCPathConfiguration.m_sUserName
            UserPasswordTextBox.Text = m_UNCPathConfiguration.m_sUserPassword

        Catch ex As Exception
            MsgBox(sFunctionName + " " + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_sApplicationTitle)
        End Try


    End Sub

    ''' <summary>
    ''' Returns True only when a test file could be created in the target of the current kind. A
    ''' failed delete only warns and still counts as success. PMK_Undefined and any exception give
    ''' False.
    ''' </summary>
    Private Function IsPossibleToConnect() As Boolean

        Const sFunctionName As String = "IsPossibleToConnect:"

        Dim sPath As String = String.Empty
        Dim sTestFileName As String = String.Empty
        Dim sRootedTestFileName As String = String.Empty
        Dim lngI As Long = 0
        Dim sDrive As String = String.Empty

        ' Possible values:
        ' True  notice about negotiations under development
        ' False notice about negotiations rejected
        IsPossibleToConnect = False

        Try

            Select Case m_ePathMappingKind

                Case pathMappingKind.PMK_MappedNetworkDrive

                    ' It has already be checked that this path exists on disc.
                    sPath = m_MappedNetworkDriveConfiguration.m_sPath

                    ' Test, if the current user has access rights on the selected path
                    ' to add and delete something.
                    If sPath.EndsWith("\") = False Then
                        sPath = sPath + "\"
                    End If

                    ' Create a random file name
                    sTestFileName = Path.GetRandomFileName()
                    sRootedTestFileName = sPath + sTestFileName

                    ' Create fails if the folder is missing or not writable. That is caught here
                    ' and the result stays False. Dispose closes the handle at once so that the
                    ' following delete can open the file.
                    Try
                        ' Create a file
                        File.Create(sRootedTestFileName).Dispose()
                        ' Delete this file
                        Try
                            File.Delete(sRootedTestFileName)
                        Catch ex As System.Exception
                            ' {0} takes the folder and {1} the full name of the file that is left
                            ' behind.
                            MsgBox(String.Format(g_LocRM.GetString("STR_PermissionsNotAllowDeletingFile"), sPath, sRootedTestFileName), _
                                   MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, m_sApplicationTitle)
                        End Try
                        ' File could be created
                        ' So, negotiations can be realized without problems.
                        IsPossibleToConnect = True
                    Catch ex As Exception
                        ' Severe problem: should not happen.
                        ' Negotiations can not be realized.
                    End Try


                Case pathMappingKind.PMK_UNCPath
                    ' Check, whether the current user has access rights
                    ' to the mapped network drive to copy a file and
                    ' after the file copying completes successful, to redelete this copy.

                    ' Search for a free drive letter beginning with "Z" downto "A".
                    For lngI = 90 To 65 Step -1
                        ' Letters are tried from "Z" (90) down to "A" (65), and the first one
                        ' MapDrive accepts is used. If the loop runs out, sDrive is left at "A".
                        ' That value is taken as "no free letter", and the function ends with
                        ' False.
                        sDrive = Chr(lngI)
                        If (MapDrive(sDrive, m_UNCPathConfiguration.m_sPath _
                                     , m_UNCPathConfiguration.m_sUserName, m_UNCPathConfiguration.m_sUserPassword) = True) Then
                            Exit For
                        End If

                    Next

                    ' Are the drive letters from "Z" down to "A" already in use 
                    If sDrive = "A" Then
                        ' Do not try to do any thing to test the permissions,
                        ' because any drive letter is already mapped.
                        Exit Function
                    End If

                    ' It has already be checked that this path exists on disc.
                    sPath = sDrive + ":"

                    ' Test, if the current user has access rights on the selected path
                    ' to add and delete something.
                    If sPath.EndsWith("\") = False Then
                        ' Here sPath is always a bare drive like "X:", so this always appends the
                        ' backslash. Without it, "X:" plus the name would point into the current
                        ' directory of that drive instead of the share's root.
                        sPath = sPath + "\"
                    End If

                    ' Create a random file name
                    sTestFileName = Path.GetRandomFileName()
                    sRootedTestFileName = sPath + sTestFileName

                    ' Both the create and the delete errors are caught inside this block, so
                    ' execution always goes on to the unmap below, whatever the test's outcome.
                    Try
                        ' Create a file
                        File.Create(sRootedTestFileName).Dispose()
                        ' Delete this file
                        Try
                            File.Delete(sRootedTestFileName)
                        Catch ex As System.Exception
                            ' The message shows the UNC path the user entered rather than the
                            ' temporary drive letter, which is removed by the unmap below.
                            MsgBox(String.Format(g_LocRM.GetString("STR_PermissionsNotAllowDeletingFile"), m_UNCPathConfiguration.m_sPath, sRootedTestFileName), _
                                   MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, m_sApplicationTitle)
                        End Try
                        ' File could be created
                        ' So, negotiations can be realized without problems.
                        IsPossibleToConnect = True
                    Catch ex As Exception
                        ' Severe problem: should not happen.
                        ' Negotiations can not be realized.
                    End Try

                    ' Unmap the drive letter.
                    UnMapDrive(sDrive, True)


                ' An undefined kind returns False. OK_Button_Click then shows no message for it.
                Case Else
                    ' Severe problem: Unknown access right.
                    ' Negotiations can not be realized.
            End Select

        Catch ex As Exception
            MsgBox(sFunctionName + " " + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_sApplicationTitle)
        End Try

        Return IsPossibleToConnect

    End Function

    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click

        Const sFunctionName As String = "OK_Button_Click:"

        ' Do not show an alert message, if in the error message the
        ' path will be displayed, inserted on position 0 in the message.
        Dim sAlertMessage As String = String.Empty

        ' IsPossibleToConnect reads these fields, so they must be written before the check. They
        ' keep the new input even when the check fails, and DataDownload returns them as edited.
        Try

            ' Save the user's input before checking.
            m_MappedNetworkDriveConfiguration.m_sPath = MappedNetworkDriveTextBox.Text
            m_UNCPathConfiguration.m_sPath = UNCPathTextBox.Text
            m_UNCPathConfiguration.m_sUserName = UserNameTextBox.Text
            m_UNCPathConfiguration.m_sUserPassword = UserPasswordTextBox.Text

            ' Check, whether it is possible to connect to the user defined
            ' remote server (try to add and delete a file in chosen directory
            ' on the mapped network drive or on the UNC path).
            If IsPossibleToConnect() = False Then

                ' {0} in this message takes the path of the selected kind.
                sAlertMessage = g_LocRM.GetString("STR_PermissionsNotAllowCopyingFile")

                Select Case m_ePathMappingKind

                    Case pathMappingKind.PMK_MappedNetworkDrive
                        MsgBox(String.Format(sAlertMessage, m_MappedNetworkDriveConfiguration.m_sPath), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, m_sApplicationTitle)

                    Case pathMappingKind.PMK_UNCPath
                        MsgBox(String.Format(sAlertMessage, m_UNCPathConfiguration.m_sPath), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, m_sApplicationTitle)

                    Case Else
                        ' Severe problem: should not happen!

                End Select
            Else
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If


        Catch ex As Exception
            MsgBox(sFunctionName + " " + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_sApplicationTitle)
        End Try

    End Sub

    Private Sub Cancel_Button_Click(sender As System.Object, e As System.EventArgs) Handles Cancel_Button.Click

        Const sFunctionName As String = "Cancel_Button_Click:"

        Try

            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()

        Catch ex As Exception
            MsgBox(sFunctionName + " " + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_sApplicationTitle)
        End Try


    End Sub

#End Region

#Region "Set/Get Properties / Access to the Manage the Selection Criteria values"

    ''' <summary>
    ''' Builds new CMappedNetworkDrive and CUNCPath objects from the arguments. The dialog edits
    ''' these new objects, not the caller's.
    ''' </summary>
    Public Sub DataUpload(ePathMappingKind As pathMappingKind, tMappedNetworkDriveConfiguration As CMappedNetworkDrive, tCUNCPathConfiguration As CUNCPath)

        Const sFunctionName As String = "DataUpload:"

        Try

            m_ePathMappingKind = ePathMappingKind
            m_MappedNetworkDriveConfiguration = New CMappedNetworkDrive(tMappedNetworkDriveConfiguration)
            m_UNCPathConfiguration = New CUNCPath(tCUNCPathConfiguration)

        Catch ex As Exception
            MsgBox(sFunctionName + " " + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_sApplicationTitle)
        End Try

    End Sub

    ''' <summary>
    ''' Hands back the dialog's own objects together with the kind. They hold the last input even
    ''' when the connection check for it failed.
    ''' </summary>
    Public Sub DataDownload(ByRef rePathMappingKind As pathMappingKind, ByRef rtMappedNetworkDriveConfiguration As CMappedNetworkDrive, ByRef rtCUNCPathConfiguration As CUNCPath)

        Const sFunctionName As String = "DataDownload:"

        Try

            rePathMappingKind = m_ePathMappingKind
            rtMappedNetworkDriveConfiguration = m_MappedNetworkDriveConfiguration
            rtCUNCPathConfiguration = m_UNCPathConfiguration

        Catch ex As Exception
            MsgBox(sFunctionName + " " + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_sApplicationTitle)
        End Try

    End Sub

    ''' <summary>
    ''' Both radio handlers write m_ePathMappingKind, and the button being unchecked writes
    ''' PMK_Undefined. The final value is right only as long as the handler of the newly checked
    ''' button runs after the other one.
    ''' </summary>
    Private Sub MappedNetworkDriveRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MappedNetworkDriveRadioButton.CheckedChanged

        Const sFunctionName As String = "MappedNetworkDriveRadioButton_CheckedChanged:"

        Try

            If MappedNetworkDriveRadioButton.Checked Then
                m_ePathMappingKind = pathMappingKind.PMK_MappedNetworkDrive
            Else
                m_ePathMappingKind = pathMappingKind.PMK_Undefined
            End If

        Catch ex As Exception
            MsgBox(sFunctionName + " " + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_sApplicationTitle)
        End Try


    End Sub

    Private Sub UNCPathRadioButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UNCPathRadioButton.CheckedChanged

        Const sFunctionName As String = "UNCPathRadioButton_CheckedChanged:"

        Try

            If UNCPathRadioButton.Checked Then
                m_ePathMappingKind = pathMappingKind.PMK_UNCPath
            Else
                m_ePathMappingKind = pathMappingKind.PMK_Undefined
            End If


        Catch ex As Exception
            MsgBox(sFunctionName + " " + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_sApplicationTitle)
        End Try

    End Sub

    Private Sub MNDFolderBrowserDialogButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MNDFolderBrowserDialogButton.Click

        Const sFunctionName As String = "MNDFolderBrowserDialogButton_Click:"

        Try

            Me.Cursor = Cursors.WaitCursor

            Dim fldDlg As New FolderBrowserDialog

            'Open the FolderBrowserDialog Dialog.
            fldDlg.Description = g_LocRM.GetString("STR_MappedDriveAndDirectory")
            ' Only existing folders can be chosen. The connection test writes into the chosen
            ' folder as it is.
            fldDlg.ShowNewFolderButton = False
            ' Possible values:
            ' System.Environment.SpecialFolder.Desktop
            ' System.Environment.SpecialFolder.MyComputer 
            ' System.Environment.SpecialFolder.MyDocuments 
            ' System.Environment.SpecialFolder.MyPictures
            fldDlg.RootFolder = Environment.SpecialFolder.MyComputer
            'Set Anfangspfad
            fldDlg.SelectedPath = MappedNetworkDriveTextBox.Text

            'Open the FolderBrowserDialog Dialog as a modal dialog box.
            If fldDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

                'Read path
                MappedNetworkDriveTextBox.Text = fldDlg.SelectedPath

            End If

            Me.Cursor = Cursors.Default


        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(sFunctionName + " " + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_sApplicationTitle)
        End Try

    End Sub

    Private Sub UNCFolderBrowserDialogButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UNCFolderBrowserDialogButton.Click

        Const sFunctionName As String = "UNCFolderBrowserDialogButton_Click:"

        Try

            Me.Cursor = Cursors.WaitCursor

            Dim fldDlg As New FolderBrowserDialog

            'Open the FolderBrowserDialog Dialog.
            fldDlg.Description = g_LocRM.GetString("STR_SelectTheUNCPathForTheUpload")
            ' Desktop as the root, unlike MyComputer for the mapped drive, keeps the network
            ' locations in the tree, where UNC shares are found.
            fldDlg.ShowNewFolderButton = False
            ' Possible values:
            ' System.Environment.SpecialFolder.Desktop
            ' System.Environment.SpecialFolder.MyComputer 
            ' System.Environment.SpecialFolder.MyDocuments 
            ' System.Environment.SpecialFolder.MyPictures
            fldDlg.RootFolder = Environment.SpecialFolder.Desktop
            'Setz Anfangspfad
            fldDlg.SelectedPath = UNCPathTextBox.Text

            'Open the FolderBrowserDialog Dialog as a modal dialog box.
            If fldDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

                'Read path
                UNCPathTextBox.Text = fldDlg.SelectedPath

            End If

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(sFunctionName + " " + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_sApplicationTitle)
        End Try


    End Sub

#End Region

#Region "Menu Handling and Help Menu Items"

    Private Sub HelpMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpMenuItem.Click

        Const sFunctionName As String = "HelpMenuItem_Click:"

        Try

            Me.Cursor = Cursors.WaitCursor

            HelpForm.Close()
            HelpForm.NavigateToHelpItem("MappingKindDlg")
            HelpForm.Show()

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox(sFunctionName + " " + ex.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, m_sApplicationTitle)
        End Try

    End Sub

#End Region


End Class
