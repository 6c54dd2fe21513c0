Imports System.Reflection
Imports System.Threading
Imports System.Xml

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One run of the program as a test drives it: the stand-in pads' devices file and log in a folder
''' of the test's own, no settings files beside the program before its first start, and the modal
''' dialogs answered as a user would answer them.
''' </summary>
Friend NotInheritable Class Session
    Implements IDisposable

    Public Const AlphaUsb As String = "31 A1000001 1.4.2 0"
    Public Const Omega2Usb As String = "11 O1000002 2.1.0 0"
    Public Const Omega1Usb As String = "11 O1000012 1.9.0 0"
    Public Const GammaVcom As String = "16 G1000003 1.3.0 3"
    Public Const DeltaUsb As String = "21 D1000004 1.0.7 0"
    Public Const SigmaVcom As String = "2 S1000005 1.8.1 4"

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "slideshow-" & Guid.NewGuid().ToString("N"))
    ''' <summary>The text of every message box, in the order they were shown.</summary>
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>Runs as each message box is shown, before it is answered.</summary>
    Public OnMessage As Action(Of String)

    Private ReadOnly m_Questions As New Queue(Of DialogResult)
    Private ReadOnly m_Dialogs As New Queue(Of Action(Of Form))
    Private ReadOnly m_Answered As New HashSet(Of Form)
    Private ReadOnly m_Timer As New System.Windows.Forms.Timer With {.Interval = 50}

    Public Sub New(ParamArray pads() As String)
        Directory.CreateDirectory(Folder)
        Environment.SetEnvironmentVariable("STPADLIB_DEVICES", Path.Combine(Folder, "devices.txt"))
        Environment.SetEnvironmentVariable("STPADLIB_LOG", Path.Combine(Folder, "log.txt"))
        SetPads(pads)
        For Each name As String In {"LocalSettings.xml", "ClientSettings.xml", "RemoteSettings.xml"}
            File.Delete(SettingsFile(name))
        Next
        AddHandler m_Timer.Tick, AddressOf AnswerDialogs
        m_Timer.Start()
    End Sub

    Public Shared Function SettingsFile(ByVal name As String) As String
        Return Path.Combine(Application.StartupPath, name)
    End Function

    Public Sub SetPads(ByVal ParamArray pads() As String)
        File.WriteAllLines(Path.Combine(Folder, "devices.txt"), pads)
    End Sub

    Public ReadOnly Property PadLog() As String()
        Get
            Dim sLog As String = Path.Combine(Folder, "log.txt")
            Return If(File.Exists(sLog), File.ReadAllLines(sLog), New String() {})
        End Get
    End Property

    ''' <summary>Starts the program's main window as the program does and lets it load.</summary>
    Public Function Start() As MainForm
        Dim form As New MainForm()
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>Lets the program write its settings files, then changes them before the real start.</summary>
    Public Sub PrepareSettings(ByVal change As Action(Of XmlDocument, XmlDocument))
        Dim form As New MainForm()
        form.Dispose()
        Dim local As New XmlDocument()
        Dim client As New XmlDocument()
        local.Load(SettingsFile("LocalSettings.xml"))
        client.Load(SettingsFile("ClientSettings.xml"))
        change(local, client)
        local.Save(SettingsFile("LocalSettings.xml"))
        client.Save(SettingsFile("ClientSettings.xml"))
    End Sub

    ''' <summary>A picture file of the given size, filled with the given colour.</summary>
    Public Function Picture(ByVal name As String, ByVal width As Integer, ByVal height As Integer, ByVal colour As Color) As String
        Dim sPath As String = Path.Combine(Folder, name)
        Using bitmap As New Bitmap(width, height)
            Using graph As Graphics = Graphics.FromImage(bitmap)
                graph.Clear(colour)
            End Using
            bitmap.Save(sPath, Imaging.ImageFormat.Png)
        End Using
        Return sPath
    End Function

    ''' <summary>
    ''' Loads a picture into a slot the way a slot's Open button goes on after its file dialog:
    ''' LoadPicture with the chosen file, then the slot's file name, remote name and offset.
    ''' </summary>
    Public Shared Function LoadSlot(ByVal form As MainForm, ByVal model As String, ByVal index As Integer, ByVal file As String) As SlideShowImageCtl
        Dim displaySizes As New Dictionary(Of String, Size) From {
            {"Alpha", New Size(G_CN_ALPHA_WIDTH, G_CN_ALPHA_HEIGHT)}, {"Omega", New Size(G_CN_OMEGA_WIDTH, G_CN_OMEGA_HEIGHT)},
            {"Gamma", New Size(G_CN_GAMMA_WIDTH, G_CN_GAMMA_HEIGHT)}, {"Delta", New Size(G_CN_DELTA_WIDTH, G_CN_DELTA_HEIGHT)},
            {"Sigma", New Size(G_CN_SIGMA_WIDTH, G_CN_SIGMA_HEIGHT)}}
        Dim slot As SlideShowImageCtl = DirectCast(DirectCast(Field(form, model & "SlideShowImagePanel"), Panel).Controls(index), SlideShowImageCtl)
        Dim args() As Object = {slot, displaySizes(model), file, New Point()}
        CallPrivate(form, "LoadPicture", args)
        Field(form, "m_" & model & "SlideShowConfiguration").m_Configurations(index).m_sLocalImageFileName = file
        If model = "Sigma" Then
            CallPrivate(form, "SigmaSetRemoteName", index, file)
        Else
            CallPrivate(form, model & "SetRemoteNameAndOffset", index, file, args(3))
        End If
        Return slot
    End Function

    ''' <summary>Types a character into a text box; True when the program swallowed it.</summary>
    Public Shared Function TypeRefused(ByVal box As TextBox, ByVal character As Char) As Boolean
        Dim e As New KeyPressEventArgs(character)
        GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, {e})
        Return e.Handled
    End Function

    ''' <summary>Presses a key as the keyboard does: focuses the control and hands its window's key processing the key-down message.</summary>
    Public Shared Sub PressKey(ByVal target As Control, ByVal key As Keys)
        target.Focus()
        Dim message As Message = Message.Create(target.Handle, &H100, New IntPtr(key), IntPtr.Zero)
        target.PreProcessControlMessage(message)
    End Sub

    ''' <summary>The next question (a Yes/No message box) gets this answer; unqueued questions get No.</summary>
    Public Sub AnswerQuestion(ByVal answer As DialogResult)
        m_Questions.Enqueue(answer)
    End Sub

    ''' <summary>The next modal window that is not a message box is handed to this action.</summary>
    Public Sub OnDialog(Of T As Form)(ByVal action As Action(Of T))
        m_Dialogs.Enqueue(Sub(form) action(DirectCast(form, T)))
    End Sub

    Private Sub AnswerDialogs(ByVal sender As Object, ByVal e As EventArgs)
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not form.Modal OrElse Not form.Visible OrElse m_Answered.Contains(form) Then
                Continue For
            End If
            m_Answered.Add(form)
            If form.GetType().Name = "MessageBoxForm" Then
                Dim sText As String = CStr(Field(form, "msgbox_text"))
                Messages.Add(sText)
                If OnMessage IsNot Nothing Then
                    OnMessage(sText)
                End If
                If CType(Field(form, "msgbox_buttons"), MessageBoxButtons) = MessageBoxButtons.YesNo Then
                    form.DialogResult = If(m_Questions.Count > 0, m_Questions.Dequeue(), DialogResult.No)
                Else
                    form.DialogResult = DialogResult.OK
                End If
            ElseIf m_Dialogs.Count > 0 Then
                ' Run after this tick returns: the timer does not tick again while its handler runs,
                ' and the dialog may show message boxes of its own.
                Dim action As Action(Of Form) = m_Dialogs.Dequeue()
                form.BeginInvoke(New Action(Sub() action(form)))
            End If
        Next
    End Sub

    ''' <summary>Pumps the window messages until the condition holds; False after five seconds.</summary>
    Public Shared Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(5)
        While Not condition()
            If DateTime.Now > until Then
                Return False
            End If
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Return True
    End Function

    ''' <summary>A field of the program's, or the control a WithEvents field holds.</summary>
    Public Shared Function Field(ByVal target As Object, ByVal name As String) As Object
        Dim type As Type = target.GetType()
        While type IsNot Nothing
            Dim info As FieldInfo = If(type.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance),
                                       type.GetField("_" & name, BindingFlags.NonPublic Or BindingFlags.Instance))
            If info IsNot Nothing Then
                Return info.GetValue(target)
            End If
            type = type.BaseType
        End While
        Throw New MissingFieldException(target.GetType().Name, name)
    End Function

    ''' <summary>Calls a private method of the program, handing ByRef arguments back in args.</summary>
    Public Shared Function CallPrivate(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, args)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Timer.Dispose()
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
            form.Dispose()
        Next
        Directory.Delete(Folder, True)
    End Sub
End Class
