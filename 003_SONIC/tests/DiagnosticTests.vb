Imports System.IO
Imports System.Reflection

''' <summary>The DSO diagnostic window, the Doppler spectrum, the flow profile and calibration windows.</summary>
<Collection("QSD")>
Public Class DiagnosticTests
    ReadOnly qsd As QsdLine
    ReadOnly Main As MF = QsdLine.Main

    Public Sub New(ByVal qsd As QsdLine)
        Me.qsd = qsd
        qsd.Connect()
    End Sub

    ''' <summary>A private member of the Diagnostic form: a method called, or a field read.</summary>
    Private Function Member(ByVal name As String, ParamArray args() As Object) As Object
        Dim t As Type = GetType(SONIC.Diagnostic)
        Dim m As MethodInfo = t.GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance)
        If m IsNot Nothing Then Return m.Invoke(Diagnostic, args)
        Dim f As FieldInfo = t.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance)
        If args.Length > 0 Then f.SetValue(Diagnostic, args(0))
        Return f.GetValue(Diagnostic)
    End Function

    ''' <summary>The number after the label in the Message text, e.g. "Velocity  512 mm/s".</summary>
    Private Function Reading(ByVal label As String) As Double
        Dim line As String = Diagnostic.Message.Text.Split({vbCrLf}, StringSplitOptions.None).First(Function(l) l.StartsWith(label))
        Return Val(line.Substring(label.Length).Trim())
    End Function

    ''' <summary>The tone (Hz) and velocity (mm/s) the stand-in put in its last DSO window.</summary>
    Private Function Tone() As Double()
        Dim m = Text.RegularExpressions.Regex.Match(qsd.Last("DSO channel"), "tone (-?\d+) Hz \((-?\d+) mm/s\)")
        Return {Val(m.Groups(1).Value), Val(m.Groups(2).Value)}
    End Function

    <Fact>
    Public Sub Fft_FindsTheTonesBin_AndAVelocityNearTheStandIns()
        Diagnostic.Show()
        Diagnostic.DSO.PerformClick()
        Assert.Equal(512, CType(Member("REX"), Double()).Length)
        For Each fft As String In {"FFT I", "FFT I & Q"}
            Diagnostic.FFTBox.Text = fft
            Diagnostic.FFTButton.PerformClick()
            Dim binHz As Double = Reading("BinResl")
            Assert.InRange(Reading("DopShift") - Tone()(0), -2 * binHz, 2 * binHz)
            Assert.InRange(Reading("Velocity") - Tone()(1), -2 * binHz * 0.4282, 2 * binHz * 0.4282)
        Next
        ' The PWD channel turns the other way: FFT I & Q puts it at its negative frequency, which at
        ' the fastest rate lies above 32767 Hz before the wrap.
        Diagnostic.Chan1.Value = 3
        Diagnostic.SmpRate.Value = 0
        Diagnostic.FFTButton.PerformClick()
        Dim bin As Double = Reading("BinResl")
        Assert.InRange(Reading("DopShift") + Tone()(0), -2 * bin, 2 * bin)
        Diagnostic.SmpRate.Value = 3
        Diagnostic.Chan1.Value = 4
        Diagnostic.FFTBox.Text = "FFT I"
        Diagnostic.DIAGreturn.PerformClick()
    End Sub

    ''' <summary>
    ''' FFT_CALC on one channel's packed real samples: a tone at a quarter of the sample rate lands
    ''' in the middle bin N/2, and a constant in bin 0.
    ''' </summary>
    <Fact>
    Public Sub FftCalc_RealSamplesKeepTheirMiddleAndDcBins()
        Diagnostic.Show()
        Dim x(1023) As Double
        For t = 0 To 1023
            x(t) = 1000 + 4000 * Math.Cos(Math.PI * t / 2)
        Next
        Member("REX", x)
        Member("FFT_CALC_basic_int32", CShort(1024), CShort(1))
        Dim re() As Double = CType(Member("REX"), Double()), im() As Double = CType(Member("IMX"), Double())
        Dim mag() As Double = re.Select(Function(v, k) Math.Sqrt(v * v + im(k) * im(k))).ToArray()
        Assert.Equal(256, Array.IndexOf(mag, mag.Max()))
        Assert.InRange(re(0) / mag(256), 0.4, 0.6)
        Diagnostic.DIAGreturn.PerformClick()
    End Sub

    ''' <summary>
    ''' With channel 2 off, FFT I &amp; Q falls back to FFT I, whether FFT is pressed or FFT I &amp; Q is
    ''' chosen in the list, and one FFT I spectrum is drawn each time.
    ''' </summary>
    <Fact>
    Public Sub FftIAndQ_WithChannel2Off_FallsBackToFftI()
        Diagnostic.Show()
        Diagnostic.DSO.PerformClick()
        Diagnostic.Chan2on.Checked = False
        Diagnostic.FFTBox.Text = "FFT I & Q"
        Diagnostic.FFTButton.PerformClick()
        Assert.Equal("FFT I", Diagnostic.FFTBox.Text)
        Assert.InRange(Reading("Velocity") - Tone()(1), -2 * Reading("BinResl") * 0.4282, 2 * Reading("BinResl") * 0.4282)
        Dim shown As Image = Diagnostic.PB1.Image
        Diagnostic.FFTBox.Text = "FFT I & Q"
        Assert.Equal("FFT I", Diagnostic.FFTBox.Text)
        Assert.NotSame(shown, Diagnostic.PB1.Image)
        Diagnostic.Chan2on.Checked = True
        Diagnostic.DIAGreturn.PerformClick()
    End Sub

    <Fact>
    Public Sub FftWindow_MoveAverage_PostFilter()
        Diagnostic.Show()
        Member("FFT_Window", "RECTANGLE", 4, 1)
        Assert.Equal({1.0, 1.0, 1.0, 1.0}, CType(Member("WIN"), Double()))
        Member("FFT_Window", "HANN", 9, 1)
        Dim w() As Double = CType(Member("WIN"), Double())
        Assert.Equal(0, w(0), 6)
        Assert.Equal(w(1), w(7), 6)
        Assert.Equal(1, w(4), 6)
        ' Welch and triangle windows over size points (t = 1) are whole and symmetric.
        For Each name As String In {"WELCH", "TRIANGLE"}
            Member("FFT_Window", name, 9, 1)
            w = CType(Member("WIN"), Double())
            Assert.Equal(w(0), w(8), 6)
            Assert.Equal(1, w(4), 6)
        Next
        Member("FFT_Window", "NOTCH", 3, 1)
        Assert.Equal({0.0, 0.0, 0.0}, CType(Member("WIN"), Double()))

        ' A 5-point moving average spreads an impulse over five bins of a fifth each.
        Dim r(99) As Double
        r(50) = 10
        Member("REX", r)
        Diagnostic.AvTB.Text = "5"
        Diagnostic.FltBox.Text = "MOVING AVG"
        Member("FFT_MoveAverage")
        r = CType(Member("REX"), Double())
        Assert.Equal({0.0, 2.0, 2.0, 2.0, 2.0, 2.0, 0.0}, r.Skip(47).Take(7).ToArray())

        ' The post filter weighs the first bins with the rising half of the window and clears bin 0.
        Dim flat(99) As Double
        For n = 0 To 99
            flat(n) = 1
        Next
        Member("REX", flat)
        Diagnostic.PostHpfBinsTB.Text = "10"
        Diagnostic.WinBox.Text = "TRIANGLE"
        Member("FFT_PostFilter")
        r = CType(Member("REX"), Double())
        Assert.Equal(0, r(0))
        Assert.True(r(1) < r(5) And r(5) < r(9) And r(9) < 1)
        Assert.Equal(1, r(10))
        Diagnostic.DIAGreturn.PerformClick()
    End Sub

    <Fact>
    Public Sub Pwd_PhaseShiftGivesTheSignAndVelocityOfTheGateBin()
        Diagnostic.Show()
        Diagnostic.DSO.PerformClick()
        Diagnostic.Chan1.Value = 3
        Assert.True(Diagnostic.PWGroup.Visible)
        Diagnostic.PWDdisplay.Text = "TIME DOMAIN"
        Diagnostic.PWDdisplay.Text = "PHASE SHIFT"
        Assert.True(Tone()(1) > 0)
        Assert.True(Reading("Phase Shift") > 0)
        Assert.InRange(Reading("Velocity") - Tone()(1), -15, 15)
        ' An RSSI setting drops the pairs under that share of the strongest possible vector (1.41
        ' times the largest sample): at 80 % that is most of this tone's 256 pairs.
        Diagnostic.PWDrssi.Value = 80
        Diagnostic.PWDdisplay.Text = "TIME DOMAIN"
        Diagnostic.PWDdisplay.Text = "PHASE SHIFT"
        Assert.InRange(Reading("Samples"), 0, 128)
        Diagnostic.PWDrssi.Value = 0
        Diagnostic.Chan1.Value = 4
        Diagnostic.DIAGreturn.PerformClick()
    End Sub

    <Fact>
    Public Sub CsvWindow_WrittenAndReadBack_AndTheDeviceButtons()
        Dim csv As String = qsd.Folder & "/window.csv"
        Diagnostic.Show()
        Diagnostic.DSO.PerformClick()
        Dim i() As Double = CType(Member("REX"), Double()).ToArray()
        Dialogs.Answer(Sub() Diagnostic.RECcsv.PerformClick(), csv)
        Member("REX", New Double() {})
        Dialogs.Answer(Sub() Diagnostic.Readcsv.PerformClick(), csv)
        Assert.Equal("window.csv", Diagnostic.Readcsv.Text)
        Assert.Equal(i, CType(Member("REX"), Double()))
        Diagnostic.Readcsv.PerformClick()
        Assert.Equal("DIRECT", Diagnostic.Readcsv.Text)

        Diagnostic.Sleep.PerformClick()
        Assert.Equal("QSD Sleeping", Diagnostic.Message.Text)
        Diagnostic.Wake.PerformClick()
        Assert.Equal("QSD Awake", Diagnostic.Message.Text)
        Diagnostic.CommsTest.PerformClick()
        Assert.Equal("Comms Test" & vbCrLf & "10 of 10 frames OK", Diagnostic.Message.Text)
        Diagnostic.CRC.PerformClick()
        Assert.StartsWith("Firmware CRC ", Diagnostic.Message.Text)
        Diagnostic.DIAGreturn.PerformClick()
    End Sub

    <Fact>
    Public Sub DopplerSpectrum_PeaksAtTheTone()
        Spectrum.Show()
        Dialogs.Pump(1500)
        Assert.InRange(Val(Spectrum.MessLbl.Text.Substring(5)) - Tone()(0), -40, 40)
        Assert.Equal(9, Spectrum.RTDBox.Text.Trim().Split(" "c).Length)
        Spectrum.RetButton.PerformClick()
    End Sub

    <Fact>
    Public Sub FlowProfile_ShowsTheStandInsBins()
        Flow.Show()
        Dialogs.Pump(800)
        Assert.Equal(qsd.Last("profile").Substring(qsd.Last("profile").IndexOf("profile") + 8), String.Join(" ", Flow.profile))
        Assert.Equal(16, Flow.profile.Length)
        Flow.RetButton.PerformClick()
    End Sub

    <Fact>
    Public Sub Calibration_GainFromAnEnteredReference_GoesToTheTableAndTheQsd()
        Assert.True(SUBR.GetStatus())
        Main.AdvanceMode = True
        Settings.Show()
        Dim reading, gain As Double
        ' Through CALIBRATE, as a user opens it, so Settings shows the new table when it closes.
        Dialogs.Work(GetType(SONIC.Calibration), Sub(f)
                                                     Dim row As List(Of Control) = CType(f, SONIC.Calibration).PNL1.Controls.Cast(Of Control).Take(5).ToList()
                                                     reading = Val(row(2).Text.Substring(8))
                                                     gain = Val(row(1).Text)
                                                     row(3).Text = CStr(Math.Round(reading * 1.1))
                                                     CType(row(4), Button).PerformClick()
                                                     CType(f, SONIC.Calibration).RetButton.PerformClick()
                                                 End Sub, Sub() Settings.CALIBbutton.PerformClick())
        Assert.InRange(SUBR.byteto16(Settings.CDT, 38), gain * 1.1 - 20, gain * 1.1 + 20)
        Dialogs.Answer(Sub() Settings.WriteCDT.PerformClick(), "OK")
        Dim stored As Integer = SUBR.byteto16(Settings.CDT, 38)
        Settings.Close()
        Assert.True(Settings.get_CDT())
        Assert.Equal(stored, CInt(SUBR.byteto16(Settings.CDT, 38)))
        Assert.True(SUBR.GetStatus())
        Assert.InRange(Main.dev_UDepth / reading, 1.09, 1.11)
    End Sub
End Class
