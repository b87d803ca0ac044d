''' <summary>
''' A form for assigning device channels to 8 or 16 SDI-12 parameter slots, with each choice stored
''' as a byte in Settings.CDT. On load it picks the CDT indices and the slot count from MF.dev_REV.
''' It then builds a channel list and creates one label and one combo box per slot, preselecting the
''' slots already stored. Saving writes each slot's channel offset back, sets the high bit for
''' 4-byte channels, and records how many leading slots are filled. The labels show either parameter
''' numbers or Modbus register numbers.
''' </summary>
Public Class SDI12Config

    Dim labl() As String
    ''' <summary>
    ''' labl, offs and vsiz are parallel: entry k gives the text, CDT offset and byte size of combo
    ''' item k.
    ''' </summary>
    Dim offs() As Integer
    Dim vsiz() As Integer

    Dim lab(0) As Label
    Dim cbx(0) As ComboBox
    Dim CD_SNCH As Integer
    Dim CD_SCHN As Integer
    Dim Params As Integer
    Dim Avail As Integer ' 8 or 16

    Private Sub SDI12Config_Load(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) _
                             Handles MyBase.Load

        Location = New Point(MF.Location.X + 470, MF.Location.Y + 100)

        If MF.dev_REV = 1 Then
            ModbusBT.Visible = False
            CD_SNCH = 57
            CD_SCHN = 58
            Avail = 8

        Else
            ModbusBT.Visible = True
            CD_SNCH = 91
            CD_SCHN = 92
            Avail = 16
        End If

        ' Stored count of configured slots; only slots below it get a preselection in GetSDI12.
        Params = Settings.CDT(CD_SNCH)
        GetSDI12()

    End Sub


    Private Sub ReturnBT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReturnBT.Click
        Me.Close()
    End Sub
    Private Sub SaveBT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveBT.Click

        For n = 0 To Avail - 1

            ' Saving stops at the first empty slot, so selections after a gap are dropped. If slot
            ' 0 is empty, nothing is written and the stored count stays as it was.
            If cbx(n).SelectedIndex = -1 Then
                Exit For
            End If

            Settings.CDT(CD_SCHN + n) = CByte(offs(cbx(n).SelectedIndex))
            ' The 128 flag marks a 4-byte channel, e.g. offset 5 is stored as 133; getoffsSDI
            ' strips it again.
            If vsiz(cbx(n).SelectedIndex) = 4 Then _
            Settings.CDT(CD_SCHN + n) = CByte(Settings.CDT(CD_SCHN + n) + 128)
            Settings.CDT(CD_SNCH) = CByte(n + 1)

        Next
        Settings.WriteCDT.BackColor = Color.Pink
        Close()
    End Sub

    Private Sub GetSDI12()
        Dim incX As Integer = 0
        Dim y As Integer = 12
        Dim icdt As Integer = 0

        PNL1.Controls.Clear()
        getchansSDI()

        For i = 0 To Avail - 1

            ReDim Preserve lab(i)
            lab(i) = New Label
            lab(i).Location = New Point(incX, icdt * 22 + y)
            lab(i).TextAlign = ContentAlignment.MiddleRight
            PNL1.Controls.Add(lab(i))

            ReDim Preserve cbx(i)
            cbx(i) = New ComboBox
            cbx(i).Location = New Point(incX + 100, icdt * 22 + y)
            cbx(i).Size = New Size(100, 25)
            For u = 0 To labl.Length - 1
                cbx(i).Items.Add(labl(u))
            Next
            If i < Params Then cbx(i).SelectedIndex = getoffsSDI(i)
            PNL1.Controls.Add(cbx(i))
            icdt = icdt + 1
            ' After eight rows the layout starts a second column at x = 200.
            If icdt = 8 Then
                incX = 200
                y = 12
                icdt = 0
            End If
        Next
        showLabels()
    End Sub

    Function getoffsSDI(ByVal i As Integer) As Integer
        Dim offset As Integer = Settings.CDT(CD_SCHN + i)
        If offset > 127 Then offset = offset - 128 ' for Int32 chans
        For n = 0 To offs.Length - 1
            If offset = offs(n) Then Return n
        Next
        ' A stored offset that matches no channel falls back to the first list item.
        Return 0
    End Function

    Public Sub getchansSDI()

        load_channel_DESCR(MF.dev_QSD)

        For n = 0 To COMIO.LABEL.Length - 1
            ReDim Preserve offs(n)
            ' Q channel offsets are derived from the address, e.g. ADOFF 110 gives (110-102)/2 =
            ' 4.
            offs(n) = CInt((COMIO.ADOFF(n) - 102) / 2)
            ReDim Preserve vsiz(n)
            vsiz(n) = COMIO.SIZE(n)
            ReDim Preserve labl(n)
            labl(n) = "Q  " & COMIO.LABEL(n)
        Next

        ' The second device's channels are appended after the Q entries, starting at index n0.
        If MF.dev_FTU <> "" Then

            load_channel_DESCR(MF.dev_FTU)
            Dim n0 As Integer = labl.Length
            For n = 0 To COMIO.LABEL.Length - 1
                ReDim Preserve offs(n0 + n)
                offs(n0 + n) = COMIO.ADOFF(n)

                ReDim Preserve vsiz(n0 + n)
                vsiz(n0 + n) = COMIO.SIZE(n)

                ' Addresses below 64 become L entries shifted up by 16 (10 gives 26); the rest
                ' become V entries shifted down by 32 (70 gives 38).
                If COMIO.ADOFF(n) < 64 Then
                    offs(n + n0) = offs(n + n0) + 16
                    ReDim Preserve labl(n0 + n)
                    labl(n0 + n) = "L  " & COMIO.LABEL(n)
                Else
                    offs(n + n0) = offs(n + n0) - 32
                    ReDim Preserve labl(n0 + n)
                    labl(n0 + n) = "V  " & COMIO.LABEL(n)
                End If
            Next
        End If

    End Sub

    Private Sub showLabels()
        Dim regn As Integer = 500

        If InStr(ModbusBT.Text, "SDI") <> 0 Then
            For n = 0 To Avail - 1
                lab(n).Text = "Param " & n + 1
            Next
        Else
            ' Registers are numbered from 500, and a 4-byte channel takes two. A 4-byte first slot
            ' reads "Reg 500 501" and the next slot reads "Reg 502".
            For n = 0 To Avail - 1
                If cbx(n).SelectedIndex = -1 Then
                    lab(n).Text = "Reg " & regn
                Else
                    If vsiz(cbx(n).SelectedIndex) = 4 Then
                        lab(n).Text = "Reg " & regn & " " & regn + 1
                        regn = regn + 1
                    Else
                        lab(n).Text = "Reg " & regn
                    End If
                End If
                regn = regn + 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Toggling the button text switches showLabels between the parameter view and the register
    ''' view.
    ''' </summary>
    Private Sub ModbusBT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModbusBT.Click

        If InStr(ModbusBT.Text, "SDI") <> 0 Then
            ModbusBT.Text = "Modbus Registers"
        Else
            ModbusBT.Text = "SDI-12 Parameters"
        End If
        showLabels()
    End Sub

End Class
