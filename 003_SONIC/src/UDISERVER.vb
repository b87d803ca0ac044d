Imports System.Net
Imports System.Net.Sockets

Module UDISERVER
    '=== Server UDP Frame Processing
    ' Server receive UDP Port 3900 from any IP address and node
    ' Incoming UDP are unique for each node at the client end
    ' Server uses the UDP frame arrival asynchronously to detect client ile
    ' Transmit is through the same port with origination socket and port as target socket for receive
    '             For 3 byte+ frames only
    '    4 byte (Sequence#, SiteNum(2), Node#) + payload(up to 1000+ bytes) + 2 byte CRC-16, CCITT
    ' UNLIKE modem that have 2 byte+ frame with sync byte, length and 1 byte CRC brd is part of the local network
    '
    '=== Server Protocol for Debug session.
    ' NEED to have DEBUG mode variable for both sender client or Server.  may already had a flag to use
    '    Receive: SCM 128-Announce, and DEBUG, G(129) FINISH Debug, I(130) interrupt by Client
    '    Could Receive: (140+) User or Group initiated Command 
    '             All incoming commands if not assigned a command would be error. NAK
    '             All incoming from Site not Debug mode would be error. NAK
    '    Transmit: SCM with 128-Pass command, Do you want to Debug with wait time
    '
    '        PASS variable ture if Client is in Debug, False if dis-connected
    '        At SITE - Loops back to RX when LAN if SITE has a Client request, else requeue RTC to TX
    '        At client - Lost the COM port - same as Client Terminate the connection, RTC is broken
    '
    '=== Security/Login Info Use to be embedded in SCM ===
    '         USERNAME, PASSWORD, SITE#, and NODE#, FROM should be in the database
    '         Not the original info converter into SCM in proper radio transmit format.
    '         Now, Server will decode the username & password into SITE and NODE.  No password needed.
    '         "From"  shall be key into the database using SERVER user port address Ex: 99-99
    '         User name is "SVR" - no real password.
    '          system grab the parameter (symkey) from the database identified by user name "svr"
    '
    ' UDP may be a better way to debug remotely due to the slower speed & the need for packet delivery (and user data is always a packet).
    ' TCP force the application to handle and connection protocol to establish data retransmission.  TCP does have built in check summation, packet destination, sequence, order (they all are a stream),
    '   retransmit packet with check sum failure, but the error rate of the internet combined to being at modem data transmission rate probably would not build up a buffer cue.
    '   UDP connect to internet must be able to handle packet retransmit it is best effort at network layer(OSI Layer-3) but it could be implementing 
    '   a transport layer above. (OSI-Layer-4). 
    '   TCP circuit error and retransmit Transport layer has an acknowledge scheme and could take multiples of the RTC (runtime task cycle) for retransmiting the packet.
    '
    '   UDP in vb2010 is complicated with socket must be created and use for both TX and Receive, asynchronously.  No port dialing type aproach
    '   TCP is more inline with the existing clinetDIO ap[proach with server and client, listening.

    ' Communicator constant
    Const Server_Read_Timeout = 5
    Public Frame_IN() As Byte, Frame_OUT() As Byte, Frame_RCVD_SIZE As Integer
    Public Frame_RCVD As Boolean = False, Frame_SENT As Boolean = False, SVR_Running As Boolean = False, SVR_Close As Boolean = False
    Dim senderEndPoint As New IPEndPoint(System.Net.IPAddress.Any, 0)
    ''' <summary>
    ''' ReceiveFrom replaces this with each sender's address, and replies go back to it.
    ''' </summary>
    Public Frame_IN_endpoint As EndPoint = senderEndPoint
    Public Frame_OUT_endpoint As EndPoint, bindPort As Integer
    Public Frame_SEQ As UInt16
    Private tr As System.IO.StreamWriter, trip As Long
    Public Site_in_Debug As Boolean = False
    Const SCM_HDR = 4
    Const SEQ_NUM = 0             ' Byte 0
    Const SITE_NUM = 2
    Const NODE_ADDR = 4
    Const PAYL_FUNC = 5
    Const PAYL_DATA = 6
    ' Byte 0 - 3 are the Sender (header) DLL SCM shall be removed before pay load can be process
    ' Byte 4 is the PAYLOAD one byte (for now will always be 128 for IMF  ) test _msg_func = 129
    ' Byte 5+ are the PAYLOAD data the command and the subsequent data
    ' the last two bytes of the frame are embedded CRC value in this Ethernet packet the CRC is to protect the Payload (should be the SCM CRC

    Const payl_sched = 0     ' Communicator
    Const payl_listen = 2    ' SF_USER
    Public Const COMMUNICATOR_ADDRESS = &H80


    Const CMD_ANNOUNCE = &H80    ' this command must be send FM-Site to SV-Client ONLY when KEYBOARD DEBUG MODE is on
    ' This CMD_DEBUG_FINISHED is the only requirement from client end to terminal session.
    Const CMD_DEBUG_FINISHED = &H81      ' tell client that the DEBUG mode is off status inofrmtino only.  No specific action required.  Notification only.
    Const CMD_SITE_DISCONNECT = &H82     ' Client terminate the Keyboard Debug connection.  must turn OFF Debug Mode and Start TDMA

    Sub SVR_Open_Close()
        If SVR_Running = False Then
            bindPort = MF.PortNum.Value
            MF.SFServerButton.BackColor = Color.LightPink
            MF.SFServerButton.Text = "STOP DEBUG SERVER"
            '
            SVR_Close = False : Dim hostName As String = ""
            ' An empty host name resolves to the local machine. address(0) may not be IPv4.
            Dim host As IPHostEntry = Dns.GetHostEntry(hostName)
            Dim address As IPAddress() = host.AddressList
            MF.ServerLanIP.Text = "LAN: " & address(0).ToString
            MF.ServerWanIP.Text = "WAN: " & PingServer(MF.ServerURL.Text)
            Dim SVRUp As New Threading.ThreadStart(AddressOf SVR_Receiver)
            Dim SVRThread As New Threading.Thread(SVRUp) : SVRThread.IsBackground = True ''so it wont freeze app on closing
            SVRThread.Start()
            '
            While SVR_Running = False And SVRThread.IsAlive : Threading.Thread.Sleep(10) : End While
            If SVR_Running = False Then
                MF.SFServerButton.BackColor = Color.PaleGreen
                MF.SFServerButton.Text = "START DEBUG SERVER"
                MF.LBBot.Text = "SERVER - UDP Port " & bindPort.ToString & " in use"
                Return
            End If
            MF.LBBot.Text = "SERVER - UDP Socket created & bind complete. Port: " & bindPort.ToString

            Frame_RCVD = False : Frame_SENT = False
            MF.SVR_RecTimer.Enabled = True            ' Started the UDP Receiving Protocol RTC
        Else
            If MF.SVR_Trace.Checked Then
                MF.SVR_Trace.Checked = False
            End If
            MF.SFServerButton.BackColor = Color.PaleGreen
            MF.SFServerButton.Text = "START DEBUG SERVER"
            SVR_Close = True
            MF.SVR_RecTimer.Enabled = False           ' stop the UDP Receiving Protocol RTC
            ' The worker clears SVR_Close after it closes the socket, which tells this thread the
            ' stop is complete.
            While SVR_Close : Threading.Thread.Sleep(10) : End While
            MF.LBBot.Text = "SERVER - UDP Socket Closed"
        End If
    End Sub
    '=== Server Implement
    ' Layer IMF_Processing calls: udp__READ and udp_WRITE as needed
    '   udp_READ and udp_WRITE does not initiate the UDP communication
    '   it only has a read/write buffer and call Frame_SEND to send the data
    '   UDP_Receiver: only receives incoming UDP frames and assembles the frame with source info only for now
    ' 
    '   When there is an incoming frame, UDP_RECEIVER() will start processing the frame based on the need of the server
    '       and if needed create the Frame_OUT() as needed
    '       For keyboard DEBUG, we respond to CMD_Announce as indicator of a Site have a client connected, and request to turn DEBUG mode

    Sub UDP_Receiver()
        If Frame_RCVD Then
            ' The frame must be at least 8 bytes, so the 16-bit value at PAYL_DATA read below
            ' exists; AndAlso skips the site and node reads of a shorter one. A frame with a
            ' correct CRC appended high byte first, as Frame_SEND writes it, is expected to give 0
            ' here.
            If Frame_IN.Length > PAYL_DATA + 1 AndAlso calc_CRC(Frame_IN, &HFFFF, 0, 0) = 0 AndAlso byteto16(Frame_IN, SITE_NUM) = MF.SVR_SiteNum.Value AndAlso Frame_IN(NODE_ADDR) = COMMUNICATOR_ADDRESS Then
                Frame_OUT_endpoint = Frame_IN_endpoint
                ' Functions are numbered from 128, so Case 0 is CMD_ANNOUNCE and Case 2 is
                ' CMD_SITE_DISCONNECT. Values below 128 give negatives, and any unlisted function
                ' is dropped with no reply.
                Select Case Frame_IN(PAYL_FUNC) - 128
                    Case 0  ' ANNOUNCE CMD
                        ' The reply echoes the request with byte 8 replaced, so at least 9 bytes
                        ' are needed.
                        If Frame_IN.Length > 8 Then
                            ReDim Frame_OUT(Frame_IN.Length - 1)
                            For i = 0 To Frame_IN.Length - 1
                                Frame_OUT(i) = Frame_IN(i)
                            Next
                            ' The wait time is stored in one byte, so it must stay within 0-255.
                            Frame_OUT(8) = MF.SVR_WaitTime.Value
                            Frame_SEND()
                            Debug_MODE(True, byteto16(Frame_IN, PAYL_DATA))
                            If MF.SVR_AudibleAlert.Checked Then System.Media.SystemSounds.Exclamation.Play()
                        End If

                    Case 2  '' Client Disc from Debug Keyboard Mode.  DEBUG connon be started at client without Announce from the site and if the demand mode.
                        ReDim Frame_OUT(Frame_IN.Length - 1)
                        For i = 0 To Frame_IN.Length - 1
                            Frame_OUT(i) = Frame_IN(i)
                        Next
                        Frame_SEND()
                        Debug_MODE(False, byteto16(Frame_IN, PAYL_DATA))

                End Select

            End If
            Frame_RCVD = False
        End If
    End Sub
    '
    Sub SITE_Disconnect()
        ' This builds a 13 byte frame, with bytes 8-12 left zero. The next schedule value goes at
        ' 6-7, and the local debug state is cleared without waiting for a reply.
        ReDim Frame_OUT(12)
        U16tobyte(Frame_OUT, SEQ_NUM, Frame_SEQ)
        U16tobyte(Frame_OUT, SITE_NUM, CUShort(MF.SVR_SiteNum.Value))
        Frame_OUT(NODE_ADDR) = 128
        Frame_OUT(PAYL_FUNC) = CMD_DEBUG_FINISHED
        U16tobyte(Frame_OUT, PAYL_DATA, CUShort(MF.SVR_NextSched.Value))
        Frame_SEND()
        Debug_MODE(False, CUShort(MF.SVR_NextSched.Value))
    End Sub
    '
    Private Sub SVR_Receiver()
        Dim ipAddress As IPAddress = IPAddress.Any
        Dim ipEndPoint As New IPEndPoint(ipAddress, 3900)
        'BIND PORT  -  Initialize SERVER first
        ipEndPoint.Port = bindPort
        ' Initialize the IP address and Get the port  
        Dim SVR_Socket As New Socket(ipAddress.AddressFamily, SocketType.Dgram, ProtocolType.Udp)
        ' Initialize socket and bind to address and port. A port in use ends the worker without
        ' SVR_Running, which SVR_Open_Close reports.
        Try
            SVR_Socket.Bind(ipEndPoint)
        Catch ex As SocketException
            SVR_Socket.Close()
            Return
        End Try
        SVR_Running = True

        While SVR_Close = False
            Threading.Thread.Sleep(10)
            ' Frame_RCVD hands Frame_IN over to the consumer. This thread fills it only while the
            ' flag is False, and UDP_Receiver or udp_READ clears it. Until then, datagrams wait in
            ' the socket buffer. Checking Available keeps ReceiveFrom from blocking, so the send
            ' and close checks still run.
            If Frame_RCVD = False And SVR_Socket.Available <> 0 Then
                ' Create room for the incoming message
                ReDim Frame_IN(2047)
                ' Wait for incoming message(). A receive error drops that datagram only.
                Try
                    Frame_RCVD_SIZE = SVR_Socket.ReceiveFrom(Frame_IN, Frame_IN_endpoint)
                    ' This trims the array so Length equals the datagram size. Datagrams up to 2048
                    ' bytes fit.
                    ReDim Preserve Frame_IN(Frame_RCVD_SIZE - 1)  '   this is correct to make it 0 to Frame_Rcvd_size -1 (index of the last byte)
                    Frame_RCVD = True
                Catch ex As SocketException
                End Try
            End If
            ' transmit
            If Frame_SENT Then
                ' Frame_SEND only sets Frame_SENT, and the datagram leaves here within about one
                ' 10 ms pass. Frame_OUT must not be rebuilt while Frame_SENT is True.
                SVR_Socket.SendTo(Frame_OUT, Frame_OUT_endpoint)
                Frame_SENT = False
            End If
        End While
        SVR_Socket.Close()
        ' Resetting SVR_Close releases the wait in SVR_Open_Close.
        SVR_Close = False
        SVR_Running = False
    End Sub
    '
    ' write a frame for transmit
    Sub udp_WRITE(ByVal bufr() As Byte)
        ' bufr's last two bytes are not copied. For a 10 byte bufr, bytes 0-7 go to 4-11 and
        ' Frame_OUT is 12 long, 14 after Frame_SEND. The header writes that follow overwrite index
        ' 4, which held bufr(0).
        ReDim Frame_OUT(bufr.Length - 3 + SCM_HDR)
        For i = 0 To bufr.Length - 3
            Frame_OUT(i + SCM_HDR) = bufr(i)
        Next
        Frame_OUT(NODE_ADDR) = MF.SVR_NodeAddr.Value
        Frame_OUT(SEQ_NUM) = Frame_SEQ
        U16tobyte(Frame_OUT, SITE_NUM, CUShort(MF.SVR_SiteNum.Value))
        ' This is traced before Frame_SEND, so the logged size excludes the two CRC bytes.
        udp_READ_trace(Frame_OUT, "SENT")
        Frame_SEND()
    End Sub
    '
    ' read a frame
    Function udp_READ(ByVal bufr() As Byte) As Integer
        ' The 5000 ms budget is spent only while waiting and is not reset after a rejected frame.
        ' Rejected frames therefore share the same total wait. The function returns &HA on timeout
        ' and 0 on success.
        Dim Timer_Count As Integer = 5000
        While True
            While Frame_RCVD = False
                Threading.Thread.Sleep(20)
                Timer_Count -= 20
                If Timer_Count < 0 Then
                    ' Before any datagram has come there is no frame; an empty one is traced.
                    udp_READ_trace(If(Frame_IN, New Byte() {}), "TOUT")
                    Return &HA   ' Just return
                End If
            End While
            ' A longer frame is cut to header plus bufr length so the size test can pass. The CRC
            ' is then checked over the cut frame.
            If Frame_IN.Length - SCM_HDR > bufr.Length Then
                udp_READ_trace(Frame_IN, "DUPL")
                ReDim Preserve Frame_IN(bufr.Length - 1 + SCM_HDR)
            End If
            ' Accepted frames are exactly header plus bufr long, so bufr receives the payload
            ' followed by the two trailing CRC bytes. This mirrors udp_WRITE, which drops bufr's
            ' last two bytes.
            If Frame_IN.Length - SCM_HDR = bufr.Length AndAlso Frame_IN.Length > NODE_ADDR AndAlso calc_CRC(Frame_IN, &HFFFF, 0, 0) = 0 AndAlso byteto16(Frame_IN, SITE_NUM) = MF.SVR_SiteNum.Value _
            AndAlso Frame_IN(SEQ_NUM) = Frame_SEQ AndAlso Frame_IN(NODE_ADDR) = MF.SVR_NodeAddr.Value Then  ' an expected frame - just about ready 
                Exit While
            Else
                udp_READ_trace(Frame_IN, "FAIL")
                Frame_RCVD = False                         ' Drop the frame - keep processing
            End If
        End While
        udp_READ_trace(Frame_IN, "GOOD")
        For i = 0 To bufr.Length - 1
            bufr(i) = Frame_IN(SCM_HDR + i)   ' extract the payload as the Destination of a Port
        Next
        ' Later writes go to whoever sent the accepted frame.
        Frame_OUT_endpoint = Frame_IN_endpoint
        Frame_RCVD = False   ' data is good so release the frame_RCCD event
        Return 0
    End Function
    Sub SVR_Trace_ONOFF()
        If MF.SVR_Trace.Checked = False Then
            tr.WriteLine("Close TRACE - " & Format(DateTime.Now, MF.DateFormat & MF.TimeFormat))
            tr.Close()                    ' make sure to flush to the disk any unsaved data and close the log file
        Else
            ' The log is opened in append mode, so earlier traces are kept.
            tr = My.Computer.FileSystem.OpenTextFileWriter(MF.SFDPath & "\Server_UDP_Trace.TRC", True)  ' Open logger file
            tr.WriteLine("Open TRACE - " & Format(DateTime.Now, MF.DateFormat & MF.TimeFormat))
            tr.WriteLine("Result  ms   CRC Size Seq# Site Node Func")
        End If
    End Sub
    Sub udp_READ_trace(ByRef arr As Array, ByRef s As String)
        If s = "SENT" Then
            ' "SENT" restarts the timer. The padding matches the two 6-wide columns and their
            ' separator that other results get.
            trip = DateTime.Now.Ticks : s = s & "             "
        Else
            ' Ticks are 100 ns, so dividing by 10000 gives ms. For example, 2,500,000 ticks gives
            ' 250. The CRC column shows 0 for an intact frame.
            s &= String.Format("{0,6} {1,6}", Int((DateTime.Now.Ticks - trip) / 10000), calc_CRC(arr, &HFFFF, 0, 0))
        End If
        If MF.SVR_Trace.Checked Then
            ' Function is only logged when index 5 exists.
            If arr.Length > PAYL_FUNC Then
                tr.WriteLine(s & String.Format("{0,4} {1,4} {2,4} {3,4} {4,4}", arr.Length, arr(0), byteto16(arr, SITE_NUM), arr(NODE_ADDR), arr(PAYL_FUNC)))
            Else
                tr.WriteLine(s & String.Format("{0,4}", arr.Length))
            End If
        End If
    End Sub
    '
    ' Send Server Announce
    Sub Debug_MODE(ByVal mode As Boolean, Optional ByVal time As UInt16 = 0)
        Site_in_Debug = mode
        MF.SFPanel.Visible = mode
        ' The logger, configure and diagnostics menus are usable only while a site is in debug
        ' mode.
        MF.LOGGERToolStripMenuItem.Enabled = mode : MF.ConigureSONFLOToolStripMenuItem.Enabled = mode : MF.DIAGNOSITICSToolStripMenuItem.Enabled = mode
        If mode Then    '  send site announce accepted
            MF.SVR_Disconnect.Text = "Disconnect SITE"
            MF.SVR_Disconnect.BackColor = Color.LightPink
            MF.test_MODE()
        Else
            MF.SVR_Disconnect.Text = "Waiting SITE Connection"
            MF.SVR_Disconnect.BackColor = Color.PaleGreen
            ' The status refresh that the site's arrival turned on (test_MODE) ends with it.
            MF.SFRefreshTimer.Enabled = False : MF.SFButton.BackColor = Color.LightGreen
        End If
        Dim time_now As Integer = toEpoch(DateTime.Now, "now")
        ' A time of 0 leaves the previous schedule text in place.
        If time Then
            ' time is multiplied by 60 before it is added to the epoch value. For example, 15 adds
            ' 900.
            MF.SVR_NextSchedTime.Text = "Next Schedule:" & vbCrLf & Format(fromEpoch(time_now + (time * 60)), MF.DateFormat & MF.TimeFormat)
        End If
    End Sub
    '
    'append CRC to OUT frame and enable the UDP
    Private Sub Frame_SEND()
        Dim padd As UInt16 = calc_CRC(Frame_OUT, &HFFFF, 0, 0)
        ReDim Preserve Frame_OUT(Frame_OUT.Length + 1)
        ' The CRC is appended high byte first, the order the receive checks expect.
        Frame_OUT(Frame_OUT.Length - 2) = padd >> 8
        Frame_OUT(Frame_OUT.Length - 1) = padd And &HFF
        Frame_SENT = True
    End Sub
    '
    ' Ping server
    Private Function PingServer(ByRef s As String) As String
        Dim pingSender As New System.Net.NetworkInformation.Ping()
        Dim data As String = "XXXXXXXXXXXXXXXXXXXXXX"
        Dim buffer As Byte() = System.Text.Encoding.ASCII.GetBytes(data)
        Dim timeout As Integer = 120
        ' default PAyland size is 32 byte + 20 byte Windows IP Hdr , Timeout after 120 ms and No fragmentation
        Dim reply As System.Net.NetworkInformation.PingReply
        Try
            reply = pingSender.Send(s, timeout, buffer)
        Catch ex As Exception
            ' An empty or unresolvable Server URL is shown as unknown; the server still starts.
            Return "Unknown"
        End Try
        ' Only the reply status and the replying address are used. The payload content is filler.
        If reply.Status = Net.NetworkInformation.IPStatus.Success Then
            Return reply.Address.ToString
        Else
            Return "Unknown"
        End If
    End Function
End Module
