Partial Public Class Diagnostic
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both paths turn a Doppler frequency into velocity with this factor: 1000 Hz gives 428 mm/s.
    ''' </summary>
    Private Const mmHz As Double = 0.4282    '1266: Hz to mm/sec conversion factor

''========================================================
''  PWD Basic Processing
''========================================================
    Public Sub PWD_process()
        ' Measures the phase rotation between paired samples instead of running an FFT, then
        ' histograms the per-pair frequency and reports the average, median and velocity.
        Dim a, t As Integer
        Dim tx, tn, xt As Double
        Dim tp As Boolean
        Dim hz, shz, pz, zm As Integer
        Dim mppz As Double
        Dim pwr As Double
        Dim phsx, ave As Double
        Dim rr, ri As Double
        Dim vr As Double
        Dim PSx As UShort

        Dim q, r As Integer
        Dim pp() As Boolean

        Select Case True

            ' DSO_sample is called as the first test; when it returns False no other case is
            ' tried. PWDdisplay texts other than the two below also do nothing.
            Case Not (DSO_sample)                         'Load the analyzer with I&Q Data

            Case PWDdisplay.Text = "TIME DOMAIN"            'Show original samples (downsampled)
                ' Keeps the even-indexed samples, packed into the front half: REX(3) takes REX(6),
                ' and 1024 samples become 512.
                For a = 0 To REX.Length - 2 Step 2
                    REX(CType(a / 2, Integer)) = REX(a)
                    IMX(CType(a / 2, Integer)) = IMX(a)
                Next a

                ' Cuts the arrays to the packed half so that DSO_display sees only the kept
                ' samples.
                ReDim Preserve REX(CType((REX.Length / 2) - 1, Integer))
                ReDim Preserve IMX(CType((IMX.Length / 2) - 1, Integer))

                DSO_display()

            Case PWDdisplay.Text = "PHASE SHIFT"            'Calculate low pass sample phase shift
                xt = 0
                t = 0
                pwr = 0
                ave = 0
                phsx = 0
                zm = 0
                pz = 0
                ReDim pp(REX.Length - 1)
                ' vr keeps its fraction. Example: Overrange 8350 with PWDrssi 50 gives 1.414 * 0.5
                ' = 0.707.
                vr = Math.Sqrt((Overrange ^ 2) * 2) / 8350 * CType(PWDrssi.Text, Double) / 100             'RSSI voltage ratio

                ' Treats DSOrate as microseconds per sample: DSOrate 10 gives 50000 Hz, so mppz is
                ' 97.66 Hz per bin over 512 bins.
                hz = CInt(1000000 / (DSOrate * 2))                              'Calculate HZ associated with sampling period
                mppz = hz / 512                                                 'Hz per histogram bin
                ' Samples are taken in pairs (0,1), (2,3) and so on, and each accepted pair stores
                ' one phase step in IMX(t). Writing in place is fine because t never exceeds a/2,
                ' so no sample that is still unread gets overwritten.
                For a = 0 To REX.Length - 2 Step 2
                    ' A sample with a component exactly zero matches none of these cases, so q or
                    ' r keeps its value from the previous pair.
                    Select Case REX(a) > 0 And IMX(a) > 0       'Set previous VECTOR quadrant
                        Case True
                            q = 1
                    End Select
                    Select Case REX(a) < 0 And IMX(a) > 0
                        Case True
                            q = 2
                    End Select
                    Select Case REX(a) < 0 And IMX(a) < 0
                        Case True
                            q = 3
                    End Select
                    Select Case REX(a) > 0 And IMX(a) < 0
                        Case True
                            q = 4
                    End Select

                    Select Case REX(a + 1) > 0 And IMX(a + 1) > 0       'Set current VECTOR quadrant
                        Case True
                            r = 1
                    End Select
                    Select Case REX(a + 1) < 0 And IMX(a + 1) > 0
                        Case True
                            r = 2
                    End Select
                    Select Case REX(a + 1) < 0 And IMX(a + 1) < 0
                        Case True
                            r = 3
                    End Select
                    Select Case REX(a + 1) > 0 And IMX(a + 1) < 0
                        Case True
                            r = 4
                    End Select

                    ' A pair is skipped if either sample is below the vr level, and a skipped pair
                    ' adds nothing to t, pz or pwr.
                    rr = Math.Sqrt(REX(a) ^ 2 + IMX(a) ^ 2) / 8350                  'RSSI voltage ratio
                    Select Case rr < vr
                        Case True
                            Continue For
                    End Select

                    ri = Math.Sqrt(REX(a + 1) ^ 2 + IMX(a + 1) ^ 2) / 8350
                    Select Case ri < vr
                        Case True
                            Continue For
                    End Select

                    ' pwr is a Double, so each ratio adds in full.
                    pwr = pwr + ri                                                  'calculate 1266 power

                    ' Atan of the ratio only spans -π/2 to π/2, which is why the quadrants q and r
                    ' are needed to tell the direction.
                    tx = Math.Atan(IMX(a) / REX(a))                                 'Get a Tan angle in RADIANS 
                    tn = Math.Atan(IMX(a + 1) / REX(a + 1))

                    Select Case True
                        ' Positive means a clockwise step. That covers a falling Atan within one
                        ' quadrant, a crossing from 1 to 4, a step back one quadrant (3 to 2), or
                        ' a jump to the opposite quadrant with a rising Atan. A crossing from 4 to
                        ' 1 counts as negative.
                        Case (q = r And tx > tn) Or (q = 1 And r = 4) Or r + 1 = q Or ((r + 2 = q Or r - 2 = q) And tx < tn)
                            pz = pz + 1                                             'positive Direction
                            pp(t) = True
                            Exit Select
                    End Select

                    ' After wrapping, xt lies in [0, π): tx 0.2 and tn 0.5 give -0.3, which
                    ' becomes 2.84.
                    xt = tx - tn                                                    'phase difference in radians
                    If xt < 0 Then xt = xt + Math.PI                                'PI Radians until sign changes
                    IMX(t) = xt
                    t = t + 1
                Next a
                ' The majority direction decides the sign: with 100 accepted pairs and 60
                ' positive, tp is True.
                If pz > (t / 2) Then tp = True Else tp = False

                ' If no pair passed, IMX becomes empty and the histogram loop below does not run.
                ReDim Preserve IMX(t - 1)

                ' The histogram has 512 bins, each mppz Hz wide, starting at 0 Hz.
                ReDim REX(511)                                                      'Zeroize histogram array
                For a = 0 To REX.Length - 1
                    REX(a) = 0
                Next

                For a = 0 To IMX.Length - 1                                         'Generate PhaseShift Histogram
                    xt = IMX(a)
                    ' Pairs against the majority direction are dropped and t is decremented, so t
                    ' ends up as the count the median and averages divide by. For a negative
                    ' majority, xt is moved by -π into [-π, 0).
                    Select Case tp = pp(a)
                        Case False
                            t = t - 1
                        Case Else
                            Select Case Not tp And Not pp(a)
                                Case True
                                    xt = xt - Math.PI
                            End Select

                            phsx = phsx + xt
                            ' Radians per sample become Hz: xt 0.1 with DSOrate 10 gives 10000
                            ' rad/s, so shz is 1592 Hz.
                            tx = xt * 1000000 / DSOrate
                            shz = CType(tx / (2 * Math.PI), Integer)
                            ave = ave + shz
                            ' The bin index comes from the absolute shift, with anything past the
                            ' last bin added to bin 511: 1592 / 97.66 rounds to bin 16.
                            PSx = CType(Math.Abs(shz) / mppz, UShort)
                            Select Case PSx > 511
                                Case True
                                    PSx = 511
                            End Select
                            REX(PSx) = REX(PSx) + 1                                 'increment the histogram path
                    End Select
                Next a

                ' Adds up the bin counts until they reach half of t, then reuses zm to hold that
                ' bin's frequency. With t 10 and counts 2, 4 in bins 0 and 1, the total reaches 5
                ' at bin 1, giving 98 Hz.
                For a = 0 To REX.Length - 1                                         'Get Median Offset 
                    zm = CInt(zm + REX(a))
                    Select Case zm >= t / 2
                        Case True
                            zm = CType(a * mppz, Integer)
                            GoTo exitz
                    End Select
                Next a
exitz:
                ' The median carries the majority direction as its sign.
                Select Case Not tp
                    Case True
                        zm = -zm
                End Select

                ' Adding 0.001 keeps each division defined when t is zero, which gives zero
                ' results. pwr was summed over every pair above the threshold, and converting to
                ' Long rounds it to a whole number.
                pwr = CType(pwr / (t + 0.001), Long)                         'Power
                phsx = phsx / (t + 0.001)                                    'Phase Shift
                ave = ave / (t + 0.001)                                      'Average Velocity

                XLbl.Text = "0            kHz            " + CType(hz / 1000, String)
                ' REX now holds the histogram, so these FFT globals describe it to FFT_display as
                ' bins mppz Hz wide.
                FFT_maxfreq = 1
                FFT_binvalue = mppz
                FFT_resultbin = 1

                FFT_display()
                ' The phase is shown in degrees (57.296 per radian), and the velocity comes from
                ' the average Hz.
                Message.Text = "Samples   " + Format(t, "####0") + vbCrLf + _
                                "Positive  " + Format(pz, "####0") + vbCrLf + _
                                "Overrange " + Format(ORngecnt, "####0") + vbCrLf + _
                                "Nyquist   " + Format(hz, "####0 Hz") + vbCrLf + _
                                "Power     " + Format(pwr, "####0") + vbCrLf + _
                                "Phase Shift " + Format(phsx * 57.296, "##0.00 deg") + vbCrLf + _
                                "AVE Hz   " + Format(ave, "####0 Hz") + vbCrLf + _
                                "MED Hz  " + Format(zm, "####0 Hz") + vbCrLf + _
                                "Velocity  " + Format(ave * mmHz, "###0 mm/s")

        End Select
    End Sub

''========================================================
''  FFT Basic Processing
''========================================================
    Private Sub FFT_process()
        ' Runs the spectrum pipeline on a fresh capture: scale, FFT, magnitude, optional
        ' high-pass, repeated smoothing, peak detection, then display.
        Dim Y As Integer
        Dim n As Decimal

        Select Case DSO_sample()                        'Sample DSO Data

            Case True

                ' "FFT I" forces channel 1, and channel 1 forces the box back to "FFT I"; any
                ' other combination is left as it is.
                Select Case True                                'Force DSO channel to match FFT selection
                    Case FFTBox.Text = "FFT I"
                        DSOchan = 1
                    Case DSOchan = 1
                        FFTBox.Text = "FFT I"
                End Select
                DSO_Debug("FFT DISPLAY", REX, IMX, "DSO - Samples Loaded")

                ' When DSOssiz is 1, the samples are multiplied by 10000 before the FFT to make up
                ' for the 12-bit scale.
                Select Case DSOssiz = 1                       'if 12-bit compensate for scale
                    Case True
                        For Y = 0 To REX.Length - 1
                            REX(Y) = REX(Y) * 10000
                            IMX(Y) = IMX(Y) * 10000
                        Next Y
                End Select

                FFT_CALC_basic_int32(DSOsamp, DSOchan)                'Perform FFT
                Message.Text = ""                                   'clear message text

                ' From here on REX holds real magnitude or energy values, and the later stages
                ' ignore IMX.
                FFT_complexToMagnitude()                            'Calculate energy or magnitude
                DSO_Debug("FFT DISPLAY", REX, IMX, "FFT - " & FOBox.Text + " Raw Results")
                DSO_Debug("FFT TRACE", REX, REX, vbCrLf + "Convert Real REX() & Imaginary IMX() to an Integer Magnitude or Energy array REX()", "UINT64")

                Select Case PostFilCB.Checked                   'High Pass filter
                    Case True
                        FFT_PostFilter()
                        DSO_Debug("FFT DISPLAY", REX, IMX, "FFT - " & WinBox.Text + " HPF Results")
                End Select

                ' n is Decimal because NumericUpDown.Value is Decimal. Each pass smooths the
                ' output of the previous pass, and if AvCB is unchecked the loop changes nothing.
                For n = 1 To AvUpDn.Value
                    Select Case AvCB.Checked                        'Smooth the data curve moving average
                        Case True
                            FFT_MoveAverage()
                            DSO_Debug("FFT DISPLAY", REX, IMX, "FFT - " & FltBox.Text + " " & n & " Results")
                    End Select
                Next n

                ' FFT_PeakDetect sets XTBar.Maximum, so the auto-track test below compares against
                ' the new maximum.
                FFT_PeakDetect(PkBox.Text, DSOrate)             'Peak detection

                ' The bar follows the peak in kHz: a result of 12345 Hz moves it to 12, but only
                ' while that is below the Maximum.
                Select Case AutoCB.Checked And Int(FFT_resultfreq / 1000) < XTBar.Maximum
                    Case True
                        XTBar.Value = CType(Int(FFT_resultfreq / 1000), Integer)
                End Select

                FFT_display()

        End Select
    End Sub

''========================================================
''  Diagnostic Debug data test and debug function
''========================================================
    Public Sub DSO_Debug(ByVal t As String, ByVal a As Array, ByVal b As Array, Optional ByVal s As String = "", Optional ByVal typ As String = "")
        ' Shared hook for the processing stages. It acts only when the caller's t matches the
        ' current DebugBox text, so each call names the single mode it takes part in.
        Dim xi As Integer
        Dim kpath As String

        Select Case t = DebugBox.Text
            Case False
                Exit Sub
        End Select

        Select Case DebugBox.Text
            Case "DEBUG OFF"
                Exit Sub

            ' The message text decides the plot: any text containing "DSO" redraws the sample
            ' view, and anything else redraws the spectrum.
            Case "FFT DISPLAY"                          'segment Diagnostic plot using FFT_display()
                Select Case InStr(s, "DSO") = 0
                    Case True
                        FFT_display()
                    Case Else
                        DSO_display()
                End Select
                ' The modal box stops processing until it is dismissed, so each stage can be
                ' looked at in turn.
                MessageBox.Show(s)

            Case "FFT TEST DATA"                        'Create a Test data file for FFT engine
                kpath = MF.SFDPath & "\QSDTESTDATA.S43"
                ' The test file is overwritten on every call.
                Dim t_file As New System.IO.StreamWriter(kpath, False)      'Create test data file
                Dim tx As Integer
                t_file.WriteLine(s)
                t_file.WriteLine("TEST_DATA:")
                For xi = 0 To a.Length - 1
                    tx = a(xi)
                    ' Each line holds eight values, starts with " DL " and shows each value as
                    ' nine digits: 123 is written as "000000123, ".
                    Select Case xi Mod 8 = 0
                        Case True
                            t_file.Write(" DL ")
                    End Select
                    Select Case (xi + 1) Mod 8 = 0
                        Case True
                            t_file.WriteLine(tx.ToString("D9"))
                        Case Else
                            t_file.Write(tx.ToString("D9") & ", ")
                    End Select
                Next xi
                t_file.WriteLine("TEST_DATA_END:")
                t_file.Close()

            Case "FFT TRACE"
                kpath = MF.SFDPath & "\FFT_TRACE.TXT"                       'Trace data through engine
                Using t_file As New System.IO.StreamWriter(kpath, True)       'Open trace file to append data; closed even when a value fails
                    Dim rtx, itx As Integer

                    t_file.WriteLine(s)
                    For xi = 0 To a.Length - 1
                        Select Case True
                            ' An empty typ writes a in hex and b in hex, "DEC" writes b in
                            ' decimal, and "UINT64" writes only a as 16 hex digits. Any other typ
                            ' writes only s.
                            Case typ = ""
                                rtx = a(xi)
                                itx = b(xi)

                                t_file.WriteLine(xi.ToString("X4") & "  " & rtx.ToString("X8") & " " & itx.ToString("X8"))
                            Case typ = "DEC"
                                rtx = a(xi)
                                itx = b(xi)

                                t_file.WriteLine(xi.ToString("X4") & "  " & rtx.ToString("X8") & " " & itx.ToString())
                            Case typ = "UINT64"
                                Dim utx As UInt64
                                utx = a(xi)
                                t_file.WriteLine(xi.ToString("X4") & "  " & utx.ToString("X16"))
                        End Select


                    Next xi
                End Using
        End Select
    End Sub

''========================================================
''  convert Complex to Magnitude or Energy
''========================================================
    Private Sub FFT_complexToMagnitude()
        Dim Y As Integer

        ' Bin values 3 and 4 give 5 as MAGNITUDE and 25 as ENERGY. Any other FOBox text leaves REX
        ' as it is.
        For Y = 0 To REX.Length - 1
            Select Case FOBox.Text
                Case "MAGNITUDE"
                    REX(Y) = Math.Sqrt(REX(Y) ^ 2 + IMX(Y) ^ 2)         'convert Complex to Magnitude
                Case "ENERGY"
                    REX(Y) = REX(Y) ^ 2 + IMX(Y) ^ 2                    'convert Complex to Energy
            End Select
        Next Y
        ' Bin 0 is the DC term and is cleared in either mode.
        REX(0) = 0                                              'force to zero

    End Sub

''========================================================
''  High Pass Filter
''========================================================
    Private Sub FFT_PostFilter()
        Dim Y As Integer
        Dim _size As Integer

        ' Bins 0 to _size-1 are shaped by the window, which needs _size to be no larger than REX.
        ' Bins above that stay unchanged.
        _size = CType(PostHpfBinsTB.Text, Integer)

        ' A t of 2 builds only the rising half of a window 2*_size long. HANN with _size 4 gives
        ' 0, 0.188, 0.611 and 0.950, so the lowest bins are attenuated most.
        FFT_Window(WinBox.Text, _size, 2)                   'creates a WIN array window

        For Y = 0 To _size - 1                              'Multiply WIN with REX
            REX(Y) = REX(Y) * WIN(Y)
        Next Y
        REX(0) = 0                                          'dump DC term

    End Sub

''========================================================
''  FFT window functions to create WIN array
''========================================================
    Private Sub FFT_Window(ByVal window As String, ByVal size As Integer, ByVal t As Integer)
        Dim Y As Integer
        Dim x As Double
        ReDim WIN(size - 1)

        For Y = 0 To WIN.Length - 1
            ' x runs from 0 to (size-1)/(size*t-1). With t 1 it gives a full symmetric window, and
            ' with t 2 it gives the first half.
            x = Y / (size * t - 1)                                          'normalize N

            Select Case window
                Case "RECTANGLE"                                            'rectangular window
                    WIN(Y) = 1
                Case "HAMMING"                                              'hamming window
                    WIN(Y) = 0.54 - 0.46 * Math.Cos(2 * Math.PI * x)
                Case "HANN"                                                 'hann window
                    WIN(Y) = 0.5 * (1 - Math.Cos(2 * Math.PI * x))
                Case "BLACKMAN HARRIS"                                      'blackman-harris window
                    WIN(Y) = 0.35875 - 0.48829 * Math.Cos(2 * Math.PI * x) + 0.14128 * Math.Cos(4 * Math.PI * x) - 0.01168 * Math.Cos(6 * Math.PI * x)
                Case "WELCH"                                                'welch window
                    ' WELCH and TRIANGLE work from Y and the centre (size*t-1)/2 instead of x. A
                    ' TRIANGLE of 5 points gives 0 at Y 0 and 1 at Y 2.
                    WIN(Y) = 1 - (((Y - (((size * t) - 1) / 2)) / (((size * t) - 1) / 2)) ^ 2)
                Case "TRIANGLE"                                             'triangular window
                    WIN(Y) = 1 - ((2 * Math.Abs(Y - ((size * t - 1) / 2))) / (size * t - 1))
                Case "BLACKMANN"                                            'blackmann window
                    WIN(Y) = 0.42323 - 0.49755 * Math.Cos(2 * Math.PI * x) + 0.07922 * Math.Cos(4 * Math.PI * x)
                Case "FLAT TOP"                                             'flat top window
                    WIN(Y) = 0.2810639 - 0.5208972 * Math.Cos(2 * Math.PI * x) + 0.1980399 * Math.Cos(4 * Math.PI * x)
                ' A window name not listed here makes every weight zero.
                Case Else
                    WIN(Y) = 0
            End Select
        Next Y
    End Sub

''========================================================
''Smooth the data curve moving average
''========================================================
    Private Sub FFT_MoveAverage()
        Dim X, Y As Integer
        Dim hsize As Integer
        Dim TX() As Double

        ' Half-width with rounding to even: AvTB 4 gives hsize 2 and a window of 5 points, and
        ' AvTB 3 also gives 2.
        hsize = CType(CType(AvTB.Text, Double) / 2, Integer)

        ReDim TX(REX.Length - 1)

        ' Works from a copy, so that every output reads only unsmoothed values from that pass.
        For X = 0 To REX.Length - 1
            TX(X) = REX(X)
            REX(X) = 0
        Next

        FFT_Window(WinBox.Text, (hsize * 2) + 1, 1)

        ' Only centres at least hsize bins from either end are processed. With MOVING AVG the edge
        ' bins stay zero, and any other FltBox text leaves all of REX zero.
        For X = hsize To REX.Length - hsize - 1
            Select Case FltBox.Text
                ' With hsize 2, REX(X) becomes the mean of TX(X-2) to TX(X+2).
                Case "MOVING AVG"
                    For Y = (-hsize) To hsize
                        REX(X) = REX(X) + TX(Y + X)
                    Next Y
                    REX(X) = REX(X) / ((hsize * 2) + 1)

                ' Each centre spreads its value over its neighbours, weighted by WIN, so the edge
                ' bins still receive part of it.
                Case "CONVOLUTION"
                    For Y = (-hsize) To hsize
                        REX(X + Y) = REX(X + Y) + (TX(X) * WIN(Y + hsize))
                    Next Y
            End Select
        Next X
    End Sub
''========================================================
''  Detect Maximum, Median, and RSSI peak
''========================================================
    Private Sub FFT_PeakDetect(ByVal typ As String, ByRef rate As Short, Optional ByVal Pos As Integer = 1, _
                                Optional ByVal RSSIscale As Integer = 1260)
        ' Finds a result bin in REX by maximum or by median, turns it into a signed Doppler
        ' frequency and an RSSI value, and sets the FFT globals and the bar range.
        Dim Y As Integer
        Dim Z As Long
        Dim mz As Long
        Dim peakvalue As Double = 0                         'reset the peak value
        Dim energy As Double = 1
        Dim energy2 As Double = 1

        FFT_resultbin = 0                                   'reset the resultbin index

        Select Case typ
            Case "MAXIMUM"
                ' The first bin strictly above the running peak wins. If no bin is above 0, the
                ' result bin stays 0.
                For Y = 0 To REX.Length - 1                 'Find maximum value in the REX array
                    Z = Z + REX(Y)
                    Select Case REX(Y) > peakvalue
                        Case True
                            peakvalue = REX(Y)              'this is the peak value                    
                            FFT_resultbin = CType(Y, Short)         'this is the peak value's index
                    End Select
                    Select Case DSOchan = 2
                        Case True
                            Select Case Y < REX.Length / 2
                                Case True
                                    energy = energy + REX(Y)
                                Case Else
                                    energy2 = energy2 + REX(Y)
                            End Select
                    End Select
                Next Y

            Case "MEDIAN"
                For Y = 0 To REX.Length - 1                 'Sum the REX array
                    Z = Z + REX(Y)
                    Select Case DSOchan = 2
                        Case True
                            Select Case Y < REX.Length / 2
                                Case True
                                    energy = energy + REX(Y)
                                Case Else
                                    energy2 = energy2 + REX(Y)
                            End Select
                    End Select
                Next Y

                ' Half the total is counted down bin by bin, and the bin before the one that
                ' drives it negative is chosen. Bins 1, 2, 3, 4 give a half of 5, which reaches -1
                ' at bin 2, so the result is bin 1.
                mz = CType(Z / 2, Long)
                For Y = 0 To REX.Length - 1                 'Find the median bin in the REX array
                    mz = mz - REX(Y)
                    Select Case mz < 0
                        Case True
                            peakvalue = REX(Y - 1)   'this is the peak value
                            FFT_resultbin = CType(Y - 1, Short)         'this is the peak value's index
                            GoTo exitLoop
                    End Select
                Next Y

        End Select

exitLoop:

        ' Example: rate 10 gives 50000 Hz, and with 1024 bins FFT_binvalue is 48.83 Hz. The bins
        ' of an I & Q FFT span the whole sample rate, twice FFT_maxfreq.
        FFT_maxfreq = 500000 / rate                'Load maximum frequency
        FFT_binvalue = FFT_maxfreq * DSOchan / REX.Length        'Load the value of an integer bin
        XLbl.Text = "0            kHz            " + CType((FFT_maxfreq / 1000), String)

        ' The bar range is the number of 512-point pages minus 2: 4096 samples on 2 channels give
        ' 14.
        Select Case (DSOsamp * DSOchan) <= 512
            Case True
                XTBar.Maximum = 0
            Case Else
                XTBar.Maximum = (DSOsamp * DSOchan) / 512 - 2
        End Select

        ' The frequency is taken at the top edge of the bin: bin 9 with 48.83 Hz bins gives 488
        ' Hz.
        FFT_resultfreq = CType(((FFT_resultbin + 1) * FFT_binvalue), Integer)
        FFT_dopshift = FFT_resultfreq

        Select Case Pos
            Case 0
                FFT_dopshift = -FFT_dopshift
        End Select

        Select Case FFT_dopshift > FFT_maxfreq
            Case True
                FFT_dopshift = CType((FFT_dopshift - (2 * FFT_maxfreq)), Integer)
        End Select

        FFT_peak = peakvalue
        ' The square root of the summed bins is scaled down by RSSIscale: a sum of 1587600 with
        ' the default 1260 gives 1.
        Z = CType(Math.Sqrt(Z) / RSSIscale, Long)               'RSSI Output

        Message.Text = "Fq Bins  " + Format((DSOsamp) / 2, "####0") + vbCrLf + _
                "MAX " + Format(Maxsmpl, "####0") + vbCrLf + _
                "MIN " + Format(Minsmpl, "####0") + vbCrLf + _
                "Overrange " + Format(ORngecnt, "####0") + vbCrLf + _
                "Nyquist   " + Format(FFT_maxfreq, "####0 Hz") + vbCrLf + _
                "RSSI      " + CType(Z, String) + vbCrLf + _
                "BinResl  " + Format(FFT_binvalue, "#0.### Hz") + vbCrLf + _
                "DopShift " + Format(FFT_dopshift, "###0 Hz") + vbCrLf + _
                "Velocity  " + Format(FFT_dopshift * mmHz, "###0 mm/s")

    End Sub

''========================================================
''  Integer Math Functions
''========================================================
    Private Function FIX_MPY16(ByVal a As Integer, ByVal b As Integer) As Short
        ' Multiplies two Q15 values, dividing by 2^15 with rounding: 16384 × 16384 (0.5 × 0.5)
        ' gives 8192, which is 0.25.
        Return CType((((a * b) >> 14) + 1) >> 1, Short)
    End Function

    ''' <summary>
    ''' Same rounding as the 16-bit version, but dividing by 2^31: 2^30 × 2^30 gives 2^29.
    ''' </summary>
    Private Function FIX_MPY32(ByVal a As Long, ByVal b As Long) As Integer
        Return CType((((a * b) >> 30) + 1) >> 1, Integer)
    End Function

End Class
