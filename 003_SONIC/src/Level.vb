''' <summary>
''' Polls for a two-axis level reading while the form is open and shows it as a drawn bubble, a
''' status line on MF and optional beeps. Loading places the form at an offset from MF and starts
''' LevelTimer, and closing stops it. Each tick refills the shared WBUF and calls sendreceive_FRAME.
''' On a zero result, it reads nX and nY through byteto16S from RBUF at offsets 2 and 4. SoundBT's
''' caption is the only sound state, and the tick checks it to decide whether to beep.
''' </summary>
Public Class Level

    Private Sub Level_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Location = New Point(MF.Location.X + 10, MF.Location.Y + 73)
        LevelTimer.Enabled = True
    End Sub

    Private Sub Level_Closing(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closing
        LevelTimer.Enabled = False
    End Sub

    Private Sub LevelTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LevelTimer.Tick
        Dim nX, nY As Integer
        nX = 0
        nY = 0
        Dim Direction As String
        Dim Pulses, Spacing As Integer

        ' ReDim drops WBUF's earlier contents, so both elements are set again before every
        ' exchange.
        ReDim WBUF(1)

        WBUF(0) = MF.com_ADDR
        WBUF(1) = com_LEVELADJ

        ' A nonzero result skips drawing and the status update, so the last display stays until a
        ' later tick succeeds.
        If sendreceive_FRAME(8, 3, 300, "Cancel") = 0 Then
            nX = byteto16S(RBUF, 2)
            nY = byteto16S(RBUF, 4)

            ' This drawing is not kept, so a repaint of PB1 erases it until the next tick. Its
            ' surface, pen and font are released after each tick.
            Using g As Graphics = PB1.CreateGraphics, pen As New Pen(Color.Black, 3), frontFont As New Font("Microsoft San Serif", 30)
                g.Clear(Color.FloralWhite)
                g.DrawLine(pen, New Point(580 / 2, 0), New Point(580 / 2, 580 - 1))
                g.DrawLine(pen, New Point(0, 580 / 2), New Point(580 - 1, 580 / 2))
                g.DrawString("FRONT", frontFont, Brushes.Black, 215, 580 / 29)
                g.FillEllipse(Brushes.Gray, New Rectangle(580 / 3.8, 580 / 3.8, 274, 274))
                g.FillEllipse(Brushes.Yellow, New Rectangle(190, 190, 200, 200))
                ' The black disc moves four pixels per unit against the yellow one, so nX = 3
                ' shifts it 12 pixels left.
                g.FillEllipse(Brushes.Black, New Rectangle(190 - nX * 8 / 2, 190 - nY * 8 / 2, 200, 200))
            End Using

            If nX < 0 Then
                Pulses = 1000
                Direction = " - RIGHT DOWN"
            Else
                Pulses = 500
                Direction = " - LEFT DOWN"
            End If

            ' The axis with the larger magnitude picks the direction and the beep length, and a
            ' tie goes to X. For example, nX = 2 and nY = -5 give Spacing -5, 250 ms and FRONT UP.
            Spacing = nX
            If Math.Abs(nX) < Math.Abs(nY) Then
                Spacing = nY
                If nY < 0 Then
                    Pulses = 250
                    Direction = " - FRONT UP"
                Else
                    Pulses = 125
                    Direction = " - FRONT DOWN"
                End If
            End If

            If (SoundBT.Text = "Sound ON") Then
                ' Pitch rises 20 Hz per X unit from 800 Hz, so nX = -4 gives 880 Hz, even when Y
                ' sets the duration.
                Dim sound As Integer = 800 + Math.Abs(nX * 20)
                ' LEVEL OKAY appears only with sound on; with sound off, the direction text stays
                ' even within two units.
                If Math.Abs(Spacing) > 2 Then
                    Console.Beep(sound, Pulses)
                Else
                    Direction = " - LEVEL OKAY"
                End If
            End If
            MF.LBBot.Text = "X-Axis " & nX & "  Y-Axis " & nY & Direction
        End If
    End Sub
    
    Private Sub RetBut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RetBut.Click
        Me.Close()
    End Sub
    
    Private Sub SoundBT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SoundBT.Click
        ' The caption is the stored state, and any caption other than Sound OFF switches to Sound
        ' OFF.
        If SoundBT.Text = "Sound OFF" Then
            SoundBT.Text = "Sound ON"
        Else
            SoundBT.Text = "Sound OFF"
        End If
    End Sub
End Class
