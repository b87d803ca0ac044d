Imports System.IO

''' <summary>GRAPH.file_DISPLAY's TEXT and .CSV rows from an .sfd that an unload from the stand-in wrote.</summary>
<Collection("QSD")>
Public Class DisplayTests
    ReadOnly qsd As QsdLine
    ReadOnly Main As MF = QsdLine.Main
    ReadOnly sfd As String

    Public Sub New(ByVal qsd As QsdLine)
        Me.qsd = qsd
        qsd.Connect()
        ' This is the same file an unload in DeviceJobTests writes. It is made here only if it is
        ' missing.
        sfd = Main.SFDPath & "/TESTSCH_12345.sfd"
        If Not File.Exists(sfd) Then
            qsd.Program()
            ' 6.5 s at one record every 2 s leaves at least three records to unload.
            Threading.Thread.Sleep(6500)
            SUBR.file_UNLOAD("")
        End If
    End Sub

    ''' <summary>The test scheme's records as the stand-in logged them: time, depth, velocity, flow, temperature.</summary>
    Private Function Logged() As List(Of String)
        ' Decodes each 14-byte record: u32 epoch time at +0, depth at +4, velocity at +6, s32 flow
        ' ×0.1 at +8, temperature ×0.1 at +12. A header-only file gives an empty list.
        Dim b() As Byte = File.ReadAllBytes(sfd)
        Dim rows As New List(Of String)
        For r As Integer = 128 + SUBR.byteto16(b, SUBR.C_LGSZ) To b.Length - 14 Step 14
            rows.Add(Format(SUBR.fromEpoch(SUBR.byteto32(b, r)), Main.DateFormat & Main.TimeFormat) & "," & SUBR.byteto16S(b, r + 4) & "," &
                     SUBR.byteto16S(b, r + 6) & "," & Format(SUBR.byteto32S(b, r + 8) * 0.1, "####0.0") & "," & Format(SUBR.byteto16S(b, r + 12) * 0.1, "#0.0"))
        Next
        Return rows
    End Function

    <Fact>
    Public Sub Text_ListsEveryRecordWithItsTimeAndValues()
        GRAPH.file_DISPLAY("TEXT", sfd, "", 0)
        Dim lines() As String = Main.LOGS.Text.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal("Date      Time                Depth       Velocity           Flow    Temperature", lines(0))
        ' After the 20-character date/time column, runs of spaces become commas, so each row
        ' compares with Logged() minus its time.
        Dim rows As List(Of String) = lines.Skip(2).Select(Function(l) System.Text.RegularExpressions.Regex.Replace(l.Substring(20).Trim(), " +", ",")).ToList()
        Assert.Equal(Logged().Select(Function(l) l.Substring(l.IndexOf(",") + 1)), rows)
        Assert.Equal(Logged().Select(Function(l) l.Substring(0, l.IndexOf(","))), lines.Skip(2).Select(Function(l) l.Substring(0, 18)))
    End Sub

    ''' <summary>
    ''' With the status refresh on (the pink QSD button): TEXT's listing stays, and on a file of more
    ''' than one screen a trace change in GC draws the shown screen again and > the next one.
    ''' </summary>
    <Fact>
    Public Sub RefreshOn_TextStays_AndATraceChangeRedrawsTheShownScreen()
        ' Switches the status refresh on, and 564 pumps so it ticks. The TEXT listing must survive
        ' the tick unchanged.
        Main.test_MODE()
        GRAPH.file_DISPLAY("TEXT", sfd, "", 0)
        Dim listing As String = Main.LOGS.Text
        Dialogs.Pump(500)
        Assert.True(Main.LOGS.Visible)
        Assert.Equal(listing, Main.LOGS.Text)

        Dim b() As Byte = File.ReadAllBytes(sfd)
        Dim head As Integer = 128 + SUBR.byteto16(b, SUBR.C_LGSZ)
        Dim big As String = qsd.Folder & "/big.sfd"
        ' Header plus the first record repeated 1500 times, giving a file longer than one screen
        ' of Xwd records.
        File.WriteAllBytes(big, b.Take(head).Concat(Enumerable.Repeat(b.Skip(head).Take(14), 1500).SelectMany(Function(r) r)).ToArray())
        Dim ticks As Integer = 0
        Dim shown As UInt32
        Dim t As New Timer With {.Interval = 200}
        ' file_DISPLAY("GRAPH") runs until ExitB is clicked, so this timer drives GC. It changes
        ' the red trace, records HBUF, presses > twice, then exits.
        AddHandler t.Tick, Sub()
                               If Not GC.Visible Then Return
                               ticks += 1
                               If ticks = 1 Then GC.CBRed.SelectedIndex = (GRAPH.Red + 1) Mod GC.CBRed.Items.Count
                               If ticks = 2 Then shown = GRAPH.HBUF : GC.ForwardB.PerformClick()
                               If ticks = 3 Then GC.ForwardB.PerformClick()
                               If ticks = 4 Then t.Stop() : GC.ExitB.PerformClick()
                           End Sub
        t.Start()
        GRAPH.file_DISPLAY("GRAPH", big, "", 0)
        ' The redraw after the trace change keeps the first screen, which starts at the header
        ' end.
        Assert.Equal(CUInt(head), shown)
        ' After two > presses, HBUF sits one screen in (Xwd records × 14 bytes). The second press
        ' redrew that screen instead of moving on.
        Assert.Equal(CUInt(head + GRAPH.Xwd * 14), GRAPH.HBUF)
        ' > on the last screen draws it again, from its own start and time.
        Assert.Equal(GRAPH.TOFL + CUInt(GRAPH.Xwd) * GRAPH.lint, GRAPH.TOHL)
        ' Refresh off again, as a second press of the QSD button leaves it.
        Main.SFRefreshTimer.Enabled = True
        ' With the timer enabled again, this second call switches refresh off.
        Main.test_MODE()
    End Sub

    <Fact>
    Public Sub Csv_WritesTheRows_AndACountKeepsTheLastBytesOnly()
        Dim csv As String = qsd.Folder & "/all.csv"
        GRAPH.file_DISPLAY(".CSV", sfd, csv, 0)
        Dim lines() As String = File.ReadAllLines(csv)
        Assert.Equal("Date Time,Depth (mm),Velocity (mm/s),Flow (l/s),Temperature (C)", lines(0))
        Assert.Equal(Logged(), lines.Skip(1))

        ' A count of 28 bytes keeps the last two 14-byte records, so the CSV holds the heading
        ' plus the last two rows.
        GRAPH.file_DISPLAY(".CSV", sfd, qsd.Folder & "/last.csv", 28)
        Assert.Equal(Logged().Skip(Logged().Count - 2), File.ReadAllLines(qsd.Folder & "/last.csv").Skip(1))
    End Sub

    <Fact>
    Public Sub AFileWithNoRecords_GivesTheHeadingsOnly()
        Dim b() As Byte = File.ReadAllBytes(sfd)
        Dim empty As String = qsd.Folder & "/empty.sfd"
        ' Only the header is copied. The CSV then has just its heading line, and the TEXT listing
        ' has its two heading lines.
        File.WriteAllBytes(empty, b.Take(128 + SUBR.byteto16(b, SUBR.C_LGSZ)).ToArray())
        GRAPH.file_DISPLAY(".CSV", empty, qsd.Folder & "/empty.csv", 0)
        Assert.Single(File.ReadAllLines(qsd.Folder & "/empty.csv"))
        GRAPH.file_DISPLAY("TEXT", empty, "", 0)
        Assert.Equal(2, Main.LOGS.Text.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries).Length)
    End Sub
End Class
