''' <summary>
''' Calibrates the gains of Settings.CDT, segment D, as make_CDT lists them. A row shows the field
''' and, where GetStatus keeps a reading for it, that reading, refreshed by CalTimer; SET turns the
''' true value entered beside it into the field as ZeroButton does for the offset, here scaling the
''' gain by true value / reading. The table stays in Settings.CDT for UPDATE to write.
''' </summary>
Public Class Calibration
    ''' <summary>
    ''' Label, CDT offset, field type (2 a 16-bit word, 0 a byte), the make_CDT scale ("65.536"
    ''' shows the byte divided by it), and the reading that calibrates it.
    ''' </summary>
    ReadOnly rows() As String = {"U.Gain Calibration,38,2,,UDepth", "P.Gain Calibration,110,2,,PDepth", "Barometer Gain,114,2,,",
                                 "CW Gain Calibration,42,2,,", "Cond. Gain Calibration,50,2,,ECond", "SOS Temp. Coef. (%°C),46,0,65.536,WTemp"}
    Dim gain(5), ref(5) As TextBox
    Dim reading(5) As Label

    Private Sub Calibration_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Location = New Point(MF.Location.X + 60, MF.Location.Y + 73)
        PNL1.Controls.Clear()
        For n = 0 To rows.Length - 1
            Dim r() As String = rows(n).Split(","c)
            Dim lab As New Label
            lab.Text = r(0)
            lab.Size = New Size(150, 20)
            lab.Location = New Point(0, n * 24)
            lab.TextAlign = ContentAlignment.MiddleRight
            PNL1.Controls.Add(lab)
            gain(n) = New TextBox
            gain(n).Location = New Point(155, n * 24)
            gain(n).Size = New Size(60, 20)
            gain(n).Text = If(r(2) = "2", byteto16(Settings.CDT, r(1)), Settings.CDT(r(1)) / Val(r(3)))
            PNL1.Controls.Add(gain(n))
            reading(n) = New Label
            reading(n).Location = New Point(225, n * 24)
            reading(n).Size = New Size(140, 20)
            reading(n).TextAlign = ContentAlignment.MiddleRight
            PNL1.Controls.Add(reading(n))
            If r(4) <> "" And r(4) <> "WTemp" Then
                ref(n) = New TextBox
                ref(n).Location = New Point(375, n * 24)
                ref(n).Size = New Size(70, 20)
                PNL1.Controls.Add(ref(n))
                Dim setB As New Button
                setB.Text = "SET"
                setB.Tag = n
                setB.Location = New Point(450, n * 24 - 1)
                setB.Size = New Size(50, 22)
                AddHandler setB.Click, AddressOf SetButton_Click
                PNL1.Controls.Add(setB)
            End If
        Next
        show_READINGS()
        CalTimer.Enabled = True
    End Sub

    Private Sub Calibration_Closing(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closing
        CalTimer.Enabled = False
    End Sub

    Private Sub CalTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalTimer.Tick
        If GetStatus() Then show_READINGS()
    End Sub

    Private Function cal_READING(ByVal n As Integer) As Double
        Select Case rows(n).Split(","c)(4)
            Case "UDepth" : Return MF.dev_UDepth
            Case "PDepth" : Return MF.dev_PDepth
            Case "ECond" : Return MF.dev_ECond
            Case "WTemp" : Return MF.dev_WTemp / 10
        End Select
        Return 0
    End Function

    Private Sub show_READINGS()
        Dim units() As String = {" mm", " mm", "", "", " uS/cm", " °C"}
        For n = 0 To rows.Length - 1
            If rows(n).Split(","c)(4) <> "" Then reading(n).Text = "Reading " & cal_READING(n) & units(n)
        Next
    End Sub

    ''' <summary>
    ''' New gain = gain * true value / reading. With gain 1000, a reading of 980 mm and a true
    ''' 1000 mm, the gain becomes 1020.
    ''' </summary>
    Private Sub SetButton_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim n As Integer = CType(sender, Button).Tag
        If cal_READING(n) = 0 Or ref(n).Text = "" Then Return
        gain(n).Text = CInt(Math.Round(Val(gain(n).Text) * Val(ref(n).Text) / cal_READING(n)))
        cal_STORE()
        Settings.WriteCDT.BackColor = Color.Pink
    End Sub

    Private Sub cal_STORE()
        For n = 0 To rows.Length - 1
            Dim r() As String = rows(n).Split(","c)
            If r(2) = "2" Then
                U16tobyte(Settings.CDT, r(1), Val(gain(n).Text))
            Else
                Settings.CDT(r(1)) = Val(gain(n).Text) * Val(r(3))
            End If
        Next
    End Sub

    Private Sub RetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RetButton.Click
        cal_STORE()
        Me.Close()
    End Sub
End Class
