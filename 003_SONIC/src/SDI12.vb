Option Explicit On

Public Class SDI12
    Private SD_Collect_Wait As Boolean      'indicates that collectio command has been sent and waiting for response time 
    Private SD_Collect_Continuous As Boolean    'indicates that collect command was continuous
    Private SD_Collect_Delay As Integer = 0 'time to delay in milliseconds

    Private Sub SDI12_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '-- set location of form
        Me.Location = New Point(MF.Location.X + 430, MF.Location.Y + 73)
        If MF.SD_com_ADDR = "?" Then                 'default ADDR?
            ' Value 10 stands for the "?" wildcard, so 0 to 9 remain real addresses.
            SDIAddr.Value = 10
        Else                                            'or whatever controller is used
            SDIAddr.Value = CDec(MF.SD_com_ADDR)    'store in main
        End If

        Call SD_com_OPEN()                     'open port
        Timer1.Enabled = True                   'start monitoring
    End Sub
    '================================================================================================================
    Private Sub SDI12_formclosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'cleanup when the form is closed
        Timer1.Enabled = False
        Call SD_com_CLOSE()                     'close the port
    End Sub
    '================================================================================================================


    Private Sub IBut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IBut.Click
        'I command - identify
        SD_Command("I")
    End Sub

    Private Sub BBut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BBut.Click
        Call SD_com_BREAK_ONLY()
    End Sub

    Private Sub MBut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MBut.Click
        'M command - initiate measure
        SD_Command("M")
    End Sub

    Private Sub D0But_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles D0But.Click
        'D0 command - get immediate measure
        SD_Command("D0")
    End Sub

    Private Sub CBut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBut.Click
        'C command - continuous measure, wait time sent
        'then retrieve with D0
        SD_Collect("C")
    End Sub

    Private Sub MCBut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MCBut.Click
        'MC command - initiate measure with CRC
        'then retrieve with D0
        SD_Collect("MC")
    End Sub

    Private Sub R0But_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles R0But.Click
        'R0 command - take single measurement on D0
        SD_Command("R0")
    End Sub

    Private Sub RC0But_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RC0But.Click
        'RC0 command - take single measurement on D0 with CRC
        SD_Command("RC0")
    End Sub

    Private Sub X0But_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles X0But.Click
        'X- command - single measure N - port 0
        SD_Command("X" & XprmTB.Text)
    End Sub

    Private Sub CMBut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMBut.Click
        SD_Command(CMBox.Text)
    End Sub

    Private Sub SDIreturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SDIreturn.Click
        Me.Close()
    End Sub

    Private Sub SDIAddr_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SDIAddr.ValueChanged
        'get address assigned
        If Me.SDIAddr.Value = 10 Then
            MF.SD_com_ADDR = "?"                             'use wildcard
        Else
            MF.SD_com_ADDR = CStr(Me.SDIAddr.Value)      'or otherwise
        End If
    End Sub

    Private Sub XPrm_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XPrm.ValueChanged
        'convert numberic update to string to match 0-9,A-Z
        Dim X As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ"    'legal characters
        ' Mid is 1-based, so XPrm 0..35 maps to one character; a value of 10 gives "A".
        XprmTB.Text = Mid(X, XPrm.Value + 1, 1)
    End Sub

    Private Sub SD_Command(ByVal cmd As String, Optional ByVal brk As String = "BREAK")
        'send command after optional break and receive response & output to transparent
        'timer interrupt is disabled during this action
        SDWBUF = cmd
        ' Keeps the tick from polling the port while a frame is being sent.
        Timer1.Enabled = False
        Call SD_send_FRAME(brk)

        Timer1.Enabled = True
    End Sub

    Private Sub SD_Collect(ByVal cmd As String)
        'send collection command after optional break and receive response & output to transparent
        Call SD_Command(cmd)
        ' Set after the command returns, and a form timer tick cannot run before this method
        ' finishes, so the next non-empty reply is taken as the one holding the wait time.
        SD_Collect_Wait = True                              'now waiting for data to start &' not yet delaying
        ' Only a leading "C" marks a continuous reply, so "MC" is parsed with the M-type offset.
        If Mid(cmd, 1, 1) = "C" Then
            SD_Collect_Continuous = True
        Else
            SD_Collect_Continuous = False
        End If

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        'monitors the port for incoming data and moves it to the buffer
        'this action is the coordinator of the SDI12 interface.
        'then loads up characters to display in the response text box
        Call SD_com_TRACE()
        If SDRBUF <> "" Then
            If SD_Collect_Wait Then                 'if waiting for time delay start and is beginning of data
                SD_Collect_Wait = False                     'no longer waiting
                If SD_Collect_Continuous Then
                    SD_Collect_Delay = 6
                Else
                    SD_Collect_Delay = 5
                End If
                ' Counts back from the end of the reply to the three wait-time digits. For an
                ' M-type reply "00105" & vbCrLf (length 7), Mid starts at 2 and reads "010",
                ' giving 10 * 1000 = 10000 ms; a C reply has one more count digit, hence the
                ' offset of 6.
                SD_Collect_Delay = Val(Mid(SDRBUF, Len(SDRBUF) - SD_Collect_Delay, 3)) * 1000
                '-- if delay is 0 turn around and get the data
                If SD_Collect_Delay = 0 Then
                    If SD_Collect_Continuous Then
                        ' With no wait stated, a C command still gets a 500 ms pause before D0,
                        ' while an M command asks for D0 at once without a break.
                        SD_Collect_Delay = 500
                    Else
                        Call SD_Command("D0", "NOBREAK")
                    End If
                End If
            End If
            '--add to response window
            Response.AppendText(SDRBUF)
            Me.Refresh()

        End If
        '--issue command after time delay
        If SD_Collect_Delay <> 0 Then
            ' Counts down in Timer1.Interval steps, so D0 goes out on the first tick at or after
            ' the stated wait.
            SD_Collect_Delay = SD_Collect_Delay - Timer1.Interval
            If SD_Collect_Delay <= 0 Then
                SD_Collect_Delay = 0
                Call SD_Command("D0")  '---issue command
            End If
        End If
    End Sub
End Class
