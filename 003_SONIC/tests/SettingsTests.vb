Imports System.IO

''' <summary>The QSD settings and the Configure SONIC jobs, through their forms against the stand-in.</summary>
<Collection("QSD")>
Public Class SettingsTests
    ReadOnly qsd As QsdLine
    ReadOnly Main As MF = QsdLine.Main

    Public Sub New(ByVal qsd As QsdLine)
        Me.qsd = qsd
        qsd.Connect()
        Main.FactoryMode = True
        Main.AdvanceMode = True
    End Sub

    ''' <summary>The input box that follows the label with this text in the settings panel.</summary>
    Private Function Field(ByVal label As String) As Control
        Dim controls As List(Of Control) = Settings.PNL1.Controls.Cast(Of Control).ToList()
        ' Returns the control after the label in PNL1's order; an unknown label gives index -1, so
        ' the first control is returned.
        Return controls(controls.FindIndex(Function(c) c.Text = label) + 1)
    End Function

    ''' <summary>
    ''' Configure QSD from its menu: closed with its [x], then an edit updated and Return, then a
    ''' new read. Each opening shows one table, and SONIC is usable after Return.
    ''' </summary>
    <Fact>
    Public Sub ConfigureQsd_ReadEditUpdate_ThenANewReadShowsIt()
        ' PerformClick does nothing on a disabled menu item.
        Main.ConigureSONFLOToolStripMenuItem.Enabled = True
        Dim tables As New List(Of Integer)
        Dim said, shown As String
        Dim opening = Sub(work As Action)
                          Dialogs.Work(GetType(SONIC.Settings), Sub(f)
                                                                    ' Counts the "U.Offset (mm)" labels when the form is
                                                                    ' shown, so a table built twice would record 2.
                                                                    tables.Add(Settings.PNL1.Controls.Cast(Of Control).Count(Function(c) c.Text = "U.Offset (mm)"))
                                                                    work()
                                                                End Sub, Sub() Main.ConigureSONFLOToolStripMenuItem.PerformClick())
                      End Sub
        opening(Sub() Settings.Close())
        opening(Sub()
                    Field("Low Battery (V)").Text = "11.5"
                    Dialogs.Answer(Sub() Settings.WriteCDT.PerformClick(), "OK")
                    ' The status text is taken before Return, which may change it.
                    said = Main.LBBot.Text
                    Settings.ExitSettings.PerformClick()
                End Sub)
        Assert.True(Main.Enabled)
        opening(Sub()
                    shown = Field("Low Battery (V)").Text
                    Settings.ExitSettings.PerformClick()
                End Sub)
        Assert.Equal("SETTINGS UPDATE - Completed", said)
        Assert.Equal({1, 1, 1}, tables)
        Assert.Equal("11.5", shown)
        Assert.True(Settings.get_CDT())
        ' 11.5 V is stored as 1150 at offset 66, in hundredths.
        Assert.Equal(1150, SUBR.byteto16(Settings.CDT, 66))
    End Sub

    <Fact>
    Public Sub Settings_SaveAndLoadCsf_FactorySaveAndRestore()
        Dim csf As String = qsd.Folder & "/unit.csf"
        Settings.Show()
        Field("Low Battery (V)").Text = "10.8"
        Dialogs.Answer(Sub() Settings.SaveConfig.PerformClick(), csf)
        Dim saved() As Byte = File.ReadAllBytes(csf)
        ' The saved table is 128 bytes, with 10.8 stored as 1080 at offset 66.
        Assert.Equal(128, saved.Length)
        Assert.Equal(1080, SUBR.byteto16(saved, 66))
        ' Only the low byte at 66 is changed, and loading brings it into CDT and marks the write
        ' button pink.
        saved(66) = 200
        File.WriteAllBytes(csf, saved)
        Dialogs.Answer(Sub() Settings.LoadConfig.PerformClick(), csf)
        Assert.Equal(200, Settings.CDT(66))
        Assert.Equal(Color.Pink, Settings.WriteCDT.BackColor)

        ' Factory: the table as saved now comes back after another edit.
        Field("Low Battery (V)").Text = "11.1"
        Dialogs.Answer(Sub() Settings.SaveFactory.PerformClick(), "OK")
        ' The factory copy from &H180, 512 bytes, carries its own CRC, so it checks to 0.
        Assert.Equal(0, COMIO.calc_CRC(Settings.CDT, &HFFFF, &H180, 512))
        Field("Low Battery (V)").Text = "12.2"
        Dialogs.Answer(Sub() Settings.WriteCDT.PerformClick(), "OK")
        Dialogs.Answer(Sub() Settings.ResFactory.PerformClick(), "OK")
        Settings.Close()
        Assert.True(Settings.get_CDT())
        ' Restoring the factory copy brings back 11.1 over the 12.2 written after it.
        Assert.Equal(1110, SUBR.byteto16(Settings.CDT, 66))
    End Sub

    <Fact>
    Public Sub ZeroDepth_TheEnteredDepthBecomesThePressureDepth()
        Settings.Show()
        ' The entered depth of 1500 is written, and the status must then report a pressure depth
        ' within 5 of it.
        Dialogs.Answer(Sub() Settings.ZeroButton.PerformClick(), "1500")
        Dialogs.Answer(Sub() Settings.WriteCDT.PerformClick(), "OK")
        Settings.Close()
        Assert.True(SUBR.GetStatus())
        Assert.InRange(CInt(Main.dev_PDepth), 1495, 1505)
    End Sub

    <Fact>
    Public Sub Sdi12Parameters_ChosenChannelsGoToTheTable()
        Settings.Show()
        SDI12Config.Show()
        Dim boxes As List(Of ComboBox) = SDI12Config.PNL1.Controls.OfType(Of ComboBox).ToList()
        boxes(0).SelectedIndex = boxes(0).Items.IndexOf("Q  Velocity(C)")
        boxes(1).SelectedIndex = boxes(1).Items.IndexOf("Q  Cond(UC)")
        ' The third box is left with nothing chosen.
        boxes(2).SelectedIndex = -1
        SDI12Config.SaveBT.PerformClick()
        Assert.Equal(3, Settings.CDT(92))
        Assert.Equal(6 + 128, CInt(Settings.CDT(93)))
        Assert.Equal(2, Settings.CDT(91))
        Settings.Close()
    End Sub

    <Fact>
    Public Sub ConfigureSonic_SavesSonicCfg_ThatTheNextStartReads()
        Main.SFCFile = qsd.Folder & "/SONIC.cfg"
        Config.Show()
        Config.DateBox.Text = "yyyy-MM-dd "
        ' Setting Text raises no Validating event, so OnValidating is invoked by reflection to
        ' make the form accept the new date format.
        GetType(Control).GetMethod("OnValidating", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Config.DateBox, {New ComponentModel.CancelEventArgs()})
        Config.ComParity.Text = "8-E-1"
        ' Choosing 8-E-1 sets COMIO's parity to Even at once.
        Assert.Equal(CInt(IO.Ports.Parity.Even), COMIO.com_PARITY)
        Config.SaveButton.PerformClick()
        Config.Close()
        Assert.Contains("DateFormat=yyyy-MM-dd ", File.ReadAllLines(Main.SFCFile))

        Main.DateFormat = "dd/MM/yy  "
        Main.FactoryMode = False
        ' init_SETUP reads SONIC.cfg back, bringing the date format and factory mode to what was
        ' saved; the lines after it reset parity and the format and delete the file.
        SUBR.init_SETUP()
        Assert.Equal("yyyy-MM-dd ", Main.DateFormat)
        Assert.True(Main.FactoryMode)
        COMIO.com_PARITY = 0
        Main.DateFormat = "dd/MM/yy  "
        File.Delete(Main.SFCFile)
    End Sub

    ''' <summary>
    ''' Configure SONIC opened again, when no start preselects its type and baud: a port chosen
    ''' first keeps the type and baud set.
    ''' </summary>
    <Fact>
    Public Sub ConfigureSonic_APortChosenFirst_KeepsTheTypeAndBaud()
        COMIO.com_PORTNAME = "AUTO"
        COMIO.com_TYPE = "RS-485"
        COMIO.com_BAUDRATE = "AUTO"
        Config.Show()
        ' The first opening and closing sets nothing, so the second opening is the one where a
        ' port is chosen before type or baud.
        Config.Close()
        Config.Show()
        Config.ComPort.SelectedItem = qsd.Port
        Config.Close()
        Assert.Equal(qsd.Port, COMIO.com_PORTNAME)
        Assert.Equal("RS-485", COMIO.com_TYPE)
        Assert.True(SUBR.find_QSD())
    End Sub

    <Fact>
    Public Sub IoTrace_RecordsEachExchangeInTheDataFolder()
        Directory.CreateDirectory(Main.SFDPath)
        ' With tracing on, one ping writes one exchange to SONIC_IO_TRACE.txt in the data folder:
        ' function 01, five bytes sent, five expected and five got, each with a four-digit time.
        Config.IOTraceCB.Checked = True
        Assert.Equal(0, COMIO.Com_Ping(1))
        Config.IOTraceCB.Checked = False
        Dim trace As String = File.ReadAllText(Main.SFDPath & "/SONIC_IO_TRACE.txt")
        Assert.Matches("Func=01 Sent=005 \d{4}ms Expect=005 Got=005 \d{4}ms", trace)
    End Sub

    <Fact>
    Public Sub MakePrgAndBin_WriteTheirFilesWithoutTheDevice()
        Dim data As String = QsdLine.Root & "/003_SONIC/tests/data/"
        File.Copy(data & "TESTSCH.ldr", qsd.Folder & "/TESTSCH.ldr", True)
        File.Copy(data & "TESTSCH.xml", qsd.Folder & "/TESTSCH.xml", True)
        File.Copy(data & "QSD_REV3_24.txt", qsd.Folder & "/QSD_REV3_24.txt", True)
        ' The port is closed to show that both files are built from the copied inputs alone.
        COMIO.com_CLOSE()
        Config.Show()
        Dialogs.Answer(Sub() Config.MakePRG.PerformClick(), qsd.Folder & "/TESTSCH.ldr")
        Dialogs.Answer(Sub() Config.MakeBIN.PerformClick(), qsd.Folder & "/QSD_REV3_24.txt")
        Config.Close()
        Dim prg() As Byte = File.ReadAllBytes(qsd.Folder & "/TESTSCH.prg")
        ' The .prg begins with the PROGLG payload: interval, scan rate, record size, name.
        Assert.Equal(2, SUBR.byteto16(prg, 0))
        Assert.Equal(14, SUBR.byteto16(prg, 4))
        Assert.Equal("TESTSCH", SUBR.bytetostring(prg, 8, 8))
        Dim bin() As Byte = File.ReadAllBytes(qsd.Folder & "/QSD_REV3_24.bin")
        ' Blocks: [length, address, data]; the empty block before @8000 comes first.
        Assert.Equal(4, SUBR.byteto16(bin, 0))
        Assert.Equal(516, SUBR.byteto16(bin, 4))
        Assert.Equal(&H8000, CInt(SUBR.byteto16(bin, 6)))
        ' Reopens SONIC's port, closed above, for the tests that follow.
        qsd.Connect()
    End Sub
End Class
