''' <summary>
''' Drives one shared serial port for two kinds of exchange: binary frames checked by a CRC, and
''' SDI-12 text commands at 1200 baud. com_OPEN finds a port by opening it and pinging through
''' com_QSD, com_AUTOBAUD and Com_Ping, which leaves com_PORTNAME, com_TYPE and com_BAUDRATE set for
''' later calls. For a binary exchange the caller fills WBUF with the payload. sendreceive_FRAME or
''' send_FRAME then append the CRC and call com_WRITE, and com_READ fills RBUF and checks its CRC.
''' In UDISERVER debug mode these calls go over UDP instead. The SD_ routines switch the port to
''' SDI-12 settings and collect replies in SDRBUF, and SD_com_CLOSE restores the 9600 binary
''' settings.
''' </summary>
Module COMIO
    Public Const com_OPDLY = 750
    Public Const com_REPLY = 300
    Public Const com_WRDLY = 100
    Public Const com_RETRY = 3
    Public Const com_FLASH = 100
    Public Const com_PROM = 5
    ''' <summary>
    ''' Attempt number, from 1 to retry, of the last write made by sendreceive_FRAME.
    ''' </summary>
    Public com_TRIES As Integer
    ''' <summary>
    ''' The frame routines redimension WBUF and RBUF, so 516 bytes is only their starting length;
    ''' SD_send_FRAME rewrites SDWBUF on every call.
    ''' </summary>
    Public WBUF(515) As Byte, RBUF(515) As Byte, SDWBUF As String = "aC0crc!"
    Public SDRBUF As String
    Public com_TYPE As String
    Public com_PORTNAME As String
    ''' <summary>
    ''' Holds either "AUTO" or a rate; numbers assigned to it become text, and they convert back to
    ''' numbers in the timing arithmetic.
    ''' </summary>
    Public com_BAUDRATE As String
    Public LABEL(), UNIT(), USE() As String
    Public GAIN(), OFFSET() As Double
    Public ADOFF(), SIZE(), TYPE() As Integer
    ''' <summary>
    ''' The one port object that every routine uses, so opening any port first closes whatever was
    ''' open.
    ''' </summary>
    Dim Com As New System.IO.Ports.SerialPort
    ''' <summary>
    ''' The Config.io_TRACE states of one exchange: line opened, frame sent, reply read, reply failed.
    ''' </summary>
    Public Enum IOTRACE
        WR1 = 1
        WR2 = 2
        RDX = 3
        RDF = 4
    End Enum
    ''' <summary>
    ''' com_OPEN assigns these values, where 0 and 1 become Parity.None and StopBits.One.
    ''' </summary>
    Public com_PARITY As Integer = 0, com_STOPBITS As Integer = 1
    ''' <summary>
    ''' 16-bit CRC over bufr(j) to bufr(k-1), where k = 0 means the end of the buffer; acc lets a
    ''' caller continue from an earlier range. The frame routines append the result high byte first,
    ''' and com_READ treats a CRC of zero over the data plus those two bytes as a good reply.
    ''' </summary>
    Public Function calc_CRC(ByVal bufr As Array, Optional ByVal acc As UShort = &HFFFF, Optional ByVal j As Integer = 0, Optional ByVal k As Integer = 0) As UInteger
        Dim i As Integer, e As Byte
        If k = 0 Then k = bufr.Length
        For i = j To k - 1
            e = bufr(i)
            ' Swaps the two bytes; UShort shifts drop bits above 16, so acc stays 16 bits.
            acc = acc >> 8 Or acc << 8
            acc = acc Xor e
            acc = acc Xor (acc And &HFF) >> 4
            acc = acc Xor (acc << 8) << 4
            acc = acc Xor ((acc And &HFF) << 4) << 1
        Next
        Return acc
    End Function
    ''' <summary>
    ''' Port "" reopens the current PortName without a ping, as SD_com_CLOSE uses it. "AUTO" tries
    ''' each system port in order and keeps the first that answers, and any other name is tried
    ''' alone. Returns False with the port closed when nothing answers.
    ''' </summary>
    Public Function com_OPEN(ByVal Port As String, ByVal Type As String) As Boolean
        If Com.IsOpen Then Com.Close()
        Com.Parity = com_PARITY
        Com.StopBits = com_STOPBITS
        Com.DataBits = 8
        Com.DtrEnable = True
        Com.RtsEnable = False
        If Port = "" Then
            Com.Open()
            Return True
        ElseIf Port = "AUTO" Then
            Dim ports As String(), i As Integer
            ports = System.IO.Ports.SerialPort.GetPortNames()
            For i = 0 To ports.Length - 1
                Com.PortName = ports(i)
                Try
                    Com.Open()
                    ' A port counts only if a device answers the ping; the recorded com_PORTNAME
                    ' is what SD_com_OPEN reopens later.
                    If com_QSD(Type) Then
                        com_PORTNAME = Com.PortName
                        Return True
                    End If
                    Com.Close()
                Catch ex As Exception
                    ' A port that fails after opening is closed too, or the next name cannot be set.
                    com_CLOSE()
                End Try
            Next
        Else
            Com.PortName = Port
            Try
                Com.Open()
                If com_QSD(Type) Then
                    com_PORTNAME = Com.PortName
                    Return True
                End If
                Com.Close()
            Catch ex As Exception
                com_CLOSE()
            End Try
        End If
        Return False
    End Function
    ''' <summary>
    ''' "AUTO" tries RS-485 first and falls back to SDI-12. com_TYPE is set before any ping because
    ''' com_WRITE picks its transmit mode from it.
    ''' </summary>
    Public Function com_QSD(ByVal Type As String) As Boolean
        If Type = "AUTO" Then
            com_TYPE = "RS-485"
            If com_AUTOBAUD() Then Return True
            Type = "SDI-12"
        End If
        com_TYPE = Type
        If Type = "SDI-12" Then
            Dim baud As String = com_BAUDRATE
            ' The SDI-12 probe always runs at 9600 8N1, whatever com_BAUDRATE held.
            Com.BaudRate = 9600
            com_BAUDRATE = 9600
            Com.Parity = IO.Ports.Parity.None
            Com.StopBits = IO.Ports.StopBits.One
            If Com_Ping(1) = 0 Then Return True
            ' A failed probe leaves the rate as it was ("AUTO" on a scan) for the next port.
            com_BAUDRATE = baud
            Return False
        Else
            Return com_AUTOBAUD()
        End If
    End Function
    ''' <summary>
    ''' With "AUTO" on RS-485 it tries 9600 and then 115200; otherwise it pings only at the stored
    ''' rate.
    ''' </summary>
    Public Function com_AUTOBAUD() As Boolean
        ' After a successful probe, com_BAUDRATE holds a number rather than "AUTO", so later calls
        ' reuse that rate; a failed one leaves "AUTO", so the next port is probed at both rates.
        If com_BAUDRATE = "AUTO" And com_TYPE = "RS-485" Then
            Com.BaudRate = 9600
            com_BAUDRATE = 9600
            If Com_Ping(1) = 0 Then Return True
            Com.BaudRate = 115200
            com_BAUDRATE = 115200
            If Com_Ping(1) = 0 Then Return True
            com_BAUDRATE = "AUTO"
        Else
            Com.BaudRate = com_BAUDRATE
            If Com_Ping(1) = 0 Then Return True
        End If
        Return False
    End Function
    Public Function com_GET() As Array
        Return System.IO.Ports.SerialPort.GetPortNames()
    End Function
    Public Sub com_CLOSE()
        If Com.IsOpen Then Com.Close()
    End Sub
    ''' <summary>
    ''' Reopens com_PORTNAME at SDI-12 line settings (1200 baud, 7 data bits, even parity);
    ''' SD_com_CLOSE undoes this.
    ''' </summary>
    Public Sub SD_com_OPEN()
        If Com.IsOpen Then Com.Close()
        Com.BaudRate = 1200
        Com.Parity = IO.Ports.Parity.Even
        Com.StopBits = IO.Ports.StopBits.One
        Com.DataBits = 7
        Com.DtrEnable = True
        Com.RtsEnable = False
        Com.PortName = com_PORTNAME
        Com.Open()
    End Sub
    Public Sub SD_com_CLOSE()
        Com.Close()
        Com.BaudRate = 9600
        com_BAUDRATE = 9600
        Com.Parity = IO.Ports.Parity.None
        Com.StopBits = IO.Ports.StopBits.One
        ' With Port "" this reapplies com_PARITY, com_STOPBITS and 8 data bits, then opens the
        ' same port without a ping.
        com_OPEN("", "")
    End Sub
    Public Function com_ISOPEN()
        Return Com.IsOpen
    End Function
    ''' <summary>
    ''' WBUF must hold only the payload, because every call appends two CRC bytes to it. Returns 0
    ''' once a reply of size bytes passes its CRC, else -1. If ask is not "Cancel", a Retry/Cancel
    ''' dialog after each round of retry attempts can start another round.
    ''' </summary>
    Public Function sendreceive_FRAME(ByVal size As Integer, Optional ByVal retry As Integer = com_RETRY, Optional ByVal dly As Integer = com_REPLY, Optional ByVal ask As String = "Cancel") As Integer
        Dim CRC As UShort, i As Integer
        CRC = calc_CRC(WBUF)
        ReDim Preserve WBUF(WBUF.Length + 1)
        WBUF(WBUF.Length - 2) = CRC >> 8
        WBUF(WBUF.Length - 1) = CRC And &HFF
        If UDISERVER.Site_in_Debug Then
            ' Computes (Frame_SEQ + 1) And 255, so 255 wraps to 0.
            UDISERVER.Frame_SEQ = UDISERVER.Frame_SEQ + 1 And &HFF
            UDISERVER.Frame_RCVD = False
        End If
        While (True)
            For i = 1 To retry
                com_TRIES = i
                ' The same framed WBUF, CRC included, is resent on every attempt.
                com_WRITE(WBUF)
                If com_READ(size, dly) = 0 Then Return 0
            Next
            If ask = "Cancel" Then Return -1
            If System.Windows.Forms.MessageBox.Show("Communication", "*** FAILED ***", System.Windows.Forms.MessageBoxButtons.RetryCancel) = DialogResult.Cancel Then Return -1
        End While
        Return -1
    End Function
    Public Sub send_FRAME()
        Dim CRC As UShort
        CRC = calc_CRC(WBUF)
        ReDim Preserve WBUF(WBUF.Length + 1)
        WBUF(WBUF.Length - 2) = CRC >> 8
        WBUF(WBUF.Length - 1) = CRC And &HFF
        com_WRITE(WBUF)
    End Sub
    Public Sub com_WRITE(ByVal bufr As Byte())
        Dim i As Integer
        If UDISERVER.Site_in_Debug Then
            UDISERVER.udp_WRITE(bufr)
        Else
            Config.io_TRACE(IOTRACE.WR1, 0)
            ' Half-duplex link: RTS is raised while sending and stale input is cleared. The code
            ' then waits until its own bytes echo back or bufr.Length * 10000 / baud + 100 ms pass
            ' (10 bits a byte), then drops RTS and discards the echo. For 7 bytes at 9600 that is
            ' about 7.3 + 100, or 107 ms.
            If com_TYPE = "SDI-12" Then
                Com.RtsEnable = True
                Com.ReadExisting()
                Com.Write(bufr, 0, bufr.Length)
                i = bufr.Length * (10000 / com_BAUDRATE) + 100
                While (Com.BytesToRead < bufr.Length And i > 0)
                    Threading.Thread.Sleep(15)
                    i -= 15
                End While
                Com.RtsEnable = False
                Com.ReadExisting()
            Else
                Com.Write(bufr, 0, bufr.Length)
            End If
            Config.io_TRACE(IOTRACE.WR2, 0)
        End If
    End Sub
    ''' <summary>
    ''' Returns 0 for a good reply and -1 on timeout; a reply that fails the check returns its
    ''' nonzero CRC residue.
    ''' </summary>
    Public Function com_READ(ByVal size As Integer, Optional ByVal dly As Integer = com_REPLY) As Integer
        ReDim RBUF(size - 1)
        If UDISERVER.Site_in_Debug Then Return UDISERVER.udp_READ(RBUF)
        ' With dly 300, size 6 at 9600 gives 300 + 6.25, or 306 ms, counted down in 15 ms sleeps.
        dly = dly + size * (10000 / com_BAUDRATE)
        Com.ReadExisting()
        While (Com.BytesToRead < size)
            Threading.Thread.Sleep(15)
            dly -= 15
            If dly < 0 Then Return -1
        End While
        ' Takes exactly size bytes; any extra stay waiting, their count goes into the RDF trace,
        ' and the next ReadExisting clears them.
        Com.Read(RBUF, 0, size)
        dly = calc_CRC(RBUF)
        If dly = 0 Then
            Config.io_TRACE(IOTRACE.RDX, size)
        Else
            Config.io_TRACE(IOTRACE.RDF, Com.BytesToRead)
        End If
        Return dly
    End Function
    Public Sub SD_send_FRAME(Optional ByRef brk As String = "BREAK")
        Dim cnt As Integer, until As Date
        ' Changes SDWBUF in place, so the caller must set it to the bare command before each call.
        SDWBUF = MF.SD_com_ADDR + SDWBUF + "!"
        cnt = SDWBUF.Length
        Com.RtsEnable = True
        If brk = "BREAK" Then
            ' The break comes back as one zero byte (SD_com_TRACE shows it as BREAK), so the echo
            ' count includes it.
            cnt += 1
            Com.BreakState = True
            Threading.Thread.Sleep(25)
            Com.BreakState = False
            Threading.Thread.Sleep(12)
        End If
        Com.Write(SDWBUF, 0, SDWBUF.Length)
        ' Waits for the echo, 10 bits a byte plus 100 ms at most, as com_WRITE does, when no
        ' sensor or adapter echoes.
        until = Date.Now.AddMilliseconds(cnt * (10000 / Com.BaudRate) + 100)
        While Com.BytesToRead < cnt And Date.Now < until
        End While
        Com.RtsEnable = False
    End Sub
    Public Sub SD_com_BREAK_ONLY()
        Com.RtsEnable = True
        Com.BreakState = True
        Threading.Thread.Sleep(25)
        Com.BreakState = False
        Com.RtsEnable = False
    End Sub
    ''' <summary>
    ''' Drains every waiting byte into SDRBUF as text. A zero byte becomes a BREAK line and each "!"
    ''' ends a line, so a command and its reply read one per line; SDRBUF is empty when nothing
    ''' waits.
    ''' </summary>
    Public Sub SD_com_TRACE()
        Dim cnt As Integer, i As Integer, c As Byte
        SDRBUF = ""
        If Com.BytesToRead <> 0 Then
            cnt = Com.BytesToRead
            ReDim RBUF(cnt - 1)
            Com.Read(RBUF, 0, cnt)
            For i = 0 To RBUF.Length - 1
                c = RBUF(i)
                If c = 0 Then
                    SDRBUF = SDRBUF + "BREAK" + vbCrLf
                ElseIf c = 13 Then
                    SDRBUF = SDRBUF + vbCr
                ElseIf c = 10 Then
                    SDRBUF = SDRBUF + vbLf
                ElseIf c = 33 Then
                    SDRBUF = SDRBUF + "!" + vbCrLf
                Else
                    SDRBUF = SDRBUF + Chr(RBUF(i))
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Reads one line up to the port's NewLine, waiting at most dly ms; after a timeout SDRBUF
    ''' stays empty.
    ''' </summary>
    Public Sub SD_com_READ(Optional ByVal dly As Integer = 500)
        Com.ReadTimeout = dly
        SDRBUF = ""
        Try
            SDRBUF = Com.ReadLine()
        Catch ex As TimeoutException
        End Try
        Com.ReadTimeout = 0
    End Sub
    Public Sub SD_com_DELAY(ByVal dly As Integer)
        Threading.Thread.Sleep(dly)
    End Sub
    ''' <summary>
    ''' With s = 1, WBUF holds 3 bytes (address, com_COMTST, 3), the CRC makes 5 bytes sent, and a
    ''' 5-byte reply is expected. It makes one try with no dialog, and 0 means the device answered.
    ''' </summary>
    Public Function Com_Ping(ByVal s As Integer) As Integer
        Dim i As Integer
        ReDim WBUF(s + 1)
        For i = 0 To WBUF.Length - 1
            WBUF(i) = i + 1 And &HFF
        Next
        WBUF(0) = MF.com_ADDR
        WBUF(1) = com_COMTST
        Return sendreceive_FRAME(s + 4, 1, COMIO.com_REPLY, "Cancel")
    End Function
End Module
