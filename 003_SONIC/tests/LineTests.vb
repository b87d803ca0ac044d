Imports System.IO

''' <summary>A QSD stand-in on an SDI-12 line, every byte echoed.</summary>
Public Class Sdi12Line
    Inherits QsdLine
    Public Sub New()
        MyBase.New("--line sdi12")
    End Sub
End Class

''' <summary>A QSD stand-in as a site of the UDP debug server on port 3903 of this machine.</summary>
Public Class SiteLine
    Inherits QsdLine
    Public Sub New()
        MyBase.New("--site 127.0.0.1:3903 --site-num 100 --node 1")
    End Sub
End Class

''' <summary>
''' Every class in the "QSD" collection shares the QsdLine collection fixture, and with
''' parallelization disabled they run one at a time over SONIC's shared default forms and COMIO
''' state.
''' </summary>
<Collection("QSD")>
Public Class Sdi12Tests
    Implements IClassFixture(Of Sdi12Line)
    ReadOnly line As Sdi12Line

    Public Sub New(ByVal line As Sdi12Line)
        Me.line = line
    End Sub

    ''' <summary>
    ''' Clears the response box first so the result holds only this button's exchange, then pumps
    ''' the message loop for ms milliseconds so SONIC's timers and port events can write the command
    ''' and the reply.
    ''' </summary>
    Private Function Says(ByVal button As Button, ByVal ms As Integer) As String
        SDI12.Response.Text = ""
        button.PerformClick()
        Dialogs.Pump(ms)
        Return SDI12.Response.Text
    End Function

    <Fact>
    Public Sub Terminal_EachButtonsCommandAndTheReply()
        ' With type "SDI-12" the port is set to this line's near end at AUTO baud, and find_QSD
        ' must succeed before the terminal is used.
        line.Connect("SDI-12")
        SDI12.Show()
        ' Each exchange shows the BREAK, the command and the reply, one per CR LF; only the start
        ' of the identify reply is checked.
        Assert.StartsWith("BREAK" & vbCrLf & "0I!" & vbCrLf & "013STANDIN QSD   02412345" & vbCr & vbLf, Says(SDI12.IBut, 500))
        ' By the SDI-12 standard "00014" is address 0, a wait of 001 seconds and 4 values,
        ' followed by the service request "0"; the 1600 ms pump outlasts that one-second wait.
        Assert.Equal("BREAK" & vbCrLf & "0M!" & vbCrLf & "00014" & vbCr & vbLf & "0" & vbCr & vbLf, Says(SDI12.MBut, 1600))
        ' The data command must return the four signed values that the measure command announced.
        Assert.Matches("^BREAK\r\n0D0!\r\n0[+-][\d.]+[+-][\d.]+[+-][\d.]+[+-][\d.]+\r\n$", Says(SDI12.D0But, 500))
        Assert.Matches("^BREAK\r\n0R0!\r\n0([+-][\d.]+){4}\r\n$", Says(SDI12.R0But, 500))
        ' The CRC form of the read adds three characters from @ to DEL after the four values.
        Assert.Matches("^BREAK\r\n0RC0!\r\n0([+-][\d.]+){4}[@-\x7F]{3}\r\n$", Says(SDI12.RC0But, 500))
        ' The concurrent reply "000104" uses a two-digit count, 04; the match is not anchored at
        ' the start because the button goes on to send 0D0! after the wait, and only that last
        ' reply is checked to the end.
        Assert.Matches("0C!\r\n000104\r\n(.|\r|\n)*0D0!\r\n0([+-][\d.]+){4}\r\n$", Says(SDI12.CBut, 1600))
        Assert.Matches("^BREAK\r\n0X0!\r\n0[+-][\d.]+\r\n$", Says(SDI12.X0But, 500))
        ' After the SDI-12 window is left, the port is still expected to answer a ping with 0.
        SDI12.SDIreturn.PerformClick()
        Assert.Equal(0, COMIO.Com_Ping(1))
    End Sub
End Class

<Collection("QSD")>
Public Class DebugServerTests
    Implements IClassFixture(Of SiteLine)
    ReadOnly site As SiteLine
    ReadOnly Main As MF = QsdLine.Main

    Public Sub New(ByVal site As SiteLine)
        Me.site = site
    End Sub

    <Fact>
    Public Sub SiteAnnounces_DebugMode_GetinfOverUdp_ThenDisconnect()
        Main.PortNum.Value = 3903
        UDISERVER.SVR_Open_Close()
        Try
            Announced()
        Finally
            ' In Finally so a failed assertion still stops the server and clears debug mode; the
            ' port-in-use test expects its own toggle to start a stopped server.
            If UDISERVER.SVR_Running Then UDISERVER.SVR_Open_Close()
            UDISERVER.Debug_MODE(False)
        End Try
        Assert.NotNull(site.Last("site disconnected"))
    End Sub

    Private Sub Announced()
        Dim until As Date = Date.Now.AddSeconds(12)
        While Not UDISERVER.Site_in_Debug And Date.Now < until
            Dialogs.Pump(100)
        End While
        Assert.True(UDISERVER.Site_in_Debug)
        Assert.True(Main.SFRefreshTimer.Enabled)
        Assert.Equal("Disconnect SITE", Main.SVR_Disconnect.Text)
        Assert.Equal(0, SUBR.get_INFO())
        ' Reads the 32-bit little-endian value at offset 48 of the reply that get_INFO left in
        ' RBUF.
        Assert.Equal(12345UI, SUBR.byteto32(COMIO.RBUF, 48))
        UDISERVER.SITE_Disconnect()
        ' Lets the disconnect be handled before checking that debug mode and the refresh timer are
        ' both off.
        Dialogs.Pump(500)
        Assert.False(UDISERVER.Site_in_Debug)
        Assert.False(Main.SFRefreshTimer.Enabled)
    End Sub

    <Fact>
    Public Sub UdpReceiver_DropsABadCrcOrAnotherSite_TakesAGoodAnnounce()
        UDISERVER.Debug_MODE(False)
        ' Three frames: site 100 with its CRC left bad, site 101 with a good CRC, and site 100
        ' with a good CRC; only the last should be taken.
        For Each f As Byte() In {Announce(100, True), Announce(101, False), Announce(100, False)}
            ' The CRC covers all but the last two bytes and is stored high byte first; a frame
            ' whose byte 8 is 1 keeps its &H12 &H34 instead.
            Dim crc As UShort = COMIO.calc_CRC(f, &HFFFF, 0, f.Length - 2)
            If f(8) = 0 Then f(f.Length - 2) = crc >> 8 : f(f.Length - 1) = crc And &HFF
            ' Sets the received frame and flag as a receive would, then calls UDP_Receiver
            ' directly.
            UDISERVER.Frame_SENT = False
            UDISERVER.Frame_IN = f
            UDISERVER.Frame_RCVD = True
            UDISERVER.UDP_Receiver()
            ' The flag is cleared for every frame, whether it is taken or dropped.
            Assert.False(UDISERVER.Frame_RCVD)
            Assert.Equal(f(2) = 100 And f(8) = 0, UDISERVER.Site_in_Debug)
            ' A reply is sent exactly when the frame puts the site in debug mode.
            Assert.Equal(UDISERVER.Site_in_Debug, UDISERVER.Frame_SENT)
            ' Resets between frames so each frame is judged from debug mode off.
            UDISERVER.Debug_MODE(False)
        Next
        UDISERVER.Frame_SENT = False
        ' A datagram too short for a site number is dropped too.
        UDISERVER.Frame_IN = {1, 0, 100}
        UDISERVER.Frame_RCVD = True
        UDISERVER.UDP_Receiver()
        Assert.False(UDISERVER.Frame_RCVD)
        Assert.False(UDISERVER.Site_in_Debug)
    End Sub

    ''' <summary>
    ''' A read for the QSD drops a datagram too short to check, and times out when none comes, also
    ''' before any datagram has ever come.
    ''' </summary>
    <Fact>
    Public Sub UdpRead_DropsAShortDatagram_AndTimesOut()
        ' With no frame ever received, the read must still time out and return &HA; New Byte(4) {}
        ' is a five-byte buffer.
        UDISERVER.Frame_IN = Nothing
        UDISERVER.Frame_RCVD = False
        Assert.Equal(&HA, UDISERVER.udp_READ(New Byte(4) {}))
        ' A three-byte frame marked received is dropped and its flag cleared, and the read again
        ' times out.
        UDISERVER.Frame_IN = {1, 0, 100}
        UDISERVER.Frame_RCVD = True
        Assert.Equal(&HA, UDISERVER.udp_READ(New Byte(4) {}))
        Assert.False(UDISERVER.Frame_RCVD)
    End Sub

    ''' <summary>
    ''' START DEBUG SERVER on a port that is in use reports it and stays stopped; a Server URL that
    ''' cannot be pinged shows as unknown and the server starts.
    ''' </summary>
    <Fact>
    Public Sub StartServer_PortInUse_OrAnUnknownServerUrl()
        ' Mono binds with address reuse, so the port is taken for this socket alone.
        Using taken As New Net.Sockets.Socket(Net.Sockets.AddressFamily.InterNetwork, Net.Sockets.SocketType.Dgram, Net.Sockets.ProtocolType.Udp) With {.ExclusiveAddressUse = True}
            ' The exclusive bind on 3905 makes SONIC's own bind fail; 3905 stays apart from the
            ' 3903 that SiteLine uses.
            taken.Bind(New Net.IPEndPoint(Net.IPAddress.Any, 3905))
            Main.PortNum.Value = 3905
            UDISERVER.SVR_Open_Close()
            Assert.False(UDISERVER.SVR_Running)
            Assert.Equal("START DEBUG SERVER", Main.SFServerButton.Text)
            Assert.Equal("SERVER - UDP Port 3905 in use", Main.LBBot.Text)
        End Using
        Dim url As String = Main.ServerURL.Text
        ' The reserved .invalid domain never resolves, so the WAN address cannot be found; the URL
        ' is put back in Finally because the form is shared.
        Main.ServerURL.Text = "nohost.invalid"
        Try
            ' Port 3905 is free again after the Using block, so the server starts despite the
            ' unknown URL.
            UDISERVER.SVR_Open_Close()
            Assert.True(UDISERVER.SVR_Running)
            Assert.Equal("WAN: Unknown", Main.ServerWanIP.Text)
        Finally
            If UDISERVER.SVR_Running Then UDISERVER.SVR_Open_Close()
            Main.ServerURL.Text = url
        End Try
    End Sub

    ''' <summary>An announce from a site, byte 8 marking a bad CRC to be left in place.</summary>
    Private Function Announce(ByVal siteNum As Byte, ByVal badCrc As Boolean) As Byte()
        ' Byte 2 holds the site number, byte 8 is the test's bad-CRC flag, and the last two bytes
        ' are the CRC slot.
        Return {1, 0, siteNum, 0, &H80, &H80, 15, 0, If(badCrc, 1, 0), &H12, &H34}
    End Function
End Class

''' <summary>SONIC started with a StarlogV4 command line, as the logger's host starts it.</summary>
<Collection("QSD")>
Public Class StarlogV4Tests
    ReadOnly qsd As QsdLine

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts with the scheme loaded and
    ''' SONIC's port closed, leaving the line free for the child SONIC process.
    ''' </summary>
    Public Sub New(ByVal qsd As QsdLine)
        Me.qsd = qsd
        qsd.Connect()
        qsd.Program()
        COMIO.com_CLOSE()
    End Sub

    Private Function Sonic(ByVal command As String) As Process
        Dim start As New ProcessStartInfo("mono", QsdLine.Root & "/003_SONIC/src/bin/Debug/net48/SONIC.exe """ & command & """") With {.WorkingDirectory = qsd.Folder, .UseShellExecute = False}
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        Return Process.Start(start)
    End Function

    <Fact>
    Public Sub Unlo_UnloadsAndWritesTheNextCsv()
        Threading.Thread.Sleep(4000)
        Dim dir As String = qsd.Folder & "/v4"
        Directory.CreateDirectory(dir)
        ' An empty site_07.csv exists, so the next CSV the unload writes is site_08.csv.
        File.WriteAllText(dir & "/site_07.csv", "")
        Dim p As Process = Sonic("UNLO;" & dir & ";site;FULL")
        Dim until As Date = Date.Now.AddSeconds(40)
        While Not File.Exists(dir & "/site_08.csv") And Date.Now < until
            Threading.Thread.Sleep(200)
        End While
        ' The file exists as soon as it is created, so a short wait lets its rows be written
        ' before the process is killed.
        Threading.Thread.Sleep(500)
        p.Kill()
        Dim rows() As String = File.ReadAllLines(dir & "/site_08.csv")
        Assert.Equal("Date Time,Depth (mm),Velocity (mm/s),Flow (l/s),Temperature (C)", rows(0))
        Assert.True(rows.Length >= 3)
        Assert.True(File.Exists(dir & "/12345.sfd"))
        ' Reopens SONIC's port on the shared line, which the child process used, for the tests
        ' that follow.
        qsd.Connect()
    End Sub

    <Fact>
    Public Sub Prog_WithNoFileNamed_EndsWithItsStatus()
        Dim p As Process = Sonic("PROG")
        Assert.True(p.WaitForExit(30000))
        Assert.Equal(0, p.ExitCode)
        qsd.Connect()
    End Sub

    <Fact>
    Public Sub Test_ShowsTheStatus_AndKeepsTheWindowOpen()
        Dim before As Integer = qsd.Said.Count
        Dim p As Process = Sonic("TEST")
        ' After 15 s the process must still be running, since TEST keeps its window open; it is
        ' then killed.
        Threading.Thread.Sleep(15000)
        Assert.False(p.HasExited)
        p.Kill()
        ' Said is filled from the output-reader thread, so it is read under the same lock.
        SyncLock qsd.Said
            Assert.Contains(qsd.Said.Skip(before), Function(l) l.StartsWith("qsd: got  00-09-00-16"))
        End SyncLock
        qsd.Connect()
    End Sub
End Class
