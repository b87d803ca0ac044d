Imports System.IO
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A socat pty pair linked as /dev/ttyUSB(n) with the QSD stand-in (stubs/qsd) on its far end, its
''' state in a folder of its own that is also SONIC's data folder. SONIC's port is the near end.
''' </summary>
Public Class QsdLine
    Implements IDisposable
    Public ReadOnly Port, Folder As String
    Public ReadOnly Said As New List(Of String)
    ReadOnly socat, qsd As Process

    Public Sub New()
        Me.New("--line rs485")
    End Sub

    ''' <param name="state">The stand-in's state to start from, as JSON; its defaults if none.</param>
    Protected Sub New(ByVal options As String, Optional ByVal state As String = Nothing)
        Folder = Path.Combine(Path.GetTempPath(), "sonic-" & Guid.NewGuid().ToString("N").Substring(0, 8))
        Directory.CreateDirectory(Folder)
        If state IsNot Nothing Then File.WriteAllText(Folder & "/state.json", state)
        If options.StartsWith("--site") Then
            qsd = Start("dotnet", Root & "/stubs/qsd/bin/Debug/net10.0/qsd.dll --state " & Folder & "/state.json " & options)
            Port = ""
        Else
            Dim n As Integer = 0
            While File.Exists("/dev/ttyUSB" & n) Or Directory.Exists("/dev/ttyUSB" & n)
                n += 1
            End While
            Port = "/dev/ttyUSB" & n
            socat = Process.Start("socat", "pty,raw,echo=0,link=" & Port & " pty,raw,echo=0,link=" & Folder & "/device")
            While Not File.Exists(Folder & "/device")
                Thread.Sleep(50)
            End While
            qsd = Start("dotnet", Root & "/stubs/qsd/bin/Debug/net10.0/qsd.dll --port " & Folder & "/device --state " & Folder & "/state.json --trace " & options)
        End If
        While Not Said.Any()
            Thread.Sleep(50)
        End While
        Main.SFDPath = Folder & "/QSD"
        Main.com_ADDR = 0
        ' The main window is shown as SONIC shows it; the test host's own command line must not
        ' start the StarlogV4 command, so its timer is stopped before any message is handled.
        If Not Main.Visible Then
            Main.Show()
            Main.StarlogV4.Enabled = False
        End If
    End Sub

    Private Function Start(ByVal file As String, ByVal args As String) As Process
        Dim p As Process = Process.Start(New ProcessStartInfo(file, args) With {.RedirectStandardOutput = True, .UseShellExecute = False})
        AddHandler p.OutputDataReceived, Sub(s, e)
                                             If e.Data IsNot Nothing Then SyncLock Said : Said.Add(e.Data) : End SyncLock
                                         End Sub
        p.BeginOutputReadLine()
        Return p
    End Function

    ''' <summary>The stand-in's last line that contains what.</summary>
    Public Function Last(ByVal what As String) As String
        SyncLock Said
            Return Said.LastOrDefault(Function(l) l.Contains(what))
        End SyncLock
    End Function

    ''' <summary>
    ''' Loads the test scheme. Its old .sfd is renamed with the minute, so names taken this minute
    ''' are cleared first.
    ''' </summary>
    Public Sub Program()
        If Directory.Exists(Main.SFDPath) Then
            For Each f In Directory.GetFiles(Main.SFDPath, "TESTSCH_12345_*.sfd")
                File.Delete(f)
            Next
        End If
        Dialogs.Answer(Sub() Assert.True(SUBR.file_SCHEME(Root & "/003_SONIC/tests/data/TESTSCH.ldr")), "OK")
    End Sub

    ''' <summary>Opens SONIC's port on this line, as find_QSD does after a scan.</summary>
    Public Sub Connect(Optional ByVal type As String = "RS-485")
        COMIO.com_PORTNAME = Port
        COMIO.com_TYPE = type
        COMIO.com_BAUDRATE = "AUTO"
        ' The refresh timer stays off unless a test starts it.
        Main.SFRefreshTimer.Enabled = False
        Assert.True(SUBR.find_QSD())
    End Sub

    Public Shared ReadOnly Property Main As MF
        Get
            Return SONIC.My.MyProject.Forms.MF
        End Get
    End Property

    ''' <summary>The repository root, found from the test assembly's folder.</summary>
    Public Shared ReadOnly Property Root As String
        Get
            Dim d As String = AppDomain.CurrentDomain.BaseDirectory
            While Not Directory.Exists(Path.Combine(d, "stubs"))
                d = Path.GetDirectoryName(d.TrimEnd("/"c))
            End While
            Return d
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        COMIO.com_CLOSE()
        qsd.Kill()
        ' A killed socat leaves its link, which a later scan would try.
        If socat IsNot Nothing Then socat.Kill() : File.Delete(Port)
    End Sub
End Class

<CollectionDefinition("QSD")>
Public Class QsdCollection
    Implements ICollectionFixture(Of QsdLine)
End Class

''' <summary>
''' Answers the dialogs that an action opens, in order: a button's text for a message box (OK when
''' none is left), a file name for a file dialog, the text for an input box. Captions are kept.
''' </summary>
Public Module Dialogs
    Public ReadOnly Captions As New List(Of String)

    Public Sub Answer(ByVal action As Action, ParamArray answers() As String)
        Dim queue As New Queue(Of String)(answers)
        Dim t As New System.Windows.Forms.Timer With {.Interval = 150}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   Dim name As String = f.GetType().Name
                                   ' Mono's InputBox is a plain Form with a TextBox.
                                   If name <> "MessageBoxForm" And name <> "DialogForm" And f.GetType() IsNot GetType(Form) Then Continue For
                                   Captions.Add(f.Text)
                                   Dim a As String = If(queue.Count > 0, queue.Dequeue(), "OK")
                                   If name = "DialogForm" Then
                                       f.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = a
                                       f.Controls.OfType(Of Button).First(Function(b) b.Text = "Open" Or b.Text = "Save").PerformClick()
                                   ElseIf name = "MessageBoxForm" Then
                                       f.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = a).PerformClick()
                                   Else
                                       f.Controls.OfType(Of TextBox).First().Text = a
                                       f.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "OK").PerformClick()
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            action()
        Finally
            t.Stop()
        End Try
    End Sub

    ''' <summary>Runs work on the first shown form of type t that the action opens, as a user would.</summary>
    Public Sub Work(ByVal t As Type, ByVal work As Action(Of Form), ByVal action As Action)
        Dim done As Boolean = False
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 150}
        AddHandler timer.Tick, Sub()
                                   Dim f As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(o) o.GetType() Is t And o.Visible)
                                   If f Is Nothing Or done Then Return
                                   done = True
                                   work(f)
                               End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Stop()
        End Try
    End Sub

    ''' <summary>Lets the form's timers and events run for ms milliseconds.</summary>
    Public Sub Pump(ByVal ms As Integer)
        Dim until As Date = Date.Now.AddMilliseconds(ms)
        While Date.Now < until
            Application.DoEvents()
            Thread.Sleep(20)
        End While
    End Sub
End Module

''' <summary>SONIC's default form instances, the ones its modules use.</summary>
Public Module SonicForms
    Public ReadOnly Property Settings As SONIC.Settings
        Get
            Return SONIC.My.MyProject.Forms.Settings
        End Get
    End Property
    Public ReadOnly Property Config As SONIC.Config
        Get
            Return SONIC.My.MyProject.Forms.Config
        End Get
    End Property
    Public ReadOnly Property SDI12Config As SONIC.SDI12Config
        Get
            Return SONIC.My.MyProject.Forms.SDI12Config
        End Get
    End Property
    Public ReadOnly Property SDI12 As SONIC.SDI12
        Get
            Return SONIC.My.MyProject.Forms.SDI12
        End Get
    End Property
    Public ReadOnly Property Diagnostic As SONIC.Diagnostic
        Get
            Return SONIC.My.MyProject.Forms.Diagnostic
        End Get
    End Property
    Public ReadOnly Property Spectrum As SONIC.Spectrum
        Get
            Return SONIC.My.MyProject.Forms.Spectrum
        End Get
    End Property
    Public ReadOnly Property Level As SONIC.Level
        Get
            Return SONIC.My.MyProject.Forms.Level
        End Get
    End Property
    Public ReadOnly Property Flow As SONIC.Flow
        Get
            Return SONIC.My.MyProject.Forms.Flow
        End Get
    End Property
    Public ReadOnly Property Calibration As SONIC.Calibration
        Get
            Return SONIC.My.MyProject.Forms.Calibration
        End Get
    End Property
    Public ReadOnly Property GC As SONIC.GC
        Get
            Return SONIC.My.MyProject.Forms.GC
        End Get
    End Property
End Module
