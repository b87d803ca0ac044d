''' <summary>
''' The flow profile: the pulse-wave velocity of each PWD range bin (get_CHANS "BK0", a signed
''' 16-bit mm/s a bin, surface first) drawn down the depth with the gate bin marked, beside the
''' logger's values (get_CHANS "LGR") and the PW VELOCITY settings of the settings table,
''' refreshed by FlowTimer.
''' </summary>
Public Class Flow
    ''' <summary>
    ''' The five "LGR" words: depth mm, mean velocity mm/s, flow l/s, RSSI %, temperature 0.1 °C.
    ''' </summary>
    ReadOnly lgrLabel() As String = {"Depth", "Velocity", "Flow", "RSSI", "Temperature"}
    ReadOnly lgrUnit() As String = {" mm", " mm/s", " l/s", " %", " °C"}
    ReadOnly lgrGain() As Double = {1, 1, 1, 1, 0.1}
    Public profile() As Short
    Public lgr(4) As Double
    Dim pwSettings As String = ""

    Private Sub Flow_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Location = New Point(MF.Location.X + 20, MF.Location.Y + 73)
        If Settings.get_CDT() Then
            With Settings
                pwSettings = "PW VELOCITY" & vbCrLf & If((byteto16(.CDT, 10) And &H1000) <> 0, " Enabled", " Disabled") & vbCrLf &
                    " Anl.Gain    " & .CDT(116) & vbCrLf & " Range OSR   " & .CDT(117) & vbCrLf & " Burst       " & .CDT(118) & " us" & vbCrLf &
                    " Gate        " & .CDT(121) & vbCrLf & " RSSI Thresh " & byteto16(.CDT, 122)
            End With
        End If
        FlowTimer.Interval = 100
        FlowTimer.Enabled = True
    End Sub

    Private Sub Flow_Closing(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closing
        FlowTimer.Enabled = False
    End Sub

    Private Sub FlowTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FlowTimer.Tick
        FlowTimer.Interval = 2000
        If flow_READ() Then flow_DRAW()
    End Sub

    Private Sub Range_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PWDrange.ValueChanged, PWDgate.ValueChanged
        If profile IsNot Nothing AndAlso flow_READ() Then flow_DRAW()
    End Sub

    ''' <summary>
    ''' Reads the profile of PWDrange bins and the logger values. False when either read fails.
    ''' </summary>
    Public Function flow_READ() As Boolean
        Dim n As Integer = PWDrange.Value
        If get_CHANS(n * 2, "BK0") <> 0 Then Return False
        ReDim profile(n - 1)
        For b = 0 To n - 1
            profile(b) = byteto16S(RBUF, 4 + b * 2)
        Next
        If get_CHANS(10, "LGR") <> 0 Then Return False
        For i = 0 To 4
            lgr(i) = byteto16S(RBUF, 4 + i * 2) * lgrGain(i)
        Next
        Return True
    End Function

    Private Sub flow_DRAW()
        Dim bmp As New Bitmap(PB1.Width, PB1.Height)
        Dim g As Graphics = Graphics.FromImage(bmp)
        Dim h As Single = (PB1.Height - 20) / profile.Length
        Dim vmax As Double = Math.Max(1, profile.Max(Function(v) Math.Abs(CInt(v))))
        Dim mid As Integer = PB1.Width \ 2
        g.Clear(PB1.BackColor)
        g.DrawString("SURFACE", Me.Font, Brushes.Black, 2, 2)
        g.DrawLine(Pens.Gray, mid, 0, mid, PB1.Height)
        For b = 0 To profile.Length - 1
            Dim w As Single = CSng(profile(b) / vmax * (mid - 10))
            g.FillRectangle(If(b + 1 = PWDgate.Value, Brushes.Green, Brushes.SteelBlue), If(w < 0, mid + w, mid), 18 + b * h, Math.Abs(w), Math.Max(1, h - 2))
            g.DrawString(CStr(profile(b)), Me.Font, Brushes.Black, 2, 18 + b * h)
        Next
        g.Dispose()
        PB1.Image = bmp
        Values.Text = ""
        For i = 0 To 4
            Values.Text &= lgrLabel(i).PadRight(12) & lgr(i) & lgrUnit(i) & vbCrLf
        Next
        If PWDgate.Value <= profile.Length Then Values.Text &= "Gate Bin    " & profile(PWDgate.Value - 1) & " mm/s" & vbCrLf
        Values.Text &= vbCrLf & pwSettings
    End Sub

    Private Sub RetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RetButton.Click
        FlowTimer.Enabled = False
        Me.Close()
    End Sub
End Class
