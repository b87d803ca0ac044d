''' <summary>
''' Edits a device's 512-byte configuration table through a panel of controls built at run time.
''' read_CDT fetches the table, and make_CDT turns a layout string into parallel arrays and
''' controls. The layout depends on device type, revision, the option byte and the MF mode flags.
''' display_CDT and refresh_CDT then move values between CDT and those controls by entry index.
''' write_CDT confirms, rebuilds the panel when the option byte at offset 5 has changed, and hands
''' the table to put_CDT, which sends it only when it differs from what was read. The table holds a
''' working block at offset 0 and a factory copy at &amp;H180 that SaveFactory and ResFactory copy
''' between, while configuration files hold only the working block.
''' </summary>
Public Class Settings
    ''' <summary>
    ''' Local image of the device table: four 128-byte blocks at the INFO_ offsets, with working
    ''' settings at INFO_D and a CRC-checked factory copy at INFO_A.
    ''' </summary>
    Public CDT(511) As Byte
    Const INFO_D = 0
    Const INFO_C = &H80
    Const INFO_B = &H100
    Const INFO_A = &H180
    ''' <summary>
    ''' Used only as the top margin in pixels for each layout column, not as a checksum.
    ''' </summary>
    Const CRC = 12
    Const SIZ = 10

    ''' <summary>
    ''' Control arrays indexed by layout entry, so only the slot matching an entry's type is filled;
    ''' other slots stay Nothing or keep controls from an earlier layout.
    ''' </summary>
    Dim mtb(0) As MaskedTextBox
    Dim lab(0) As Label
    Dim box(0) As CheckBox
    Dim cbx(0) As ComboBox
    ''' <summary>
    ''' Parallel arrays with one element per layout entry: type code, label, byte offset into the
    ''' table and format text.
    ''' </summary>
    Dim styp() As UInt16
    Dim slbl() As String
    Dim soff() As UInt16
    Dim sfmt() As String
    ''' <summary>
    ''' Option byte (CDT(5)) the current panel was built from; write_CDT compares against it to
    ''' decide on a rebuild.
    ''' </summary>
    Dim opt As Byte

    Private Sub Settings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Location = New Point(MF.Location.X + 25, MF.Location.Y + &H49)
        Call read_CDT()
    End Sub

    Private Sub WriteCDT_Click(sender As Object, e As EventArgs) Handles WriteCDT.Click
        ' Copies the on-screen values into CDT first so write_CDT sends what the user sees.
        refresh_CDT(CDT)
        Call write_CDT()
    End Sub

    Private Sub SaveFactory_Click(sender As Object, e As EventArgs) Handles SaveFactory.Click
        Dim u16 As UInt16
        refresh_CDT(CDT)
        ' Copies bytes 0 to 125 of the working block into the factory block; the last two factory
        ' bytes, 510 and 511, are left for its CRC.
        For n = 0 To 125
            CDT(n + INFO_A) = CDT(n + INFO_D)
        Next
        ' The CRC runs from INFO_A up to offset 510 and is stored high byte first; read_CDT later
        ' checks it by running the CRC over all 512 bytes and expecting zero.
        u16 = calc_CRC(CDT, &HFFFF, INFO_A, 510)
        CDT(510) = u16 >> 8
        CDT(511) = u16 And &HFF
        Call write_CDT()
        ResFactory.Enabled = True
    End Sub

    Private Sub ResFactory_Click(sender As Object, e As EventArgs) Handles ResFactory.Click
        ' All 128 bytes, factory CRC included, are copied back; write_CDT does not call
        ' refresh_CDT, so the controls do not overwrite the restored values.
        For n = 0 To 127
            CDT(n + INFO_D) = CDT(n + INFO_A)
        Next
        Call write_CDT()
    End Sub

    Private Sub SaveConfig_Click(sender As Object, e As EventArgs) Handles SaveConfig.Click
        Dim sfd As SaveFileDialog = New SaveFileDialog()
        Dim filep As System.IO.FileStream
        Dim bwp As System.IO.BinaryWriter
        sfd.Filter = "QSD Config|*.csf"
        sfd.InitialDirectory = MF.SFFPath
        sfd.Title = "Save the QSD Configuration Settings File"
        sfd.ShowDialog()
        ' A cancelled dialog leaves FileName empty and nothing is written.
        If (sfd.FileName = "") Then
        Else
            filep = System.IO.File.Open(sfd.FileName, IO.FileMode.Create)
            bwp = New System.IO.BinaryWriter(filep)
            Call refresh_CDT(CDT)
            ' Only the 128-byte working block goes to the file; the factory copy and the other
            ' blocks are not saved.
            ReDim WBUF(INFO_C - 1)
            For n = 0 To 127
                WBUF(n) = CDT(n + INFO_D)
            Next
            bwp.Write(WBUF)
            filep.Close()
            MF.LBTop.Text = "Saved - " + sfd.FileName
        End If
    End Sub
    Private Sub LoadConfig_Click(sender As Object, e As EventArgs) Handles LoadConfig.Click
        Dim filep As System.IO.FileStream
        Dim br As System.IO.BinaryReader

        Dim prefix As String = file_FIND("Select the Configurations Settings File", "Configuration Files|*.csf", MF.SFFPath)
        If (Not IO.File.Exists(prefix)) Then
        Else
            filep = System.IO.File.Open(prefix, System.IO.FileMode.Open)
            br = New System.IO.BinaryReader(filep)
            ' Reads at most 128 bytes, the size of the block SaveConfig writes.
            RBUF = br.ReadBytes(INFO_C)
            br.Close()

            ' Bytes 4 and 6 hold TYP and REV in the factory layout, so a file from another model
            ' or hardware revision is refused.
            If (CDT(6) <> RBUF(6)) Or (CDT(4) <> RBUF(4)) Then
                MessageBox.Show(prefix, "Incorrect QSD Hardware REV or Model TYPE")
            Else
                ' Bytes the file must not overwrite are taken from the device: byte 7 (VER), the
                ' serial number (two bytes at 2 on revision 1, four at 14 otherwise) and, when
                ' dev_SNUM is nonzero, the option byte 5.
                RBUF(7) = CDT(7)
                If (MF.dev_REV = 1) Then
                    RBUF(2) = CDT(2)
                    RBUF(3) = CDT(3)
                Else
                    RBUF(14) = CDT(14)
                    RBUF(15) = CDT(15)
                    RBUF(16) = CDT(16)
                    RBUF(17) = CDT(17)
                End If
                If (MF.dev_SNUM <> 0) Then RBUF(5) = CDT(5)
                For n = 0 To 127
                    CDT(n + INFO_D) = RBUF(n)
                Next
                ' Changes exist only in CDT, and pink marks them as not yet written; a changed
                ' option byte rebuilds the panel only when write_CDT runs.
                WriteCDT.BackColor = Color.Pink
                Call display_CDT(CDT)
            End If
        End If
    End Sub
    Private Sub ZeroButton_Click(sender As Object, e As EventArgs) Handles ZeroButton.Click
        Dim sofs As String = InputBox("ENTER WATER DEPTH IN mm", "Water Level Adjustment", 0, MF.Location.X + 140, MF.Location.Y + 135)
        If (sofs = "") Then
        Else
            ' Shifts the signed offset at &H70 (P.Offset in the pressure layout) so the current
            ' reading becomes the entered depth: offset 50, dev_PDepth 1200 and entry 1000 give 50
            ' - 1200 + 1000 = -150.
            Call S16tobyte(CDT, &H70, byteto16S(CDT, &H70) - MF.dev_PDepth + CDbl(sofs))
            Call display_CDT(CDT)
            WriteCDT.BackColor = Color.Pink
        End If
    End Sub
    Private Sub ExitSettings_Click(sender As Object, e As EventArgs) Handles ExitSettings.Click
        Me.Close()
    End Sub

    Private Sub SOSbutton_Click(sender As Object, e As EventArgs) Handles CALIBbutton.Click
        ' Redisplays from CDT after the modal dialog closes, so the panel shows the table as it
        ' stands on return.
        Calibration.ShowDialog()
        Call display_CDT(CDT)
    End Sub

    Private Sub ConfSDI12_Click(sender As Object, e As EventArgs) Handles ConfSDI12.Click
        SDI12Config.ShowDialog()
        Call display_CDT(CDT)
    End Sub

    Private Sub read_CDT()
        If Not get_CDT() Then
            MessageBox.Show("Failed")
        Else
            WriteCDT.Enabled = True
            CALIBbutton.Visible = MF.AdvanceMode
            SaveFactory.Visible = MF.FactoryMode
            SaveConfig.Visible = MF.FactoryMode
            LoadConfig.Visible = MF.FactoryMode
            ' The zero button shows only when bit value 2 of dev_OPT is set.
            ZeroButton.Visible = (MF.dev_OPT And 2) <> 0
            ' Factory restore is allowed only when the CRC over the factory block, its two stored
            ' bytes included, comes out zero, matching how SaveFactory_Click stores it.
            If (calc_CRC(CDT, &HFFFF, INFO_A, 512) = 0) Then
                ResFactory.Enabled = True
            End If
            ' The layout depends on the option byte, so opt is captured before make_CDT runs.
            opt = CDT(5)
            Call make_CDT()
            Call display_CDT(CDT)
        End If
    End Sub

    Private Sub write_CDT()
        ' A new option byte, from a factory checkbox or a loaded file, changes which sections
        ' exist, so the panel is rebuilt from CDT before display.
        If (opt <> CDT(5)) Then
            opt = CDT(5)
            ' Disposing each control releases its window and takes it out of the panel.
            While PNL1.Controls.Count > 0
                PNL1.Controls(0).Dispose()
            End While
            Call make_CDT()
        End If
        MF.LBBot.Text = ""
        ' Display runs before the prompt so the user confirms against the values about to be sent.
        Call display_CDT(CDT)
        If (MessageBox.Show("WARNING - okay to proceed?", "", MessageBoxButtons.OKCancel) <> Windows.Forms.DialogResult.OK) Then Exit Sub
        ' Byte &H80, the first of block INFO_C, reading 255 is taken to mean the device was never
        ' initialised, and nothing is sent.
        If (CDT(INFO_C) = 255) Then
            MessageBox.Show("No CRC. QSD has not been Initialised")
            Exit Sub
        End If
        ' Pink stays if put_CDT fails, marking the table as unsent; LightGray is set only after
        ' success.
        WriteCDT.BackColor = Color.Pink
        If Not put_CDT() Then
            MessageBox.Show("Update Failed")
        Else
            MF.LBBot.Text = "SETTINGS UPDATE - Completed"
            WriteCDT.BackColor = Color.LightGray
        End If
    End Sub


    ''' <summary>
    ''' Sends a two-byte read request (address, command). On success it copies the reply from index
    ''' 2 onward into CDT; a nonzero result from sendreceive_FRAME returns False with CDT unchanged.
    ''' </summary>
    Public Function get_CDT() As Boolean
        ReDim WBUF(1)
        WBUF(0) = MF.com_ADDR
        WBUF(1) = com_RDCDT
        If (sendreceive_FRAME(516, 3, 300, "Cancel") <> 0) Then Return False
        For n = 0 To 511
            CDT(n) = RBUF(n + 2)
        Next
        Return True
    End Function
    ''' <summary>
    ''' Compares CDT with bytes 2 onward of RBUF, which get_CDT fills; if all 512 bytes match,
    ''' nothing is sent and the result is True.
    ''' </summary>
    Public Function put_CDT() As Boolean
        Dim n As Integer = 0
        Do
            If (CDT(n) <> RBUF(n + 2)) Then Exit Do
            n += 1
        Loop While (n <= 511)
        If (n = 512) Then Return True
        ReDim WBUF(513)
        ' The CRC covers the working block from INFO_D up to the end offset held as a word at &H8A
        ' and is stored as a word at &H8C before the frame is built, so it goes out with the data.
        Call U16tobyte(CDT, &H8C, calc_CRC(CDT, &HFFFF, INFO_D, byteto16(CDT, &H8A)))

        ' The frame is address, write command and the 512 table bytes, 514 in all.
        WBUF(0) = MF.com_ADDR
        WBUF(1) = com_WRCDT
        For n = 0 To 511
            WBUF(n + 2) = CDT(n)
        Next
        If (sendreceive_FRAME(4, 3, 400, "Cancel") <> 0) Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Applies edits given as triples of tokens: offset, AND mask, OR value. The table is re-read
    ''' first so put_CDT sends only when an edit actually changes something.
    ''' </summary>
    Public Function update_CDT(ByVal s As String) As Boolean
        If Not get_CDT() Then Return False
        Dim v() As String
        v = (s.Split(Chr(32), vbCrLf))
        ' Drops trailing tokens that do not fill a triple; with fewer than three tokens the array
        ' becomes empty, the loop is skipped and put_CDT finds no change.
        ReDim Preserve v(((v.Length \ 3) * 3) - 1)
        For n = 0 To v.Length - 1 Step 3
            ' A mask below 256 edits one byte: "20 240 5" sets byte 20 to (CDT(20) And 240) Or 5.
            ' Larger masks edit the 16-bit word at an even offset; an odd offset returns False
            ' before put_CDT, leaving earlier edits only in CDT.
            If (v(n + 1) < 256) Then
                CDT(v(n)) = (CDT(v(n)) And v(n + 1)) Or v(n + 2)
            ElseIf (v(n) Mod 2 = 1) Then
                Return False
            Else
                U16tobyte(CDT, v(n), (byteto16(CDT, v(n)) And v(n + 1)) Or v(n + 2))
            End If
        Next
        If Not put_CDT() Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Fills each control from the table by entry index using the type code: 0 byte, 2 unsigned
    ''' word, 3 signed word, 4 32-bit value, 6 text, &amp;HA one bit of a word, &amp;HB list index;
    ''' headings (9) carry no value.
    ''' </summary>
    Private Sub display_CDT(ByVal a As Array)
        For n = 0 To styp.Length - 1
            Select Case (styp(n))
                Case &H0
                    ' A format containing a dot is a scale: with "100." a stored 1250 shows as
                    ' 12.5.
                    If (InStr(sfmt(n), ".")) Then
                        mtb(n).Text = a(soff(n)) / Val(sfmt(n))
                    Else
                        mtb(n).Text = a(soff(n))
                    End If
                Case &H2
                    If (InStr(sfmt(n), ".")) Then
                        mtb(n).Text = byteto16(a, soff(n)) / Val(sfmt(n))
                    Else
                        mtb(n).Text = byteto16(a, soff(n))
                    End If
                Case &H3
                    mtb(n).Text = byteto16S(a, soff(n))
                Case &H4
                    mtb(n).Text = byteto32(a, soff(n))
                Case &H6
                    ' For text the format is the field length. Reading stops at CR, and a run of
                    ' spaces becomes one space only when another character follows, so "AB   C "
                    ' shows as "AB C".
                    Dim t16 As UInt16 = sfmt(n)
                    mtb(n).Text = ""
                    Dim flg As Boolean = False
                    For sc As Integer = 0 To t16 - 1
                        If (a(soff(n) + sc) = &HD) Then Exit For
                        If (a(soff(n) + sc) = &H20) Then
                            flg = True
                        ElseIf flg Then
                            flg = False
                            mtb(n).Text += " " & Chr(a(soff(n) + sc))
                        Else
                            mtb(n).Text += Chr(a(soff(n) + sc))
                        End If
                    Next
                Case &HA
                    ' The format holds the bit number, so "10,WiFi,10,2" tests bit 2 of the word
                    ' at offset 10.
                    If (byteto16(a, soff(n)) And (1 << sfmt(n))) Then
                        box(n).Checked = True
                    Else
                        box(n).Checked = False
                    End If
                Case &HB
                    cbx(n).SelectedIndex = a(soff(n))
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Reverse of display_CDT: writes each control back into a at its entry's offset with the same
    ''' type codes and scales. Val turns empty text into 0.
    ''' </summary>
    Public Sub refresh_CDT(ByVal a As Array)
        Dim u16 As UInt16
        For n = 0 To styp.Length - 1
            Select Case (styp(n))
                Case &H0
                    If (InStr(sfmt(n), ".")) Then
                        ' Scaled fields multiply back: Runtime with format "15." stores an entry
                        ' of 2 as 30.
                        a(soff(n)) = Val(mtb(n).Text) * Val(sfmt(n))
                    Else
                        a(soff(n)) = mtb(n).Text
                    End If
                Case &H2
                    If (InStr(sfmt(n), ".")) Then
                        U16tobyte(a, soff(n), Val(mtb(n).Text) * Val(sfmt(n)))
                    Else
                        U16tobyte(a, soff(n), Val(mtb(n).Text))
                    End If
                Case &H3
                    S16tobyte(a, soff(n), CInt(mtb(n).Text))
                Case &H4
                    U32tobyte(a, soff(n), Val(mtb(n).Text))
                Case &H6
                    For sc As Integer = 0 To mtb(n).Text.Length - 1
                        a(soff(n) + sc) = Asc(Mid(mtb(n).Text, sc + 1, 1))
                    Next
                    ' A one-character field gets no terminator. Longer text is followed by CR LF
                    ' as far as the field's sfmt bytes hold them; a full field needs none, as
                    ' display_CDT stops after sfmt characters.
                    If mtb(n).Text.Length = 1 Then Continue For
                    If mtb(n).Text.Length < Val(sfmt(n)) Then a(soff(n) + mtb(n).Text.Length) = 13
                    If mtb(n).Text.Length + 1 < Val(sfmt(n)) Then a(soff(n) + mtb(n).Text.Length + 1) = 10
                Case &HA
                    ' Only the chosen bit is cleared and then set from the checkbox; the other
                    ' bits of the word are kept.
                    u16 = 1 << sfmt(n)
                    u16 = (Not u16) And byteto16(a, soff(n))
                    If (box(n).Checked) Then u16 = u16 Or (1 << sfmt(n))
                    U16tobyte(a, soff(n), u16)
                Case &HB
                    ' Stores the list position, not the item text: 57600 in the baud list is
                    ' stored as 3.
                    a(soff(n)) = cbx(n).SelectedIndex
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Builds the layout as "type,label,offset,format/" entries chosen by device type, revision,
    ''' opt and the MF mode flags, then creates one set of controls per entry on PNL1.
    ''' </summary>
    Private Sub make_CDT()
        Dim st As String
        Dim sa() As String, sb() As String
        Dim xoff As Integer = 0
        Dim yoff As Integer = CRC
        Dim row As Integer = 0
        st = ""
        If (MF.dev_TYPE = 93) Then
            st = "9,SONFLO Communicator Settings/" &
                                    "2,Site Addr.,14,#####/" &
                                    "0,Node Addr.,1,###/" &
                                    "2,Serial No.,2,#####/" &
                                    "2,Default Scan Rate,8,###/" &
                                    "9,LOGGER Settings/" &
                                    "10,Enable Logger at Power ON,10,0/" &
                                    "10,WiFi,10,2/" &
                                    "9,MODEM Settings,186/" &
                                    "2,Low Battery (cV),40,#####/" &
                                    "2,Schedule (mins),54,#####/" &
                                    "0,Schedule retries,52,##/" &
                                    "0,Retry Delay (mins),53,##/" &
                                    "0,Listen ANN (mins),50,##/" &
                                    "0,Listen CMD (mins),51,##/" &
                                    "2,Delay b4 AT (ms),48,#####/" &
                                    "2,UDP Timeout (ms),56,#####/" &
                                    "6,GPRS APN,64,32/" &
                                    "6,Server URL+port,96,32/"
        Else
            ' The serial number is editable only when dev_SNUM is below 3 or in factory mode;
            ' otherwise the "RO" suffix makes it read-only.
            If (MF.dev_SNUM < 3) Or MF.FactoryMode Then
                st = st & "9,Configuration Settings/"
                If (MF.dev_REV > 1) Then st = st & "4,Serial No.,14,#######/" Else st = st & "2,Serial No.,2,#####/"
            Else
                If (MF.dev_REV > 1) Then st = st & "4,Serial No.,14,#######RO/" Else st = st & "2,Serial No.,2,#####RO/"
            End If
            If (MF.FactoryMode) Then
                ' Factory mode adds checkboxes on bits of the word at offset 5, where the option
                ' byte that opt tracks lives.
                st = st & "0,TYP,4,###RO/0,REV,6,###/0,VER,7,###/" &
                          "10,CONDUCTIVITY,5,0/10,DEPTH Pressure,5,1/"
                If (MF.dev_REV > 2) Then st = st & "10,VELOCITY PW,5,2/"
                st = st & "10,LOGGER,5,3/10,DEPTH Ultrasonic,5,4/10,VELOCITY CW,5,5/"
            End If
            st += "9,QSD Settings/" &
                                            "0,QSD Modbus Addr.,1,###/"
            If (MF.AdvanceMode) Then
                st += "2,Auto Refresh (s),8,###/"
            End If
            st += "2,Low Battery (V),66,100./"
            If (opt And 8) And MF.FactoryMode Then
                st += "9,LOGGER Settings/" &
                                          "10,Enable DATA LOGGER,10,1/" &
                                          "10,Start LOGGING at Power ON,10,0/" &
                                          "10,Resume LOG at Power ON,10,2/"
            ElseIf (MF.dev_VER < 18) Then
                st += "9,LOGGER Settings/" &
                                          "10,SDI-12 Only,10,1/" &
                                          "10,Start LOGGING at Power ON,10,0/"
            End If
            If (MF.dev_REV > 1) Then
                If (MF.AdvanceMode) Then
                    st += "9,RS-485 Settings/" &
                                            "11,Baud Rate,48,9600:19200:38400:57600:115200/" &
                                            "11,Bits-Parity-SB,49,8-N-1:8-O-1:8-E-1:8-N-2:8-O-2:8-E-2/"
                End If
                ' Revision 1 keeps SDI-12 at offsets 56 to 65; later revisions use 90 onward and
                ' can add the RS-485 lists.
                st += "9,SDI-12 Settings,186/" &
                                        "6,SDI-12 Addr.,90,1/"
                If (MF.AdvanceMode) Then
                    st += "0,# of Params,91,##/"
                    If (MF.FactoryMode) Then st += "0,Param 1,92,###/0,Param 2,93,###/0,Param 3,94,###/0,Param 4,95,###/0,Param 5,96,###/0,Param 6,97,###/0,Param 7,98,###/0,Param 8,99,###/" &
                    "0,Param 9,100,###/0,Param 10,101,###/0,Param 11,102,###/0,Param 12,103,###/0,Param 13,104,###/0,Param 14,105,###/0,Param 15,106,###/0,Param 16,107,###/"
                    st += "9,Speed-of-Sound Setting/" &
                                        "10,Enable SOS TC ±20°C,12,11/" &
                                        "0,Temp. Coef. (%°C),46,65.536/"
                End If
            Else

                st += "9,SDI-12 Settings,186/" &
                                        "6,SDI-12 Addr.,56,1/"
                If (MF.AdvanceMode) Then
                    st += "0,# of Params,57,#/" &
                                                "0,Param 1,58,###/0,Param 2,59,###/0,Param 3,60,###/0,Param 4,61,###/0,Param 5,62,###/0,Param 6,63,###/0,Param 7,64,###/0,Param 8,65,###/" &
                                                "9,Speed-of-Sound Setting/" &
                                                "10,Enable SOS TC ±20°C,12,11/" &
                                                "0,Temp. Coef. (%°C),46,65.536/"
                End If
            End If
            If ((opt And 16) Or (MF.dev_REV = 1)) Then
                ' A heading with an offset, 186 here, starts a new column that many pixels to the
                ' right.
                st += "9,U.Sonic DEPTH Settings,186/"
                If (MF.AdvanceMode) Then st += "10,Enable Ultrasonic DEPTH,12,0/"
                st += "10,Zero result when below MoD,12,1/" &
                                                "3,U.Offset (mm),36,####/"
                If (MF.AdvanceMode) Then
                    st += "10,Use DEPTH Median Value,12,6/" &
                          "0,Slow MoD Zero,45,#/" &
                          "0,U.Median (Max 7),78,#/" &
                          "0,U.Average(Max 16),79,##/"
                    If (MF.FactoryMode) Then
                        st += "2,U.Gain Calibration,38,####/"
                    End If
                    st += "10,Use DEPTH Drive Level #1,12,2/" &
                          "10,Use DEPTH Drive Level #2,12,3/" &
                          "10,Use DEPTH Drive Level #3,12,4/" &
                          "10,Use DEPTH Drive Level #4,12,5/"
                End If
            End If
            If ((opt And 2) <> 0) Then
                st += "9,Pressure DEPTH Setting/"
                If MF.AdvanceMode Then
                    st += "10,Enable Pressure DEPTH,10,4/"
                End If
                st += "10,Zero result on FAIL,10,5/" &
                              "10,Show -ve Depth,10,7/"
                If (MF.AdvanceMode) Then
                    st += "0,P.Median (Max 7),84,#/0,P.Average(Max 16),85,##/"
                    If (MF.FactoryMode) Then st += "2,P.Gain Calibration,110,#####/"
                End If
                st += "3,P.Offset (mm),112,######/" &
                                "10,Enable Barometric Ref.,10,6/"
                If (MF.FactoryMode) Then
                    st += "2,Barometer Gain,114,#####/"
                End If
            End If
            If (opt And &H20) Or (MF.dev_REV = 1) Then
                st += "9,CW VELOCITY Settings,186/"
                If (MF.AdvanceMode) Then
                    st += "10,Enable Cont. Wave VELOCITY,12,8/"
                End If
                st += "10,Zero result on RSSI fail,12,9/" &
                                                "10,Zero result on SPREAD fail,12,15/" &
                                                "10,Enable -ve (reverse) VELOCITY,12,10/" &
                                                "10,Enable over-range limit,12,12/" &
                                                "2,Min Op Depth (mm),68,####/" &
                                                "2,Min RSSI (Signal),70,####/" &
                                                "2,Max Signal Spread,72,####/"
                If (MF.AdvanceMode) Then
                    st += "10,Use Half Power Point,12,14/" &
                            "0,V.Median (Max 7),80,#/0,V.Average(Max 16),81,##/"
                    If (MF.FactoryMode) Then
                        st += "2,Gain Calibration,42,#####/" &
                              "0,Pre Filter fc (0..3),44,#/" &
                              "2,Post Flt Rng (Bins),40,####/" &
                              "0,Post Flt Typ (0..3),47,#/" &
                              "0,Anl.Gain (7 Max),76,#/"
                    End If
                    st += "0,Range OSR(5 Max),77,#/"
                End If
            End If
            If (opt And &H1) Then
                st += "9,CONDUCTIVITY Settings,186/"
                If (MF.AdvanceMode) Then
                    st += "10,Enable CONDUCTIVITY,10,8/"
                End If
                st += "2,Ref. Temp (°C),54,10./"
                If (MF.FactoryMode) Then
                    st += "2,Gain Calibration,50,####/"
                End If
                If (MF.AdvanceMode) Then
                    st += "2,Temp. Coef (%°C),52,65.535/" &
                          "0,C.Median (Max 7),82,#/0,C.Average(Max 16),83,##/"
                End If
            End If
            If (opt And &H4) Then
                ' When the conductivity section is present, the PW heading has no offset and stays
                ' in the same column.
                If (opt And &H1) Then
                    st += "9,PW VELOCITY settings/"
                Else
                    st += "9,PW VELOCITY settings,186/"
                End If
                st += "10,Enable Pulse Wave VELOCITY,10,12/" &
                                                "10,Use Half Power Point,10,13/" &
                                                "10,FIX DEPTH 300mm,10,14/" &
                                                "0,PW.DP.Med (Max 7),86,##/0,PW.DP.Avg (Max 16),87,##/" &
                                                "0,Anl.Gain (7 Max),116,##/" &
                                                "0,Range OSR(5 Max),117,##/" &
                                                "0,Burst Width (us),118,###/" &
                                                "0,Runtime (Seconds),119,15./" &
                                                "0,Gate (MODE or %),121,##/" &
                                                "2,RSSI Threshold,122,######/"

            End If
        End If
        ' st ends with "/", so Split would give an empty last entry, and CUShort("") throws;
        ' appending "9," turns that entry into an empty heading instead.
        st = st & "9,"
        sa = Split(st, "/")
        For i = 0 To sa.Length - 1
            sb = Split(sa(i), ",")
            ' Pads every entry to five fields, so headings without an offset or format read them
            ' as Nothing, which CUShort turns into 0.
            ReDim Preserve sb(4)
            ReDim Preserve styp(i)
            styp(i) = CUShort(sb(0))
            ReDim Preserve slbl(i)
            slbl(i) = sb(1)
            ReDim Preserve soff(i)
            soff(i) = CUShort(sb(2))
            ReDim Preserve sfmt(i)
            sfmt(i) = sb(3)
        Next
        ' Rows advance 22 pixels for every entry, headings included; labels sit at xoff and inputs
        ' 100 pixels to the right.
        For n = 0 To styp.Length - 1
            Select Case styp(n)
                Case &H0, &H2, &H3, &H4, &H6
                    ReDim Preserve lab(n)
                    lab(n) = New Label
                    lab(n).Text = slbl(n)
                    lab(n).Location = New Point(xoff, row * 22 + yoff)
                    lab(n).TextAlign = ContentAlignment.MiddleRight
                    PNL1.Controls.Add(lab(n))

                    ReDim Preserve mtb(n)
                    mtb(n) = New MaskedTextBox
                    mtb(n).Location = New Point(xoff + &H64, row * 22 + yoff)
                    mtb(n).HidePromptOnLeave = True
                    ' A numeric format gives a mask of any-character slots: five for scaled
                    ' fields, otherwise that many, as text fields use. Any other format is the
                    ' mask itself, such as "#####", after stripping an "RO" suffix that makes the
                    ' box read-only.
                    If IsNumeric(sfmt(n)) Then
                        If (InStr(sfmt(n), ".")) Then
                            mtb(n).Mask = "&&&&&"
                            mtb(n).Size = New Size(48, 20)
                        Else
                            mtb(n).Mask = mtb(n).Mask.PadLeft(sfmt(n), "&")
                            ' A 32-character field is 32 * 6 + 12 = 204 pixels wide.
                            mtb(n).Size = New Size(sfmt(n) * 6 + 12, 20)
                        End If
                    Else
                        If Not (InStr(sfmt(n), "RO") = 0) Then
                            mtb(n).ReadOnly = True
                            sfmt(n) = Replace(sfmt(n), "RO", "")
                        End If
                        mtb(n).Mask = sfmt(n)
                        mtb(n).Size = New Size(48, 20)
                    End If
                    PNL1.Controls.Add(mtb(n))
                Case &H9
                    ' A nonzero heading offset moves to a new column and restarts rows at the top
                    ' margin; zero keeps the current column.
                    If (soff(n) <> 0) Then
                        xoff += soff(n)
                        yoff = CRC
                        row = 0
                    End If
                    ReDim Preserve lab(n)
                    lab(n) = New Label
                    lab(n).Text = slbl(n)
                    lab(n).Location = New Point(xoff, row * 22 + yoff)
                    lab(n).TextAlign = ContentAlignment.TopLeft
                    lab(n).Font = New Font(lab(n).Font, FontStyle.Bold)
                    lab(n).Size = New Size(150, 13)
                    PNL1.Controls.Add(lab(n))
                Case &HA
                    ReDim Preserve box(n)
                    box(n) = New CheckBox
                    box(n).Text = slbl(n)
                    box(n).Location = New Point(xoff + &HA, row * 22 + yoff)
                    box(n).Size = New Size(180, 17)
                    PNL1.Controls.Add(box(n))
                Case &HB
                    ReDim Preserve lab(n)
                    lab(n) = New Label
                    lab(n).Text = slbl(n)
                    lab(n).Location = New Point(xoff, row * 22 + yoff)
                    lab(n).TextAlign = ContentAlignment.MiddleRight
                    PNL1.Controls.Add(lab(n))

                    ReDim Preserve cbx(n)
                    cbx(n) = New ComboBox
                    cbx(n).Location = New Point(xoff + &H64, row * 22 + yoff)
                    cbx(n).Size = New Size(60, 20)
                    ' List items come from the format split on ":", and their order fixes the
                    ' stored index.
                    sb = Split(sfmt(n), ":")
                    For i = 0 To sb.Length - 1
                        cbx(n).Items.Add(sb(i))
                    Next
                    PNL1.Controls.Add(cbx(n))
            End Select
            row += 1
        Next
    End Sub
End Class
