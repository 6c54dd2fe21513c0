''' <summary>
''' Holds program-wide shared state and constants: a resource manager, per-kind image counts, screen
''' sizes, settings file and key names, and duration limits and defaults in milliseconds. It wraps
''' the Windows mpr.dll connection calls, so a drive letter can be mapped to a remote share and
''' unmapped again; mapping tries the current logon first and then explicit credentials. The
''' configuration classes form the in-memory model. Each slideshow class builds a fixed array of
''' per-image records in its constructor and keeps one shared duration, and the two path classes
''' carry a network location and have copy constructors.
''' </summary>
Public Module MainModule
    ''' <summary>
    ''' Declared without a value, so it stays Nothing until some caller assigns it.
    ''' </summary>
    Public g_LocRM As Resources.ResourceManager

    ''' <summary>
    ''' Number of image records each slideshow constructor creates. The arrays below use these as
    ''' upper bounds, so VB gives them one more slot than is filled: 10 gives indices 0 to 10, with
    ''' 0 to 9 populated.
    ''' </summary>
    Public Const G_CN_ALPHA_DIMENSION As UInt32 = 10
    Public Const G_CN_OMEGA_DIMENSION As UInt32 = 10
    Public Const G_CN_GAMMA_DIMENSION As UInt32 = 10
    Public Const G_CN_DELTA_DIMENSION As UInt32 = 31
    Public Const G_CN_SIGMA_DIMENSION As UInt32 = 1

    ''' <summary>
    ''' Width and height pairs per kind; Alpha's 768 by 1366 is the only pair whose width is smaller
    ''' than its height.
    ''' </summary>
    Public Const G_CN_ALPHA_WIDTH As Integer = 768
    Public Const G_CN_ALPHA_HEIGHT As Integer = 1366
    Public Const G_CN_OMEGA_WIDTH As Integer = 640
    Public Const G_CN_OMEGA_HEIGHT As Integer = 480
    Public Const G_CN_GAMMA_WIDTH As Integer = 800
    Public Const G_CN_GAMMA_HEIGHT As Integer = 480
    Public Const G_CN_DELTA_WIDTH As Integer = 1280
    Public Const G_CN_DELTA_HEIGHT As Integer = 800
    Public Const G_CN_SIGMA_WIDTH As Integer = 320
    Public Const G_CN_SIGMA_HEIGHT As Integer = 160

    ''' <summary>
    ''' Only the file names are fixed here; no folder is attached to them.
    ''' </summary>
    Public Const G_CS_LOCAL_SETTINGS_FILE_NAME As String = "LocalSettings.xml"
    Public Const G_CS_REMOTE_SETTINGS_FILE_NAME As String = "RemoteSettings.xml"
    Public Const G_CS_CLIENT_SETTINGS_FILE_NAME As String = "ClientSettings.xml"

    ''' <summary>
    ''' Text names for configuration groups and per-image fields; several correspond by name to
    ''' fields of the classes below, for example X and Y to m_nX and m_nY.
    ''' </summary>
    Public Const G_CS_CONFIGURATIONS As String = "Configurations"
    Public Const G_CS_ALPHA_CONFIGURATION As String = "AlphaConfiguration"
    Public Const G_CS_OMEGA_CONFIGURATION As String = "OmegaConfiguration"
    Public Const G_CS_GAMMA_CONFIGURATION As String = "GammaConfiguration"
    Public Const G_CS_DELTA_CONFIGURATION As String = "DeltaConfiguration"
    Public Const G_CS_SIGMA_CONFIGURATION As String = "SigmaConfiguration"

    Public Const G_CS_IMAGE As String = "Image"
    Public Const G_CS_REMOTE_IMAGE_FILE_NAME As String = "RemoteImageFileName"
    Public Const G_CS_LOCAL_IMAGE_FILE_NAME As String = "LocalImageFileName"
    Public Const G_CS_X As String = "X"
    Public Const G_CS_Y As String = "Y"
    Public Const G_CS_USE_INDIVIDUAL_DURATION As String = "UseIndividualDuration"
    Public Const G_CS_INDIVIDUAL_DURATION As String = "IndividualDuration"
    Public Const G_CS_IMAGE_SHOW_TYPE As String = "ImageShowType"

    Public Const G_CS_DURATION As String = "Duration"

    Public Const G_CS_PATH_MAPPING_KIND As String = "PathMappingKind"

    Public Const G_CS_MAPPED_NETWORK_DRIVE As String = "MappedNetworkDrive"

    Public Const G_CS_UNC_PATH As String = "UNCPath"
    Public Const G_CS_PATH As String = "Path"
    Public Const G_CS_USER_NAME As String = "UserName"
    Public Const G_CS_USER_PASSWORD As String = "UserPassword"

    Public Const G_CS_GMT_TIME As String = "GMTTime"

    Public Const G_CS_ALPHA_DIRECTORY As String = "AlphaDirectory"
    Public Const G_CS_OMEGA_DIRECTORY As String = "OmegaDirectory"
    Public Const G_CS_GAMMA_DIRECTORY As String = "GammaDirectory"
    Public Const G_CS_DELTA_DIRECTORY As String = "DeltaDirectory"
    Public Const G_CS_SIGMA_DIRECTORY As String = "SigmaDirectory"

    ''' <summary>
    ''' Durations are counted in these units, and 1000 per second makes them milliseconds: the
    ''' default of 1000 is one second and the minimum of 100 is a tenth of a second.
    ''' </summary>
    Public Const G_CL_DURATION_UNITS_IN_A_SECOND As Long = 1000
    Public Const G_CL_ALPHA_MIN_DURATION As Long = 100
    Public Const G_CL_ALPHA_MAX_DURATION As Long = 300000 '5 minutes = 300 seconds = 300,000 milliseconds
    Public Const G_CL_ALPHA_DEFAULT_DURATION As Long = 1000
    Public Const G_CL_OMEGA_MIN_DURATION As Long = 100
    Public Const G_CL_OMEGA_MAX_DURATION As Long = 300000 '5 minutes = 300 seconds = 300,000 milliseconds
    Public Const G_CL_OMEGA_DEFAULT_DURATION As Long = 1000
    Public Const G_CL_GAMMA_MIN_DURATION As Long = 100
    ''' <summary>
    ''' Gamma and Delta have a lower ceiling than the 300000 allowed for Alpha and Omega.
    ''' </summary>
    Public Const G_CL_GAMMA_MAX_DURATION As Long = 255000 '4,25 minutes = 255 seconds = 255,000 milliseconds
    Public Const G_CL_GAMMA_DEFAULT_DURATION As Long = 1000
    Public Const G_CL_DELTA_MIN_DURATION As Long = 100
    Public Const G_CL_DELTA_MAX_DURATION As Long = 255000 '4,25 minutes = 255 seconds = 255,000 milliseconds
    Public Const G_CL_DELTA_DEFAULT_DURATION As Long = 1000
    ''' <summary>
    ''' Assigned to m_lDuration by the Alpha, Omega, Gamma and Delta constructors; it equals each
    ''' per-kind default above.
    ''' </summary>
    Public Const G_CL_DEFAULT_DURATION As Long = 1000

    Public Const G_CL_DEFAULT_INDIVIDUAL_DURATION As Long = 1000
    ''' <summary>
    ''' Per-image defaults applied by CImageConfiguration.ResetImageConfiguration: individual
    ''' duration off, set to one second, and shown while running.
    ''' </summary>
    Public Const G_CE_DEFAULT_USE_INDIVIDUAL_DURATION As CheckState = CheckState.Unchecked

    Public Const G_CE_DEFAULT_IMAGE_SHOW_TYPE As imageShowType = imageShowType.IST_ShowAtRunning

    ''' <summary>
    ''' -1 is the same value every enum below uses for its Undefined member.
    ''' </summary>
    Public Const G_CN_DEFAULT_TARGET As Integer = -1

    ''' <summary>
    ''' NETRESOURCE.dwType value that requests a disk resource rather than a printer.
    ''' </summary>
    Private Const RESOURCETYPE_DISK As Integer = 1

    ''' <summary>
    ''' ANSI entry points of the Windows networking API; both return 0 on success and an error code
    ''' otherwise, and the wrappers below check only for 0.
    ''' </summary>
    Private Declare Function WNetAddConnection2 Lib "mpr.dll" Alias "WNetAddConnection2A" (ByRef lpNetResource As NETRESOURCE, ByVal lpPassword As String, ByVal lpUserName As String, ByVal dwFlags As Int32) As Int32
    Private Declare Function WNetCancelConnection2 Lib "mpr.dll" Alias "WNetCancelConnection2A" (ByVal lpName As String, ByVal dwFlags As Int32, ByVal fForce As Int32) As Int32

    ''' <summary>
    ''' Connects a drive letter to a remote share and returns True if either of two attempts reports
    ''' success.
    ''' </summary>
    Public Function MapDrive(ByVal sLocalName As String, _
                             ByVal sRemoteName As String, _
                             ByVal sUsername As String, _
                             ByVal sPassword As String) As Boolean

        Dim nl As NETRESOURCE
        ' Passing Nothing for both password and user name makes the first attempt use the current
        ' logon's credentials.
        Dim lpNullString As String = Nothing

        ' Accepts "Z" or "Z:"; the API needs the colon form, so "Z" becomes "Z:".
        If Not sLocalName.EndsWith(":") Then
            sLocalName = sLocalName & ":"
        End If

        nl.lpRemoteName = sRemoteName
        nl.lpLocalName = sLocalName
        ' Scope, display type, usage, comment and provider keep the structure's default of 0 or
        ' Nothing; only the type and the two names are set.
        nl.dwType = RESOURCETYPE_DISK
        ' Falls back to the supplied credentials only when the current-logon attempt fails. The
        ' second result decides the return value, so the error code is dropped and the caller sees
        ' only False.
        If WNetAddConnection2(nl, lpNullString, lpNullString, 0) <> 0 Then
            If WNetAddConnection2(nl, sPassword, sUsername, 0) <> 0 Then
                Return False
            End If
        End If
        Return True

    End Function

    ''' <summary>
    ''' Cancels the connection on the drive letter and returns True only when the API reports 0.
    ''' </summary>
    Public Function UnMapDrive(ByVal sLocalName As String, Optional ByVal ForceDisconnect As Boolean = True) As Boolean

        If Not sLocalName.EndsWith(":") Then
            sLocalName = sLocalName & ":"
        End If

        ' CInt(True) is -1 in VB, which the API treats as nonzero, so the default forces the
        ' disconnect even with open files; False passes 0.
        Return WNetCancelConnection2(sLocalName, 0, CInt(ForceDisconnect)) = 0 'True = Don't take "No" for an answer

    End Function

    ''' <summary>
    ''' Managed layout of the Win32 NETRESOURCE record, passed ByRef so the API receives a pointer;
    ''' fields must keep this order because marshalling follows declaration order.
    ''' </summary>
    Public Structure NETRESOURCE
        Dim dwScope As Integer
        Dim dwType As Integer
        Dim dwDisplayType As Integer
        Dim dwUsage As Integer
        Dim lpLocalName As String
        Dim lpRemoteName As String
        Dim lpComment As String
        Dim lpProvider As String
    End Structure

#Region "Main enumerations"

    Public Enum kindOfDevices
        KOD_Undefined = -1
        KOD_USBDevices = 0
        KOD_VCOMDevices = 1
        KOD_AllDevices = 2
    End Enum

    ''' <summary>
    ''' Delta comes first and Sigma last here, unlike the Alpha-first order of the constants above.
    ''' </summary>
    Public Enum tabCtlType
        TCT_Undefined = -1
        TCT_Delta = 0
        TCT_Gamma = 1
        TCT_Omega = 2
        TCT_Alpha = 3
        TCT_Sigma = 4
    End Enum

    ''' <summary>
    ''' Values pair up per kind, with the VCOM entry equal to the USB entry plus one; for Alpha
    ''' these are 31 and 32.
    ''' </summary>
    Public Enum padFactoryType
        PFT_Undefined = -1
        PFT_SigmaUSB = 1
        PFT_SigmaVCOM = 2
        PFT_OmegaUSB = 11
        PFT_OmegaVCOM = 12
        PFT_GammaUSB = 15
        PFT_GammaVCOM = 16
        PFT_DeltaUSB = 21
        PFT_DeltaVCOM = 22
        PFT_AlphaUSB = 31
        PFT_AlphaVCOM = 32
    End Enum

    Public Enum padOmegaType
        POT_Undefined = -1
        POT_Omega1 = 0
        POT_Omega2 = 1
    End Enum

    ''' <summary>
    ''' The two defined kinds correspond by name to the CMappedNetworkDrive and CUNCPath classes
    ''' below.
    ''' </summary>
    Public Enum pathMappingKind
        PMK_Undefined = -1
        PMK_MappedNetworkDrive = 0
        PMK_UNCPath = 1
    End Enum

    ''' <summary>
    ''' IST_ShowAtRunning is the default given to each new image record.
    ''' </summary>
    Public Enum imageShowType
        IST_Undefined = -1
        IST_ShowAtBegin = 0
        IST_ShowAtRunning = 1
        IST_ShowAtEnd = 2
    End Enum

#End Region

#Region "Configuration classes"

    ''' <summary>
    ''' File-name pair for one image with no position or timing; the Sigma configuration uses it
    ''' as-is, and CImageConfiguration builds on it.
    ''' </summary>
    Public Class CSimpleImageConfiguration
        Public m_sLocalImageFileName As String

        Public m_sRemoteImageFileName As String

        Public Sub New()
            ResetImageConfiguration()
        End Sub

        ''' <summary>
        ''' Sets empty strings rather than Nothing, so callers can compare or concatenate without a
        ''' null check.
        ''' </summary>
        Public Sub ResetImageConfiguration()
            m_sLocalImageFileName = String.Empty
            m_sRemoteImageFileName = String.Empty
        End Sub
    End Class

    ''' <summary>
    ''' Adds a position, an optional per-image duration and a show type to the two file names.
    ''' </summary>
    Public Class CImageConfiguration
        Inherits CSimpleImageConfiguration

        Public m_nX As Integer
        Public m_nY As Integer
        Public m_eUseIndividualDuration As CheckState
        Public m_lIndividualDuration As Long
        Public m_eImageShowType As imageShowType

        ''' <summary>
        ''' The base constructor runs first and clears the names through its own reset; this call
        ''' then runs the full reset below.
        ''' </summary>
        Public Sub New()
            ResetImageConfiguration()
        End Sub

        ''' <summary>
        ''' Overloads with the same signature hides the base method rather than overriding it, so a
        ''' call through a CSimpleImageConfiguration reference clears only the names. This version
        ''' clears the names itself, then sets position 0,0 and the duration and show-type defaults.
        ''' </summary>
        Public Overloads Sub ResetImageConfiguration()
            m_sLocalImageFileName = String.Empty
            m_sRemoteImageFileName = String.Empty
            m_nX = 0
            m_nY = 0
            m_eUseIndividualDuration = G_CE_DEFAULT_USE_INDIVIDUAL_DURATION
            m_lIndividualDuration = G_CL_DEFAULT_INDIVIDUAL_DURATION
            m_eImageShowType = G_CE_DEFAULT_IMAGE_SHOW_TYPE
        End Sub
    End Class

    Public Class CAlphaSlideShowConfiguration
        ''' <summary>
        ''' The upper bound G_CN_ALPHA_DIMENSION gives indices 0 to 10; the constructor fills 0 to 9
        ''' and slot 10 stays Nothing.
        ''' </summary>
        Public m_Configurations(G_CN_ALPHA_DIMENSION) As CImageConfiguration
        Public m_lDuration As Long

        ''' <summary>
        ''' Any exception is shown in a critical message box and the object is still returned,
        ''' possibly only partly filled.
        ''' </summary>
        Public Sub New()
            Dim sMethodName As String = "Constructor for CAlphaSlideShowConfiguration."
            Try
                Dim i As Integer
                For i = 0 To G_CN_ALPHA_DIMENSION - 1
                    m_Configurations(i) = New CImageConfiguration
                Next
                m_lDuration = G_CL_DEFAULT_DURATION
            Catch Ex As Exception
                MsgBox(sMethodName + " " + Ex.Message, MsgBoxStyle.Critical, "MainModule")
            End Try
        End Sub

        ''' <summary>
        ''' Restores one record to defaults in place; i must name a created record, 0 to
        ''' G_CN_ALPHA_DIMENSION - 1, otherwise the call throws.
        ''' </summary>
        Public Sub ResetImageConfiguration(ByVal i As Integer)
            m_Configurations(i).ResetImageConfiguration()
        End Sub
    End Class

    ''' <summary>
    ''' Same layout, construction and reset rule as the Alpha class, sized by G_CN_OMEGA_DIMENSION.
    ''' </summary>
    Public Class COmegaSlideShowConfiguration
        Public m_Configurations(G_CN_OMEGA_DIMENSION) As CImageConfiguration
        Public m_lDuration As Long

        Public Sub New()
            Dim sMethodName As String = "Constructor for COmegaSlideShowConfiguration."
            Try
                Dim i As Integer
                For i = 0 To G_CN_OMEGA_DIMENSION - 1
                    m_Configurations(i) = New CImageConfiguration
                Next
                m_lDuration = G_CL_DEFAULT_DURATION
            Catch Ex As Exception
                MsgBox(sMethodName + " " + Ex.Message, MsgBoxStyle.Critical, "MainModule")
            End Try
        End Sub

        Public Sub ResetImageConfiguration(ByVal i As Integer)
            m_Configurations(i).ResetImageConfiguration()
        End Sub
    End Class

    ''' <summary>
    ''' Same as the Alpha class, sized by G_CN_GAMMA_DIMENSION.
    ''' </summary>
    Public Class CGammaSlideShowConfiguration
        Public m_Configurations(G_CN_GAMMA_DIMENSION) As CImageConfiguration
        Public m_lDuration As Long

        Public Sub New()
            Dim sMethodName As String = "Constructor for CGammaSlideShowConfiguration."
            Try
                Dim i As Integer
                For i = 0 To G_CN_GAMMA_DIMENSION - 1
                    m_Configurations(i) = New CImageConfiguration
                Next
                m_lDuration = G_CL_DEFAULT_DURATION
            Catch Ex As Exception
                MsgBox(sMethodName + " " + Ex.Message, MsgBoxStyle.Critical, "MainModule")
            End Try
        End Sub

        Public Sub ResetImageConfiguration(ByVal i As Integer)
            m_Configurations(i).ResetImageConfiguration()
        End Sub
    End Class

    ''' <summary>
    ''' Same as the Alpha class, but with 31 records: indices 0 to 30 are filled in an array that
    ''' runs to 31.
    ''' </summary>
    Public Class CDeltaSlideShowConfiguration
        Public m_Configurations(G_CN_DELTA_DIMENSION) As CImageConfiguration
        Public m_lDuration As Long

        Public Sub New()
            Dim sMethodName As String = "Constructor for CDeltaSlideShowConfiguration."
            Try
                Dim i As Integer
                For i = 0 To G_CN_DELTA_DIMENSION - 1
                    m_Configurations(i) = New CImageConfiguration
                Next
                m_lDuration = G_CL_DEFAULT_DURATION
            Catch Ex As Exception
                MsgBox(sMethodName + " " + Ex.Message, MsgBoxStyle.Critical, "MainModule")
            End Try
        End Sub

        Public Sub ResetImageConfiguration(ByVal i As Integer)
            m_Configurations(i).ResetImageConfiguration()
        End Sub
    End Class

    ''' <summary>
    ''' Holds only file-name records and no shared duration; with a dimension of 1, the constructor
    ''' creates record 0 only.
    ''' </summary>
    Public Class CSigmaSlideShowConfiguration
        Public m_Configurations(G_CN_SIGMA_DIMENSION) As CSimpleImageConfiguration
        Public Sub New()
            Dim sMethodName As String = "Constructor for CSigmaSlideShowConfiguration."
            Try
                Dim i As Integer
                For i = 0 To G_CN_SIGMA_DIMENSION - 1
                    m_Configurations(i) = New CSimpleImageConfiguration
                Next
            Catch Ex As Exception
                MsgBox(sMethodName + " " + Ex.Message, MsgBoxStyle.Critical, "MainModule")
            End Try
        End Sub

        ''' <summary>
        ''' Calls the base-class reset, which clears only the two file names.
        ''' </summary>
        Public Sub ResetImageConfiguration(ByVal i As Integer)
            m_Configurations(i).ResetImageConfiguration()
        End Sub
    End Class

    ''' <summary>
    ''' Holds a path only; unlike CUNCPath, it has no credential fields.
    ''' </summary>
    Public Class CMappedNetworkDrive
        Public m_sPath As String

        Public Sub New()
            Dim sMethodName As String = "Constructor for CMappedNetworkDrive()."
            Try
                m_sPath = String.Empty
            Catch Ex As Exception
                MsgBox(sMethodName + " " + Ex.Message, MsgBoxStyle.Critical, "MainModule")
            End Try
        End Sub

        ''' <summary>
        ''' Strings are immutable, so copying the reference gives an independent copy. ByRef has no
        ''' further effect because the argument is never reassigned, and a Nothing argument throws
        ''' inside the Try, leaving m_sPath as Nothing after the message box.
        ''' </summary>
        Public Sub New(ByRef rMappedNetworkDrive As CMappedNetworkDrive)
            Dim sMethodName As String = "Constructor for CMappedNetworkDrive(string)."
            Try
                m_sPath = rMappedNetworkDrive.m_sPath
            Catch Ex As Exception
                MsgBox(sMethodName + " " + Ex.Message, MsgBoxStyle.Critical, "MainModule")
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' Network path with its own user name and password, kept as plain public fields that start as
    ''' empty strings.
    ''' </summary>
    Public Class CUNCPath
        Public m_sPath As String
        Public m_sUserName As String
        Public m_sUserPassword As String

        Public Sub New()
            Dim sMethodName As String = "Constructor for CUNCPath."
            Try
                m_sPath = String.Empty
                m_sUserName = String.Empty
                m_sUserPassword = String.Empty
            Catch Ex As Exception
                MsgBox(sMethodName + " " + Ex.Message, MsgBoxStyle.Critical, "MainModule")
            End Try
        End Sub

        ''' <summary>
        ''' Copies all three fields; a Nothing argument fails on the first read, so none of them is
        ''' set.
        ''' </summary>
        Public Sub New(ByRef rUNCPath As CUNCPath)
            Dim sMethodName As String = "Constructor for CUNCPath(string)."
            Try
                m_sPath = rUNCPath.m_sPath
                m_sUserName = rUNCPath.m_sUserName
                m_sUserPassword = rUNCPath.m_sUserPassword
            Catch Ex As Exception
                MsgBox(sMethodName + " " + Ex.Message, MsgBoxStyle.Critical, "MainModule")
            End Try
        End Sub
    End Class

#End Region

End Module
