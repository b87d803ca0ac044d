''' <summary>
''' A control window that steers a display kept in state declared outside this class: the buffer
''' start CBUF, its time TCUR, the horizontal divisor Xdv, the gain and offset pairs gan and ofs,
''' and the Red and Blu selections. Each button only rewrites that state, and most handlers then
''' reset CBUF and TCUR to HBUF and TOHL, so the display restarts its screen with the new settings.
''' YChange's colour chooses whether the Y buttons act on index 0 or index 1 of gan and ofs.
''' </summary>
Public Class GC

    Private Sub Scroll_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Sits 12 pixels in from MF's left edge and 90 pixels above MF's bottom edge.
        Me.Location = New Point(MF.Location.X + 12, MF.Location.Y + MF.Size.Height - 90)
        Dim seli As Short = 0
        ' When the first label is "atime" it is left out of both lists, so combo position n shows
        ' LABEL(n + 1).
        If LABEL(0) = "atime" Then seli = 1
        CBRed.Items.Clear()
        For ii = seli To LABEL.Length - 1
            CBRed.Items.Add(LABEL(ii))
        Next
        ' Red must be below the item count, or setting SelectedIndex throws; the change event then
        ' writes the same value back to Red.
        CBRed.SelectedIndex = Red
        CBBlu.Items.Clear()
        For ii = seli To LABEL.Length - 1
            CBBlu.Items.Add(LABEL(ii))
        Next
        CBBlu.SelectedIndex = Blu
    End Sub


    Private Sub BackB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BackB.Click
        ' Steps back one screen. For example, with Xwd 200, Xdv 2 and lsiz 8, CBUF moves back
        ' 3200.
        ' A step back past the start stops at 0 (CBUF is unsigned), then the clamp below.
        CBUF = Math.Max(HBUF - Xwd * Xdv * lsiz, 0)
        TCUR = TOHL - Xwd * Xdv * lint
        If CBUF < HEAD Then
            CBUF = HEAD
            TCUR = TOFL
        End If
    End Sub

    Private Sub BeginB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BeginB.Click
        CBUF = HEAD
        TCUR = TOFL
    End Sub

    Private Sub EndB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EndB.Click
        ' Places the screen so that it ends at LBUF. For example, with LBUF 10000, Xwd 200, Xdv 2
        ' and lsiz 8, CBUF becomes 6800.
        CBUF = Math.Max(LBUF - Xwd * Xdv * lsiz, 0)
        TCUR = TOLU - Xwd * Xdv * lint
        ' A buffer shorter than one screen starts from HEAD and TOFL instead.
        If CBUF < HEAD Then
            CBUF = HEAD
            TCUR = TOFL
        End If
    End Sub

    Private Sub XYZero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XYZero.Click
        CBUF = HBUF : TCUR = TOHL
        Xdv = 1
        gan(0) = 1
        ofs(0) = 0
        gan(1) = 1
        ofs(1) = 0
    End Sub


    Private Sub XExpand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XExpand.Click
        CBUF = HBUF : TCUR = TOHL
        ' Halving widens the time scale; at Xdv 1 the result falls below 1 and is set back to 1.
        Xdv /= 2
        If Xdv < 1 Then Xdv = 1
    End Sub

    Private Sub XShrink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XShrink.Click
        CBUF = HBUF : TCUR = TOHL
        ' Doubling has no upper limit here.
        Xdv *= 2
    End Sub

    Private Sub ForwardB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ForwardB.Click
        ' Does nothing unless CBUF has reached LBUF; then the shown screen's start and time.
        If CBUF < LBUF Then Return
        CBUF = HBUF : TCUR = TOHL
    End Sub

    Private Sub YExpand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YExpand.Click
        ' Blue Y buttons act on index 1, and red ones act on index 0. Each click doubles the gain,
        ' for example 1 to 2 to 4.
        If YExpand.BackColor = Color.Blue Then
            gan(1) *= 2
        Else
            gan(0) *= 2
        End If
        CBUF = HBUF : TCUR = TOHL
    End Sub

    Private Sub YChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YChange.Click
        ' Flips every Y button between blue and red together, so all four always target the same
        ' index.
        If YChange.BackColor = Color.Blue Then
            YChange.BackColor = Color.Red
            YExpand.BackColor = Color.Blue
            YShrink.BackColor = Color.Blue
            YDown.BackColor = Color.Blue
            YUp.BackColor = Color.Blue
        Else
            YChange.BackColor = Color.Blue
            YExpand.BackColor = Color.Red
            YShrink.BackColor = Color.Red
            YDown.BackColor = Color.Red
            YUp.BackColor = Color.Red
        End If
    End Sub

    Private Sub YShrink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YShrink.Click
        If YShrink.BackColor = Color.Blue Then
            ' Halves the selected gain, undoing one YExpand click.
            gan(1) /= 2
        Else
            gan(0) /= 2
        End If
        CBUF = HBUF : TCUR = TOHL
    End Sub

    Private Sub YDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YDown.Click
        If YDown.BackColor = Color.Blue Then
            ' Both branches lower the offset by 100, so clicks step it 0, -100, -200 and so on.
            If ofs(1) = 0 Then
                ofs(1) = -100
            Else
                ofs(1) -= 100
            End If
        Else
            If ofs(0) = 0 Then
                ofs(0) = -100
            Else
                ofs(0) -= 100
            End If
        End If
        CBUF = HBUF : TCUR = TOHL
    End Sub

    Private Sub YUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles YUp.Click
        If YUp.BackColor = Color.Blue Then
            ' Both branches raise the offset by 100, so clicks step it 0, 100, 200 and so on.
            If ofs(1) = 0 Then
                ofs(1) = 100
            Else
                ofs(1) += 100
            End If
        Else
            If ofs(0) = 0 Then
                ofs(0) = 100
            Else
                ofs(0) += 100
            End If
        End If
        CBUF = HBUF : TCUR = TOHL
    End Sub

    Private Sub ExitB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitB.Click
        ' Closing the window ends the drawing loop of GRAPH.file_DISPLAY.
        Me.Close()
    End Sub

    Private Sub CBRed_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBRed.SelectedIndexChanged
        ' Stores the combo position, which is one less than the LABEL index when "atime" was
        ' skipped.
        Red = CBRed.SelectedIndex
    End Sub

    Private Sub CBBlu_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBBlu.SelectedIndexChanged
        Blu = CBBlu.SelectedIndex
    End Sub
End Class
