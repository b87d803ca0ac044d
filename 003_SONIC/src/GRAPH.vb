Module GRAPH
    Public Const Xzm = 2 : Public Const Ymg = 30 : 'UH-down Channel Histagrm
    Public Const Ytk = 50 : Public Const Ymk = 10 : 'Gate/VetoDelay Profile
    Public Const Yhi = 500 : Public Const Yzm = 100 'Waveform Display
    Public Xmg As Integer = 48 : Public Xtk As Integer = 8 * 15 : Public Xmk As Integer = 8 'GD5430Mode
    ''' <summary>
    ''' Xwd is set once at startup as Xtk * Xmk (120 * 8 = 960); later changes to Xtk or Xmk leave
    ''' it unchanged.
    ''' </summary>
    Public Xwd As Integer = Xtk * Xmk : Public Xdv As Integer = 1 : Public gan() As Double = {1, 0.2} : Public ofs() As Integer = {0, 0}
    Public Red, Blu As Integer : Public TOFL, TOLU, TCUR, TOHL, CBUF, HBUF, LBUF, PCTM, TCOR, TOLL As UInt32 : Public lsiz, lint As UInt32
    Public HEAD As Short

    ''' <summary>
    ''' Shows or writes the records of an .sfd file that file_UNLOAD wrote: a 128-byte header, the
    ''' LOG channel description, then records of lsiz bytes whose first four bytes are their time.
    ''' mode "TEXT" lists them in MF.LOGS, ".CSV" writes them to CsvFile (asked for beside the .sfd
    ''' when empty), "GRAPH" and "TIME" draw them on MF.PB1 while the GC window is open. With no
    ''' MyFile one is asked for in MF.SFDPath. A count above 0 keeps only the records of that many
    ''' last bytes. TEXT and the graph stop the status refresh, which would hide the listing and
    ''' move GRAPH.CBUF; TEXT leaves it stopped until the next menu job returns.
    ''' </summary>
    Public Sub file_DISPLAY(ByVal mode As String, ByVal MyFile As String, ByVal CsvFile As String, ByVal count As UInt32)
        Dim buf() As Byte
        Dim rec As UInt32
        Dim i As Integer
        Dim TB As New System.Text.StringBuilder

        If MyFile = "" Then MyFile = file_FIND("Select a QSD Data File", "Data Files|*.sfd", MF.SFDPath)
        If MyFile = "" Then Return
        buf = System.IO.File.ReadAllBytes(MyFile)
        lint = byteto16(buf, C_LINT)
        lsiz = byteto16(buf, C_LSIZ)
        TCOR = byteto32(buf, U_TCOR)
        TOFL = byteto32(buf, U_TOFL)
        HEAD = 128 + byteto16(buf, C_LGSZ)
        load_channel_DESCR(bytetostring(buf, 128, HEAD - 128))
        ' Whole records only. A count keeps the records of the last count bytes.
        LBUF = HEAD + ((buf.Length - HEAD) \ lsiz) * lsiz
        rec = HEAD
        If count > 0 And LBUF - HEAD > count Then rec = LBUF - count
        TOLU = TOFL + (LBUF - HEAD) \ lsiz * lint

        Select Case mode
            Case "TEXT"
                MF.go_SUB("GOVIS")
                TB.Append("Date      Time      ")
                For i = 1 To LABEL.Length - 1
                    TB.Append(LABEL(i).PadLeft(15))
                Next
                TB.Append(vbCrLf & (If(TCOR = 0, "LOG", "PC ") + " Timestamped  ".PadLeft(20)))
                For i = 1 To UNIT.Length - 1
                    TB.Append(UNIT(i).PadLeft(15))
                Next
                TB.Append(vbCrLf)
                While rec < LBUF
                    TB.Append(log_ROW(buf, rec, "", 15, "  ") & vbCrLf)
                    rec += lsiz
                End While
                MF.SFStatusGRP.Visible = True
                MF.PB1.Visible = False
                MF.LOGS.Location = New Point(6, 14)
                MF.LOGS.Size = New Size(MF.SFStatusGRP.Width - 12, MF.SFStatusGRP.Height - 20)
                MF.LOGS.Text = TB.ToString()
                MF.LOGS.Show()
                MF.LOGS.BringToFront()
                MF.LBTop.Text = MyFile & " - " & (LBUF - HEAD) \ lsiz & " records"
            Case ".CSV"
                If CsvFile = "" Then
                    Dim sfd As New SaveFileDialog()
                    sfd.Filter = "CSV Files|*" & MF.SFSampExt
                    sfd.InitialDirectory = System.IO.Path.GetDirectoryName(MyFile)
                    sfd.FileName = System.IO.Path.GetFileNameWithoutExtension(MyFile) & MF.SFSampExt
                    If sfd.ShowDialog() <> DialogResult.OK Then Return
                    CsvFile = sfd.FileName
                End If
                TB.Append("Date Time")
                For i = 1 To LABEL.Length - 1
                    TB.Append("," & LABEL(i) & If(UNIT(i).Trim() = "", "", " (" & UNIT(i).Trim() & ")"))
                Next
                TB.Append(vbCrLf)
                While rec < LBUF
                    TB.Append(log_ROW(buf, rec, ",", 0, "") & vbCrLf)
                    rec += lsiz
                End While
                System.IO.File.WriteAllText(CsvFile, TB.ToString())
                MF.LBBot.Text = "CSV - Saved " & CsvFile
            Case "GRAPH", "TIME"
                graph_SHOW(buf, mode = "TIME")
        End Select
    End Sub

    ''' <summary>
    ''' One record as text: its date and time, then a column a channel from LOG entry 1 on, each
    ''' padded to p and joined by sep. The record is copied out so par_FORM's 16-bit offsets fit.
    ''' </summary>
    Private Function log_ROW(ByVal buf() As Byte, ByVal rec As UInt32, ByVal sep As String, ByVal p As Integer, ByVal tail As String) As String
        Dim r(lsiz - 1) As Byte
        Dim t As UInt32
        Dim i As Integer
        Array.Copy(buf, rec, r, 0, lsiz)
        t = byteto32(r, 0)
        If t = &HFFFFFFFFUI Then t = 0
        log_ROW = Format(fromEpoch(t + TCOR), MF.DateFormat + MF.TimeFormat + tail)
        For i = 1 To LABEL.Length - 1
            log_ROW &= sep & par_FORM(r, ADOFF(i), SIZE(i), TYPE(i), GAIN(i), OFFSET(i), USE(i), p)
        Next
    End Function

    ''' <summary>
    ''' Draws screens on MF.PB1 while GC is open. A screen starts at CBUF, which GC's buttons move,
    ''' and takes Xwd columns of Xdv records; drawing leaves CBUF after its last record, so any
    ''' move or scale draws again, > draws on from there (the last screen again at the end), and a
    ''' trace change draws the shown screen again from HBUF. TIME names the axis by time, GRAPH by
    ''' record.
    ''' </summary>
    Private Sub graph_SHOW(ByVal buf() As Byte, ByVal timeAxis As Boolean)
        Dim drawn As Long = -1
        Dim seli As Integer = If(LABEL(0) = "atime", 1, 0)
        If Red < 0 Or Red >= LABEL.Length - seli Then Red = 0
        If Blu < 0 Or Blu >= LABEL.Length - seli Then Blu = LABEL.Length - seli - 1
        Dim traces As Integer = -1
        CBUF = HEAD
        TCUR = TOFL
        MF.go_SUB("GOVIS")
        MF.SFStatusGRP.Visible = True
        MF.PB1.Visible = True
        MF.PB1.BringToFront()
        GC.Show()
        AddHandler GC.ForwardB.Click, Sub() drawn = -1
        While GC.Visible
            If CBUF <> drawn Or Red * 1000 + Blu <> traces Then
                If CBUF = drawn Then CBUF = HBUF : TCUR = TOHL
                traces = Red * 1000 + Blu
                graph_DRAW(buf, seli, timeAxis)
                drawn = CBUF
            End If
            System.Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        MF.PB1.Visible = False
        MF.go_SUB("RET")
    End Sub

    Private Sub graph_DRAW(ByVal buf() As Byte, ByVal seli As Integer, ByVal timeAxis As Boolean)
        Dim bmp As New Bitmap(MF.PB1.Width, MF.PB1.Height)
        Dim g As Graphics = Graphics.FromImage(bmp)
        Dim pen() As Pen = {Pens.Red, Pens.Blue}
        Dim ch() As Integer = {seli + Red, seli + Blu}
        Dim r(lsiz - 1) As Byte
        Dim last(1) As Single
        Dim x, k As Integer
        Dim y As Single

        g.Clear(Color.WhiteSmoke)
        HBUF = CBUF
        TOHL = TCUR
        For k = 0 To Ymk
            g.DrawLine(Pens.LightGray, Xmg, Ymg + k * Ytk, Xmg + Xwd, Ymg + k * Ytk)
            g.DrawString(Format(((Ymk - k) * Yzm - ofs(0)) / gan(0), "0.##"), MF.Font, Brushes.Red, 0, Ymg + k * Ytk - 7)
            g.DrawString(Format(((Ymk - k) * Yzm - ofs(1)) / gan(1), "0.##"), MF.Font, Brushes.Blue, Xmg + Xwd + 2, Ymg + k * Ytk - 7)
        Next
        g.DrawString(LABEL(ch(0)) & " " & UNIT(ch(0)), MF.Font, Brushes.Red, Xmg, 2)
        g.DrawString(LABEL(ch(1)) & " " & UNIT(ch(1)), MF.Font, Brushes.Blue, Xmg + Xwd \ 2, 2)
        For x = 0 To Xwd - 1
            If CBUF + lsiz > LBUF Then Exit For
            Array.Copy(buf, CBUF, r, 0, lsiz)
            If x Mod Xtk = 0 Then
                g.DrawLine(Pens.LightGray, Xmg + x, Ymg, Xmg + x, Ymg + Yhi)
                If timeAxis Then
                    g.DrawString(Format(fromEpoch(byteto32(r, 0) + TCOR), If(x = 0, MF.DateFormat, "") + MF.TimeFormat), MF.Font, Brushes.Black, Xmg + x, Ymg + Yhi + 4)
                Else
                    g.DrawString("#" & (CBUF - HEAD) \ lsiz + 1, MF.Font, Brushes.Black, Xmg + x, Ymg + Yhi + 4)
                End If
            End If
            For k = 0 To 1
                ' A trace plots (value * gan + ofs) at Yzm units a Ytk-pixel division.
                y = Ymg + Yhi - ((par_CONV(r, ADOFF(ch(k)), TYPE(ch(k))) * GAIN(ch(k)) + OFFSET(ch(k))) * gan(k) + ofs(k)) * Ytk / Yzm
                y = Math.Max(Ymg, Math.Min(Ymg + Yhi, y))
                If x > 0 Then g.DrawLine(pen(k), Xmg + x - 1, last(k), Xmg + x, y)
                last(k) = y
            Next
            CBUF += Xdv * lsiz
            TCUR += Xdv * lint
        Next
        g.Dispose()
        MF.PB1.Image = bmp
    End Sub
End Module
