''' <summary>
''' Implements the serial protocol layer the application uses to talk to a QSD unit: command codes,
''' byte offsets into its status reply, little-endian byte converters, and the operations that build
''' a request in the shared WBUF, exchange it through sendreceive_FRAME or send_FRAME, and read the
''' answer from RBUF. get_INFO fetches the status block that GetStatus, file_UNLOAD and file_SCHEME
''' then decode at the fixed offsets declared below. Channel description strings, read from the
''' device or built from an XML file, are parsed by load_channel_DESCR into shared parallel arrays
''' that par_FORM formats. Firmware and scheme images go down in 512-byte chunks through send_FIRM,
''' which keeps a running start address, byte count and CRC in PBUF for the closing program command.
''' Each operation reads the reply from RBUF before it makes its next exchange, and in server mode
''' the scheme and text firmware frames are written to files instead of being sent.
''' </summary>
Module SUBR
    ''' <summary>
    ''' Command codes placed in byte 1 of every request frame, after the device address from
    ''' MF.com_ADDR in byte 0; each routine below sets both before it calls sendreceive_FRAME.
    ''' </summary>
    Public Const com_COMTST As Integer = 1
    Public Const com_GETMEM As Integer = 2
    Public Const com_PUTMEM As Integer = 3
    Public Const com_LOADFM As Integer = 4
    Public Const com_PROGFM As Integer = 5
    Public Const com_LOADLG As Integer = 6
    Public Const com_PROGLG As Integer = 7
    Public Const com_REFINF As Integer = 8
    Public Const com_GETINF As Integer = 9
    Public Const com_ULOADLG As Integer = 10
    Public Const com_TRACE As Integer = 11
    Public Const com_SLEEP As Integer = 12
    Public Const com_WAKEUP As Integer = 13
    Public Const com_DSOSAMPL As Integer = 14
    Public Const com_DSOGET As Integer = 15
    Public Const com_RDCDT As Integer = 16
    Public Const com_WRCDT As Integer = 17
    Public Const com_CRCHECK As Integer = 18
    ''' <summary>
    ''' com_CRCFIRM also serves in file_PROM as the lowest device version (19) that accepts .seb
    ''' firmware.
    ''' </summary>
    Public Const com_CRCFIRM As Integer = 19
    Public Const com_EFLASH As Integer = 20
    Public Const com_INITLG As Integer = 21
    Public Const com_GBLK0 As Integer = 22
    Public Const com_PBLK0 As Integer = 23
    Public Const com_PROGSEB As Integer = 24
    Public Const com_LEVELADJ As Integer = 25
    Public Const com_SETCLK As Integer = 26

    'SYSTEM STATE REGISTER OFFSETS 
    Public Const C_SYSTEM As Integer = 12  '0c 0A 00
    '3 bytes value in Coordinated Universal Time (UTC)
    Public Const C_SCLK As Integer = 0 '00 00 00

    '2 Bytes Counter incrementing every measurement
    Public Const C_TACT As Integer = 4 '00 00
    '2 Bytes Counter incrementing every data transmission
    Public Const C_TSWP As Integer = 6 '00 00
    '2 Bytes percentage spent in sleep cycle with CPU IDLE
    Public Const C_TIDL As Integer = 8 '62 48
    '2 Bytes percentage spent running tasks
    Public Const C_TCPU As Integer = 10 '9e 68
    '2 Bytes average current
    Public Const C_P12I As Integer = 12 '00 00
    'Error Registers
    Public Const C_SERR As Integer = 14 '00 00 00 00
    'SY-ERROR Register Bit Assignments 
    Public Const SY_Ewdt As Double = &H1       '4 bytes Any SYSTEM ERROR
    ''' <summary>
    ''' Masks for the first error byte at C_SYSTEM + C_SERR (reply offset 26); GetStatus tests the
    ''' same bit values there with literals to build the SYS-WDT, Low-Battery, OWB, LOG-Stopped, I2C
    ''' and Interrupt texts.
    ''' </summary>
    Public Const SY_Elpwr As Double = &H4       'Last reset due to Low voltage
    Public Const SY_Eowb As Double = &H8       'Last reset due to OWB fault
    Public Const SY_Elstp As Double = &H10       'Last reset due to LOGGER Failure
    Public Const SY_Ei2c As Double = &H20
    Public Const SY_Eiint As Double = &H40       'Non Masked Interrupt Called
    ''' <summary>
    ''' From here to SY_Er485 the masks belong to the next byte, C_SERR + 1, which GetStatus shows
    ''' in hex as TASK-RST and names COMMS, LOGGER, DOPPLER and MODBUS for these four bits.
    ''' </summary>
    Public Const SY_Elcom As Double = &H4        '4 bytes Any LOGGER ERROR
    Public Const SY_Escan As Double = &H10
    Public Const SY_Edopl As Double = &H20
    Public Const SY_Er485 As Double = &H80
    ''' <summary>
    ''' These offsets are not read by name in this module; GetStatus uses the summed literals, so
    ''' C_SYSTEM + C_PCBR gives reply byte 32 (dev_PCB) and C_SYSTEM + C_FIRM gives byte 33 (dev_FRM
    ''' and the firmware banner bits).
    ''' </summary>
    Public Const C_FLSH As Integer = 16 '7f ff
    Public Const C_RSTV As Integer = 18 '00 45 43 40
    Public Const C_PCBR As Integer = 20 '00 00 19 19
    Public Const C_FIRM As Integer = 21 '00 00 00 00

    'FIRMWARE REGISTER BITMASK 
    Public Const SY_Edbug As Double = &H1      ' Debug FW Flag
    ''' <summary>
    ''' Bits of the firmware byte at reply offset 33; GetStatus checks them in the order debug,
    ''' factory, test, so only the first one set picks the banner.
    ''' </summary>
    Public Const SY_Efact As Double = &H2      'QC FW Flag
    Public Const SY_Etest As Double = &H4      'Test FW Flag

    'CURRENT STATE REGISTER OFFSETS
    Public Const C_CDT As Integer = 34     ' character(???) as fixed for V2.06++ 
    'character(1) SIZE OF CURRENT STATE BUFFER
    Public Const C_CD_SIZ As Integer = 0
    'byte(1) Revision of the CURRENT STATE structure
    Public Const C_CD_CADD As Integer = 1
    'byte(2) UNIT SERIAL NUMBER
    Public Const C_CD_SER As Integer = 2
    'byte(1) DEVICE TYPE 2- Pinpoint transducer ,3 - CPU platform
    Public Const C_CD_TYP As Integer = 4
    'byte(1) INSTRUMENTS OPTIONS (0x40)(0x20)[MDOP][Baro][quadplex][CT][OBW][Currents]	
    Public Const C_CD_OPT As Integer = 5
    'byte(1) CONTROL BOARD REVISION
    Public Const C_CD_REV As Integer = 6
    'byte(1) FIRMWARE VERSION
    Public Const C_CD_VER As Integer = 7
    'byte(2) FIRMWARE VARIANT
    Public Const C_CD_DSC As Integer = 8
    'byte(1) foreign Modules option 5-6(Bit1= flowgrid , 2=radio) [buoy][rainwise][ezplug][flowgrid/Radio][linux			]	
    Public Const C_CD_XFLG As Integer = 10
    ''' <summary>
    ''' Masks for the flag byte at reply offset 44 (read whole as dev_FLG); GetStatus treats &amp;H2
    ''' as logger running and, on type 93 units, &amp;H4 as WiFi rather than GSM.
    ''' </summary>
    Public Const CDT_Flgen As Double = &H1
    Public Const CDT_Flgon As Double = &H2
    Public Const CDT_Frlog As Double = &H4
    Public Const CDT_Flgsm As Double = &H4
    'byte(1) UNUSED  
    Public Const C_CD_HFLG As Integer = 12
    'Instrument Serial # Old V < 2.06
    Public Const C_CD_NSER As Integer = 14    'byte(4) UNIT SERIAL NUMBER
    Public Const C_CD_SITE As Integer = 14    'byte(2) SERVER SITE DEFINITION
    'End of State description


    Public Const C_CHANS As Integer = 102  '80 02   ' Current Channel values
    ''' <summary>
    ''' Offsets within the channel block that begins at reply byte C_CHANS (102); GetStatus adds
    ''' them to C_CHANS when it builds channel descriptions, so battery sits at 104 and conductivity
    ''' (UC) at 114, and the unit comments match the gains it applies.
    ''' </summary>
    Public Const C_CH_TEMP As Integer = 0  'sint16(0.1C)
    Public Const C_CH_BATT As Integer = 2  'sint16(0.01V)
    Public Const C_CH_DEPTH As Integer = 4  'sint16(mm)
    Public Const C_CH_VELOC As Integer = 6  'sint16(mm/s)
    Public Const C_CH_RSSI As Integer = 8  'sint16(%)
    Public Const C_CH_SPRD As Integer = 10  'uint16(0.1V)
    Public Const C_CH_ECUC As Integer = 12  'uint32(uS/cm)
    Public Const C_CH_ECTC As Integer = 16  'uint32(uS/cm)
    Public Const C_CH_XAXI As Integer = 20 'sint16(deg)
    Public Const C_CH_YAXI As Integer = 22 'sint16(deg)
    Public Const C_CH_PDEP As Integer = 24 'sint16(mm)
    Public Const C_CH_BARO As Integer = 26 'sint16(mm)
    ''' <summary>
    ''' C_CH_VELP (28) is also used by file_SCHEME as a plain byte index: the PROGLG frame carries a
    ''' 32-bit local epoch time at bytes 28 to 31.
    ''' </summary>
    Public Const C_CH_VELP As Integer = 28 'uint8(0.1m/s)
    Public Const C_CH_RSSP As Integer = 30 'sint16(%)


    'LOGGER STATE REGISTER
    Public Const C_LOGGER As Integer = 52 '00

    ' FTU & LOGCHANNEL zone
    Public Const C_TOFL As Integer = 0  '01 00 00 00
    ''' <summary>
    ''' Offsets within the logger region at C_LOGGER (52): the first log time is at 52 and the count
    ''' of logged bytes at 56, which GetStatus and file_UNLOAD read as GRAPH.CBUF and t_cbuf.
    ''' </summary>
    Public Const C_CBUF As Integer = 4  '00 00 00 00
    'T.O.F.L Offset to Last log Sequence # 
    'abytes  Offset to past records


    'LOG OPERATION STATE
    ' Replaces FLOWGRID REGISTERS
    Public Const C_SCHEME As Integer = 60 '00 0A 00

    ''' <summary>
    ''' Offsets within the scheme region that starts at C_SCHEME (60): scan rate at 60, log interval
    ''' at 62, record size at 64 and buffer size at 66, the last read as a 16-bit kilobyte count and
    ''' multiplied by 1024 in file_UNLOAD. An all-ones word at C_SCHEME means no scheme is loaded.
    ''' </summary>
    Public Const C_SCAN As Integer = 0 '0A 00
    Public Const C_LINT As Integer = 2 '3C 00
    Public Const C_LSIZ As Integer = 4 '5A 00
    Public Const C_BUFK As Integer = 6 '00 3C 00 00

    'bytes name for flowmeter
    Public Const C_SNAM As Integer = 8  '57 45 49 52 00 00 00
    ''' <summary>
    ''' The 32-bit value at C_SCAD is the base to which the 16-bit sizes at C_SCSZ, C_FTSZ and
    ''' C_LGSZ are added: the FTU description starts at C_SCAD + C_SCSZ and the LOG description
    ''' right after it, which is how GetStatus and file_UNLOAD find both.
    ''' </summary>
    Public Const C_SCAD As Integer = 16 '00 00 00 00
    Public Const C_SCSZ As Integer = 20 '00 02
    Public Const C_FTSZ As Integer = 22 '00 03
    Public Const C_LGSZ As Integer = 24 '00 0A
    Public Const C_PCTM As Integer = 26 '00 00 00 00
    ''' <summary>
    ''' U_TCOR names the same offset as C_PCTM; in the 128-byte header of an unload file,
    ''' file_UNLOAD stores the time correction in these four bytes.
    ''' </summary>
    Public Const U_TCOR As Integer = 26 '00 00 00 00
    Public Const C_SCRC As Integer = 30 '00 00 00 00
    ''' <summary>
    ''' In the unload file header U_TOFL keeps the first log time; GetStatus also writes its
    ''' computed last-log time or lost-log count into RBUF at C_SCHEME + U_TOFL so a description row
    ''' can display it.
    ''' </summary>
    Public Const U_TOFL As Integer = 32 '00 00 00 00
    ''' <summary>
    ''' At this offset the unload file header holds how many logged bytes have been copied so far;
    ''' file_UNLOAD resumes from there and rewrites it with the device total when done.
    ''' </summary>
    Public Const C_PBUF As Integer = 36 '00 00 00 00
    Public Const U_UBUF As Integer = 36 '00 00 00 00
    ''' <summary>
    ''' Read by GetStatus at reply byte 100 as LastLog, the 16-bit base address for the FTU values
    ''' it fetches from device memory.
    ''' </summary>
    Public Const C_BK0A As Integer = 40 '00 00 00 00
    Public Const U_FSEG As Integer = 42 '00 00 00 00
    Public Const C_CALN As Integer = 46 '09 2E

    'NOT HANDLE YET current data
    'journal  pinpoint NAD83 x/y/depth
    'rain     bar_press  Humi bar_temp
    'rain     pond wet_acc  dry_acc

    Public Const U_SREV As Integer = 54 '00 00 00 00  flow/rain
    Public Const C_SYID As Integer = 0 '01 00   app_id  app_subid  dataf_id  dataf_subid  unused  ID_test 

    ''' <summary>
    ''' Three 16-bit entries per firmware segment, in the order start address, payload byte count
    ''' and running CRC; send_FIRM fills the last three entries and appends three more when a
    ''' segment ends. file_PROM sends the whole array in the PROGFM frame and file_SCHEME sends the
    ''' CRC entry; callers ReDim PBUF(2) first so the entries start at zero.
    ''' </summary>
    Public PBUF() As UInt16 'page buffer pointer address offset
    ''' <summary>
    ''' Status texts built by GetStatus and copied to the form by DisplayStatus: SFLabel and SFData
    ''' are matching line-by-line columns, SFButt is the address button caption and SFError a
    ''' space-separated list of faults.
    ''' </summary>
    Dim SFLabel, SFData, SFButt, SFError As String
    ''' <summary>
    ''' Last log table text shown in MF.LOGS; it is rebuilt only when the logged byte count changes
    ''' and cleared when the buffer is empty.
    ''' </summary>
    Dim TB1 As String

    ''' <summary>
    ''' Reads a(i) as a two's-complement signed byte: 254 (&amp;HFE) gives -((254 Xor 255) + 1) =
    ''' -2, while values up to 127 pass unchanged.
    ''' </summary>
    Public Function byteto8S(ByVal a As System.Array, ByVal i As Integer) As SByte
        If (a(i) > 127) Then byteto8S = -((a(i) Xor &HFF) + 1) Else byteto8S = a(i)
    End Function

    ''' <summary>
    ''' Little-endian unsigned 16-bit read of a(i) and a(i + 1); bytes &amp;H34, &amp;H12 give
    ''' &amp;H1234. There is no bounds check, so i + 1 must lie inside a.
    ''' </summary>
    Public Function byteto16(ByVal a As System.Array, ByVal i As Integer) As UInt16
        byteto16 = a(i) + (a(i + 1) * &H100)
    End Function

    ''' <summary>
    ''' Signed 16-bit read: the unsigned sum is formed in an Integer, then values above 32767 fold
    ''' to negatives, so &amp;HFE, &amp;HFF gives 65534 and then -((65534 Xor 65535) + 1) = -2.
    ''' </summary>
    Public Function byteto16S(ByVal a As System.Array, ByVal i As Integer) As Int16
        Dim tst As Integer
        tst = a(i) + (a(i + 1) * &H100)
        If tst > 32767 Then tst = -((tst Xor &HFFFF) + 1)
        byteto16S = tst
    End Function

    ''' <summary>
    ''' Unsigned 32-bit little-endian read of the four bytes from i, least significant first;
    ''' &amp;H78, &amp;H56, &amp;H34, &amp;H12 gives &amp;H12345678.
    ''' </summary>
    Public Function byteto32(ByVal a As System.Array, ByVal i As Integer) As UInt32
        byteto32 = a(i) + (a(i + 1) * &H100) + (a(i + 2) * &H10000) + (a(i + 3) * &H1000000)
    End Function

    ''' <summary>
    ''' The sum is formed in a Long so it cannot overflow before folding: four &amp;HFF bytes give
    ''' 4294967295, which becomes -1.
    ''' </summary>
    Public Function byteto32S(ByVal a As System.Array, ByVal i As Integer) As Int32
        Dim tst As Long
        tst = a(i) + (a(i + 1) * &H100) + (a(i + 2) * &H10000) + (a(i + 3) * &H1000000)
        If tst > 2147483647 Then tst = (-((tst Xor &HFFFFFFFFL) + 1))
        byteto32S = tst
    End Function

    ''' <summary>
    ''' Writes the low 32 bits of v into a(i) to a(i + 3), least significant byte first, the inverse
    ''' of byteto32; higher bits are dropped, so &amp;H12345678 is stored as &amp;H78, &amp;H56,
    ''' &amp;H34, &amp;H12.
    ''' </summary>
    Public Sub U32tobyte(ByVal a As System.Array, ByVal i As Integer, ByVal v As UInt64)
        a(i) = v And &HFF
        a(i + 1) = (v >> 8) And &HFF
        a(i + 2) = (v >> 16) And &HFF
        a(i + 3) = (v >> 24) And &HFF
    End Sub
    ''' <summary>
    ''' Stores v little-endian in two bytes, the inverse of byteto16; every frame field built in
    ''' this module (addresses, counts, sequence numbers) uses this order.
    ''' </summary>
    Public Sub U16tobyte(ByVal a As System.Array, ByVal i As Integer, ByVal v As UInt16)
        a(i) = v And &HFF
        a(i + 1) = (v >> 8)
    End Sub

    ''' <summary>
    ''' Decodes v bytes from a(i) as UTF-7 text and cuts at the first null, so an 8-byte name field
    ''' holding ABC and five nulls yields ABC; a field with no null keeps all v characters.
    ''' </summary>
    Public Function bytetostring(ByVal a As System.Array, ByVal i As Integer, ByVal v As UInt16) As String
        Dim MyS As String = ""
        Dim MyU As System.Text.Encoding = System.Text.Encoding.UTF7
        MyS = MyU.GetString(a, i, v)
        If InStr(MyS, vbNullChar) <> 0 Then
            ' InStr is 1-based, so a null found at position 4 keeps the 3 characters before it.
            bytetostring = MyS.Substring(0, InStr(MyS, vbNullChar) - 1)
        Else
            bytetostring = MyS
        End If
    End Function


    ''' <summary>
    ''' Writes a signed 16-bit value low byte then high byte, matching byteto16S; -2 is stored as
    ''' &amp;HFE, &amp;HFF.
    ''' </summary>
    Public Sub S16tobyte(ByVal a As System.Array, ByVal i As Integer, ByVal v As Int16)
        a(i) = v And &HFF
        a(i + 1) = (v And &HFF00) >> 8
    End Sub
    ''' <summary>
    ''' Stores the low 8 bits of v, so -2 becomes &amp;HFE, the inverse of byteto8S.
    ''' </summary>
    Public Sub S8tobyte(ByVal a As System.Array, ByVal i As Integer, ByVal v As SByte)
        a(i) = v And &HFF
    End Sub

    ''' <summary>
    ''' Returns whole seconds from the Unix epoch to the current time, taken as UTC when utc is
    ''' "UTC" and as local clock time for any other value; callers here pass "LOCAL" when stamping
    ''' the device clock and headers.
    ''' </summary>
    Public Function toEpoch(ByVal dDate As Date, Optional ByVal utc As String = "UTC") As UInt32
        If (utc = "UTC") Then
            toEpoch = DateDiff("s", "1/1/1970 00:00:00", Date.UtcNow)
        Else
            toEpoch = DateDiff("s", "1/1/1970 00:00:00", Date.Now)
        End If

    End Function
    ''' <summary>
    ''' Inverse of toEpoch: adds the seconds to the epoch date, so 86400 gives one day after it;
    ''' callers add GRAPH.TCOR first when a time correction applies.
    ''' </summary>
    Public Function fromEpoch(ByVal epoch As UInt32) As Date
        fromEpoch = (DateAdd("s", epoch, "1/1/1970 00:00:00"))
    End Function

    ''' <summary>
    ''' Opens the shared MF.OpenFileDialog1 with title t, filter f and start folder d, and returns
    ''' the chosen path (also shown in MF.LBTop) or an empty string on cancel; Reset first clears
    ''' settings left by a previous use of the same dialog.
    ''' </summary>
    Public Function file_FIND(ByVal t As String, ByVal f As String, ByRef d As String) As String
        MF.OpenFileDialog1.Reset()
        MF.OpenFileDialog1.Title = t
        MF.OpenFileDialog1.Filter = f
        MF.OpenFileDialog1.InitialDirectory = d

        If MF.OpenFileDialog1.ShowDialog() = DialogResult.OK Then
            f = MF.OpenFileDialog1.FileName
            MF.LBTop.Text = "Using - " + f
            Return f
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Sends a 12-byte GETINF request with fixed argument bytes and a reply length of C_CDT * 4 =
    ''' 136; returns the exchange result, which callers treat as failure when nonzero, and leaves
    ''' the status block in RBUF for the fixed offsets used throughout this module.
    ''' </summary>
    Public Function get_INFO(Optional ByVal retry As Integer = 3, Optional ByVal dly As Integer = 300) As Integer
        ReDim WBUF(11)
        WBUF(0) = MF.com_ADDR
        WBUF(1) = com_GETINF
        WBUF(2) = 0
        WBUF(3) = &H16
        WBUF(4) = 1
        WBUF(5) = &H12
        WBUF(6) = 3
        WBUF(7) = &H8
        WBUF(8) = 4
        WBUF(9) = &H2A
        WBUF(10) = 2
        WBUF(11) = &H20

        get_INFO = sendreceive_FRAME(C_CDT * 4, retry, dly, "Cancel")

    End Function

    ''' <summary>
    ''' chn selects byte 2: "LGR" gives 5, "BK0" gives 7, and anything else gives 2.
    ''' </summary>
    ''' <summary>
    ''' Takes a DSO window: DSOSAMPL with the setup bytes (channel 1, channel 2 or 255, rate index,
    ''' samples code, analog gain, digital gain, HP filter index, sample words, PWD range, gate,
    ''' burst and piezos) starts it, then DSOGET fetches n I/Q samples, 512 bytes a frame, each I
    ''' and Q one (ssiz = 1) or two (ssiz = 2) 16-bit words. Returns False when an exchange fails.
    ''' </summary>
    Public Function get_DSO(ByVal setup() As Byte, ByVal n As Integer, ByVal ssiz As Integer, ByRef I() As Double, ByRef Q() As Double) As Boolean
        Dim k, s, blk As Integer
        ' The frame is the setup bytes preceded by address and command, so its top index is
        ' setup.Length + 1.
        ReDim WBUF(setup.Length + 1)
        WBUF(0) = MF.com_ADDR
        WBUF(1) = com_DSOSAMPL
        setup.CopyTo(WBUF, 2)
        ' The start command gets a delay argument of 1000 rather than the 300 used for each fetch,
        ' and a failure ends the capture before the arrays are sized.
        If sendreceive_FRAME(4, 3, 1000, "Cancel") <> 0 Then Return False
        ReDim I(n - 1)
        ReDim Q(n - 1)
        ' Samples per frame so the data fits 512 bytes: each I/Q pair is 4 * ssiz bytes, giving
        ' 128 pairs when ssiz is 1 and 64 when it is 2. Every frame fills blk entries, so n is
        ' expected to be a multiple of blk.
        blk = 512 \ (4 * ssiz)
        For s = 0 To n - 1 Step blk
            ReDim WBUF(5)
            WBUF(0) = MF.com_ADDR
            WBUF(1) = com_DSOGET
            ' Start sample s and count blk go as little-endian words at bytes 2 and 4.
            U16tobyte(WBUF, 2, s)
            U16tobyte(WBUF, 4, blk)
            ' The reply length is 4 plus the 512 data bytes; the data starts at RBUF(2).
            If sendreceive_FRAME(4 + blk * 4 * ssiz, 3, 300, "Cancel") <> 0 Then Return False
            For k = 0 To blk - 1
                If ssiz = 1 Then
                    I(s + k) = byteto16S(RBUF, 2 + k * 4)
                    Q(s + k) = byteto16S(RBUF, 4 + k * 4)
                Else
                    I(s + k) = byteto32S(RBUF, 2 + k * 8)
                    Q(s + k) = byteto32S(RBUF, 6 + k * 8)
                End If
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' Sends a four-byte GETINF request with the block code in byte 2 and siz in byte 3, passes siz
    ''' + 6 as the reply length, and returns the exchange code, zero on success; the data is left in
    ''' RBUF.
    ''' </summary>
    Public Function get_CHANS(Optional ByRef siz As Integer = 10, Optional ByRef chn As String = "LGR") As Integer
        ReDim WBUF(3)
        WBUF(0) = MF.com_ADDR
        WBUF(1) = com_GETINF
        WBUF(3) = siz
        Select Case chn
            Case "LGR"
                WBUF(2) = 5
            Case "BK0"
                WBUF(2) = 7
            Case Else
                WBUF(2) = 2
        End Select
        get_CHANS = sendreceive_FRAME(4 + siz + 2, 3, 300, "Cancel")

    End Function

    ''' <summary>
    ''' Loads a scheme image (.ldr): the file from offset 256 on, followed by optional FTU and LOG
    ''' channel lists from a same-named .xml, is streamed with LOADLG in 512-byte chunks, then one
    ''' PROGLG frame carries header fields, the part sizes, the CRC from PBUF and the PC time.
    ''' Returns True on success; in server mode nothing is sent and the image, with the PROGLG state
    ''' in its first 64 bytes, is saved as .prg.
    ''' </summary>
    Public Function file_SCHEME(Optional ByVal MyFile As String = "") As Boolean
        Dim i As Integer
        Dim NbRead As UInt16
        Dim NbToRead As Integer
        Dim adr As UInt16
        Dim FtuSize As Integer
        Dim LogSize As Integer
        Dim cBuffer As Byte()
        Dim SizeToWrite As Integer
        Dim wBuffer As Byte()
        Dim BinFile As String

        ' With no argument the user picks a file; a given path that does not exist is reported and
        ' rejected.
        If MyFile = "" Then
            MyFile = file_FIND("Select a QSD Program File", "Scheme Files|*.ldr", MF.SFPPath)
            If MyFile = "" Then Return False
        ElseIf (Not IO.File.Exists(MyFile)) Then
            MessageBox.Show(MyFile, "Scheme - Not Found")
            Return False
        End If

        If MF.SonsvrMode = False Then
            If MessageBox.Show(MyFile, "All LOG DATA in QSD will be lost", MessageBoxButtons.OKCancel) <> System.Windows.Forms.DialogResult.OK Then Return False
        End If
        'load file 
        wBuffer = IO.File.ReadAllBytes(MyFile)
        ' The four bytes at 256 to 259 are replaced before sending; they are the first bytes of
        ' the streamed part, so the file must be at least 260 bytes long.
        wBuffer(256) = &H46
        wBuffer(257) = &H0
        wBuffer(258) = &H0
        wBuffer(259) = &H0
        ' SizeToWrite stays the length of the file alone; the appended parts are placed after it
        ' using FtuSize and LogSize.
        SizeToWrite = wBuffer.Length
        'append extra FTU XML file if it exist
        cBuffer = read_XML(MyFile, "FTU")
        If Not (cBuffer Is Nothing) Then
            FtuSize = cBuffer.Length
            ReDim Preserve wBuffer((SizeToWrite + FtuSize) - 1)
            cBuffer.CopyTo(wBuffer, SizeToWrite)
        End If
        'append extra LOG XML file if it exist
        cBuffer = read_XML(MyFile, "LOG")
        If Not (cBuffer Is Nothing) Then
            LogSize = cBuffer.Length
            ReDim Preserve wBuffer((SizeToWrite + FtuSize + LogSize) - 1)
            cBuffer.CopyTo(wBuffer, SizeToWrite + FtuSize)
        End If


        ' Only bytes from offset 256 on are streamed; the first 256 bytes supply header fields for
        ' the PROGLG frame.
        NbToRead = wBuffer.Length - 256
        ' One PBUF segment: every send_FIRM call here passes multi = True, so all chunks add to
        ' the same three entries, ending with start 0, total bytes and the chained CRC.
        ReDim PBUF(2)

        adr = 0
        While NbToRead
            ' Chunks are 512 bytes with a shorter last one: 1044 bytes go as 512, 512 and 20, with
            ' adr 0, 512 and 1024 as the load offsets.
            If NbToRead < 512 Then NbRead = NbToRead Else NbRead = 512
            ' Four header bytes precede the payload; send_FIRM writes address, command and adr
            ' into them.
            ReDim WBUF(NbRead + 3)
            For i = 1 To NbRead
                WBUF(i + 3) = wBuffer(i - 1 + 256 + adr)
            Next
            send_FIRM(adr, NbRead + 4, True, com_LOADLG)
            adr += NbRead
            NbToRead -= NbRead
            MF.ProgressBar1.Value = CInt(adr / (wBuffer.Length - 256) * 100)
        End While


        ' PROGLG frame of address, command and 64 state bytes, all preset to &HFF so fields not
        ' filled below reach the device as all ones.
        ReDim WBUF(16 * 4 + 1)
        For NbRead = 0 To WBUF.Length - 1
            WBUF(NbRead) = &HFF
        Next

        WBUF(0) = MF.com_ADDR
        WBUF(1) = com_PROGLG
        'just copy part of state 
        WBUF(2) = wBuffer(78)
        WBUF(3) = wBuffer(79)
        WBUF(4) = wBuffer(C_SCHEME)
        WBUF(5) = wBuffer(C_SCHEME + 1)
        WBUF(6) = wBuffer(C_SCHEME + 4)
        WBUF(7) = wBuffer(C_SCHEME + 5)

        ' The 8-byte scheme name at image offset 80 goes to frame bytes 10 to 17; the same name
        ' later builds the unload file name.
        For NbRead = 0 To 7
            WBUF(4 * 2 + 2 + NbRead) = wBuffer(80 + NbRead)
        Next

        ' Part sizes as 16-bit words: FTU at 24, LOG at 26 and the streamed image (file length
        ' minus 256) at 22; a 1300-byte file puts 1044 there.
        U16tobyte(WBUF, 24, FtuSize)
        U16tobyte(WBUF, 26, LogSize)
        U16tobyte(WBUF, 22, SizeToWrite - 256)

        ' The running CRC of everything streamed, taken from the single PBUF segment.
        U16tobyte(WBUF, 32, PBUF(2))

        'add Current date to those channels
        U32tobyte(WBUF, C_CH_VELP, toEpoch(Date.Now, "LOCAL"))
        WBUF(48) = Second(Date.Now)
        WBUF(49) = Minute(Date.Now)
        WBUF(50) = Hour(Date.Now)
        WBUF(51) = Weekday(Date.Now) - 1
        WBUF(C_LOGGER) = DateAndTime.Day(Date.Now)
        WBUF(C_LOGGER + 1) = Month(Date.Now)
        U16tobyte(WBUF, U_SREV, Year(Date.Now))

        If MF.SonsvrMode = False Then
            ' A zero result counts as success; the device log restarts, so an existing unload file
            ' for this scheme and serial is renamed with a yyMMdd_HHmm suffix to keep old records
            ' out of the next unload.
            If sendreceive_FRAME(4, 3, 400, "Cancel") = 0 Then
                MF.LBBot.Text = "SCHEME - Loaded"
                ' Clearing dev_SCH makes the next GetStatus re-read the channel descriptions for
                ' the new scheme.
                MF.dev_SCH = ""
                If MF.StarlogV4Mode = False Then
                    BinFile = MF.SFDPath & "\" & scheme_FILENAME(bytetostring(wBuffer, 80, 8)) & "_" & Format(MF.dev_SNUM, "00000") & ".sfd"
                    If (System.IO.File.Exists(BinFile)) Then
                        Rename(BinFile, Replace(BinFile, ".sfd", "_") & Date.Now.ToString("yyMMdd_HHmm") & ".sfd")
                    End If
                End If
            Else
                MessageBox.Show("SCHEME Load", "*** F A I L E D ***")
                Return False
            End If

        Else
            ' Server mode: the image with its first 64 bytes replaced by the PROGLG state (frame
            ' bytes 2 to 65) is written beside the source with a .prg extension.
            MyFile = MyFile.Substring(0, MyFile.Length - 4) + ".prg"

            For NbRead = 0 To 16 * 4 - 1
                wBuffer(NbRead) = WBUF(NbRead + 2)
            Next
            IO.File.WriteAllBytes(MyFile, wBuffer)

        End If
        Return True
    End Function

    ''' <summary>
    ''' Restarts logging after a confirmation: INITLG carries the local time in the same layout as
    ''' SETCLK, 32-bit epoch at 2, then seconds, minutes, hours, weekday, day, month and a 16-bit
    ''' year at 12. On success the unload file named from dev_SCH and dev_SNUM is renamed aside as
    ''' in file_SCHEME; returns False on cancel or a nonzero exchange result.
    ''' </summary>
    Public Function file_INILG() As Boolean
        Dim BinFile As String

        If MessageBox.Show("All LOG DATA in QSD will be lost", "*** W A R N I N G ***", MessageBoxButtons.OKCancel) <> System.Windows.Forms.DialogResult.OK Then Return False

        ReDim WBUF(13)
        WBUF(0) = MF.com_ADDR
        WBUF(1) = com_INITLG
        'just copy part of state 
        U32tobyte(WBUF, 2, toEpoch(Date.Now, "LOCAL"))
        WBUF(6) = Second(Date.Now)
        WBUF(7) = Minute(Date.Now)
        WBUF(8) = Hour(Date.Now)
        WBUF(9) = Weekday(Date.Now) - 1
        WBUF(10) = DateAndTime.Day(Date.Now)
        WBUF(11) = Month(Date.Now)
        U16tobyte(WBUF, 12, Year(Date.Now))

        ' A nonzero result converts to True here and means failure.
        If sendreceive_FRAME(4, 3, 400, "Cancel") Then
            MessageBox.Show("Initialisation", "*** F A I L E D ***")
            Return False
        End If
        MF.LBBot.Text = "SCHEME - Initialised"
        If MF.StarlogV4Mode = False Then
            BinFile = MF.SFDPath & "\" & scheme_FILENAME(MF.dev_SCH) & "_" & Format(MF.dev_SNUM, "00000") & ".sfd"
            If (System.IO.File.Exists(BinFile)) Then
                Rename(BinFile, Replace(BinFile, ".sfd", "_") & Date.Now.ToString("yyMMdd_HHmm") & ".sfd")
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Sets the device clock from local PC time with the frame layout of file_INILG; a rejected
    ''' frame is reported as the logger running, and the message points the user to LOGGER Load or
    ''' Initialise.
    ''' </summary>
    Public Sub set_CLOCK()
        ReDim WBUF(13)
        WBUF(0) = MF.com_ADDR
        WBUF(1) = com_SETCLK
        'just copy part of state 
        U32tobyte(WBUF, 2, toEpoch(Date.Now, "LOCAL")) 'SCLK
        WBUF(6) = Second(Date.Now)                     'SCLK
        WBUF(7) = Minute(Date.Now)                     'SCLK
        WBUF(8) = Hour(Date.Now)                       'SCLK
        WBUF(9) = Weekday(Date.Now) - 1                'WEEKDAY
        WBUF(10) = DateAndTime.Day(Date.Now)           'DAY
        WBUF(11) = Month(Date.Now)                     'MONTH
        U16tobyte(WBUF, 12, Year(Date.Now))            'YEAR

        If sendreceive_FRAME(4, 3, 400, "Cancel") = 0 Then
            MF.LBBot.Text = "CLOCK - Set"
        Else
            MessageBox.Show("CLOCK cannot be set whilst LOGGER is running" & vbCrLf & "Use LOGGER Load or LOGGER Initialise to reset Clock", "CLOCK - Set error")
        End If
    End Sub

    Public Sub file_PROM(Optional ByVal MyFile As String = "", Optional ByVal MyPath As String = "")
        Dim CounterForLine As Integer
        Dim Address As UInt32
        Dim trash As Boolean = False
        Dim lineRead As String
        Dim file_info As System.IO.FileInfo
        Dim x, size, FileCountPosition As Integer


        ' One zeroed segment for send_FIRM to fill.
        ReDim PBUF(2)

        If MyFile = "" Then
            MyFile = file_FIND("Select the QSD FIRMWARE File", "Firmware Files|*.txt;*.seb", MF.SFFPath)
        Else
            ' With a name given, the dialog is filtered to that .seb file in MyPath.
            MyFile = file_FIND("Select the QSD FIRMWARE File", "Firmware Files|" & MyFile + ".seb", MyPath)
        End If

        If MyFile = "" Then Exit Sub

        file_info = My.Computer.FileSystem.GetFileInfo(MyFile)
        ' The file length seeds the progress countdown of the text path.
        size = file_info.Length
        If MF.SonsvrMode = False Then
            If MessageBox.Show(MyFile, "All LOG DATA in QSD will be lost", MessageBoxButtons.OKCancel) <> System.Windows.Forms.DialogResult.OK Then Exit Sub
            ' Outside server mode the device is put to sleep before programming; wait_PROM sends
            ' WAKEUP only after a failed CRC check.
            ReDim WBUF(1)
            WBUF(0) = MF.com_ADDR
            WBUF(1) = com_SLEEP
            sendreceive_FRAME(4, 3, 300, "Cancel")

            MF.Cursor = Cursors.WaitCursor
            MF.LBBot.Text = "FIRMWARE UPDATING - Please Wait"
        End If

        If MyFile.Substring(MyFile.Length - 4) = ".seb" Then

            ' A dev_VER of 255 skips the version test, as does server mode; otherwise devices
            ' below com_CRCFIRM (19) refuse .seb files.
            If Not (MF.dev_VER = 255) And MF.dev_VER < com_CRCFIRM And MF.SonsvrMode = False Then
                MessageBox.Show("QSD is V" & MF.dev_VER & " must be V19 or higher", "ENCRYPTED FIRMWARE NOT SUPPORTED")
            Else
                Dim binStream As IO.FileStream = IO.File.Open(MyFile, IO.FileMode.Open)
                Dim binReader As New IO.BinaryReader(binStream)
                ' size now counts bytes sent and CounterForLine is the frame sequence number,
                ' starting at 0.
                size = 0
                CounterForLine = 0

                While size < binStream.Length

                    RBUF = binReader.ReadBytes(512)
                    ReDim WBUF(RBUF.Length + 3)
                    WBUF(0) = MF.com_ADDR
                    WBUF(1) = com_PROGSEB
                    ' Sequence number in bytes 2 and 3, then up to 512 file bytes.
                    U16tobyte(WBUF, 2, CounterForLine)
                    For x = 0 To RBUF.Length - 1
                        WBUF(x + 4) = RBUF(x)
                    Next
                    size = size + (RBUF.Length)

                    MF.ProgressBar1.Value = CInt(size / binStream.Length * 100)

                    ' The last frame is sent without awaiting a reply; every other frame must be
                    ' acknowledged with its own sequence number in reply bytes 2 and 3, and a
                    ' failed exchange or a wrong number stops the transfer before wait_PROM runs
                    ' its check.
                    If size = binStream.Length Then
                        send_FRAME()
                    Else
                        If sendreceive_FRAME(6, 3, 400, "Retry") Then Exit While
                        If byteto16(RBUF, 2) <> CounterForLine Then
                            MessageBox.Show("Expected " & CounterForLine & " Got " & RBUF(2), "FRAME Sequence Error")
                            Exit While
                        End If
                    End If
                    CounterForLine = CounterForLine + 1
                End While
                binReader.Close()
                wait_PROM()
                MF.Cursor = Cursors.Default
            End If
        Else

            Dim streamReader As IO.StreamReader
            streamReader = IO.File.OpenText(MyFile)
            ' The reader is already open on the source, so MyFile can be repointed to an empty
            ' .bin that make_BIN appends every frame to.
            If MF.SonsvrMode = True Then
                MyFile = MyFile.Substring(0, MyFile.Length - 4) + ".bin"
                Dim binStream As IO.FileStream = IO.File.Open(MyFile, IO.FileMode.Create)
                binStream.Close()
            End If

            ' Data before the first "@" line would load at &HFE00; CounterForLine is the next free
            ' WBUF index after the 4-byte header.
            Address = &HFE00
            CounterForLine = 4
            While streamReader.Peek() >= 0 And trash = False
                lineRead = streamReader.ReadLine
                ' size counts down by each line plus a CR LF pair, so progress is the share of the
                ' file read.
                size = size - (lineRead.Length + 2)
                MF.ProgressBar1.Value = CInt(100 - (size / file_info.Length) * 100)

                If (Mid(lineRead, 1, 1) = "@") Then
                    ' An "@" line ends the current segment: the collected bytes go with multi =
                    ' False, which closes this PBUF group and opens a new one, and the hex address
                    ' after "@" becomes the new load address.
                    make_BIN(Address, CounterForLine, MyFile)
                    If (send_FIRM(Address, CounterForLine, False) <> 0) Then streamReader.Close() : MF.Cursor = Cursors.Default : Exit Sub
                    Address = Convert.ToInt32(Mid(lineRead, 2), 16)
                    CounterForLine = 4
                    ' Addresses above 16 bits need device version 14 or later (or 255, or server
                    ' mode) and are then cut to their low 16 bits, all the frame address field
                    ' holds.
                    If Address > &HFFFF Then
                        If MF.dev_VER <> 255 And MF.dev_VER < 14 And MF.SonsvrMode = False Then
                            MessageBox.Show("QSD is V" & MF.dev_VER & " must be V14 or higher", "EXTENDED CODE NOT SUPPORTED")
                            streamReader.Close()
                            Exit Sub
                        Else
                            Address = Address And &HFFFF
                        End If
                    End If

                Else
                    FileCountPosition = 1
                    ' Each line holds two-digit hex bytes three characters apart; "0A 1B" (length
                    ' 5) reads positions 1 and 4 and stops at 7.
                    While FileCountPosition < lineRead.Length
                        WBUF(CounterForLine) = Convert.ToInt32(Mid(lineRead, FileCountPosition, 2), 16)
                        CounterForLine += 1
                        FileCountPosition += 3
                    End While


                    ' Once the frame holds at least 508 data bytes it is sent within the same
                    ' segment and the address moves on by 512; with 16-byte lines that happens
                    ' after 32 lines, at exactly 512 bytes.
                    If CounterForLine > &H1FF Then
                        make_BIN(Address, CounterForLine, MyFile)
                        If (send_FIRM(Address, CounterForLine, True) <> 0) Then streamReader.Close() : MF.Cursor = Cursors.Default : Exit Sub
                        Address += &H200
                        CounterForLine = 4
                    End If

                End If
            End While
            ' Flush whatever remains after the last line.
            make_BIN(Address, CounterForLine, MyFile)
            send_FIRM(Address, CounterForLine, True)
            streamReader.Close()

            ' PROGFM frame: each PBUF word little-endian after address and command, so six entries
            ' give a 14-byte frame.
            ReDim WBUF(PBUF.Length * 2 + 1)
            WBUF(0) = MF.com_ADDR
            WBUF(1) = com_PROGFM
            For CounterForLine = 0 To PBUF.Length - 1
                WBUF(CounterForLine * 2 + 3) = CByte(PBUF(CounterForLine) >> 8)
                WBUF(CounterForLine * 2 + 2) = CByte(PBUF(CounterForLine) And &HFF)
            Next

            If MF.SonsvrMode = False Then
                send_FRAME()
            Else
                ' In server mode the PROGFM frame is appended with a zeroed length field and the
                ' sub ends without a device check.
                make_BIN(0, CounterForLine * 2 + 2, MyFile)
                Exit Sub
            End If

            ' When UDISERVER reports a debug site and the node address is 128, debug mode is
            ' switched off and the CRC check is left to the user; otherwise wait_PROM checks it
            ' now.
            If UDISERVER.Site_in_Debug = True And MF.SVR_NodeAddr.Value = 128 Then
                UDISERVER.Debug_MODE(False, 0)
                MessageBox.Show("Firmware Sent", "*** CHECK CRC ON CALL-BACK ***")
            Else
                wait_PROM()
            End If
            MF.Cursor = Cursors.Default
        End If

    End Sub

    ''' <summary>
    ''' Waits about five seconds while counting the progress bar down from 80 to 0, then asks for
    ''' the firmware CRC check; a nonzero result is reported as a failed update and a WAKEUP frame
    ''' follows, the counterpart of the SLEEP sent before programming.
    ''' </summary>
    Public Sub wait_PROM()
        Dim CounterForLine As Integer
        For CounterForLine = 1 To 5
            MF.ProgressBar1.Value = CInt(100 - ((CounterForLine / 5) * 100))
            System.Threading.Thread.Sleep(1000)
        Next

        ReDim WBUF(1)
        WBUF(0) = MF.com_ADDR
        WBUF(1) = com_CRCFIRM
        If (sendreceive_FRAME(4, 3, 300, "Cancel") <> 0) Then
            MF.LBBot.Text = "FIRMWARE UPDATE - Failed"
            MessageBox.Show("Firmware Update", "*** F A I L E D ***")
            ReDim WBUF(1)
            WBUF(0) = MF.com_ADDR
            WBUF(1) = com_WAKEUP
            sendreceive_FRAME(4, 3, 300, "Cancel")
        Else
            MF.LBBot.Text = "FIRMWARE UPDATE - Completed"
        End If
    End Sub

    ''' <summary>
    ''' Only in server mode, appends the first i bytes of WBUF to MyFile after overwriting the
    ''' header: with addr 0 bytes 0 and 1 become zero, otherwise bytes 0-1 take the frame length i
    ''' and bytes 2-3 the address, making each frame a length-prefixed record. send_FIRM rewrites
    ''' bytes 0 to 3 afterwards, so the frame is rebuilt before it goes out.
    ''' </summary>
    Public Sub make_BIN(ByVal addr As Integer, ByVal i As Integer, ByVal MyFile As String)
        Dim BinaryWriter_created As System.IO.BinaryWriter
        Dim BinStream_created As System.IO.FileStream

        If MF.SonsvrMode = False Then
            Exit Sub
        Else
            BinStream_created = System.IO.File.Open(MyFile, System.IO.FileMode.Append)
            BinaryWriter_created = New System.IO.BinaryWriter(BinStream_created)

            If addr = 0 Then
                U16tobyte(WBUF, 0, addr)
            Else
                U16tobyte(WBUF, 0, i)
                U16tobyte(WBUF, 2, addr)
            End If

            BinaryWriter_created.Write(WBUF, 0, i)
            BinStream_created.Close()
        End If


    End Sub


    ''' <summary>
    ''' Completes the chunk in WBUF with address, command func and the 16-bit offset addr, trims it
    ''' to size bytes and folds its payload into the last PBUF triple: the start is set while still
    ''' zero, the count grows by size - 4, and the CRC is seeded with &amp;HFFFF while zero and
    ''' chained afterwards. multi = False adds a fresh zero triple for the next segment. Returns -1
    ''' on a failed exchange, else 0, leaving WBUF as a new 516-byte buffer.
    ''' </summary>
    Public Function send_FIRM(ByVal addr As Integer, ByVal size As Integer, Optional ByVal multi As Boolean = False, Optional ByVal func As Byte = com_LOADFM) As Integer
        WBUF(0) = MF.com_ADDR
        WBUF(1) = func
        U16tobyte(WBUF, 2, addr)     'Address of firmware parts
        ReDim Preserve WBUF(size - 1)
        If (PBUF(PBUF.Length - 3) = 0) Then PBUF(PBUF.Length - 3) = addr
        PBUF(PBUF.Length - 2) += size - 4
        If (PBUF(PBUF.Length - 1) = 0) Then
            PBUF(PBUF.Length - 1) = calc_CRC(WBUF, &HFFFF, 4, 0)
        Else
            PBUF(PBUF.Length - 1) = calc_CRC(WBUF, PBUF(PBUF.Length - 1), 4, 0)
        End If
        If multi = False Then ReDim Preserve PBUF(PBUF.Length + 2)
        If MF.SonsvrMode = False Then
            If sendreceive_FRAME(4, 3, 400, "Retry") <> 0 Then Return -1
        End If
        ReDim WBUF(515)
        Return 0
    End Function

    ''' <summary>
    ''' Copies new log records into a .sfd file named from scheme and serial (or serial alone in
    ''' Starlog V4 mode): a 128-byte header from the scheme region, then the LOG entry description,
    ''' then raw records. The header remembers how many logged bytes were already copied, so each
    ''' run fetches only the rest in 512-byte ULOADLG blocks and then rewrites the header with the
    ''' new total, first log time and time correction. Returns the bytes unloaded, or 0 when nothing
    ''' was copied or a check failed.
    ''' </summary>
    Public Function file_UNLOAD(Optional ByVal MyFile As String = "") As Integer
        Dim nrec, nrecb As UInt32
        Dim rbuf_start As Long
        Dim data_store As System.IO.BinaryWriter
        Dim data_file As System.IO.FileStream

        Dim i, CommandSize As Integer
        Dim Block_Incr As UInt32
        Dim last_rec, ubuf, sbuf As UInt32
        Dim rlen As UInt16
        Dim srev As UInt16
        Dim CBuffer As Byte()
        Dim t_cbuf, schemeSize As UInt32
        Dim c_size As UInt32
        Dim c_int As UInt32
        Dim blen As UInt32
        Dim bnk0_adr As Integer
        Dim bnk0_siz, bnk0_size As UInt32

        'UPDATE LAST SCHEDULE '
        If get_INFO() Then
            MessageBox.Show("No LOGGER_INFO")
            Return 0
        End If
        If byteto16(RBUF, C_SCHEME) = 65535 Then
            MessageBox.Show("No SCHEME Loaded")
            Return 0
        End If

        ' Serial number: 16-bit at 36 on revision 1 and type 93 units, 32-bit at 48 otherwise, as
        ' in GetStatus.
        If MF.dev_REV = 1 Or MF.dev_TYPE = 93 Then
            last_rec = byteto16(RBUF, 36)
        Else
            last_rec = byteto32(RBUF, 48)
        End If

        ' PC time, first log time, logged byte total, device clock at 12, then the description
        ' base at 76 and the part sizes at 80, 82 and 84.
        GRAPH.PCTM = toEpoch(Date.Now, "LOCAL")
        GRAPH.TOFL = byteto32(RBUF, C_LOGGER)
        t_cbuf = byteto32(RBUF, 56)
        blen = byteto32(RBUF, 12)
        schemeSize = byteto32(RBUF, 76)
        c_size = byteto16(RBUF, 80)
        bnk0_siz = byteto16(RBUF, 82)
        bnk0_size = byteto16(RBUF, 84)

        If MyFile <> "" Then MF.SFDPath = MyFile
        If MF.StarlogV4Mode = True Then
            MyFile = MF.SFDPath + "\" + Format(last_rec, "00000") + ".sfd"
        Else
            MyFile = MF.SFDPath & "\" & scheme_FILENAME(bytetostring(RBUF, C_SCHEME + C_SNAM, 8)) & "_" & Format(last_rec, "00000") & ".sfd"
        End If
        ' The folder and an empty file are created on first use so the file can be opened for
        ' reading and writing below.
        If System.IO.File.Exists(MyFile) = False Then
            If System.IO.Directory.Exists(MF.SFDPath) = False Then System.IO.Directory.CreateDirectory(MF.SFDPath)
            Dim tst As System.IO.FileStream = System.IO.File.Create(MyFile)
            tst.Close()
        End If

        MF.LBTop.Text = MyFile
        MF.Refresh()
        data_file = System.IO.File.Open(MyFile, System.IO.FileMode.Open)
        data_store = New System.IO.BinaryWriter(data_file)

        '----- READ back Scheme and compare them. 
        If bnk0_size = 0 Then
            MessageBox.Show("No Log Entry Description", "*** ERROR ***")
            data_file.Close()
            Return 0
        End If

        ' Room for the 128-byte header plus the LOG description.
        ReDim CBuffer(bnk0_size - 1 + 128)
        ' A file shorter than that has no valid header yet and is built fresh; otherwise its
        ' header is compared with the device.
        If (data_file.Length < CBuffer.Length) Then
            'completely new SCHEME 
            For i = 0 To 29
                ' The first 30 scheme bytes start the header; U_SREV is then set to a fixed value.
                CBuffer(i) = RBUF(i + C_SCHEME)
            Next
            U16tobyte(CBuffer, U_SREV, 1 * 16 * 20 + 5)
            i = 0
            ' The LOG description lies after the base, the part sized at C_SCSZ and the FTU
            ' description, and is read in 512-byte GETMEM chunks into CBuffer from index 128.
            bnk0_adr = (schemeSize + c_size + bnk0_siz)
            While bnk0_size
                If bnk0_size < 512 Then CommandSize = bnk0_size Else CommandSize = 512
                ReDim WBUF(7)
                WBUF(0) = MF.com_ADDR
                WBUF(1) = com_GETMEM
                U16tobyte(WBUF, 2, CommandSize)
                U32tobyte(WBUF, 4, bnk0_adr)
                If sendreceive_FRAME(CommandSize + 4, 3, 300, "Cancel") <> 0 Then
                    MessageBox.Show("Log Entry Description", "*** READ ERROR ***")
                    data_file.Close()
                    Return 0
                End If
                For Block_Incr = 0 To CommandSize - 1
                    CBuffer(Block_Incr + i + 128) = RBUF(Block_Incr + 2)
                Next
                bnk0_size -= CommandSize
                bnk0_adr = (bnk0_adr + CommandSize)
                i = (i + CommandSize)
            End While
            For i = 0 To CBuffer.Length - 1
                data_store.Write(CBuffer(i))
            Next
        Else
            'Check previous scheme 
            data_file.Seek(0, IO.SeekOrigin.Begin)
            data_file.Read(CBuffer, 0, bnk0_size + 128)
            ' Only bytes 0 to 25 are compared, since bytes 26 to 29 (C_PCTM) hold the time
            ' correction in saved headers and may differ. On a mismatch the file is deleted in V4
            ' mode or, if the user agrees, renamed with a date suffix.
            For i = 0 To 25
                If (CBuffer(i) <> RBUF(i + C_SCHEME)) Then
                    data_file.Close()
                    If MF.StarlogV4Mode = True Then
                        MessageBox.Show("SCHEME Mismatch" + vbCrLf + " Please try again?", "*** ERROR ***")
                        My.Computer.FileSystem.DeleteFile(MyFile)
                    Else
                        If MessageBox.Show("SCHEME Mismatch" + vbCrLf + " Do you want to Rename Old UNLOAD File and try again?", "*** ERROR ***", MessageBoxButtons.OKCancel) = System.Windows.Forms.DialogResult.OK Then
                            Rename(MyFile, Replace(MyFile, ".sfd", "_") & Date.Now.ToString("yyMMdd_HHmm") & ".sfd")
                        End If
                    End If
                    Return 0
                End If
            Next
        End If

        ' From the header: record size, buffer capacity in bytes (kilobyte count times 1024), log
        ' interval and the bytes already unloaded.
        rlen = byteto16(CBuffer, 4)
        c_int = byteto16(CBuffer, 6) * 1024
        srev = byteto16(CBuffer, 2)
        nrecb = byteto32(CBuffer, 36)
        ' More bytes already unloaded than the device has logged means its log restarted since the
        ' last unload.
        If (nrecb > t_cbuf) Then

            data_file.Close()
            If MF.StarlogV4Mode = True Then
                MessageBox.Show("QSD has been Reinitialised" + vbCrLf + " Please try again?", "*** ERROR ***")
                My.Computer.FileSystem.DeleteFile(MyFile)
            Else
                If MessageBox.Show("BUFFER UNDERFLOW. QSD has been Reinitialised" + vbCrLf + " Do you want to Rename Old UNLOAD File and try again?", "*** ERROR ***", MessageBoxButtons.OKCancel) = System.Windows.Forms.DialogResult.OK Then
                    Rename(MyFile, Replace(MyFile, ".sfd", "_") & Date.Now.ToString("yyMMdd_HHmm") & ".sfd")
                End If
            End If

            Return 0
        End If

        ' nrec is the number of new bytes to fetch.
        nrec = t_cbuf - nrecb

        ' The device keeps at most c_int bytes, so older ones are lost; the lost amount is rounded
        ' to a 4096- or 512-byte block and then up to whole records. With c_int 65536, t_cbuf
        ' 70000, nrecb 0 and rlen 10: 4464 + (512 - 368) = 4608, rounded to 4610, so 461 records
        ' are lost, copying starts at 4610 and 65390 bytes remain.
        If nrec > c_int Then
            If c_int > &H10000 Then
                ubuf = &H1000
            Else
                ubuf = 512
            End If
            ubuf = (nrec - c_int) + (ubuf - (t_cbuf Mod ubuf))
            ubuf = ((ubuf \ rlen) + 1) * rlen
            MessageBox.Show("BUFFER OVERFLOW " + CStr(ubuf / rlen) + " records lost", "*** ERROR ***")
            ' A partial earlier unload plus an overflow would leave a gap in the file, so the
            ' unload stops and asks for a new file.
            If nrecb <> 0 Then
                MessageBox.Show(" Rename QSD Data File and Try again")
                data_file.Close()
                Return 0
            End If
            nrecb = nrecb + ubuf
            nrec = t_cbuf - ubuf
        End If
        If nrec = 0 Then
            MF.LBBot.Text = "No LOG RECORDS to Unload"
            data_file.Close()
            Return 0
        End If
        ' Where new records start, so a cancel can truncate the file back to it.
        rbuf_start = data_file.Length
        data_file.Seek(0, IO.SeekOrigin.End)

        sbuf = nrec
        MF.LBBot.ForeColor = Color.Red

        ' The Cancel button is shown for the loop and hidden again on each exit path below.
        MF.Cancel = False
        MF.CanButton.Enabled = True
        MF.CanButton.Visible = True
        While (nrec)


            ' Blocks of at most 512 bytes, the last one shorter.
            Block_Incr = &H200
            If nrec < Block_Incr Then Block_Incr = nrec

            While True
                '----------------------------------------------------
                ReDim WBUF(7)
                WBUF(0) = MF.com_ADDR
                WBUF(1) = com_ULOADLG
                U16tobyte(WBUF, 2, Block_Incr)
                ' Start offset nrecb as a 32-bit value at bytes 4 to 7 (C_TOFL + 4).
                U32tobyte(WBUF, C_TOFL + 4, nrecb)
                ' A failed block is retried until it succeeds or the user cancels, which truncates
                ' the file to its earlier length and leaves the header unchanged.
                If sendreceive_FRAME(Block_Incr + 4, 3, 300, "Cancel") <> 0 Then
                    If MessageBox.Show("*** COMMUNICATION ERROR ***", " ", MessageBoxButtons.RetryCancel) = Windows.Forms.DialogResult.Cancel Then
                        data_file.SetLength(rbuf_start)
                        data_file.Close()

                        MF.LBBot.ForeColor = Color.Black
                        MF.LBBot.Text = "UNLOAD CANCELLED "
                        MF.CanButton.Enabled = False
                        MF.CanButton.Visible = False

                        Return 0

                    End If
                Else
                    Exit While
                End If

            End While
            '--------------------------------------------------
            For i = 0 To Block_Incr - 1
                ' Record bytes start at RBUF(2) and are appended in order.
                data_store.Write(RBUF(i + 2))
            Next
            nrec -= Block_Incr
            nrecb += Block_Incr

            MF.ProgressBar1.Value = CInt(100 - (nrec / sbuf * 100))

            ' Block_Incr is reused as seconds remaining: bytes at com_BAUDRATE / 10 per second
            ' plus 55 ms per 512-byte block, so 51200 bytes at 9600 give 53.3 + 5.5, shown as
            ' 00:59. It is reset to a block size at the top of the loop.
            Block_Incr = CInt(nrec / (com_BAUDRATE / 10) + nrec / 512 * 55 / 1000)

            MF.LBBot.Text = "Unloading " & CStr(sbuf / rlen) & " records (" & CStr((sbuf)) & " bytes). " & Int(nrec / (1000)) & " kb " & Format(Int(Block_Incr / 60), "#00") & ":" & Format(Block_Incr Mod 60, "00") & " to go "
            MF.Refresh()

            ' DoEvents lets the Cancel button set MF.Cancel between blocks.
            System.Windows.Forms.Application.DoEvents()
            If MF.Cancel = True Then
                MF.Cancel = False
                If MessageBox.Show("Are you sure you want to " + MF.CanButton.Text, "", MessageBoxButtons.YesNo) = System.Windows.Forms.DialogResult.Yes Then
                    data_file.SetLength(rbuf_start)
                    data_file.Close()
                    MF.LBBot.ForeColor = Color.Black
                    MF.LBBot.Text = "UNLOAD CANCELLED "
                    MF.CanButton.Enabled = False
                    MF.CanButton.Visible = False
                    Return 0
                End If
            End If
        End While

        'UPDATE bin file 
        U32tobyte(CBuffer, 36, t_cbuf)

        ' With the unloaded mark at 36 now set to t_cbuf, the next run resumes there; the first
        ' log time goes to U_TOFL.
        U32tobyte(CBuffer, U_TOFL, GRAPH.TOFL)
        'time correction 
        GRAPH.TCOR = 0
        ' A correction is applied only when the first log time is below 946080000; it is then the
        ' PC time minus the device clock read at the start.
        If GRAPH.TOFL < 946080000 Then GRAPH.TCOR = GRAPH.PCTM - blen

        U32tobyte(CBuffer, C_PCTM, GRAPH.TCOR)

        'write scheme info file
        data_file.Seek(0, IO.SeekOrigin.Begin)
        ' Rewrite the 128-byte header at the start of the file; the description after it stays as
        ' it is.
        For i = 0 To 128 - 1
            data_store.Write(CBuffer(i))
        Next

        MF.LBBot.ForeColor = Color.Black
        MF.LBBot.Text = "UNLOAD COMPLETE "
        MF.CanButton.Enabled = False
        MF.CanButton.Visible = False
        ' The record count excludes header and description; the span runs from the corrected first
        ' log time over (t_cbuf \ rlen) - 1 intervals of srev seconds.
        MF.LBTop.Text = Replace(MyFile, MF.SFDPath + "\", "") + " Contains " & CStr((data_file.Length - CBuffer.Length) \ rlen) & " records from " & _
            Format(fromEpoch(GRAPH.TOFL + GRAPH.TCOR), MF.DateFormat + MF.TimeFormat) & " -to- " & Format(fromEpoch(GRAPH.TOFL + GRAPH.TCOR + ((t_cbuf \ rlen) - 1) * srev), MF.DateFormat + MF.TimeFormat)
        data_file.Close()
        file_UNLOAD = sbuf
    End Function
    ''' <summary>
    ''' Replaces each character not allowed in file names with an underscore, so a scheme name such
    ''' as A/B gives A_B.
    ''' </summary>
    Private Function scheme_FILENAME(ByVal name As String) As String
        For Each c As Char In System.IO.Path.GetInvalidFileNameChars()
            name = name.Replace(c, "_"c)
        Next
        Return name
    End Function

    ''' <summary>
    ''' GetStatus fills the module strings from the device and they are then copied onto the form;
    ''' returns False without touching the form when the read failed.
    ''' </summary>
    Public Function DisplayStatus() As Boolean
        If GetStatus() <> True Then Return False
        MF.SFLabel.Text = SFLabel
        MF.SFData.Text = SFData
        MF.SFButton.Text = SFButt
        MF.SFError.Text = SFError
        MF.SFPanel.Show()
        MF.SFStatusGRP.Show()
        Return True
    End Function

    ''' <summary>
    ''' Reads the status block and builds the panel texts: identity and options, current channels
    ''' from a description string, error flags, and while logging is on the scheme rows, the latest
    ''' FTU values read from device memory and a table of the last few records. Each
    ''' load_channel_DESCR call replaces the shared LABEL, ADOFF and related arrays that the
    ''' following par_FORM loop reads. Returns False only when get_INFO fails.
    ''' </summary>
    Public Function GetStatus()
        Dim tm, fr As Integer
        Dim ll As Boolean
        Dim b As String
        Dim BufOffset, LastLog, i As Integer
        Dim vbaras As UInt16
        Dim tst, SCHEMESIZE As UInt32
        Dim CBUF As UInt16
        Dim va As Short
        Dim fsiz As UInt16
        Dim StartCursorbox As UInt32

        If get_INFO() Then Return False
        ' Identity bytes at fixed reply offsets: type 38, revision 40, version 41, options 39,
        ' board 32, firmware flags 33 and the flag word at 44.
        MF.dev_TYPE = RBUF(38)
        MF.dev_REV = RBUF(40)

        MF.dev_VER = RBUF(41)
        MF.dev_OPT = RBUF(39)
        MF.dev_PCB = RBUF(32)
        MF.dev_FRM = RBUF(33)
        MF.dev_FLG = byteto32(RBUF, 44)  ' flag register

        ' Current measurements at C_CHANS plus channel offsets: 126 pressure depth, 106 depth, 102
        ' temperature, 114 conductivity, 122 and 124 the tilt axes.
        MF.dev_PDepth = byteto16S(RBUF, 126)
        MF.dev_UDepth = byteto16S(RBUF, 106)
        MF.dev_WTemp = byteto16S(RBUF, 102)
        MF.dev_ECond = byteto32(RBUF, 114)
        MF.dev_XAxis = byteto16S(RBUF, 122)
        MF.dev_YAxis = byteto16S(RBUF, 124)

        ' Revision 1 and type 93 units keep a 16-bit serial at 36 and hide the level-adjust menu;
        ' others keep a 32-bit serial at 48.
        If MF.dev_REV = 1 Or MF.dev_TYPE = 93 Then
            MF.LEVELADJUSTToolStripMenuItem.Visible = False
            MF.dev_SNUM = byteto16(RBUF, 36)
        Else
            MF.LEVELADJUSTToolStripMenuItem.Visible = True
            MF.dev_SNUM = byteto32(RBUF, 48)
        End If

        GRAPH.TCOR = byteto32(RBUF, 52)
        ' Log times are shifted by PC time minus device clock (offset 12) only when the first log
        ' time at 52 is nonzero, below 946080000 and the PC is ahead; otherwise GRAPH.TCOR is 0
        ' and times show as stored.
        If GRAPH.TCOR > 0 And GRAPH.TCOR < 946080000 And toEpoch(Date.Now, "LOCAL") > byteto32(RBUF, 12) Then
            GRAPH.TCOR = toEpoch(Date.Now, "LOCAL") - byteto32(RBUF, 12)
        Else
            GRAPH.TCOR = 0
        End If

        SFLabel = "Model:" & vbCrLf & "Serial #:" & vbCrLf
        ' Type 93 units show GSM or WiFi by flag bit &H4, others show QSD; the address comes from
        ' reply byte 35.
        If MF.dev_TYPE = 93 Then
            If (RBUF(44) And 4) = 0 Then
                SFButt = "&GSM - Addr:  "
            Else
                SFButt = "&WiFi - Addr:  "
            End If

            SFButt &= RBUF(35)
            SFData = "GSMREV" & MF.dev_REV
        Else
            SFButt = "&QSD - Addr:  " & RBUF(35)
            SFData = "QSDREV" & MF.dev_REV
        End If
        ' Revision, version and options form the model line, such as QSDREV2_25~7, then the serial
        ' on its own line, matching the two labels above.
        SFData += "_" & MF.dev_VER & "~" & MF.dev_OPT & vbCrLf & MF.dev_SNUM & vbCrLf


        ' Each description line is label, offset, byte count, type, gain, added offset, format and
        ' unit, ended by vbCr; types 2 and 4 are unsigned 16 and 32 bits, 3 signed 16 bits, 6 a
        ' date from epoch seconds and 9 text.
        b = ""
        If MF.dev_TYPE = 93 Then b += "Server Site #," & (12 * 4) & ",2,2,1,0,###0," + vbCr

        b += "Ext.Flash," & C_CH_VELP & ",2,2,1,0,##0, KB" + vbCr + "Date/Time," & C_SYSTEM & ",4,6,0,0,," + vbCr + "Auto Refresh," & U_FSEG & ",2,3,1,0,##0, s" & vbCr
        With MF
            ' dev_QSD keeps the device channel list on the form; the option checks below append to
            ' it.
            .dev_QSD = "Temperature," & C_CHANS & ",2,3,0.1,0,#0.0,°C" & vbCr & _
                      "Battery," & (C_CHANS + C_CH_BATT) & ",2,2,0.01,0,#0.00, Volts" & vbCr
        End With
        If MF.dev_TYPE = 93 Then
            With MF
                .dev_QSD += "A0," & (C_CHANS + C_CH_DEPTH) & ",2,3,1,0,####0," & vbCr & _
                       "A1," & (C_CHANS + C_CH_VELOC) & ",2,3,1,0,####0," & vbCr
            End With
        Else
            With MF
                .dev_QSD += "Depth(U)," & (C_CHANS + C_CH_DEPTH) & ",2,2,1,0,####0, mm" & vbCr & _
                       "Velocity(C)," & (C_CHANS + C_CH_VELOC) & ",2,3,1,0,####0, mm/s" & vbCr & _
                       "RSSI(C)," & (C_CHANS + C_CH_RSSI) & ",2,2,1,0,####0," & vbCr & _
                       "Spread," & (C_CHANS + C_CH_SPRD) & ",2,2,1,0,####0," & vbCr

            End With
            ' Option bits add channels: &H1 conductivity, &H2 pressure depth and barometer, &H4
            ' the second velocity and RSSI; revisions above 1 add the tilt axes.
            If (MF.dev_OPT And 1) <> 0 Then
                With MF
                    .dev_QSD += "Cond(UC)," & (C_CHANS + C_CH_ECUC) & ",4,4,1,0,#####0, uS/cm" & vbCr & _
                          "Cond(TC)," & (C_CHANS + C_CH_ECTC) & ",4,4,1,0,#####0, uS/cm" & vbCr
                End With
            End If
            If MF.dev_REV > 1 Then
                With MF
                    .dev_QSD += "Level X," & (C_CHANS + C_CH_XAXI) & ",2,3,1,0,##0, °" & vbCr
                    .dev_QSD += "Level Y," & (C_CHANS + C_CH_YAXI) & ",2,3,1,0,##0, °" & vbCr
                End With
            End If
            If (MF.dev_OPT And 2) <> 0 Then
                With MF
                    .dev_QSD += "Depth(P)," & (C_CHANS + C_CH_PDEP) & ",2,3,1,0,####0, mm" & vbCr & _
                           "Barometer," & (C_CHANS + C_CH_BARO) & ",2,2,1,0,####0, mm" & vbCr
                End With
            End If
            If (MF.dev_OPT And 4) <> 0 Then
                With MF
                    .dev_QSD += "Velocity(P)," & (C_CHANS + C_CH_VELP) & ",2,3,1,0,####0, mm/s" & vbCr & _
                        "RSSI(P)," & (C_CHANS + C_CH_RSSP) & ",2,2,1,0,####0," & vbCr
                End With
            End If
        End If

        ' b goes first, so the system rows precede the channels in the panel.
        load_channel_DESCR(b & MF.dev_QSD)

        For i = 0 To LABEL.Length - 1
            SFLabel = SFLabel & LABEL(i) & ":" & vbCrLf
            ' Padding 0 leaves each value unpadded, with the unit appended directly.
            SFData = SFData & par_FORM(RBUF, ADOFF(i), SIZE(i), TYPE(i), GAIN(i), OFFSET(i), USE(i), 0, UNIT(i)) & vbCrLf

        Next

        MF.SFPrerelease.Visible = True
        ' Only one banner shows: debug over factory over pre-release.
        If (RBUF(33) And 1) <> 0 Then
            MF.SFPrerelease.Text = "***WARNING - DEBUG FIRMWARE***"
        ElseIf (RBUF(33) And 2) <> 0 Then
            MF.SFPrerelease.Text = "   ***FACTORY FIRMWARE***"
        ElseIf (RBUF(33) And 4) <> 0 Then
            MF.SFPrerelease.Text = " ***PRE-RELEASE FIRMWARE***"
        Else
            MF.SFPrerelease.Visible = False
        End If

        SFError = ""

        ' Faults from the first error byte at reply offset 26; LOG-Stopped counts only on units
        ' with option bit &H8.
        If (RBUF(C_SYSTEM + C_SERR) And 1) <> 0 Then SFError += "SYS-WDT"
        If (RBUF(C_SYSTEM + C_SERR) And 4) <> 0 Then SFError += "  Low-Battery"
        If ((MF.dev_OPT And 8) And ((RBUF(C_SYSTEM + C_SERR) And &H10) <> 0)) Then SFError += "  LOG-Stopped"
        If (RBUF(C_SYSTEM + C_SERR) And &H20) <> 0 Then SFError += "  I2C-Fault"
        If (RBUF(C_SYSTEM + C_SERR) And 8) <> 0 Then SFError += "  OWB-Fault"
        If (RBUF(C_SYSTEM + C_SERR) And &H40) <> 0 Then SFError += "  Interrupt"

        ' A nonzero second error byte is shown in hex, with names for the task bits set.
        If RBUF(C_SYSTEM + C_SERR + 1) <> 0 Then
            SFError += "  TASK-RST=" + Hex(RBUF(C_SYSTEM + C_SERR + 1))
            If (RBUF(C_SYSTEM + C_SERR + 1) And 4) <> 0 Then SFError += " COMMS"
            If (RBUF(C_SYSTEM + C_SERR + 1) And &H10) <> 0 Then SFError += " LOGGER"
            If (RBUF(C_SYSTEM + C_SERR + 1) And &H20) <> 0 Then SFError += " DOPPLER"
            If (RBUF(C_SYSTEM + C_SERR + 1) And &H80) <> 0 Then SFError += " MODBUS"

        End If


        ' Logging counts as on when flag bit &H2 is set or the unit is type 93.
        ll = ((RBUF(44) And 2) Or (MF.dev_TYPE = 93))

        ' Scheme and log details apply only to units with option bit &H8 or type 93.
        If ((MF.dev_OPT And &H8) Or (MF.dev_TYPE = 93)) Then
            If ll = False Then
                SFError += "  LOGGER Off"
                MF.dev_FTU = ""
            ElseIf byteto16(RBUF, C_SCHEME) = 65535 Then
                SFError += "  No-Scheme"
                MF.dev_FTU = ""
            Else

                GRAPH.TOLL = byteto32(RBUF, 52)
                GRAPH.CBUF = byteto32(RBUF, C_LOGGER + C_CBUF)
                ' An all-ones byte count means an empty buffer.
                If (GRAPH.CBUF = &HFFFFFFFFUI) Then GRAPH.CBUF = 0

                GRAPH.lsiz = byteto16(RBUF, 64)
                GRAPH.lint = byteto16(RBUF, 62)

                If GRAPH.TOLL <> 0 Then
                    ' TOLL becomes the time of the last record, the first log time plus (records -
                    ' 1) intervals: first log 1000, 200 bytes, 20-byte records and a 60 s interval
                    ' give 1000 + 9 * 60 = 1540.
                    GRAPH.TOLL = GRAPH.TOLL + ((GRAPH.CBUF / byteto16(RBUF, 64)) - 1) * byteto16(RBUF, 62)

                End If
                ' The First Log row carries TCOR in its offset field, so par_FORM adds the
                ' correction to the date.
                b = "Scheme," & (C_SCHEME + C_SNAM) & ",8,9,0,0,," + vbCr + _
                    "First Log," & C_LOGGER & ",4,6,0," & GRAPH.TCOR & ",," + vbCr

                ' The last-log time is parked in RBUF at C_SCHEME + U_TOFL so a description row
                ' can read it; a lost-log count replaces it when one applies.
                U32tobyte(RBUF, C_SCHEME + U_TOFL, GRAPH.TOLL)
                ' If the device clock is past the last log by more than one interval, the gap in
                ' whole intervals is shown as logs lost: clock 1900 and last log 1540 at 60 s give
                ' 360 \ 60 = 6. Otherwise the last log time is shown; a last log later than the
                ' clock shows neither row.
                If GRAPH.TOLL <= byteto32(RBUF, 12) Then
                    GRAPH.TOLL = byteto32(RBUF, 12) - GRAPH.TOLL
                    If (GRAPH.TOLL > GRAPH.lint) And (byteto32(RBUF, C_SCHEME + U_TOFL) <> 0) Then
                        GRAPH.TOLL \= GRAPH.lint
                        U32tobyte(RBUF, C_SCHEME + U_TOFL, GRAPH.TOLL)
                        b += "Power Fail," & (C_SCHEME + U_TOFL) & ",4,4,1,0,######0, Logs lost" + vbCr
                    Else
                        b += "Last Log," & (C_SCHEME + U_TOFL) & ",4,6,0," & GRAPH.TCOR & ",," + vbCr

                    End If
                End If
                ' Rows for scan rate at 60, log interval 62, record size 64 and the logged byte
                ' total at 56.
                b += "Scan Rate," & C_SCHEME & ",2,2,1,0,##0, s" + vbCr + _
                     "Log Interval," & 62 & ",2,2,1,0,##0, s" + vbCr + _
                     "Log Size," & 64 & ",2,2,1,0,##0, bytes" + vbCr + _
                     "Log Record," & 56 & ",4,4,1,0,######0, bytes" & vbCr
                load_channel_DESCR(b)

                SFLabel &= vbCrLf
                SFData &= vbCrLf
                For i = 0 To LABEL.Length - 1
                    SFLabel = SFLabel & LABEL(i) & ":" & vbCrLf
                    SFData = SFData & par_FORM(RBUF, ADOFF(i), SIZE(i), TYPE(i), GAIN(i), OFFSET(i), USE(i), 0, UNIT(i)) + vbCrLf
                Next

                ' 16-bit address of the latest entry, the base for the FTU values read below.
                LastLog = byteto16(RBUF, C_SCHEME + C_BK0A)
                ' Descriptions are read from the device only when the scheme name changed or none
                ' are cached; dev_CBUF is reset so the log table is rebuilt as well.
                If ((MF.dev_SCH <> bytetostring(RBUF, C_SCHEME + C_SNAM, 8)) Or (MF.dev_FTU = "")) Then
                    MF.dev_SCH = bytetostring(RBUF, C_SCHEME + C_SNAM, 8)
                    MF.dev_CBUF = 0
                    SCHEMESIZE = byteto32(RBUF, C_SCHEME + C_SCAD)
                    CBUF = byteto16(RBUF, C_SCHEME + C_SCSZ)
                    fsiz = byteto16(RBUF, C_SCHEME + C_FTSZ)
                    vbaras = byteto16(RBUF, C_SCHEME + C_LGSZ)

                    MF.dev_FTU = get_channel_DESCR(SCHEMESIZE + CBUF, fsiz)
                    MF.dev_LOG = get_channel_DESCR(SCHEMESIZE + CBUF + fsiz, vbaras)

                End If

                'get from BK0 table offset register list
                load_channel_DESCR(MF.dev_FTU)
                ' Find the span of bytes covering all FTU channels so one GETMEM reads them:
                ' channels at 4 (2 bytes) and 10 (4 bytes) give fr 4 and tm 14, a 10-byte read. fr
                ' starts at 255, so only offsets below that lower it.
                fr = 255   ' get the smallest offset address from register list          
                tm = 0
                For i = 0 To LABEL.Length - 1
                    If ADOFF(i) < fr Then fr = ADOFF(i)
                    If (ADOFF(i) + SIZE(i)) > tm Then tm = ADOFF(i) + SIZE(i)
                Next

                ReDim WBUF(7)
                WBUF(0) = MF.com_ADDR
                WBUF(1) = com_GETMEM
                U16tobyte(WBUF, 2, tm - fr)
                U32tobyte(WBUF, 4, LastLog + fr)
                ' Reply data starts at RBUF(2), hence the shift of 2 - fr below; the channel at 10
                ' lands at RBUF(8).
                sendreceive_FRAME(2 + ((tm - fr) + 2), 3, 300, "Cancel")
                For i = 0 To LABEL.Length - 1
                    SFLabel = SFLabel & LABEL(i) & ":" & vbCrLf
                    ' Padding 1, with a space before the unit.
                    SFData = SFData & par_FORM(RBUF, ADOFF(i) + 2 - fr, SIZE(i), TYPE(i), GAIN(i), OFFSET(i), USE(i), 1) & " " & UNIT(i) & vbCrLf
                Next


            End If

        End If

        ' The log checkbox shows only while logging is on for a capable unit; otherwise the table
        ' is hidden and status ends here.
        If (((MF.dev_OPT And &H8) Or (MF.dev_TYPE = 93)) And ll) Then
            MF.SFR_logCB.Visible = True
        Else
            MF.SFR_logCB.Visible = False
            MF.LOGS.Hide()
            Return True
        End If

        ' With no record size read (a scheme that logs nothing) there are no records to show.
        If (MF.SFR_logCB.Checked = False) Or GRAPH.lsiz = 0 Then
            MF.LOGS.Hide()
            Return True
        Else
            MF.LOGS.Show()
            ' At most 10 records, no more than fit in 512 bytes and no more than have been logged:
            ' 20-byte records with 100 bytes logged give 512 \ 20 = 25 and 100 / 20 = 5, so 5 rows
            ' in a window (5 + 3) * 16 = 128 pixels high.
            va = 10
            If (va > (512 \ GRAPH.lsiz)) Then va = CShort(512 \ GRAPH.lsiz)
            If (va > (GRAPH.CBUF / GRAPH.lsiz)) Then va = CShort(GRAPH.CBUF / GRAPH.lsiz)


            MF.LOGS.Location = New System.Drawing.Point(267, 7)
            MF.LOGS.Size = New System.Drawing.Size(788, (va + 3) * 16)
            ' An empty buffer clears the table and marks it current.
            If GRAPH.CBUF = 0 Then
                MF.LOGS.Text = ""
                TB1 = ""
                MF.dev_CBUF = GRAPH.CBUF

            End If

            ' The table is fetched again only when the logged byte count changed since it was last
            ' shown.
            If (MF.dev_CBUF <> GRAPH.CBUF) Then
                MF.dev_CBUF = GRAPH.CBUF
                load_channel_DESCR(MF.dev_LOG)
                ReDim WBUF(7)
                WBUF(0) = MF.com_ADDR
                WBUF(1) = com_ULOADLG
                U16tobyte(WBUF, 2, va * GRAPH.lsiz)
                ' Read the last va records, ending at the current byte count.
                U32tobyte(WBUF, 4, GRAPH.CBUF - (va * GRAPH.lsiz))

                If (sendreceive_FRAME(4 + va * GRAPH.lsiz, 3, 300, "Cancel")) <> 0 Then

                    TB1 = "LOG DATA read error"
                Else

                    tst = byteto32(RBUF, 2)

                    TB1 = "Date      Time      "
                    ' Column one is each record's first four bytes shown as a time, so headings
                    ' and values start from channel 1.
                    For i = 1 To LABEL.Length - 1
                        TB1 += (LABEL(i).PadLeft(15))
                    Next
                    TB1 += vbCrLf

                    ' The time heading states whether the PC correction is applied.
                    TB1 &= (If(GRAPH.TCOR = 0, "LOG", "PC ") + " Timestamped  ".PadLeft(20))
                    For i = 1 To UNIT.Length - 1
                        TB1 += UNIT(i).PadLeft(15)
                    Next

                    TB1 += vbCrLf

                    For i = 0 To va - 1
                        ' Record i starts at i * lsiz + 2 in RBUF; an all-ones time is treated as
                        ' 0.
                        StartCursorbox = byteto32(RBUF, i * GRAPH.lsiz + 2)
                        If StartCursorbox = &HFFFFFFFFUI Then StartCursorbox = 0
                        TB1 += Format(fromEpoch(StartCursorbox + GRAPH.TCOR), MF.DateFormat + MF.TimeFormat + "  ")
                        For BufOffset = 1 To LABEL.Length - 1
                            TB1 += (par_FORM(RBUF, ADOFF(BufOffset) + i * GRAPH.lsiz + 2, SIZE(BufOffset), TYPE(BufOffset), GAIN(BufOffset), OFFSET(BufOffset), USE(BufOffset), 15))
                        Next
                        TB1 += (vbCrLf)
                    Next
                End If
                MF.LOGS.Text = TB1
                MF.LOGS.Show()

            End If

            Return True
        End If


    End Function

    ''' <summary>
    ''' Reads key=value lines from MF.SFCFile into the form's paths and formats; the file's presence
    ''' turns factory mode on unless AdminMode says otherwise, and factory mode then decides the
    ''' menus and window title. Fills the port list with AUTO plus the ports from com_GET and
    ''' restores the last port, baud and type from the SONIC COMMS settings, defaulting to AUTO.
    ''' </summary>
    Public Sub init_SETUP()
        Dim cfgLines() As String
        Dim s() As String
        Dim s1 As String
        Dim i As Integer

        If System.IO.File.Exists(MF.SFCFile) = True Then
            MF.FactoryMode = True
            cfgLines = System.IO.File.ReadAllLines(MF.SFCFile)

            For i = 0 To cfgLines.Length - 1
                ' Unknown keys are ignored; each known key takes the text between the first and
                ' any second "=".
                s = Split(cfgLines(i), "=")
                s1 = s(0)

                If s1 = "SFPPath" Then
                    MF.SFPPath = s(1)
                ElseIf s1 = "SFFPath" Then
                    MF.SFFPath = s(1)
                ElseIf s1 = "SFDPath" Then
                    MF.SFDPath = s(1)
                ElseIf s1 = "DateFormat" Then
                    MF.DateFormat = s(1)
                ElseIf s1 = "TimeFormat" Then
                    MF.TimeFormat = s(1)
                ElseIf s1 = "AdminMode" Then
                    MF.FactoryMode = CBool(s(1))
                End If
            Next

        Else
            MF.FactoryMode = False
        End If
        ' Factory mode alone decides the visibility of these menus and AdvanceMode.
        MF.LOGGERToolStripMenuItem.Visible = MF.FactoryMode
        MF.DisplayDATAToolStripMenuItem.Visible = MF.FactoryMode
        MF.FirmwareUpgradeToolStripMenuItem.Visible = MF.FactoryMode
        MF.FLOWPROFILEToolStripMenuItem.Visible = MF.FactoryMode
        MF.ADDmi.Visible = MF.FactoryMode
        MF.SDI12ToolStripMenuItem.Visible = MF.FactoryMode
        MF.DSOToolStripMenuItem.Visible = MF.FactoryMode
        MF.AdvanceMode = MF.FactoryMode

        If MF.FactoryMode = True Then
            MF.Text = "SONIC - Starflow QSD Sonic Factory Setup Software - " + MF.SonicVersion
        Else
            MF.Text = "SONIC - Starflow QSD Sonic Monitoring Software - " + MF.SonicVersion
        End If

        Config.ComPort.Items.Clear()
        Config.ComPort.Items.Add("AUTO")
        Dim coms() As String = com_GET()
        For i = 0 To coms.Length - 1
            Config.ComPort.Items.Add(coms(i))
        Next

        Config.ComBaud.SelectedItem = GetSetting("SONIC", "COMMS", "BAUD", "AUTO")
        Config.ComPort.SelectedItem = GetSetting("SONIC", "COMMS", "PORT", "AUTO")
        ' An empty saved port falls back to AUTO.
        If (Config.ComPort.SelectedItem = "") Then Config.ComPort.SelectedItem = "AUTO"
        Config.ComType.SelectedItem = GetSetting("SONIC", "COMMS", "TYPE", "AUTO")
    End Sub
    ''' <summary>
    ''' Writes the keys init_SETUP reads, one per line; the array has seven entries, so the file
    ''' ends with an empty line that init_SETUP skips as an unknown key.
    ''' </summary>
    Public Sub write_CONFIG()
        Dim cfgLines(6) As String

        cfgLines(0) = "SFPPath=" + MF.SFPPath
        cfgLines(1) = "SFFPath=" + MF.SFFPath
        cfgLines(2) = "SFDPath=" + MF.SFDPath
        cfgLines(3) = "TimeFormat=" + MF.TimeFormat
        cfgLines(4) = "DateFormat=" + MF.DateFormat
        cfgLines(5) = "AdminMode=" & MF.FactoryMode
        System.IO.File.WriteAllLines(MF.SFCFile, cfgLines)
    End Sub



    ''' <summary>
    ''' Builds a channel list in the load_channel_DESCR format from the .xml file beside f, for the
    ''' FTU or LOG part of a scheme, and returns it as ASCII bytes for file_SCHEME to append.
    ''' Returns Nothing when the file is missing, does not have exactly two lines, or for LOG lacks
    ''' LOGSIZE; the XML is searched as plain text in its second line.
    ''' </summary>
    Public Function read_XML(ByVal f As String, ByVal t As String) As Byte()
        Dim ChannelList As String
        Dim connectList As String
        Dim Cfile() As String
        Dim MyChan As String
        Dim re, im, rj, ly, st, rn, cm, tp As String

        f = f.Substring(0, f.Length - 4) & ".xml"
        If (System.IO.File.Exists(f) = False) Then Return Nothing

        Cfile = System.IO.File.ReadAllLines(f)
        If Cfile.Length <> 2 Then Return Nothing
        ChannelList = ""
        connectList = ""
        Select Case t
            Case "LOG"
                If (get_PARAM(Cfile(1), "LOGSIZE>", "</LOGSIZE") = "") Then Return Nothing
                connectList = get_PARAM(Cfile(1), "ENTBUFFERS>", "</ENTBUFF")
                ' A first FORMULA of atime puts a 4-byte timestamp channel at offset 0 ahead of
                ' the rest.
                If (get_PARAM(connectList, "FORMULA>", "</FORMULA") = "atime") Then
                    ChannelList = "atime,0,4,4,1,0,,"
                    ChannelList += vbCr
                End If

                ' Drop everything through the first </CHANNEL>: InStr is 1-based and the tag is 10
                ' characters, so a tag found at 5 removes 5 + 9 = 14 characters.
                connectList = Right(connectList, connectList.Length - InStr(connectList, "</CHANNEL>") - 9)

            Case "FTU"
                ' FTU channels lie between the SCHEME key and the end of its CHANNELS list.
                connectList = get_PARAM(Cfile(1), "<KEY>SCHEME</KEY>", "</CHANNELS>")

        End Select


        ' Each CHANNEL element becomes one line, with defaults for missing parts (base address 0,
        ' format ####0, 2 bytes, multiplier 1, offset 0, type 2); the loop stops when no channel
        ' is found or 20 characters or fewer remain.
        While connectList.Length > 20
            MyChan = get_PARAM(connectList, "<CHANNEL", "</CHANNEL>")
            If MyChan = "" Then Exit While

            re = get_PARAM(MyChan, "<ADDRESSOFFSET>", "</")
            If (re = "") Then re = get_PARAM(MyChan, "<BASEADDRESS>", "</", "0")
            im = get_PARAM(MyChan, "<LABEL>", "</")
            cm = get_PARAM(MyChan, "<UNITS>", "</")
            rn = get_PARAM(MyChan, "<FORMAT>", "</", "####0")
            rj = get_PARAM(MyChan, "<NUMBERBYTES>", "</", "2")
            ly = get_PARAM(MyChan, "<MULTIPLIER>", "</", "1")
            st = get_PARAM(MyChan, "<OFFSET>", "</", "0")
            tp = get_PARAM(MyChan, "<INPUTDATATYPE>", "</", "2")
            ' Field order matches load_channel_DESCR: label, offset, bytes, type, gain, offset,
            ' format, unit.
            ChannelList = ChannelList + im + "," + re + "," + rj + "," + tp + "," + ly + "," + st + "," + rn + "," + cm + vbCr
            connectList = Right(connectList, connectList.Length - InStr(connectList, "</CHANNEL>") - 9)

        End While
        Dim sd As System.Text.Encoding = System.Text.Encoding.ASCII
        read_XML = sd.GetBytes(ChannelList)

    End Function
    ''' <summary>
    ''' Reads size bytes from addr in 512-byte GETMEM chunks as text, each cut at its first null. A
    ''' chunk whose read fails gives "" and clears dev_FTU, so no cut description is kept and the
    ''' next status reads both descriptions again.
    ''' </summary>
    Public Function get_channel_DESCR(ByVal addr As Integer, ByVal size As Integer) As String
        Dim v As Integer
        get_channel_DESCR = ""
        v = 0
        While (size)
            ' Chunks of 512 bytes, so a 700-byte description is read as 512 and 188.
            If (size) > &H200 Then v = &H200 Else v = size

            ReDim WBUF(7)
            WBUF(0) = MF.com_ADDR
            WBUF(1) = com_GETMEM
            U16tobyte(WBUF, 2, v)
            U32tobyte(WBUF, 4, addr)
            ' Reply text starts at RBUF(2).
            If sendreceive_FRAME(2 + v + 2, 3, 300, "Cancel") = 0 Then get_channel_DESCR += bytetostring(RBUF, 2, v) Else MF.dev_FTU = "" : Return ""
            size -= v
            addr += v
        End While

    End Function
    ' load channel configuration register list from string 
    Public Sub load_channel_DESCR(ByVal s As String)
        Dim CbChan() As String ' Configuration Channel String details 
        Dim MyChan() As String
        Dim chanPos As Integer
        Dim EndOfStringPosition As Integer

        ' Lines end with vbCr, so the piece after the last one is skipped; a final line without
        ' its vbCr is lost, and an empty string leaves the arrays as they were.
        CbChan = Split(s, vbCr)
        EndOfStringPosition = CbChan.Length - 2
        For chanPos = 0 To EndOfStringPosition

            MyChan = Split(CbChan(chanPos), ",")


            ' Each array is resized to chanPos + 1, so after the loop they hold one entry per line
            ' and a shorter list shrinks them; "Battery,104,2,2,0.01,0,#0.00, Volts" fills the
            ' eight arrays in that order, and a line with fewer than eight fields raises an index
            ' error.
            ReDim Preserve LABEL(chanPos)
            LABEL(chanPos) = MyChan(0)
            ReDim Preserve ADOFF(chanPos)
            ADOFF(chanPos) = MyChan(1)
            ReDim Preserve SIZE(chanPos)
            SIZE(chanPos) = MyChan(2)
            ReDim Preserve TYPE(chanPos)
            TYPE(chanPos) = MyChan(3)

            ReDim Preserve GAIN(chanPos)
            GAIN(chanPos) = MyChan(4)
            ReDim Preserve OFFSET(chanPos)
            OFFSET(chanPos) = (MyChan(5))
            ReDim Preserve USE(chanPos)
            USE(chanPos) = MyChan(6)
            ReDim Preserve UNIT(chanPos)
            UNIT(chanPos) = MyChan(7)

        Next
    End Sub


    ''' <summary>
    ''' Returns the text after the first f up to the next t, or d when f is absent: for s =
    ''' "&lt;A&gt;12&lt;/A&gt;" and f = "&lt;A&gt;", i goes from 1 to 3, the rest is "12&lt;/A&gt;",
    ''' "&lt;/" is found at 3 and the result is "12".
    ''' </summary>
    Public Function get_PARAM(ByVal s As String, ByVal f As String, Optional ByVal t As String = "</", Optional ByVal d As String = "") As String
        Dim i, j As Integer

        i = InStr(s, f)
        If (i = 0) Then Return d
        ' i becomes the 0-based index just past f.
        i += f.Length - 1
        j = InStr(s.Substring(i), t)
        Return s.Substring(i, j - 1)
    End Function
    ''' <summary>
    ''' Formats one channel from bytes a at i: type 0 joins two signed-byte values at i and i + 2
    ''' with " / ", type 6 gives a date from epoch seconds plus o, type 9 sz bytes of text, and
    ''' other types value * g + o in format f, padded left to p characters and then the unit.
    ''' Battery raw 1234 with gain 0.01 gives 12.34.
    ''' </summary>
    Public Function par_FORM(ByVal a() As Byte, ByVal i As UInt16, ByVal sz As UInt16, ByVal t As UInt16, ByVal g As Double, ByVal o As Double, ByVal f As String, ByVal p As UInt16, Optional ByVal u As String = "") As String
        Dim sbuf As String
        Select Case t
            Case 0
                sbuf = Format(par_CONV(a, i, t) * g + o, f) + " / " + Format(par_CONV(a, i + 2, t) * g + o, f)
                Return sbuf + u
            Case 6
                Return Format(fromEpoch(CUInt(byteto32(a, i) + o)), MF.DateFormat + MF.TimeFormat)
            Case 9
                Return bytetostring(a, i, sz)
            Case Else
                sbuf = Format(par_CONV(a, i, t) * g + o, f)
        End Select
        Return sbuf.PadLeft(p) + u
    End Function

    ''' <summary>
    ''' Reads the raw value for type t: 0 signed byte, 2 and 3 unsigned and signed 16 bits, 4 and 5
    ''' unsigned and signed 32 bits; any other type reads as 0.
    ''' </summary>
    Public Function par_CONV(ByVal a() As Byte, ByRef i As UInt16, ByVal t As UInt16) As Long
        Select Case t
            Case 0 : Return byteto8S(a, i)
            Case 2 : Return byteto16(a, i)
            Case 3 : Return byteto16S(a, i)
            Case 4 : Return byteto32(a, i)
            Case 5 : Return byteto32S(a, i)
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Opens the saved or automatic port; on failure it clears the saved COMMS settings and resets
    ''' port, type and baud to AUTO so the next attempt searches again. On success it shows the line
    ''' settings, with parity 1 as O, 2 as E and anything else as N, refreshes the status panel and
    ''' saves the working port, type and baud.
    ''' </summary>
    Public Function find_QSD() As Boolean
        If com_OPEN(com_PORTNAME, com_TYPE) = False Then
            Try
                ' DeleteSetting raises an error when the section does not exist, so that error is
                ' ignored.
                DeleteSetting("SONIC", "COMMS")
            Catch ex As Exception

            End Try

            MF.ComState.Text = "COM Port or QSD not-found. Check connection and try again"
            com_PORTNAME = "AUTO"
            com_TYPE = "AUTO"
            com_BAUDRATE = "AUTO"
            Return False
        End If
        Dim sz As String = "N"
        If com_PARITY = 1 Then sz = "O" Else If com_PARITY = 2 Then sz = "E"
        MF.ComState.Text = "Using " + com_PORTNAME + " - " + com_BAUDRATE + " 8-" + sz + "-" & com_STOPBITS & " via " + com_TYPE
        DisplayStatus()
        SaveSetting("SONIC", "COMMS", "PORT", com_PORTNAME)
        SaveSetting("SONIC", "COMMS", "TYPE", com_TYPE)
        SaveSetting("SONIC", "COMMS", "BAUD", com_BAUDRATE)
        Return True
    End Function

End Module
