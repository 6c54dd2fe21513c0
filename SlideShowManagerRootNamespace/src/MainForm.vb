' Sets up the application's main window, which holds one slide-show configuration per tab page, a
' path-mapping configuration and an STPadLib object whose DeviceDisconnected event is routed to
' this form. The constructor must run in a fixed order: the string resources first, then the
' startup path, the pad library and the configuration objects, then writing any missing settings
' files, and only then the designer controls. The menu handlers close the application or show the
' About dialog. Every handler catches its own exceptions and reports them in a message box whose
' text starts with the procedure name.
Imports System.Reflection
Imports System.IO
Imports System.Xml
Imports obsanor.STPadLibNet

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Class instance variables"
    ''' <summary>
    ''' The five configuration objects, one for each tab page, are Friend so that other code in the
    ''' assembly can read and change them directly.
    ''' </summary>
    Friend m_AlphaSlideShowConfiguration As CAlphaSlideShowConfiguration
    Friend m_OmegaSlideShowConfiguration As COmegaSlideShowConfiguration
    Friend m_GammaSlideShowConfiguration As CGammaSlideShowConfiguration
    Friend m_DeltaSlideShowConfiguration As CDeltaSlideShowConfiguration
    Friend m_SigmaSlideShowConfiguration As CSigmaSlideShowConfiguration
    ''' <summary>
    ''' The constructor sets this to PMK_Undefined, next to the mapped-drive and UNC configuration
    ''' objects it creates.
    ''' </summary>
    Private m_ePathMappingKind As pathMappingKind
    Private m_MappedNetworkDriveConfiguration As CMappedNetworkDrive
    Private m_UNCPathConfiguration As CUNCPath
    Private m_bRemoteServerConfigChanged As Boolean = True

    ''' <summary>
    ''' Read from the string resources in the constructor and used as the caption of the handlers'
    ''' error boxes.
    ''' </summary>
    Private m_sApplicationTitle As String

    ' Objekt von STPadLib.NET
    Private m_STPadLib As STPadLib

    ' Lokale Variable für offenes Gerät
    Private m_bDeviceOpen As Boolean

    ' Lokale Variable für DeviceID
    Private m_nDeviceID As Int32 = -1

    ' Lokale Variable des Pfad, in dem die Anwendung liegt und in dem die Konfigurationsdateien abgelegt werden
    Private m_sStartupPath As String
#End Region

#Region "Windows Form-Designer"

    'Erforderlich für den Windows Form-Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents is what lets the Handles clauses on this form's methods connect these controls to
    ''' their event procedures.
    ''' </summary>
    Friend WithEvents UploadProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents RemoteServerGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents NetworkPathLabel As System.Windows.Forms.Label
    Friend WithEvents NetworkPathTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SetRemoteServerButton As System.Windows.Forms.Button
    Friend WithEvents UploadToRemoteServerButton As System.Windows.Forms.Button
    Friend WithEvents ConfigUploadProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents UploadToAllButton As System.Windows.Forms.Button
    Friend WithEvents ConnectionLabel As System.Windows.Forms.Label
    Friend WithEvents SerialNumberLabel As System.Windows.Forms.Label
    Friend WithEvents FirmwareLabel As System.Windows.Forms.Label
    Friend WithEvents TypeLabel As System.Windows.Forms.Label
    Friend WithEvents KindOfDevicesComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents HelpDocumentationMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripHelpAboutSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PadTypeTabControl As System.Windows.Forms.TabControl
    Friend WithEvents AlphaTabPage As System.Windows.Forms.TabPage
    Friend WithEvents OmegaTabPage As System.Windows.Forms.TabPage
    Friend WithEvents AlphaPicturesGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents AlphaDurationLabel As System.Windows.Forms.Label
    Friend WithEvents AlphaDurationTextBox As System.Windows.Forms.TextBox
    Friend WithEvents OmegaPicturesGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents OmegaDurationLabel As System.Windows.Forms.Label
    Friend WithEvents OmegaDurationTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SigmaTabPage As System.Windows.Forms.TabPage
    Friend WithEvents SigmaPicturesGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ImagePathToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents GammaTabPage As System.Windows.Forms.TabPage
    Friend WithEvents GammaPicturesGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents GammaDurationLabel As System.Windows.Forms.Label
    Friend WithEvents GammaDurationTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DeltaTabPage As System.Windows.Forms.TabPage
    Friend WithEvents DeltaPicturesGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents DeltaDurationLabel As System.Windows.Forms.Label
    Friend WithEvents DeltaDurationTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DeltaSlideShowImagePanel As System.Windows.Forms.Panel
    Friend WithEvents SigmaSlideShowImagePanel As System.Windows.Forms.Panel
    Friend WithEvents GammaSlideShowImagePanel As System.Windows.Forms.Panel
    Friend WithEvents OmegaSlideShowImagePanel As System.Windows.Forms.Panel
    Friend WithEvents AlphaSlideShowImagePanel As System.Windows.Forms.Panel
#End Region
    ''' <summary>
    ''' Konstruktor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' The procedure name starts the error text, so a message box shows which routine failed.
        Const THIS_PROCEDURE As String = "Constructor for Main Window."
        Try
            ' The resource manager has to exist before any GetString call, including the title
            ' lookup on the next line. It looks up the embedded StringTable resource in this
            ' assembly.
            g_LocRM = New System.Resources.ResourceManager("SlideShowManagerRootNamespace.StringTable",
                                                           Assembly.GetExecutingAssembly())

            m_sApplicationTitle = g_LocRM.GetString("STR_AssemblyTitle")

            m_sStartupPath = Application.StartupPath
            ' Ends the path with a backslash so that file names can be joined to it directly; for
            ' example, a folder ending in "App" becomes "App\" and then "App\LocalSettings.xml".
            If Not m_sStartupPath.EndsWith("\") Then
                m_sStartupPath = m_sStartupPath & "\"
            End If

            ' Erzeugung eines Objektes von STPadLib.NET
            m_STPadLib = New STPadLib()

            ' Disconnect events from the pad library are handled by STPad_DeviceDisconnected on
            ' this form instance.
            AddHandler m_STPadLib.DeviceDisconnected, New DeviceDisconnectedEventHandler(AddressOf Me.STPad_DeviceDisconnected)

            '' Initialisierung der den Tabulatoren zugeordneten Pad-Konfigurationsinstanzen
            m_AlphaSlideShowConfiguration = New CAlphaSlideShowConfiguration()
            m_OmegaSlideShowConfiguration = New COmegaSlideShowConfiguration()
            m_GammaSlideShowConfiguration = New CGammaSlideShowConfiguration()
            m_DeltaSlideShowConfiguration = New CDeltaSlideShowConfiguration()
            m_SigmaSlideShowConfiguration = New CSigmaSlideShowConfiguration()

            m_ePathMappingKind = pathMappingKind.PMK_Undefined
            m_MappedNetworkDriveConfiguration = New CMappedNetworkDrive()
            m_UNCPathConfiguration = New CUNCPath()

            ' Or does not short-circuit, so all three File.Exists checks run. If any one of the
            ' files is missing, SaveSettings writes the settings again.
            If Not IO.File.Exists(m_sStartupPath & "LocalSettings.xml") Or
                Not IO.File.Exists(m_sStartupPath & "RemoteSettings.xml") Or
                Not IO.File.Exists(m_sStartupPath & "ClientSettings.xml") Then
                ' This runs before InitializeComponent, so the designer controls do not exist yet
                ' when SaveSettings is called.
                SaveSettings()
            End If

            InitializeComponent()

        Catch exc As Exception
            MsgBox(THIS_PROCEDURE & " " & exc.Message, MsgBoxStyle.Critical, "InitializeComponent() for Main Window")
        End Try

    End Sub

    ''' <summary>
    ''' Event Handler for Menu FileClose
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FileCloseMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileCloseMenuItem.Click

        Const THIS_PROCEDURE As String = "FileCloseMenuItem_Click:"

        Try
            ' The wait cursor stays on while the window closes and the application exits.
            Cursor = Cursors.WaitCursor

            ' The window is closed first, so that FormClosed saves the settings on runtimes whose
            ' Application.Exit does not raise it. Application.Exit returns to this handler after
            ' asking all message loops to end, so the cursor reset below still runs.
            Me.Close()
            Application.Exit()

            Cursor = Cursors.Default

        Catch exc As Exception
            ' The cursor is reset here as well, so a failure does not leave the wait cursor
            ' showing.
            Cursor = Cursors.Default
            MsgBox(THIS_PROCEDURE & " " & exc.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try

    End Sub

    ''' <summary>
    ''' Event Handler for Menu HelpAbout
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub HelpAboutMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpAboutMenuItem.Click
        Const THIS_PROCEDURE As String = "HelpAboutMenuItem_Click:"

        Try
            Cursor = Cursors.WaitCursor

            ' ShowDialog is modal and blocks until the About form is closed. Because of that, the
            ' main form keeps the wait cursor until the next line runs.
            My.Forms.AboutForm.ShowDialog(Me)

            Cursor = Cursors.Default

        Catch exc As Exception
            ' The cursor is reset before the error message, so the wait cursor does not stay on
            ' screen while the message box is open.
            Cursor = Cursors.Default
            MsgBox(THIS_PROCEDURE & " " & exc.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try

    End Sub

End Class
