''' <summary>
''' Live spectrum and real-time readings window, refreshed from SpectrumTimer.
''' </summary>
Public Class Spectrum

    Dim xZoom As Integer = 1
    Dim yGain, yHold As Single
    Dim g As Graphics

    Private Sub Spectrum_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        g = PB1.CreateGraphics

        Me.Location = New Point(MF.Location.X + 20, MF.Location.Y + 73)

        cbGo.Text = "Running"
        cbGo.BackColor = Color.LightPink
        ' The first tick comes after 100 ms so data shows almost at once; Tick then sets 5000 ms
        ' for later refreshes.
        SpectrumTimer.Interval = 100
        SpectrumTimer.Enabled = True
        cbGain.Text = "<"
        cbZoom.Text = ">"
        MultiTrace.Visible = MF.FactoryMode
        LockVGain.Visible = MF.FactoryMode
        MessLbl.Visible = MF.FactoryMode
        Squelch.Visible = MF.FactoryMode
        SquelchUpDn.Visible = MF.FactoryMode

    End Sub

    Private Sub cbGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGo.Click

        ' The run state is kept only in the button text, so these strings must match exactly.
        If cbGo.Text = "Running" Then
            cbGo.Text = "Paused"
            cbGo.BackColor = Color.LightGreen
            SpectrumTimer.Enabled = False
        Else
            cbGo.Text = "Running"
            cbGo.BackColor = Color.LightPink
            SpectrumTimer.Enabled = True
        End If
    End Sub

    Private Sub cbZoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbZoom.Click
        ' Zoom steps 1, 2, 3 and wraps back to 1; cbGain steps down and stops at 1.
        xZoom += 1
        If xZoom = 4 Then xZoom = 1
    End Sub

    Private Sub cbGain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGain.Click
        If xZoom > 1 Then xZoom -= 1
    End Sub

    Private Sub RetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RetButton.Click
        ' The timer is stopped first so no further tick fires while the form closes.
        SpectrumTimer.Enabled = False
        Me.Close()
    End Sub

    Private Sub Spectrum_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' The drawing surface made on each load goes with the window, and so does the timer that
        ' draws on it; the next load makes both again.
        SpectrumTimer.Enabled = False
        g.Dispose()
    End Sub

    Private Sub SpectrumTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpectrumTimer.Tick
        SpectrumTimer.Interval = 5000
        update_DISPLAY()
    End Sub

    Private Sub update_DISPLAY()
        Dim chan_cnt As Integer
        Dim ACT As String = "RTC"

        'draw color spectrum 
        Display_FFT_BINS()

        '  -----------------------parse frame data--------------------------------
        chan_cnt = 32
        Call get_CHANS(chan_cnt, ACT)

        '---------------------display rt data---------------------------------
        RTDBox.Text = ""

        For i = 0 To 5
            ' Six signed 16-bit values at byte offsets 4 to 14, then a 32-bit value at 16 and
            ' 16-bit values at 32 and 34, giving nine fields for the nine Label1 headings. Each is
            ' padded to five digits plus a space, e.g. 12 gives "00012 ".
            RTDBox.Text &= byteto16S(RBUF, i * 2 + 4).ToString("0#### ")
        Next

        RTDBox.Text &= byteto32(RBUF, 16).ToString("0#### ")
        RTDBox.Text &= byteto16S(RBUF, 32).ToString("0#### ")
        RTDBox.Text &= byteto16S(RBUF, 34).ToString("0#### ")

    End Sub

    ''' <summary>
    ''' Draws the Doppler spectrum of a 512-sample I/Q window from the QSD's Doppler channels
    ''' (DOP00A as I, DOP90B as Q), forward flow right of centre and reverse left. xZoom widens the
    ''' centre; the vertical gain follows the peak into yHold unless LockVGain holds it;
    ''' MultiTrace keeps earlier traces; bins under the Squelch percentage of the peak are left out.
    ''' </summary>
    Private Sub Display_FFT_BINS()
        Const N As Integer = 512
        Dim I(), Q() As Double
        Dim mag(N - 1) As Double
        Dim peak As Double = 0, pk As Integer = 0
        If Not get_DSO(New Byte() {4, 5, 3, 0, 5, 0, 0, 1, 16, 5, 10, 1}, N, 1, I, Q) Then
            MessLbl.Text = "No Response"
            Return
        End If
        ' Complex DFT of I + jQ, as in the DSO's FFT I & Q, where forward flow turns the Doppler
        ' I/Q counter-clockwise; bin k of N at k * fs / N, shifted so 0 Hz sits in the centre.
        For k = 0 To N - 1
            Dim re As Double = 0, im As Double = 0
            For t = 0 To N - 1
                Dim a As Double = 2 * Math.PI * ((k * t) Mod N) / N
                re += I(t) * Math.Cos(a) + Q(t) * Math.Sin(a)
                im += Q(t) * Math.Cos(a) - I(t) * Math.Sin(a)
            Next
            mag((k + N \ 2) Mod N) = Math.Sqrt(re * re + im * im)
        Next
        mag(N \ 2) = 0
        For k = 0 To N - 1
            If mag(k) > peak Then
                peak = mag(k)
                pk = k
            End If
        Next
        If Not LockVGain.Checked Or yHold = 0 Then yHold = peak
        yGain = (PB1.Height - 10) / Math.Max(1, yHold)
        If Not MultiTrace.Checked Then g.Clear(PB1.BackColor)
        Dim span As Integer = N \ xZoom
        Dim first As Integer = (N - span) \ 2
        Dim w As Single = PB1.Width / span
        g.DrawLine(Pens.Gray, PB1.Width \ 2, 0, PB1.Width \ 2, PB1.Height)
        For k = first To first + span - 1
            If mag(k) >= peak * SquelchUpDn.Value / 100 Then
                g.FillRectangle(If(k = pk, Brushes.Green, Brushes.Red), (k - first) * w, CSng(PB1.Height - mag(k) * yGain), Math.Max(1, w - 1), CSng(mag(k) * yGain))
            End If
        Next
        ' DSO rate index 3 is 62.5 us a sample.
        MessLbl.Text = "Peak " & Format((pk - N \ 2) * 1000000 / 62.5 / N, "0 Hz")
    End Sub

End Class
