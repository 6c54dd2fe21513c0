''' <summary>
''' Help window whose docked browser shows local help files or online pages chosen by
''' NavigateToHelpItem.
''' </summary>
Public Class HelpForm
#Region "Class Data Members"
    ' Form level string variables.
    Private m_sApplicationTitle As String   ' Title message box.
#End Region

#Region "Constructor" ' ------------------------------------------------------------------
    ''' <summary>
    ''' Constructor.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        Dim TraceMessage As String = "Constructor for Help Window."

        Try
            ' Get application title for message box.
            m_sApplicationTitle = g_LocRM.GetString("STR_AssemblyTitle")

            ' This method call is required by the Windows Form Designer.
            InitializeComponent()


            ' Add any initialization after the InitializeComponent() call.

        Catch excep As Exception
            MsgBox(TraceMessage & " " & excep.Message, MsgBoxStyle.Critical, "InitializeComponent() for Help Window")
        End Try

    End Sub
#End Region

#Region "Window, Toolbar Button and Menu Event Handlers" ' -------------------------------
    ''' <summary>
    ''' Set help window and web control size to parts of screen width and height
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub HelpForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim TraceMessage As String = "HelpForm_Load:"

        ' The bounds set below put the window on the right half of the primary screen, with a
        ' tenth of the height free above and below. For a 1920x1080 screen at 0,0 this gives x
        ' 960, y 108, width 960 and height 864. These bounds replace the designer's
        ' WindowsDefaultBounds.
        Try
            ' Change cursor to Wait Cursor.
            Me.Cursor = Cursors.WaitCursor

            ' Applications title in window caption
            Me.Text = m_sApplicationTitle & " " & g_LocRM.GetString("STR_Documentation")

            ' Maximized Help Page Fenster auf benötigte grösse reduziert.
            ' Laden der Screen specs
            Dim rctScreenBounds As Rectangle = System.Windows.Forms.Screen.PrimaryScreen.Bounds

            ' Maximum possible windows width and height
            Me.SetBounds(CInt(rctScreenBounds.X + (rctScreenBounds.Width / 2)), CInt(rctScreenBounds.Y + (rctScreenBounds.Height / 10)), CInt(rctScreenBounds.Width / 2), CInt(rctScreenBounds.Height - 2 * (rctScreenBounds.Height / 10)))

            ' Change cursor to default Cursor.
            Me.Cursor = Cursors.Default

        Catch excep As Exception
            ' Change cursor to default Cursor.
            Me.Cursor = Cursors.Default

            ' The cursor is reset first so the message box does not show the wait cursor.
            MsgBox(TraceMessage & " " & excep.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try

    End Sub

    ''' <summary>
    ''' Navigation to localized or non localized help item, respectively
    ''' </summary>
    ''' <param name="sHelpItem"></param>
    ''' <remarks></remarks>
    Public Sub NavigateToHelpItem(ByVal sHelpItem As String)

        Dim TraceMessage As String = "NavigateToHelpItem:"

        ' Navigate only starts loading, so page load failures never reach this Catch.
        Try
            ' Every German culture, such as de-DE, de-AT or de-CH, yields "de". All other
            ' languages get the non-localized pages.
            Dim slanguage As String = System.Threading.Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName
            ' StartupPath has no trailing backslash, so each local path starts with "\Help".
            Dim sPath As String = Application.StartupPath

            ' no direct linking to detail help items to support one help app for other culture
            If slanguage = "de" Then             ' German localized documentation

                Select Case sHelpItem
                    Case "Index"      ' open start page
                        HelpWebBrowser.Navigate(sPath & "\Help\de\index.html")

                    ' The topic key and the file name differ on purpose: this dialog's help is the
                    ' RemoteServerDlg page.
                    Case "MappingKindDlg"
                        HelpWebBrowser.Navigate(sPath & "\Help\de\RemoteServerDlg.html")

                    Case "AboutForm"      ' navigate to online page of device producer 
                        HelpWebBrowser.Navigate("https://www.obsanor.com/")

                    Case "ContactLanrevia"      ' navigate to online page of device producer 
                        HelpWebBrowser.Navigate("http://www.lanrevia.com/why-choose-lanrevia/")

                    Case "HomepageLanrevia"      ' navigate to online page of device producer 
                        HelpWebBrowser.Navigate("http://www.lanrevia.com")

                    ' An unknown, empty or Nothing topic lands here and opens the same online page
                    ' as "AboutForm".
                    Case Else
                        HelpWebBrowser.Navigate("https://www.obsanor.com/")
                End Select

            Else                            ' non localized documentation

                Select Case sHelpItem
                    Case "Index"      ' open start page
                        HelpWebBrowser.Navigate(sPath & "\Help\index.html")

                    Case "MappingKindDlg"
                        HelpWebBrowser.Navigate(sPath & "\Help\RemoteServerDlg.html")

                    Case "AboutForm"      ' navigate to online page of device producer 
                        HelpWebBrowser.Navigate("https://en.obsanor.com/")

                    Case "ContactLanrevia"      ' navigate to online page of device producer 
                        HelpWebBrowser.Navigate("http://www.lanrevia.com/why-choose-lanrevia/")

                    Case "HomepageLanrevia"      ' navigate to online page of device producer 
                        HelpWebBrowser.Navigate("http://www.lanrevia.com")

                    Case Else
                        HelpWebBrowser.Navigate("https://en.obsanor.com/")
                End Select
            End If

        Catch excep As Exception
            MsgBox(TraceMessage & " " & excep.Message, MsgBoxStyle.Critical, m_sApplicationTitle)
        End Try

    End Sub
#End Region


End Class
