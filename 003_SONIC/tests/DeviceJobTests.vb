Imports System.IO

''' <summary>The device jobs of the main window, through SONIC's modules against the QSD stand-in.</summary>
<Collection("QSD")>
Public Class DeviceJobTests
    ReadOnly qsd As QsdLine
    ReadOnly Main As MF = QsdLine.Main

    Public Sub New(ByVal qsd As QsdLine)
        Me.qsd = qsd
    End Sub

    <Fact>
    Public Sub Scan_FindsTheStandIn_ShowsItsStatus_AndNothingOnALineWithout()
        ' Setting port name, line type and baud rate all to "AUTO" makes find_QSD search for the
        ' device instead of opening a fixed port.
        COMIO.com_PORTNAME = "AUTO"
        COMIO.com_TYPE = "AUTO"
        COMIO.com_BAUDRATE = "AUTO"
        Assert.True(SUBR.find_QSD())
        Assert.StartsWith("Using /dev/ttyUSB", Main.ComState.Text)
        Assert.Contains("12345", Main.SFData.Text)
        Assert.Contains("Depth(U):", Main.SFLabel.Text)
        Assert.Equal(5, Main.dev_TYPE)

        COMIO.com_PORTNAME = qsd.Folder & "/nothing"
        Assert.False(SUBR.find_QSD())
        Assert.Equal("COM Port or QSD not-found. Check connection and try again", Main.ComState.Text)
        ' Reconnects so that later tests sharing the fixture find the line open again.
        qsd.Connect()
    End Sub

    <Fact>
    Public Sub AddrMenu_AddressesTheQsdChosen()
        qsd.Connect()
        ' The ADDR menu text follows the QSD chosen. With address 2 set, Com_Ping(1) returns
        ' nonzero; after QSD0 is chosen it returns 0.
        Main.QSD2ToolStripMenuItem.PerformClick()
        Assert.Equal("&ADDR 2", Main.ADDmi.Text)
        Assert.NotEqual(0, COMIO.Com_Ping(1))
        Main.QSD0ToolStripMenuItem.PerformClick()
        Assert.Equal(0, COMIO.Com_Ping(1))
    End Sub

    <Fact>
    Public Sub Program_Initialise_Unload_ThenASecondUnloadAppendsOnlyNewRecords()
        qsd.Connect()
        qsd.Program()
        Assert.Equal("SCHEME - Loaded", Main.LBBot.Text)
        ' file_INILG raises a dialog, so Dialogs.Answer clicks "OK" while it runs.
        Dialogs.Answer(Sub() Assert.True(SUBR.file_INILG()), "OK")
        Assert.Equal("SCHEME - Initialised", Main.LBBot.Text)
        ' At one record every 2 s, 4.5 s gives at least two 14-byte records, as the next
        ' assertions require.
        Threading.Thread.Sleep(4500)

        Dim first As Integer = SUBR.file_UNLOAD("")
        Dim sfd As String = Main.SFDPath & "/TESTSCH_12345.sfd"
        ' The header is 128 bytes plus the word stored at C_LGSZ. The records start right after
        ' it.
        Dim head As Integer = 128 + SUBR.byteto16(File.ReadAllBytes(sfd), SUBR.C_LGSZ)
        Assert.Equal(head + first, CInt(New FileInfo(sfd).Length))
        ' The unload must be whole 14-byte records, at least two of them. For example, 28 bytes is
        ' two records.
        Assert.True(first >= 2 * 14 And first Mod 14 = 0)
        Threading.Thread.Sleep(4500)
        ' A second unload appends only records logged since the first. The file then grows by
        ' exactly "second" bytes, with nothing written twice.
        Dim second As Integer = SUBR.file_UNLOAD("")
        Assert.True(second >= 2 * 14)
        Dim data() As Byte = File.ReadAllBytes(sfd)
        Assert.Equal(head + first + second, data.Length)
        ' The header keeps the device byte count unloaded; records follow on every 2 s.
        Assert.Equal(first + second, CInt(SUBR.byteto32(data, SUBR.U_UBUF)))
        ' Each record begins with a 32-bit time. The first appended record must be 2 s after the
        ' last one of the first unload. For example, if that record is stamped T, the next is T+2.
        Assert.Equal(SUBR.byteto32(data, head + first - 14) + 2UI, SUBR.byteto32(data, head + first))
    End Sub

    <Fact>
    Public Sub SetClock_SetsTheQsdClock_AndIsRefusedWhileTheLoggerRuns()
        qsd.Connect()
        qsd.Program()
        ' After this settings write, set_CLOCK succeeds. get_INFO returns the device time at RBUF
        ' offset 12, which must match local epoch time within ±2 s.
        Assert.True(Settings.update_CDT("10 253 0"))
        SUBR.set_CLOCK()
        Assert.Equal("CLOCK - Set", Main.LBBot.Text)
        Assert.Equal(0, SUBR.get_INFO())
        Assert.InRange(CLng(SUBR.byteto32(COMIO.RBUF, 12)) - SUBR.toEpoch(Date.Now, "LOCAL"), -2, 2)

        Assert.True(Settings.update_CDT("10 255 2"))
        ' After the second settings write, set_CLOCK raises an error dialog instead. It is
        ' answered "OK", and its caption is checked.
        Dialogs.Answer(Sub() SUBR.set_CLOCK(), "OK")
        Assert.Equal("CLOCK - Set error", Dialogs.Captions.Last())
    End Sub
End Class

<Collection("QSD")>
Public Class DeviceJobTests2
    ReadOnly qsd As QsdLine
    ReadOnly Main As MF = QsdLine.Main
    ReadOnly data As String = QsdLine.Root & "/003_SONIC/tests/data/"

    Public Sub New(ByVal qsd As QsdLine)
        Me.qsd = qsd
        ' The constructor runs once for each test, so every test here starts connected.
        qsd.Connect()
    End Sub

    <Fact>
    Public Sub Status_RefreshTimerUpdatesIt_AndLogsShowsTheLastRecords()
        qsd.Program()
        ' Waits 2.5 s so the scheme has logged at least one record for the log view.
        Threading.Thread.Sleep(2500)
        Main.SFR_logCB.Checked = True
        ' The refresh timer is disabled first, so the first test_MODE switches refresh on. Pumping
        ' 1.5 s lets it tick, and the second call switches it off again.
        Main.SFRefreshTimer.Enabled = False
        Main.test_MODE()
        Dialogs.Pump(1500)
        Main.test_MODE()
        Assert.Contains("TESTSCH", Main.SFData.Text)
        Dim rows() As String = Main.LOGS.Text.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.StartsWith("Date      Time", rows(0))
        ' rows(0) is the heading and rows(2) the first record: date, time, two integers and two
        ' decimal values.
        Assert.Matches("^\d\d/\d\d/\d\d  \d\d:\d\d:\d\d  +\d+ +\d+ +[\d.]+ +[\d.]+$", rows(2))
    End Sub

    <Fact>
    Public Sub FirmwareUpgrade_FromTiTxtAndFromSeb()
        Dialogs.Answer(Sub() SUBR.file_PROM("", ""), data & "QSD_REV3_24.txt", "OK")
        Assert.Equal("FIRMWARE UPDATE - Completed", Main.LBBot.Text)
        Assert.Contains("firmware, 720 bytes received", qsd.Last("received"))
        Dialogs.Answer(Sub() SUBR.file_PROM("", ""), data & "QSD_REV3_24.seb", "OK")
        Assert.Equal("FIRMWARE UPDATE - Completed", Main.LBBot.Text)
        Assert.Contains("encrypted firmware, 3 blocks received", qsd.Last("received"))
    End Sub

    <Fact>
    Public Sub LevelAdjust_ShowsTheTilt_ReturnLeavesSonicUsable()
        ' The menu item is enabled so that its click opens Level. Work runs the lambda on the
        ' opened form, then the form returns and the main window must be enabled again.
        Main.DIAGNOSITICSToolStripMenuItem.Enabled = True
        Dialogs.Work(GetType(SONIC.Level), Sub(f)
                                               Level.SoundBT.PerformClick()
                                               Dialogs.Pump(800)
                                               Level.RetBut.PerformClick()
                                           End Sub, Sub() Main.LEVELADJUSTToolStripMenuItem.PerformClick())
        Assert.True(Main.Enabled)
        Assert.Equal("X-Axis 4  Y-Axis -2 - LEFT DOWN", Main.LBBot.Text)
    End Sub
End Class

''' <summary>A QSD stand-in whose Y tilt outweighs its X tilt.</summary>
Public Class TiltedLine
    Inherits QsdLine
    Public Sub New()
        MyBase.New("--line rs485", "{""TiltX"":3,""TiltY"":-9}")
    End Sub
End Class

<Collection("QSD")>
Public Class TiltTests
    Implements IClassFixture(Of TiltedLine)
    ReadOnly Main As MF = QsdLine.Main

    Public Sub New(ByVal line As TiltedLine)
        line.Connect()
    End Sub

    <Fact>
    Public Sub LevelAdjust_TheYAxisSetsFrontUpOrDown()
        Level.Show()
        Level.SoundBT.PerformClick()
        Dialogs.Pump(800)
        Level.RetBut.PerformClick()
        ' A negative Y tilt of -9 reads as FRONT UP.
        Assert.Equal("X-Axis 3  Y-Axis -9 - FRONT UP", Main.LBBot.Text)
    End Sub
End Class

''' <summary>A QSD stand-in logging a scheme that keeps no records (record size 0).</summary>
Public Class NoRecordLine
    Inherits QsdLine
    Public Sub New()
        MyBase.New("--line rs485", "{""Scheme"":true,""Scan"":2}")
    End Sub
End Class

<Collection("QSD")>
Public Class NoRecordTests
    Implements IClassFixture(Of NoRecordLine)
    ReadOnly Main As MF = QsdLine.Main
    ReadOnly line As NoRecordLine

    Public Sub New(ByVal line As NoRecordLine)
        Me.line = line
    End Sub

    <Fact>
    Public Sub Status_WithTheLogViewOn_ShowsNoRecords()
        ' The log view is switched on before connecting, so GetStatus tries to show records. With
        ' a record size of 0 it succeeds but keeps LOGS hidden.
        Main.SFR_logCB.Checked = True
        line.Connect()
        Assert.True(SUBR.GetStatus())
        Assert.False(Main.LOGS.Visible)
        ' Switched off again so the shared main window does not carry it into other tests.
        Main.SFR_logCB.Checked = False
    End Sub
End Class
