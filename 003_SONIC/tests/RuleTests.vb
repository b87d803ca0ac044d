Imports System.IO

''' <summary>The rules the SONIC jobs rest on.</summary>
<Collection("QSD")>
Public Class RuleTests
    ReadOnly qsd As QsdLine
    ReadOnly Main As MF = QsdLine.Main

    Public Sub New(ByVal qsd As QsdLine)
        Me.qsd = qsd
    End Sub

    <Fact>
    Public Sub CalcCrc_AFrameWithItsCrcHighByteFirstGivesZero()
        Dim f() As Byte = {0, 1, 3, 0, 0}
        ' The CRC of bytes 0 to 2 from &HFFFF is &HCFCE, stored high byte first as &HCF at 3 and
        ' &HCE at 4.
        Dim crc As UShort = COMIO.calc_CRC(f, &HFFFF, 0, 3)
        f(3) = crc >> 8
        f(4) = crc And &HFF
        Assert.Equal(&HCFCEUI, CUInt(crc))
        ' Over the whole frame with that CRC appended the result is 0, which is how a received
        ' frame is checked; changing byte 1 then gives a nonzero result.
        Assert.Equal(0UI, COMIO.calc_CRC(f))
        f(1) = 2
        Assert.NotEqual(0UI, COMIO.calc_CRC(f))
    End Sub

    ''' <summary>
    ''' A line with no device on it: a scan's probe fails at every rate and leaves the rate AUTO for
    ''' the next port, and an SDI-12 command that nothing echoes comes back.
    ''' </summary>
    <Fact>
    Public Sub ALineWithoutADevice_ProbeLeavesAutoBaud_Sdi12CommandReturns()
        Dim near As String = qsd.Folder & "/empty-near"
        ' A pty pair with nothing on its far end, so no reply ever comes.
        Dim socat As Process = Process.Start("socat", "pty,raw,echo=0,link=" & near & " pty,raw,echo=0,link=" & qsd.Folder & "/empty-far")
        Try
            While Not File.Exists(near)
                Threading.Thread.Sleep(50)
            End While
            COMIO.com_BAUDRATE = "AUTO"
            ' The probe fails at every rate and must put com_BAUDRATE back to AUTO for the next
            ' port.
            Assert.False(COMIO.com_OPEN(near, "AUTO"))
            Assert.Equal("AUTO", COMIO.com_BAUDRATE)

            COMIO.com_PORTNAME = near
            COMIO.SD_com_OPEN()
            COMIO.SDWBUF = "I"
            ' Sent on a background thread joined for 3 s, so a send that never returns fails the
            ' test instead of blocking it and does not keep the process alive.
            Dim send As New Threading.Thread(Sub() COMIO.SD_send_FRAME()) With {.IsBackground = True}
            send.Start()
            Assert.True(send.Join(3000))
        Finally
            COMIO.com_CLOSE()
            socat.Kill()
            ' Reopens the fixture's line for the tests that follow.
            qsd.Connect()
        End Try
    End Sub

    ''' <summary>A text field filled to its size takes no CR LF, which would run into the next field.</summary>
    <Fact>
    Public Sub RefreshCdt_AFullTextFieldStaysInsideIt()
        Dim t As Type = GetType(SONIC.Settings)
        Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim s As New SONIC.Settings()
        ' Two fields of type 6 through private fields: field 0 at offset 4, field 1 at offset 0,
        ' each sized "4".
        t.GetField("styp", flags).SetValue(s, New UShort() {6, 6})
        t.GetField("soff", flags).SetValue(s, New UShort() {4, 0})
        t.GetField("sfmt", flags).SetValue(s, New String() {"4", "4"})
        t.GetField("mtb", flags).SetValue(s, New MaskedTextBox() {New MaskedTextBox With {.Text = "EF"}, New MaskedTextBox With {.Text = "ABCD"}})
        Dim a(7) As Byte
        ' "ABCD" fills bytes 0 to 3, so no CR LF follows it; "EF" fills bytes 4 and 5 and is
        ' followed by CR LF at 6 and 7, giving "ABCDEF" CR LF.
        s.refresh_CDT(a)
        Assert.Equal(Text.Encoding.ASCII.GetBytes("ABCDEF" & vbCrLf), a)
        s.Dispose()
    End Sub

    <Fact>
    Public Sub ByteConversions_LittleEndianAndSigned()
        Dim b(7) As Byte
        ' Little-endian: &H12345678 is written as 78 56 34 12.
        SUBR.U32tobyte(b, 0, &H12345678UI)
        Assert.Equal({&H78, &H56, &H34, &H12}, b.Take(4).Select(Function(x) CInt(x)))
        Assert.Equal(&H12345678UI, SUBR.byteto32(b, 0))
        ' -2 is stored as FFFE, read back as -2 signed or &HFFFE unsigned; all FF bytes read as -1
        ' at 32 and 8 bits.
        SUBR.S16tobyte(b, 4, -2)
        Assert.Equal(-2S, SUBR.byteto16S(b, 4))
        Assert.Equal(&HFFFEUS, SUBR.byteto16(b, 4))
        SUBR.U32tobyte(b, 4, &HFFFFFFFFUI)
        Assert.Equal(-1, SUBR.byteto32S(b, 4))
        Assert.Equal(CSByte(-1), SUBR.byteto8S(b, 4))
        ' The string stops at the zero byte, so four bytes give "AB".
        Assert.Equal("AB", SUBR.bytetostring(New Byte() {65, 66, 0, 67}, 0, 4))
    End Sub

    <Fact>
    Public Sub ParForm_TypesGainOffsetFormatPadAndUnit()
        Dim b() As Byte = {&H34, &H12, &HFE, &HFF, 0, 0, 0, 0}
        ' Type 2 reads 34 12 as &H1234, type 3 reads FE FF as -2, type 4 reads four bytes as
        ' &HFFFE1234, type 0 one byte as &H34, and type 7 gives 0.
        Assert.Equal(&H1234L, SUBR.par_CONV(b, 0, 2))
        Assert.Equal(-2L, SUBR.par_CONV(b, 2, 3))
        Assert.Equal(&HFFFE1234L, SUBR.par_CONV(b, 0, 4))
        Assert.Equal(&H34L, SUBR.par_CONV(b, 0, 0))
        Assert.Equal(0L, SUBR.par_CONV(b, 0, 7))
        ' &H1234 is 4660, times gain 0.1 is 466.0, padded to width 8 and followed by the unit; the
        ' next call gives -2 times 1 plus offset 1, which is -1.
        Assert.Equal("   466.0 mm", SUBR.par_FORM(b, 0, 2, 2, 0.1, 0, "#0.0", 8, " mm"))
        Assert.Equal("-1", SUBR.par_FORM(b, 2, 2, 3, 1, 1, "0", 0))
        Assert.Equal("52 / -2", SUBR.par_FORM(b, 0, 2, 0, 1, 0, "0", 0))
        SUBR.U32tobyte(b, 4, 86400)
        ' 86400 seconds after 1970-01-01 plus the offset 10 gives 1970-01-02 00:00:10, shown with
        ' SONIC's date and time formats.
        Assert.Equal(Format(New Date(1970, 1, 2, 0, 0, 10), Main.DateFormat & Main.TimeFormat), SUBR.par_FORM(b, 4, 4, 6, 0, 10, "", 0))
    End Sub

    <Fact>
    Public Sub LoadChannelDescr_EntriesEndInCr_TheRestIsDropped()
        ' The third entry has no closing CR, so only Depth and Flow load: offsets 4 and 8, Flow's
        ' gain 0.1 and unit "l/s".
        SUBR.load_channel_DESCR("Depth,4,2,3,1,0,####0, mm" & vbCr & "Flow,8,4,5,0.1,0,#0.0,l/s" & vbCr & "tail,1,2")
        Assert.Equal({"Depth", "Flow"}, COMIO.LABEL)
        Assert.Equal({4, 8}, COMIO.ADOFF)
        Assert.Equal({0.1}, COMIO.GAIN.Skip(1))
        Assert.Equal("l/s", COMIO.UNIT(1))
    End Sub

    <Fact>
    Public Sub ReadXml_FtuAndLogLists_GetParam()
        Dim ldr As String = QsdLine.Root & "/003_SONIC/tests/data/TESTSCH.ldr"
        Dim ftu As String = Text.Encoding.ASCII.GetString(SUBR.read_XML(ldr, "FTU"))
        Dim log As String = Text.Encoding.ASCII.GetString(SUBR.read_XML(ldr, "LOG"))
        Assert.StartsWith("Depth,0,2,3,1,0,####0,mm" & vbCr & "Velocity,2,2,3,1,0,####0,mm/s" & vbCr, ftu)
        Assert.StartsWith("atime,0,4,4,1,0,," & vbCr & "Depth,4,2,3,1,0,####0,mm" & vbCr, log)
        ' The LOG list has five entries, each ending in CR.
        Assert.Equal(5, log.Split(vbCr).Length - 1)
        Assert.Equal("12", SUBR.get_PARAM("<A>12</A>", "<A>"))
        ' A tag that is not found gives the default passed last; a missing .ldr file gives
        ' Nothing.
        Assert.Equal("d", SUBR.get_PARAM("<A>12</A>", "<B>", "</", "d"))
        Assert.Null(SUBR.read_XML(qsd.Folder & "/none.ldr", "FTU"))
    End Sub

    <Fact>
    Public Sub UpdateCdt_TriplesOfOffsetMaskValue()
        qsd.Connect()
        ' Triples of offset, mask and value: byte 8 becomes 9 and the word at 66 becomes 1200; the
        ' lone trailing 99 does not stop the update succeeding.
        Assert.True(Settings.update_CDT("8 0 9 " & "66 61440 1200 99"))
        Assert.True(Settings.get_CDT())
        Assert.Equal(9, Settings.CDT(8))
        Assert.Equal(1200, SUBR.byteto16(Settings.CDT, 66))
        ' A word at an odd offset is refused and nothing is written.
        Assert.False(Settings.update_CDT("67 65535 1"))
        Assert.True(Settings.get_CDT())
        Assert.Equal(1200, SUBR.byteto16(Settings.CDT, 66))
        ' Byte 8 is set to 5 at the end.
        Assert.True(Settings.update_CDT("8 0 5"))
    End Sub

    <Fact>
    Public Sub FileUnload_SchemeMismatchAndReinitialised_RenameTheOldFile()
        qsd.Connect()
        qsd.Program()
        Threading.Thread.Sleep(2500)
        Dim sfd As String = Main.SFDPath & "/TESTSCH_12345.sfd"
        ' Deleting the .sfd makes the first unload write a fresh file.
        If File.Exists(sfd) Then File.Delete(sfd)
        Assert.True(SUBR.file_UNLOAD("") > 0)

        Dim b() As Byte = File.ReadAllBytes(sfd)
        ' A changed byte 0 no longer matches the scheme, so the unload shows an error, returns 0
        ' and renames the old file.
        b(0) = 99
        File.WriteAllBytes(sfd, b)
        Dialogs.Answer(Sub() Assert.Equal(0, SUBR.file_UNLOAD("")), "OK")
        Assert.Equal("*** ERROR ***", Dialogs.Captions.Last())
        Assert.False(File.Exists(sfd))
        ' The old file keeps a _yyMMdd_HHmm name, one a minute.
        Dim renamed() As String = Directory.GetFiles(Main.SFDPath, "TESTSCH_12345_*.sfd")
        ' Program cleared this minute's renamed names, so exactly one is found.
        Assert.Single(renamed)
        File.Delete(renamed(0))

        Assert.True(SUBR.file_UNLOAD("") > 0)
        b = File.ReadAllBytes(sfd)
        ' A changed value at U_UBUF stands for a reinitialised device, which also makes the unload
        ' rename the file.
        SUBR.U32tobyte(b, SUBR.U_UBUF, &H7FFFFFFF)
        File.WriteAllBytes(sfd, b)
        Dialogs.Answer(Sub() Assert.Equal(0, SUBR.file_UNLOAD("")), "OK")
        Assert.False(File.Exists(sfd))
        Assert.Single(Directory.GetFiles(Main.SFDPath, "TESTSCH_12345_*.sfd"))
    End Sub
End Class
