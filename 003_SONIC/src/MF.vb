''' <summary>
''' Main window that holds the application-wide settings (date and time formats, default folders,
''' file extensions) and the most recently read device identity and measurement fields as public
''' fields that other code reads and writes. Menu handlers hand work to SUBR, GRAPH and modal dialog
''' forms. Most of them wrap the call in go_SUB("GO" or "GOVIS") and go_SUB("RET") so the status
''' refresh timer is paused and then restored, and tint the parent menu pink while it runs. Load
''' runs SUBR.init_SETUP, and when command-line arguments are present it arms the StarlogV4 timer,
''' which runs a one-shot command and may close the window. The device menus are enabled only after
''' a successful scan.
''' </summary>
Public Class MF
    Public SonicVersion As String = "V3.25 (V25)"
    Public Const SonicRev As Short = 325

    ' general
    Public DateFormat As String = "dd/MM/yy  "        ': dd/MM/yy "
    Public TimeFormat As String = "HH:mm:ss"          ': HH:mm:ss "
    ''' <summary>
    ''' These paths are computed once, from the working directory at form construction, so a later
    ''' change of current directory does not move them. The three per-type folders start equal to
    ''' the default but are separate fields that can diverge.
    ''' </summary>
    Public SFDefaultPath As String = System.IO.Directory.GetCurrentDirectory & "\" & "QSD"
    Public SFDPath As String = System.IO.Directory.GetCurrentDirectory & "\" & "QSD"      ': default filepath for Data Files
    Public SFPPath As String = System.IO.Directory.GetCurrentDirectory & "\" & "QSD"      ': default filepath for Level Programs
    Public SFFPath As String = System.IO.Directory.GetCurrentDirectory & "\" & "QSD"      ': default filepath for Firmware Files
    ''' <summary>
    ''' The config file sits directly in the working directory, not in the folder above.
    ''' </summary>
    Public SFCFile As String = System.IO.Directory.GetCurrentDirectory & "\" & "SONIC.cfg"
    Public Const SFDataExt As String = ".sfd"          ': *.sfd Raw data output
    Public Const SFProgExt As String = ".ldr"          ': *.ldr Level Program scheme
    Public Const SFDescExt As String = ".xml"          ': *.xml Scheme and data file
    Public Const SFFirmExt As String = ".txt"          ': *.txt Firmware download file
    Public Const SFFencExt As String = ".seb"          ': *.seb Firmware download file
    Public Const SFConfExt As String = ".cfg"          ': *.cfg SONIC config file
    Public Const SFSampExt As String = ".csv"          ': *.csv Sampled Window files
    Public Const SFCsetExt As String = ".csf"          ': *.csf Spectal File Settings
    ''' <summary>
    ''' Kept as text, separate from the Byte com_ADDR below, and starts at "0".
    ''' </summary>
    Public SD_com_ADDR As String = "0"

    ' sonflo variables
    Public com_ADDR As Byte = 0
    Public dev_SNUM As UInt32
    Public dev_TYPE As Byte = 0
    Public dev_REV As Byte = 0
    Public dev_VER As Byte = 0
    ''' <summary>
    ''' Bitmask of the opt constants below. Several options combine by addition; for example a value
    ''' of 5 (&amp;H1 + &amp;H4) means EC and VP are both present.
    ''' </summary>
    Public dev_OPT As Byte = 0                : ': hardware config options
    ''' <summary>
    ''' Each option constant is a distinct power of two (1, 2, 4, 8, 16, 32), so one And test
    ''' against dev_OPT isolates one option.
    ''' </summary>
    Public Const optEC As Double = &H1        : ': Sonic Electrical Conductor
    Public Const optDP As Double = &H2        : ': Sonic Differential Pressure
    Public Const optVP As Double = &H4        : ': Sonic Velocity Profiler
    Public Const optLG As Double = &H8        : ': Sonic Spectral Logging
    Public Const optDU As Double = &H10       : ': Sonic Direct Ultrasonic
    Public Const optVC As Double = &H20       : ': Sonic Real Time Variable Capacitance
    Public dev_FLG As UInt32 = 0              : ': hardware config flags
    Public dev_PCB As Byte = 0
    Public dev_FRM As Byte = 0
    Public dev_SCH As String = ""             : ': level program scheme
    Public dev_QSD As String                  : ': QSD version
    Public dev_FTU As String                  : ': QSD version
    Public dev_LOG As String                  : ': QSD version
    Public dev_CBUF As UInt32                 : ': Circular Buffer size
    ''' <summary>
    ''' Stored in hundredths. A raw 1234 means 12.34, and the Short range limits the value to
    ''' -327.68 through 327.67.
    ''' </summary>
    Public dev_PDepth As Short               : ': multiply by 0.01 to get the units
    Public dev_UDepth As Short               : ': multiply by 0.01 to get the units
    Public dev_WTemp As Short                : ': multiply by 0.01 to get the units
    Public dev_ECond As UInt32                : ': Electrical Conductivity
    Public dev_XAxis As Short
    Public dev_YAxis As Short

    'STARLOG V4
    Public SonsvrMode As Boolean = False
    Public AdvanceMode As Boolean = False
    Public FactoryMode As Boolean = False
    Public StarlogV4Mode As Boolean = False


    ''' <summary>
    ''' Set True by CanButton. Nothing in this form sets it back to False.
    ''' </summary>
    Public Cancel As Boolean = False

    Private Sub MF_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Fixed screen position of 50 pixels from the left and 5 from the top, applied on every
        ' load.
        Me.Location = New Point(50, 5)
        ' initialisation
        SUBR.init_SETUP()
        ' Command() returns the raw command-line argument text. Any non-empty text arms the
        ' StarlogV4 timer, whose Tick runs only after Load returns and the message loop starts, so
        ' the window is already initialised when the command executes.
        If Command() <> "" Then
            StarlogV4.Enabled = True
        End If
    End Sub

    Private Sub TIMEToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TIMEToolStripMenuItem.Click
        ' The pink tint marks the menu as busy for the length of the synchronous file_DISPLAY
        ' call. The tint is then reset.
        DisplayDATAToolStripMenuItem.BackColor = Color.LightPink
        ' The first argument selects the output kind. This form passes "TIME", "GRAPH", "TEXT" or
        ' ".CSV".
        GRAPH.file_DISPLAY("TIME", "", "", 0)
        DisplayDATAToolStripMenuItem.BackColor = Color.AliceBlue
    End Sub

    Private Sub CanButton_Click(sender As Object, e As EventArgs) Handles CanButton.Click
        Cancel = True
    End Sub

    Private Sub ExitButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub
    ' Refresh TIMER Handler

    Private Sub SFRefreshTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SFRefreshTimer.Tick
        ' update terminal messages
        If SFStatusGRP.Visible Then
            ' After the fast first tick set by test_MODE, the interval stretches to 5000 ms. The
            ' first status update then arrives almost at once and later ones arrive every 5
            ' seconds. While the group is hidden, ticks do nothing and the interval is left
            ' unchanged.
            SFRefreshTimer.Interval = 5000
            DisplayStatus()
        End If
    End Sub
    Private Sub SFButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SFButton.Click
        test_MODE()
    End Sub
    ''' <summary>
    ''' Toggles status polling. The pink back colour of SFButton is the only record that polling is
    ''' on, and go_SUB reads it to decide whether to restart the timer.
    ''' </summary>
    Sub test_MODE()
        If SFRefreshTimer.Enabled = False Then                          'Interrogation
            SFButton.BackColor = Color.Pink
            SFPanel.BackColor = Color.FloralWhite
            SFRefreshTimer.Enabled = True                               'Reset Interval ready to restart
            ' Starts at 50 ms so the first DisplayStatus happens almost immediately. The Tick
            ' handler then raises it to 5000.
            SFRefreshTimer.Interval = 50
        Else                                            'Data Storage
            SFButton.BackColor = Color.LightGreen
            SFPanel.BackColor = Color.Transparent
            SFRefreshTimer.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' "GO" hides the status group and stops polling, and "GOVIS" stops polling but leaves the
    ''' group visible. Both clear the two labels. Any other value, such as "RET", restarts the timer
    ''' only if polling was on, and it always shows the status group, even if the group was hidden
    ''' before the matching "GO".
    ''' </summary>
    Sub go_SUB(ByVal d As String)
        If d = "GO" Then
            SFStatusGRP.Visible = False
            SFRefreshTimer.Enabled = False
            LBBot.Text = ""
            LBTop.Text = ""
        ElseIf d = "GOVIS" Then
            SFRefreshTimer.Enabled = False
            LBBot.Text = ""
            LBTop.Text = ""
        Else
            ' Restarts polling only when test_MODE last left the button pink, so a paused state
            ' survives the dialog round trip.
            If SFButton.BackColor = Color.Pink Then
                SFRefreshTimer.Enabled = True
            End If
            SFStatusGRP.Visible = True
        End If
    End Sub
    Private Sub ConfigButton_Click(sender As Object, e As EventArgs)
        Config.ShowDialog()
    End Sub
    Private Sub ScanForSONFLOToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScanForSONFLOToolStripMenuItem.Click
        SFStatusGRP.Visible = False
        ' Forces a repaint so the hidden status group disappears before the blocking scan starts.
        Refresh()
        LOGGERToolStripMenuItem.Enabled = False
        ConigureSONFLOToolStripMenuItem.Enabled = False
        DIAGNOSITICSToolStripMenuItem.Enabled = False
        Cursor = Cursors.WaitCursor
        ' If find_QSD returns False, the three device menus stay disabled and the status group
        ' stays hidden.
        If find_QSD() Then
            LOGGERToolStripMenuItem.Enabled = True
            ConigureSONFLOToolStripMenuItem.Enabled = True
            DIAGNOSITICSToolStripMenuItem.Enabled = True
            SFStatusGRP.Visible = True
            ' SDI-12 diagnostics are offered only for that link type and are disabled otherwise,
            ' so a stale enable from an earlier scan is cleared.
            If com_TYPE = "SDI-12" Then
                SDI12ToolStripMenuItem.Enabled = True
            Else
                SDI12ToolStripMenuItem.Enabled = False
            End If
        End If
        Cursor = Cursors.Default
    End Sub

    Private Sub UnloadSONFLOToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UnloadSONFLOToolStripMenuItem.Click
        LOGGERToolStripMenuItem.BackColor = Color.LightPink
        Cursor = Cursors.WaitCursor
        ' "GOVIS" keeps the status panel on screen during the unload while polling is paused.
        go_SUB("GOVIS")
        SUBR.file_UNLOAD("")
        go_SUB("RET")
        LOGGERToolStripMenuItem.BackColor = Color.AliceBlue
        Cursor = Cursors.Default
    End Sub
    Private Sub GRAPHToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GRAPHToolStripMenuItem.Click
        DisplayDATAToolStripMenuItem.BackColor = Color.LightPink
        GRAPH.file_DISPLAY("GRAPH", "", "", 0)
        DisplayDATAToolStripMenuItem.BackColor = Color.AliceBlue
    End Sub
    Private Sub TEXTToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TEXTToolStripMenuItem.Click
        DisplayDATAToolStripMenuItem.BackColor = Color.LightPink
        GRAPH.file_DISPLAY("TEXT", "", "", 0)
        DisplayDATAToolStripMenuItem.BackColor = Color.AliceBlue
    End Sub
    Private Sub CSVSaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CSVSaveToolStripMenuItem.Click
        DisplayDATAToolStripMenuItem.BackColor = Color.LightPink
        GRAPH.file_DISPLAY(".CSV", "", "", 0)
        DisplayDATAToolStripMenuItem.BackColor = Color.AliceBlue
    End Sub
    Private Sub EXITToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EXITToolStripMenuItem.Click
        Me.Close()
    End Sub
    Private Sub SDI12ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SDI12ToolStripMenuItem.Click
        DIAGNOSITICSToolStripMenuItem.BackColor = Color.LightPink
        go_SUB("GOVIS")
        SDI12.ShowDialog()
        go_SUB("RET")
        DIAGNOSITICSToolStripMenuItem.BackColor = Color.AliceBlue
    End Sub
    Private Sub DSOToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DSOToolStripMenuItem.Click
        DIAGNOSITICSToolStripMenuItem.BackColor = Color.LightPink
        go_SUB("GO")
        Diagnostic.ShowDialog()
        go_SUB("RET")
        DIAGNOSITICSToolStripMenuItem.BackColor = Color.AliceBlue
    End Sub
    Private Sub DopplerSpectrumToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DopplerSpectrumToolStripMenuItem.Click
        go_SUB("GO")
        Spectrum.ShowDialog()
        go_SUB("RET")
    End Sub
    Private Sub ConfigureSONICToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConfigureSONICToolStripMenuItem.Click
        Config.ShowDialog()
    End Sub


    Private Sub ConigureSONFLOToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConigureSONFLOToolStripMenuItem.Click
        SETTINGSToolStripMenuItem.BackColor = Color.LightPink
        go_SUB("GO")
        Settings.ShowDialog()
        ' Disposed once closed, so each opening starts fresh: Load builds the table again.
        Settings.Dispose()
        go_SUB("RET")
        SETTINGSToolStripMenuItem.BackColor = Color.AliceBlue
    End Sub
    Private Sub ProgramSONFLOToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProgramSONFLOToolStripMenuItem.Click
        LOGGERToolStripMenuItem.BackColor = Color.LightPink
        go_SUB("GO")
        ' An empty argument is passed to SUBR.file_SCHEME here, as with the other SUBR file calls
        ' from this menu.
        SUBR.file_SCHEME("")
        go_SUB("RET")
        LOGGERToolStripMenuItem.BackColor = Color.AliceBlue
    End Sub
    Private Sub InitialiseSONFLOToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InitialiseSONFLOToolStripMenuItem.Click
        LOGGERToolStripMenuItem.BackColor = Color.LightPink
        SUBR.file_INILG()
        LOGGERToolStripMenuItem.BackColor = Color.AliceBlue
    End Sub
    Private Sub FirmwareUpgradeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FirmwareUpgradeToolStripMenuItem.Click
        DIAGNOSITICSToolStripMenuItem.BackColor = Color.LightPink
        go_SUB("GO")
        SUBR.file_PROM("", "")
        go_SUB("RET")
        DIAGNOSITICSToolStripMenuItem.BackColor = Color.AliceBlue
    End Sub
    Private Sub FLOWPROFILEToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FLOWPROFILEToolStripMenuItem.Click
        go_SUB("GO")
        Flow.ShowDialog()
        go_SUB("RET")
    End Sub
    Private Sub LEVELADJUSTToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LEVELADJUSTToolStripMenuItem.Click
        go_SUB("GO")
        Level.ShowDialog()
        go_SUB("RET")
    End Sub
    Private Sub SVR_NodeAddr_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SVR_NodeAddr.ValueChanged
        ' Makes the address control skip the range 5 to 127. Stepping up from 4 gives 5, which
        ' becomes 128, and stepping down from 128 gives 127, which becomes 4. Assigning Value
        ' raises ValueChanged again, but 128 and 4 match neither test, so the handler does not
        ' loop.
        If SVR_NodeAddr.Value = 5 Then SVR_NodeAddr.Value = 128 Else If SVR_NodeAddr.Value = 127 Then SVR_NodeAddr.Value = 4
    End Sub
    Private Sub SVR_Trace_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SVR_Trace.CheckedChanged
        SVR_Trace_ONOFF()
    End Sub
    Private Sub QSD0ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QSD0ToolStripMenuItem.Click
        ' The menu offers the same address set as the node control, 0 to 4 and 128.
        com_ADDR = 0
        ' The & marks the next character as the menu's keyboard mnemonic.
        ADDmi.Text = "&ADDR 0"
    End Sub
    Private Sub QSD1ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QSD1ToolStripMenuItem.Click
        com_ADDR = 1
        ADDmi.Text = "&ADDR 1"
    End Sub
    Private Sub QSD2ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QSD2ToolStripMenuItem.Click
        com_ADDR = 2
        ADDmi.Text = "&ADDR 2"
    End Sub
    Private Sub QSD3ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QSD3ToolStripMenuItem.Click
        com_ADDR = 3
        ADDmi.Text = "&ADDR 3"
    End Sub
    Private Sub QSD4ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QSD4ToolStripMenuItem.Click
        com_ADDR = 4
        ADDmi.Text = "&ADDR 4"
    End Sub
    Private Sub GSM128ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GSM128ToolStripMenuItem.Click
        com_ADDR = 128
        ADDmi.Text = "&ADDR 128"
    End Sub
    Private Sub SFServerButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SFServerButton.Click
        SVR_Open_Close()
    End Sub
    Private Sub SVR_RecTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SVR_RecTimer.Tick
        ' Received UDP data is picked up by polling on each timer tick rather than by an event.
        UDP_Receiver()
    End Sub
    Private Sub SVR_Disconnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SVR_Disconnect.Click
        SITE_Disconnect()
    End Sub
    Private Sub SetQSDClockToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetQSDClockToolStripMenuItem.Click
        set_CLOCK()
    End Sub
    Private Sub StarlogV4_Tick(sender As Object, e As EventArgs) Handles StarlogV4.Tick
        ' Disabled first so the command runs exactly once, even if it takes longer than the timer
        ' interval.
        Me.StarlogV4.Enabled = False
        Dim MESS As String = SONIC.StarlogV4.StarlogV4_command()
        ' A result of "SONIC" keeps the window open for interactive use. Any other result closes
        ' it, and non-empty text is shown to the user first.
        If MESS <> "SONIC" Then
            If MESS <> "" Then
                System.Windows.Forms.MessageBox.Show(MESS)
            End If
            Me.Close()
        End If
    End Sub
End Class
