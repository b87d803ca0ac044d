<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Diagnostic
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Empty means live sampling. Otherwise it holds the path of the .csv window that DSO_sample
    ''' replays instead of asking the QSD.
    ''' </summary>
    Dim myfile As String = ""
    Dim frame As Integer = 0
    Dim lost As Integer = 0
    ''' <summary>
    ''' 1 is the DSO waveform, 2 the FFT and 3 the PWD view. diag_RUN dispatches on it, and
    ''' View_Changed redraws the waveform only when it is 1.
    ''' </summary>
    Dim screen As Integer = 1
    Dim FFT_loaded As Integer = 0
    Dim FFT_maxfreq As Double
    Dim FFT_binvalue As Double
    Dim FFT_peak As Double
    ''' <summary>
    ''' Int16 holds at most 32767. Assigning a larger result raises OverflowException while integer
    ''' overflow checks are on, so the frequencies, which reach twice FFT_maxfreq, are Integers.
    ''' </summary>
    Dim FFT_resultbin As Int16
    Dim FFT_resultfreq As Integer
    Dim FFT_dopshift As Integer
    Dim Fq1 As Int16
    Dim Fq2 As Int16
    Dim Nq1 As Int16
    Dim Nq2 As Int16
    ''' <summary>
    ''' Sample periods in microseconds, indexed by SmpRate.Value. Index 6, for example, gives 625 us
    ''' per sample.
    ''' </summary>
    Dim DSOT = New Double() {6.25, 15.625, 31.25, 62.5, 156.25, 312.5, 625, 1562.5}
    ''' <summary>
    ''' High-pass coefficients indexed by HPiirUPDN.Value. Multiplied by the sample rate, each gives
    ''' the cutoff shown in HPiirLBL.
    ''' </summary>
    Dim HPFC = New Double() {0, 0.01, 0.025, 0.05, 0.075, 0.1, 0.15, 0.2}
    ''' <summary>
    ''' DSOsamp, DSOchan, DSOssiz and DSOrate describe the current window. They come from the
    ''' controls in DSO_sample, or from the file header in csv_READ.
    ''' </summary>
    Dim DSOsamp As Int16
    Dim DSOtrig As Int16
    Dim DSOchan As Int16
    Dim DSOssiz As Int16
    Dim DSOrate As Int16
    Dim REX() As Double
    Dim IMX() As Double
    Dim WIN() As Double
    Dim TMP() As Double
    ''' <summary>
    ''' Largest sample magnitude over both channels. CBVAuto scales the waveform to it.
    ''' </summary>
    Dim Overrange As Integer
    Dim ORngecnt As Integer
    Dim Maxsmpl, Minsmpl As Integer
    Private Const SOS As Double = 1483
    Private Const xmitFq As Double = 2 ' XMIT frequency, in MHz
    Private Const SMCLK = 16  ' system clock = 16 MHz

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs even if disposing the components throws, so the base form is always released.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Sleep As System.Windows.Forms.Button
    Friend WithEvents Wake As System.Windows.Forms.Button
    Friend WithEvents CommsTest As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents DSO As System.Windows.Forms.Button
    Friend WithEvents Message As System.Windows.Forms.Label
    Friend WithEvents CRC As System.Windows.Forms.Button
    Friend WithEvents DIAGreturn As System.Windows.Forms.Button
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents DSOGroup As System.Windows.Forms.GroupBox
    Friend WithEvents Chan1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents SmpRate As System.Windows.Forms.NumericUpDown
    Friend WithEvents H_Scale As System.Windows.Forms.Label
    Friend WithEvents Trig1 As System.Windows.Forms.Button
    Friend WithEvents XZoom As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents AGain As System.Windows.Forms.NumericUpDown
    Friend WithEvents Run As System.Windows.Forms.Button
    Friend WithEvents RECcsv As System.Windows.Forms.Button
    Friend WithEvents DGain As System.Windows.Forms.NumericUpDown
    Friend WithEvents BitsLabel As System.Windows.Forms.Label
    Friend WithEvents Heading As System.Windows.Forms.Label
    Friend WithEvents Start As System.Windows.Forms.Button
    Friend WithEvents Chan1Label As System.Windows.Forms.Label
    Friend WithEvents Chan2Label As System.Windows.Forms.Label
    Friend WithEvents V_Scale As System.Windows.Forms.Label
    Friend WithEvents Samples_UpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents SampleLabel As System.Windows.Forms.Label
    Friend WithEvents DriveLabel As System.Windows.Forms.Label
    Friend WithEvents FFTButton As System.Windows.Forms.Button
    Friend WithEvents H_Sample As System.Windows.Forms.Label
    Friend WithEvents WinBox As System.Windows.Forms.ComboBox
    Friend WithEvents XTBar As System.Windows.Forms.TrackBar
    Friend WithEvents PkBox As System.Windows.Forms.ComboBox
    Friend WithEvents XLbl As System.Windows.Forms.Label
    Friend WithEvents AutoCB As System.Windows.Forms.CheckBox
    Friend WithEvents FFTGroup As System.Windows.Forms.GroupBox
    Friend WithEvents PostFilCB As System.Windows.Forms.CheckBox
    Friend WithEvents CVSUpDn As System.Windows.Forms.NumericUpDown
    Friend WithEvents FFTBox As System.Windows.Forms.ComboBox
    Friend WithEvents PostHpfBinsTB As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Readcsv As System.Windows.Forms.Button
    Friend WithEvents PB1 As System.Windows.Forms.PictureBox
    Friend WithEvents FOBox As System.Windows.Forms.ComboBox
    Friend WithEvents AvCB As System.Windows.Forms.CheckBox
    Friend WithEvents AvTB As System.Windows.Forms.TextBox
    Friend WithEvents AvUpDn As System.Windows.Forms.NumericUpDown
    Friend WithEvents FltBox As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Chan2on As System.Windows.Forms.CheckBox
    Friend WithEvents Chan2 As System.Windows.Forms.TextBox
    Friend WithEvents HPiirUPDN As System.Windows.Forms.NumericUpDown
    Friend WithEvents HPiirLBL As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CB32Bit As System.Windows.Forms.CheckBox
    Friend WithEvents CBVAuto As System.Windows.Forms.CheckBox
    Friend WithEvents DebugBox As System.Windows.Forms.ComboBox
    Friend WithEvents PWGroup As System.Windows.Forms.GroupBox
    Friend WithEvents PWDdisplay As System.Windows.Forms.ComboBox
    Friend WithEvents PWDStats As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents PWDgate As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents PWDrange As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents PWDrssi As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents DCBalCB As System.Windows.Forms.CheckBox
    Friend WithEvents PWTestGB As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents PWTestfq As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents PWTRetrig As System.Windows.Forms.NumericUpDown
    Friend WithEvents PWTAddr As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents PWTRespWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents PWTUpdate As System.Windows.Forms.Button
    Friend WithEvents PWTDelay As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents SigGenBT As System.Windows.Forms.Button
    Friend WithEvents PWLinkBT As System.Windows.Forms.Button
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents PWDburst As System.Windows.Forms.NumericUpDown
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Piezos As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Names of the DSO channels that Chan1 and Chan2 select; the PWD channel shows the PWD group.
    ''' </summary>
    ReadOnly DSOname() As String = {"DEPTH", "RSSI", "SPREAD", "PWD", "DOP00A", "DOP90B"}

    Private Sub Diagnostic_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Places the form just inside the main form MF, offset from its top-left corner.
        Me.Location = New Point(MF.Location.X + 10, MF.Location.Y + 73)
        ' The combo texts in the designer are captions; each processing step needs a real choice.
        FOBox.Text = "MAGNITUDE"
        PkBox.Text = "MAXIMUM"
        WinBox.Text = "HANN"
        FltBox.Text = "MOVING AVG"
        Readcsv.Text = "DIRECT"
        myfile = ""
        Message.Text = ""
        ' Chan1.Value indexes DSOname directly, so Chan1 must stay within 0 to 5.
        Chan1Label.Text = DSOname(Chan1.Value)
        PWGroup.Visible = (Chan1Label.Text = "PWD")
    End Sub

    ''' <summary>
    ''' Loads REX (I) and IMX (Q) with a sample window, from the QSD as the DSO controls set it, or
    ''' from the .csv that Readcsv chose. Returns False when the exchange or the file fails.
    ''' </summary>
    Private Function DSO_sample() As Boolean
        Dim n As Integer
        Dim fs As Double
        ' Stored as a rounded whole number of microseconds. 6.25 becomes 6, which H_Scale then
        ' uses.
        DSOrate = CShort(DSOT(SmpRate.Value))
        ' Window length doubles with each step of Samples_UpDown, e.g. 2 gives 512 << 2 = 2048
        ' samples.
        DSOsamp = CShort(512 << Samples_UpDown.Value)
        DSOchan = If(Chan2on.Checked, 2, 1)
        DSOssiz = If(CB32Bit.Checked, 2, 1)
        H_Sample.Text = DSOT(SmpRate.Value) & " us/Smp"
        SampleLabel.Text = DSOsamp & "  Samples"
        ' The cutoff is the coefficient times the sample rate. Index 3 at 156.25 us gives 0.05 ×
        ' 1e6 / 156.25 = 320 Hz.
        HPiirLBL.Text = Format(HPFC(HPiirUPDN.Value) * 1000000 / DSOT(SmpRate.Value), "0 Hz")
        ' Channel 2 is named only when it is switched on and its number is 5 or less.
        Chan2Label.Text = If(Chan2on.Checked And Val(Chan2.Text) <= 5, DSOname(Val(Chan2.Text)), "unused")
        ' A replayed file replaces the QSD exchange. Otherwise get_DSO gets the control settings
        ' as bytes, with 255 as channel 2 when it is off and Piezos.SelectedIndex + 1, so that no
        ' selection sends 0.
        If myfile <> "" Then
            If Not csv_READ(myfile) Then Return False
        ElseIf Not get_DSO(New Byte() {Chan1.Value, If(Chan2on.Checked, Val(Chan2.Text), 255), SmpRate.Value, Samples_UpDown.Value,
                                       AGain.Value, DGain.Value, HPiirUPDN.Value, DSOssiz, PWDrange.Value, PWDgate.Value, PWDburst.Value, Piezos.SelectedIndex + 1}, DSOsamp, DSOssiz, REX, IMX) Then
            Message.Text = "DSO - No Response"
            Return False
        End If
        If DCBalCB.Checked Then
            ' IQ DC balance: each channel loses its mean.
            Dim mi As Double = REX.Average(), mq As Double = IMX.Average()
            For n = 0 To REX.Length - 1
                REX(n) -= mi
                IMX(n) -= mq
            Next
        End If
        ' A sample at the full-scale count counts as over range.
        fs = If(DSOssiz = 1, 8350, 8350 * 4096)
        ' Over-range stats come after any DC balance, so they measure the centred signal.
        Maxsmpl = Math.Max(REX.Max(), IMX.Max())
        Minsmpl = Math.Min(REX.Min(), IMX.Min())
        Overrange = Math.Max(Maxsmpl, -Minsmpl)
        ORngecnt = REX.Count(Function(v) Math.Abs(v) >= fs) + IMX.Count(Function(v) Math.Abs(v) >= fs)
        Return True
    End Function

    ''' <summary>
    ''' Draws the time-domain window: I in red, Q in blue when channel 2 is on. XZoom narrows the
    ''' span and XTBar moves it; the vertical scale is full scale, or the peak with CBVAuto.
    ''' </summary>
    Private Sub DSO_display()
        Dim bmp As New Bitmap(PB1.Width, PB1.Height)
        Dim g As Graphics = Graphics.FromImage(bmp)
        ' Visible samples. With 2048 samples and XZoom 4, span is 512. The floor of 2 keeps the
        ' divisor span − 1 nonzero.
        Dim span As Integer = Math.Max(2, REX.Length \ XZoom.Value)
        ' XTBar slides the span across the window. At 5 of a maximum of 10, first = (2048 − 512) ×
        ' 5 / 10 = 768.
        Dim first As Integer = CInt((REX.Length - span) * XTBar.Value / Math.Max(1, XTBar.Maximum))
        ' Half the plot height stands for this value. Max(1, …) avoids dividing by zero for an
        ' all-zero window.
        Dim full As Double = If(CBVAuto.Checked, Math.Max(1, Overrange), If(DSOssiz = 1, 8350, 8350 * 4096))
        Dim mid As Integer = PB1.Height \ 2
        Dim k As Integer
        g.Clear(PB1.BackColor)
        ' 10 vertical and 8 horizontal divisions, which is what the H_Scale and V_Scale texts
        ' assume.
        For k = 0 To 10
            g.DrawLine(Pens.LightGray, k * (PB1.Width - 1) \ 10, 0, k * (PB1.Width - 1) \ 10, PB1.Height)
        Next
        For k = 0 To 8
            g.DrawLine(Pens.LightGray, 0, k * (PB1.Height - 1) \ 8, PB1.Width, k * (PB1.Height - 1) \ 8)
        Next
        ' Each step joins sample k − 1 to sample k, so span samples give span − 1 segments across
        ' the full width.
        For k = first + 1 To first + span - 1
            Dim x0 As Single = (k - 1 - first) * (PB1.Width - 1) / (span - 1), x1 As Single = (k - first) * (PB1.Width - 1) / (span - 1)
            g.DrawLine(Pens.Red, x0, CSng(mid - REX(k - 1) / full * mid), x1, CSng(mid - REX(k) / full * mid))
            If DSOchan = 2 Then g.DrawLine(Pens.Blue, x0, CSng(mid - IMX(k - 1) / full * mid), x1, CSng(mid - IMX(k) / full * mid))
        Next
        g.Dispose()
        PB1.Image = bmp
        ' The plot's centre to its edge spans 4 of the 8 divisions, hence full / 4 per division.
        V_Scale.Text = Format(full / 4, "0") & " / Div"
        ' Ten divisions over span samples. 512 samples at 625 us give 512 × 625 / 10 / 1000 = 32
        ' ms / Div.
        H_Scale.Text = Format(span * DSOrate / 10 / 1000, "0.##") & "ms / Div"
    End Sub

    ''' <summary>
    ''' Draws REX as a spectrum or histogram of FFT_binvalue Hz bins, marking FFT_resultbin in
    ''' green. XZoom narrows the span, centred on XTBar's kHz.
    ''' </summary>
    Private Sub FFT_display()
        Dim bmp As New Bitmap(PB1.Width, PB1.Height)
        Dim g As Graphics = Graphics.FromImage(bmp)
        Dim span As Integer = Math.Max(2, REX.Length \ XZoom.Value)
        ' Centres the span on XTBar's kHz. At 100 Hz bins, XTBar 5 and span 256, first = 50 − 128
        ' = −78, which the clamp below raises to 0.
        Dim first As Integer = CInt(XTBar.Value * 1000 / FFT_binvalue) - span \ 2
        ' Starting at 1 keeps the bar heights finite when every bin in view is zero or negative.
        Dim peak As Double = 1
        Dim k As Integer
        ' Keeps the whole span inside REX, at the low end or the high end.
        first = Math.Max(0, Math.Min(REX.Length - span, first))
        For k = first To first + span - 1
            peak = Math.Max(peak, REX(k))
        Next
        g.Clear(PB1.BackColor)
        For k = first To first + span - 1
            Dim x As Single = (k - first) * (PB1.Width - 1) / (span - 1)
            ' Bars are scaled to the tallest bin in view and leave 10 pixels of headroom at the
            ' top.
            g.DrawLine(If(k = FFT_resultbin, Pens.Green, Pens.Red), x, PB1.Height - 1, x, CSng(PB1.Height - 1 - REX(k) / peak * (PB1.Height - 10)))
        Next
        g.Dispose()
        PB1.Image = bmp
        ' Labels the left and right edges of the view in kHz.
        XLbl.Text = Format(first * FFT_binvalue / 1000, "0.0") & "            kHz            " & Format((first + span) * FFT_binvalue / 1000, "0.0")
        V_Scale.Text = Format(peak / 8, "0") & " / Div"
        ' Ten divisions over span bins, e.g. 256 bins of 100 Hz give 2560 Hz / Div.
        H_Scale.Text = Format(span * FFT_binvalue / 10, "0") & " Hz / Div"
    End Sub

    ''' <summary>
    ''' Runs the view last chosen: 1 the DSO waveform, 2 the FFT, 3 the PWD statistics. A control
    ''' that the run itself changes (FFT_process setting FFT I) starts no second run inside it.
    ''' </summary>
    Private Sub diag_RUN()
        ' Shared by every call. A run started while one is under way returns at once and is not
        ' queued.
        Static running As Boolean
        If running Then Return
        running = True
        Select Case screen
            Case 1
                If DSO_sample() Then DSO_display()
            Case 2
                FFT_process()
            Case 3
                PWD_process()
        End Select
        running = False
    End Sub

    Private Sub DSO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DSO.Click
        DSOGroup.Visible = True
        FFTButton.Visible = True
        screen = 1
        diag_RUN()
    End Sub

    Private Sub FFTButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FFTButton.Click
        FFTGroup.Visible = True
        screen = 2
        diag_RUN()
    End Sub

    Private Sub FFT_Controls_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WinBox.SelectedIndexChanged, PkBox.SelectedIndexChanged,
            FOBox.SelectedIndexChanged, FltBox.SelectedIndexChanged, FFTBox.SelectedIndexChanged, DebugBox.SelectedIndexChanged,
            AvCB.CheckedChanged, PostFilCB.CheckedChanged, AutoCB.CheckedChanged, AvUpDn.ValueChanged
        If FFTGroup.Visible Then
            screen = 2
            diag_RUN()
        End If
    End Sub

    Private Sub PWD_Controls_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PWDdisplay.SelectedIndexChanged, PWDrssi.ValueChanged,
            PWDrange.ValueChanged, PWDgate.ValueChanged, PWDburst.ValueChanged, Piezos.SelectedIndexChanged
        If PWGroup.Visible And DSOGroup.Visible Then
            screen = 3
            diag_RUN()
        End If
    End Sub

    Private Sub Chan1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chan1.ValueChanged
        Chan1Label.Text = DSOname(Chan1.Value)
        PWGroup.Visible = (Chan1Label.Text = "PWD")
    End Sub

    Private Sub View_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XZoom.ValueChanged, XTBar.Scroll
        If REX Is Nothing Then Return
        ' Only redraws the arrays already held. No new sample or FFT is taken.
        If screen = 1 Then DSO_display() Else FFT_display()
    End Sub

    Private Sub Run_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Run.Click
        ' Each click toggles repeated runs of the current view. The button is pink while they are
        ' on.
        Timer1.Enabled = Not Timer1.Enabled
        Run.BackColor = If(Timer1.Enabled, Color.LightPink, SystemColors.Control)
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        diag_RUN()
    End Sub

    Private Sub RECcsv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RECcsv.Click
        ' Nothing to save until a window has been sampled or read.
        If REX Is Nothing Then Return
        Dim sfd As New SaveFileDialog()
        sfd.Filter = "Sampled Window|*" & MF.SFSampExt
        sfd.InitialDirectory = MF.SFDPath
        If sfd.ShowDialog() = DialogResult.OK Then csv_WRITE(sfd.FileName)
    End Sub

    ''' <summary>
    ''' "DIRECT" samples the QSD; a chosen .csv window is read instead until clicked again.
    ''' </summary>
    Private Sub Readcsv_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Readcsv.Click
        ' The button text doubles as the mode: "DIRECT" means live sampling, anything else is the
        ' replayed file's name.
        If Readcsv.Text = "DIRECT" Then
            myfile = file_FIND("Select a Sampled Window File", "Sampled Window|*" & MF.SFSampExt, MF.SFDPath)
            ' A cancelled selection leaves live sampling in place.
            If myfile = "" Then Return
            Readcsv.Text = System.IO.Path.GetFileName(myfile)
            DSOGroup.Visible = True
            screen = 1
            diag_RUN()
        Else
            ' Clearing myfile returns DSO_sample to the QSD on its next run.
            myfile = ""
            Readcsv.Text = "DIRECT"
        End If
    End Sub

    ''' <summary>
    ''' A window as .csv: "Samples,Rate,Chans,Size", their values, then one "I,Q" line a sample.
    ''' </summary>
    Private Sub csv_WRITE(ByVal f As String)
        ' The header records length, rate, channel count and sample size, so csv_READ can restore
        ' the scales with the samples.
        Dim TB As New System.Text.StringBuilder("Samples,Rate,Chans,Size" & vbCrLf & REX.Length & "," & DSOrate & "," & DSOchan & "," & DSOssiz & vbCrLf)
        For n = 0 To REX.Length - 1
            TB.Append(REX(n) & "," & IMX(n) & vbCrLf)
        Next
        System.IO.File.WriteAllText(f, TB.ToString())
        MF.LBTop.Text = "Saved - " & f
    End Sub

    Private Function csv_READ(ByVal f As String) As Boolean
        Dim lines() As String = System.IO.File.ReadAllLines(f)
        ' A header, its values and at least one sample line are required.
        If lines.Length < 3 Then Return False
        Dim v() As String = lines(1).Split(","c)
        ' The header values replace the control settings, so the display scales follow the
        ' recorded window.
        DSOsamp = v(0)
        DSOrate = v(1)
        DSOchan = v(2)
        DSOssiz = v(3)
        ' ReDim gives new arrays of DSOsamp elements, dropping the previous window.
        ReDim REX(DSOsamp - 1)
        ReDim IMX(DSOsamp - 1)
        ' Reads DSOsamp sample lines starting at the third line, in the order csv_WRITE wrote
        ' them.
        For n = 0 To DSOsamp - 1
            v = lines(n + 2).Split(","c)
            REX(n) = Val(v(0))
            IMX(n) = Val(v(1))
        Next
        Return True
    End Function

    Private Function diag_COMMAND(ByVal func As Byte, ByVal size As Integer) As Boolean
        ' A two-byte frame of the QSD address and the function code.
        ReDim WBUF(1)
        WBUF(0) = MF.com_ADDR
        WBUF(1) = func
        ' Succeeds only when sendreceive_FRAME returns 0. size is passed as its first argument.
        Return sendreceive_FRAME(size, 3, 300, "Cancel") = 0
    End Function

    Private Sub Sleep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Sleep.Click
        Message.Text = If(diag_COMMAND(com_SLEEP, 4), "QSD Sleeping", "No Response")
    End Sub

    Private Sub Wake_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Wake.Click
        Message.Text = If(diag_COMMAND(com_WAKEUP, 4), "QSD Awake", "No Response")
    End Sub

    Private Sub CRC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CRC.Click
        ' The reply carries the firmware CRC and its build number.
        If diag_COMMAND(com_CRCHECK, 8) Then
            ' Reads two 16-bit values from RBUF, at offsets 2 and 4.
            Message.Text = "Firmware CRC " & Hex(byteto16(RBUF, 2)) & vbCrLf & "Build " & byteto16(RBUF, 4)
        Else
            Message.Text = "No Response"
        End If
    End Sub

    Private Sub CommsTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommsTest.Click
        Dim good As Integer = 0
        ' Ten pings of 64. Only a return of 0 counts as a good frame.
        For n = 1 To 10
            If Com_Ping(64) = 0 Then good += 1
        Next
        Message.Text = "Comms Test" & vbCrLf & good & " of 10 frames OK"
    End Sub

    Private Sub DIAGreturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DIAGreturn.Click
        ' Stops repeated runs before closing, so no tick starts a run on the closing form.
        Timer1.Enabled = False
        Me.Close()
    End Sub
End Class
