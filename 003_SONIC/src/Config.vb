' Lets the user view and change settings held on MF (three folder paths, date and time formats,
' factory and advance modes) and the serial settings kept in the com_ variables. Loading places
' the form next to MF and fills the boxes from MF's current values and the port list from com_GET.
' Most edits are written to MF or the com_ variables at once. SaveButton turns PaleGreen to show
' pending changes and Azure after write_CONFIG runs. The form also collects an I/O trace through
' io_TRACE calls and appends it to a file under SFDPath when tracing is switched off.
Imports System.IO
Imports System.IO.Ports

Public Class Config

    ''' <summary>
    ''' Trace text builds up here between checking and unchecking IOTraceCB; nothing reaches the
    ''' file until it is unchecked.
    ''' </summary>
    Dim iotrace As String = ""
    ''' <summary>
    ''' TickCount of the last mark, so each trace entry reports the milliseconds since the previous
    ''' step.
    ''' </summary>
    Dim iotimer As Integer

    Private Sub Config_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Offsets the form 130 right and 73 down from MF's top-left corner.
        Me.Location = New Point(MF.Location.X + 130, MF.Location.Y + 73)
        load_CONFIG()
    End Sub

    Private Sub RetButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RetButton.Click
        Me.Close()
    End Sub
    Private Sub SaveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveButton.Click
        write_CONFIG()
        SaveButton.BackColor = Color.Azure
    End Sub
    Private Sub load_CONFIG()
        ' The group box is shown only in factory mode.
        ConfigGroupBox.Visible = MF.FactoryMode
        SFPPathBox.Text = MF.SFPPath
        SFFPathBox.Text = MF.SFFPath
        SFDPathBox.Text = MF.SFDPath
        DateBox.Text = MF.DateFormat
        TimeBox.Text = MF.TimeFormat
        ComPort.Items.Clear()
        ' AUTO is always the first item, so real port names start at index 1; if com_GET returns
        ' an empty array, AUTO is the only choice.
        ComPort.Items.Add("AUTO")
        Dim portlist() As String = com_GET()
        For i As Integer = 0 To portlist.Length - 1
            ComPort.Items.Add(portlist(i))
        Next
    End Sub
    Private Sub SFDPathButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SFDPathButton.Click
        SFDPathBox.Text = find_DIR(SFDPathLabel.Text, SFDPathBox.Text)
        MF.SFDPath = SFDPathBox.Text
    End Sub
    Private Sub SFPPathButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SFPPathButton.Click
        SFPPathBox.Text = find_DIR(SFPPathLabel.Text, SFPPathBox.Text)
        MF.SFPPath = SFPPathBox.Text
    End Sub
    Private Sub SFFPathButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SFFPathButton.Click
        SFFPathBox.Text = find_DIR(SFFPathLabel.Text, SFFPathBox.Text)
        MF.SFFPath = SFFPathBox.Text
    End Sub
    ''' <summary>
    ''' The dialog always opens at MF.SFDefaultPath rather than the current path. On OK it returns
    ''' the chosen folder and marks the settings as pending. On cancel it returns def, so the caller
    ''' writes the unchanged value back to MF.
    ''' </summary>
    Private Function find_DIR(ByVal l As String, ByVal def As String) As String
        MF.FolderBrowserDialog.Reset()
        MF.FolderBrowserDialog.Description = l
        MF.FolderBrowserDialog.SelectedPath = MF.SFDefaultPath
        If (MF.FolderBrowserDialog.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            SaveButton.BackColor = Color.PaleGreen
            Return MF.FolderBrowserDialog.SelectedPath
        End If
        Return def
    End Function

    ''' <summary>
    ''' Runs when focus leaves the box. MF is updated and the save colour set only if the text
    ''' really differs.
    ''' </summary>
    Private Sub DateBox_Validating(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateBox.Validating
        If (DateBox.Text <> MF.DateFormat) Then
            MF.DateFormat = DateBox.Text
            SaveButton.BackColor = Color.PaleGreen
        End If
    End Sub
    Private Sub TimeBox_Validating(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimeBox.Validating
        If (TimeBox.Text <> MF.TimeFormat) Then
            MF.TimeFormat = TimeBox.Text
            SaveButton.BackColor = Color.PaleGreen
        End If
    End Sub

    Private Sub ComPort_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComPort.SelectedIndexChanged
        ' Choosing a port also copies the current type and baud choices. A combo with nothing
        ' picked yet (SelectedItem Nothing) keeps the setting it had.
        com_PORTNAME = ComPort.SelectedItem
        If ComType.SelectedItem IsNot Nothing Then com_TYPE = ComType.SelectedItem
        If ComBaud.SelectedItem IsNot Nothing Then com_BAUDRATE = ComBaud.SelectedItem
    End Sub

    Private Sub ComType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComType.SelectedIndexChanged
        com_TYPE = ComType.SelectedItem
    End Sub

    Private Sub ComBaud_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComBaud.SelectedIndexChanged
        com_BAUDRATE = ComBaud.SelectedItem
    End Sub
    Private Sub EnableDebug_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EnableDebug.CheckedChanged
        If EnableDebug.Checked Then
            MF.SFPanelSVR.Visible = True
            MF.SFStatusGRP.Visible = True
            MF.ScanForSONFLOToolStripMenuItem.Enabled = False
        Else
            ' Refusal works by checking the box again. That raises CheckedChanged with Checked
            ' True and reapplies the visible branch.
            If SVR_Running Then
                MessageBox.Show("STOP DEBUG SERVER before Disabling it")
                EnableDebug.Checked = True
            Else
                MF.SFPanelSVR.Visible = False
                MF.SFStatusGRP.Visible = False
                MF.ScanForSONFLOToolStripMenuItem.Enabled = True
            End If
        End If
    End Sub

    Private Sub MakePRG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MakePRG.Click
        ' SonsvrMode is True only for the duration of the file_SCHEME call.
        MF.SonsvrMode = True
        file_SCHEME("")
        MF.SonsvrMode = False
    End Sub

    Private Sub MakeBIN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MakeBIN.Click
        MF.SonsvrMode = True
        file_PROM("", "")
        MF.SonsvrMode = False
    End Sub

    Private Sub ComParity_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComParity.SelectedIndexChanged
        ' InStr returns a position, and any nonzero value counts as True. O is tested before E.
        ' For example, "8O1" gives Odd parity with stop bits "1", and "8N2" gives None with "2".
        If (InStr(ComParity.Text, "O")) Then
            com_PARITY = Parity.Odd
        ElseIf (InStr(ComParity.Text, "E")) Then
            com_PARITY = Parity.Even
        Else
            com_PARITY = Parity.None
        End If
        ' The stop bits are always taken from the last character of the text.
        com_STOPBITS = ComParity.Text.Substring(ComParity.Text.Length - 1, 1)
    End Sub

    Private Sub EnableAdvance_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EnableAdvance.CheckedChanged
        ' In factory mode the checkbox leaves AdvanceMode as it is.
        If MF.FactoryMode Then
        Else
            MF.AdvanceMode = EnableAdvance.Checked
        End If
    End Sub

    Private Sub IOTraceCB_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IOTraceCB.CheckedChanged
        If IOTraceCB.Checked Then
            ' Assigning here rather than appending drops any text left from an earlier trace.
            iotrace = "START I/O TRACE " & Today & " " & TimeOfDay & vbCrLf
        Else
            iotrace = iotrace & "STOP I/O TRACE " & Today & " " & TimeOfDay & vbCrLf & vbCrLf
            ' True opens the file for appending, so each trace session is added after the earlier
            ' ones.
            Dim objWriter As New System.IO.StreamWriter(MF.SFDPath & "\SONIC_IO_TRACE.txt", True)
            objWriter.Write(iotrace)
            objWriter.Close()
        End If
        Return
    End Sub

    ''' <summary>
    ''' Callers mark steps in order: 1 starts a line with date and time, 2 after sending logs
    ''' WBUF(1), WBUF's length and the elapsed time, then restarts the timer, and 3 (success) or 4
    ''' (failure) ends the line.
    ''' </summary>
    Public Sub io_TRACE(ByVal state As Integer, Optional ByVal size As Integer = 0)
        If IOTraceCB.Checked = False Then
            Return
        End If

        Select Case state
            Case 1
                iotimer = Environment.TickCount
                iotrace &= (Today & " " & TimeOfDay)

            Case 2
                iotrace &= " Func=" & Format(WBUF(1), "00") & " Sent=" & Format(WBUF.Length, "000 ") & Format(Environment.TickCount - iotimer, "0000ms ")
                iotimer = Environment.TickCount

            Case 3
                ' Literal text sits inside the format patterns, so a RBUF length of 12 prints
                ' "Got=012 " and 5 ms prints "0005ms".
                iotrace &= "Expect=" & Format(size, "000 ") & Format(RBUF.Length, "Got=000 ") & Format(Environment.TickCount - iotimer, "0000ms") & vbCrLf

            Case 4
                iotrace &= "Expect=" & Format(RBUF.Length, "000 ") & Format(size, "Got=000 ") & Format(Environment.TickCount - iotimer, "0000ms FAIL") & vbCrLf
        End Select
        Return

    End Sub

End Class
