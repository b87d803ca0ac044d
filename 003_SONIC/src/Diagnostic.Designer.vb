Partial Class Diagnostic
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Sleep = New System.Windows.Forms.Button()
        Me.Wake = New System.Windows.Forms.Button()
        Me.CommsTest = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.DSO = New System.Windows.Forms.Button()
        Me.Message = New System.Windows.Forms.Label()
        Me.CRC = New System.Windows.Forms.Button()
        Me.DIAGreturn = New System.Windows.Forms.Button()
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.DSOGroup = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.DCBalCB = New System.Windows.Forms.CheckBox()
        Me.PWGroup = New System.Windows.Forms.GroupBox()
        Me.Piezos = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.PWDburst = New System.Windows.Forms.NumericUpDown()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.PWDrssi = New System.Windows.Forms.NumericUpDown()
        Me.PWDStats = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.PWDgate = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.PWDrange = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.PWDdisplay = New System.Windows.Forms.ComboBox()
        Me.CBVAuto = New System.Windows.Forms.CheckBox()
        Me.CB32Bit = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.HPiirLBL = New System.Windows.Forms.Label()
        Me.HPiirUPDN = New System.Windows.Forms.NumericUpDown()
        Me.Chan2on = New System.Windows.Forms.CheckBox()
        Me.Chan2 = New System.Windows.Forms.TextBox()
        Me.H_Sample = New System.Windows.Forms.Label()
        Me.AGain = New System.Windows.Forms.NumericUpDown()
        Me.Start = New System.Windows.Forms.Button()
        Me.DGain = New System.Windows.Forms.NumericUpDown()
        Me.DriveLabel = New System.Windows.Forms.Label()
        Me.BitsLabel = New System.Windows.Forms.Label()
        Me.V_Scale = New System.Windows.Forms.Label()
        Me.SampleLabel = New System.Windows.Forms.Label()
        Me.Readcsv = New System.Windows.Forms.Button()
        Me.RECcsv = New System.Windows.Forms.Button()
        Me.PB1 = New System.Windows.Forms.PictureBox()
        Me.Samples_UpDown = New System.Windows.Forms.NumericUpDown()
        Me.XLbl = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Run = New System.Windows.Forms.Button()
        Me.XTBar = New System.Windows.Forms.TrackBar()
        Me.CVSUpDn = New System.Windows.Forms.NumericUpDown()
        Me.Chan2Label = New System.Windows.Forms.Label()
        Me.Chan1Label = New System.Windows.Forms.Label()
        Me.Trig1 = New System.Windows.Forms.Button()
        Me.XZoom = New System.Windows.Forms.NumericUpDown()
        Me.Heading = New System.Windows.Forms.Label()
        Me.Chan1 = New System.Windows.Forms.NumericUpDown()
        Me.SmpRate = New System.Windows.Forms.NumericUpDown()
        Me.H_Scale = New System.Windows.Forms.Label()
        Me.PkBox = New System.Windows.Forms.ComboBox()
        Me.WinBox = New System.Windows.Forms.ComboBox()
        Me.FFTButton = New System.Windows.Forms.Button()
        Me.AutoCB = New System.Windows.Forms.CheckBox()
        Me.FFTGroup = New System.Windows.Forms.GroupBox()
        Me.DebugBox = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FltBox = New System.Windows.Forms.ComboBox()
        Me.AvUpDn = New System.Windows.Forms.NumericUpDown()
        Me.AvTB = New System.Windows.Forms.TextBox()
        Me.FOBox = New System.Windows.Forms.ComboBox()
        Me.AvCB = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PostHpfBinsTB = New System.Windows.Forms.TextBox()
        Me.FFTBox = New System.Windows.Forms.ComboBox()
        Me.PostFilCB = New System.Windows.Forms.CheckBox()
        Me.PWTestGB = New System.Windows.Forms.GroupBox()
        Me.PWLinkBT = New System.Windows.Forms.Button()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.PWTDelay = New System.Windows.Forms.NumericUpDown()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.PWTUpdate = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.PWTRespWidth = New System.Windows.Forms.NumericUpDown()
        Me.PWTAddr = New System.Windows.Forms.NumericUpDown()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.PWTRetrig = New System.Windows.Forms.NumericUpDown()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.PWTestfq = New System.Windows.Forms.NumericUpDown()
        Me.SigGenBT = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.DSOGroup.SuspendLayout()
        Me.PWGroup.SuspendLayout()
        CType(Me.PWDburst, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PWDrssi, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PWDgate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PWDrange, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HPiirUPDN, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AGain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PB1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Samples_UpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.XTBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CVSUpDn, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.XZoom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Chan1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SmpRate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FFTGroup.SuspendLayout()
        CType(Me.AvUpDn, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PWTestGB.SuspendLayout()
        CType(Me.PWTDelay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PWTRespWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PWTAddr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PWTRetrig, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PWTestfq, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Sleep
        '
        Me.Sleep.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Sleep.Location = New System.Drawing.Point(13, 12)
        Me.Sleep.Name = "Sleep"
        Me.Sleep.Size = New System.Drawing.Size(100, 23)
        Me.Sleep.TabIndex = 0
        Me.Sleep.Text = "Sleep QSD"
        Me.Sleep.UseVisualStyleBackColor = True
        '
        'Wake
        '
        Me.Wake.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Wake.Location = New System.Drawing.Point(13, 41)
        Me.Wake.Name = "Wake"
        Me.Wake.Size = New System.Drawing.Size(100, 23)
        Me.Wake.TabIndex = 1
        Me.Wake.Text = "Wake QSD"
        Me.Wake.UseVisualStyleBackColor = True
        '
        'CommsTest
        '
        Me.CommsTest.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CommsTest.Location = New System.Drawing.Point(13, 70)
        Me.CommsTest.Name = "CommsTest"
        Me.CommsTest.Size = New System.Drawing.Size(100, 23)
        Me.CommsTest.TabIndex = 2
        Me.CommsTest.Text = "Comms Test"
        Me.CommsTest.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'DSO
        '
        Me.DSO.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DSO.Location = New System.Drawing.Point(13, 128)
        Me.DSO.Name = "DSO"
        Me.DSO.Size = New System.Drawing.Size(100, 23)
        Me.DSO.TabIndex = 4
        Me.DSO.Text = "DSO"
        Me.DSO.UseVisualStyleBackColor = True
        '
        'Message
        '
        Me.Message.AutoSize = True
        Me.Message.Location = New System.Drawing.Point(10, 283)
        Me.Message.Name = "Message"
        Me.Message.Size = New System.Drawing.Size(57, 13)
        Me.Message.TabIndex = 17
        Me.Message.Text = "Message"
        '
        'CRC
        '
        Me.CRC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CRC.Location = New System.Drawing.Point(13, 99)
        Me.CRC.Name = "CRC"
        Me.CRC.Size = New System.Drawing.Size(100, 23)
        Me.CRC.TabIndex = 18
        Me.CRC.Text = "CRC + Build"
        Me.CRC.UseVisualStyleBackColor = True
        '
        'DIAGreturn
        '
        Me.DIAGreturn.BackColor = System.Drawing.Color.SkyBlue
        Me.DIAGreturn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DIAGreturn.Location = New System.Drawing.Point(13, 257)
        Me.DIAGreturn.Name = "DIAGreturn"
        Me.DIAGreturn.Size = New System.Drawing.Size(100, 23)
        Me.DIAGreturn.TabIndex = 19
        Me.DIAGreturn.Text = "&Return"
        Me.DIAGreturn.UseVisualStyleBackColor = False
        '
        'Timer2
        '
        Me.Timer2.Interval = 3000
        '
        'DSOGroup
        '
        Me.DSOGroup.Controls.Add(Me.Label9)
        Me.DSOGroup.Controls.Add(Me.DCBalCB)
        Me.DSOGroup.Controls.Add(Me.PWGroup)
        Me.DSOGroup.Controls.Add(Me.CBVAuto)
        Me.DSOGroup.Controls.Add(Me.CB32Bit)
        Me.DSOGroup.Controls.Add(Me.Label2)
        Me.DSOGroup.Controls.Add(Me.HPiirLBL)
        Me.DSOGroup.Controls.Add(Me.HPiirUPDN)
        Me.DSOGroup.Controls.Add(Me.Chan2on)
        Me.DSOGroup.Controls.Add(Me.Chan2)
        Me.DSOGroup.Controls.Add(Me.H_Sample)
        Me.DSOGroup.Controls.Add(Me.AGain)
        Me.DSOGroup.Controls.Add(Me.Start)
        Me.DSOGroup.Controls.Add(Me.DGain)
        Me.DSOGroup.Controls.Add(Me.DriveLabel)
        Me.DSOGroup.Controls.Add(Me.BitsLabel)
        Me.DSOGroup.Controls.Add(Me.V_Scale)
        Me.DSOGroup.Controls.Add(Me.SampleLabel)
        Me.DSOGroup.Controls.Add(Me.Readcsv)
        Me.DSOGroup.Controls.Add(Me.RECcsv)
        Me.DSOGroup.Controls.Add(Me.PB1)
        Me.DSOGroup.Controls.Add(Me.Samples_UpDown)
        Me.DSOGroup.Controls.Add(Me.XLbl)
        Me.DSOGroup.Controls.Add(Me.Label4)
        Me.DSOGroup.Controls.Add(Me.Run)
        Me.DSOGroup.Controls.Add(Me.XTBar)
        Me.DSOGroup.Controls.Add(Me.CVSUpDn)
        Me.DSOGroup.Controls.Add(Me.Chan2Label)
        Me.DSOGroup.Controls.Add(Me.Chan1Label)
        Me.DSOGroup.Controls.Add(Me.Trig1)
        Me.DSOGroup.Controls.Add(Me.XZoom)
        Me.DSOGroup.Controls.Add(Me.Heading)
        Me.DSOGroup.Controls.Add(Me.Chan1)
        Me.DSOGroup.Controls.Add(Me.SmpRate)
        Me.DSOGroup.Controls.Add(Me.H_Scale)
        Me.DSOGroup.Location = New System.Drawing.Point(151, -5)
        Me.DSOGroup.Name = "DSOGroup"
        Me.DSOGroup.Size = New System.Drawing.Size(703, 409)
        Me.DSOGroup.TabIndex = 36
        Me.DSOGroup.TabStop = False
        Me.DSOGroup.Visible = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(189, 360)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(63, 13)
        Me.Label9.TabIndex = 67
        Me.Label9.Text = "IQ DC Bal"
        '
        'DCBalCB
        '
        Me.DCBalCB.AutoSize = True
        Me.DCBalCB.Location = New System.Drawing.Point(207, 379)
        Me.DCBalCB.Name = "DCBalCB"
        Me.DCBalCB.Size = New System.Drawing.Size(15, 14)
        Me.DCBalCB.TabIndex = 66
        Me.DCBalCB.UseVisualStyleBackColor = True
        '
        'PWGroup
        '
        Me.PWGroup.Controls.Add(Me.Piezos)
        Me.PWGroup.Controls.Add(Me.Label15)
        Me.PWGroup.Controls.Add(Me.PWDburst)
        Me.PWGroup.Controls.Add(Me.Label8)
        Me.PWGroup.Controls.Add(Me.PWDrssi)
        Me.PWGroup.Controls.Add(Me.PWDStats)
        Me.PWGroup.Controls.Add(Me.Label7)
        Me.PWGroup.Controls.Add(Me.PWDgate)
        Me.PWGroup.Controls.Add(Me.Label6)
        Me.PWGroup.Controls.Add(Me.PWDrange)
        Me.PWGroup.Controls.Add(Me.Label5)
        Me.PWGroup.Controls.Add(Me.PWDdisplay)
        Me.PWGroup.Location = New System.Drawing.Point(343, 10)
        Me.PWGroup.Name = "PWGroup"
        Me.PWGroup.Size = New System.Drawing.Size(170, 275)
        Me.PWGroup.TabIndex = 65
        Me.PWGroup.TabStop = False
        Me.PWGroup.Visible = False
        '
        'Piezos
        '
        Me.Piezos.FormattingEnabled = True
        Me.Piezos.Items.AddRange(New Object() {"DUAL PIEZOS", "SINGLE PIEZO"})
        Me.Piezos.Location = New System.Drawing.Point(31, 230)
        Me.Piezos.Name = "Piezos"
        Me.Piezos.Size = New System.Drawing.Size(115, 21)
        Me.Piezos.TabIndex = 12
        Me.Piezos.Text = "DUAL PIEZOS"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(28, 94)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(55, 13)
        Me.Label15.TabIndex = 11
        Me.Label15.Text = "Burst uS"
        '
        'PWDburst
        '
        Me.PWDburst.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.PWDburst.Location = New System.Drawing.Point(107, 92)
        Me.PWDburst.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.PWDburst.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.PWDburst.Name = "PWDburst"
        Me.PWDburst.Size = New System.Drawing.Size(40, 20)
        Me.PWDburst.TabIndex = 10
        Me.PWDburst.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(28, 70)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(66, 13)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "Squelch %"
        '
        'PWDrssi
        '
        Me.PWDrssi.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.PWDrssi.Location = New System.Drawing.Point(107, 68)
        Me.PWDrssi.Name = "PWDrssi"
        Me.PWDrssi.Size = New System.Drawing.Size(40, 20)
        Me.PWDrssi.TabIndex = 8
        '
        'PWDStats
        '
        Me.PWDStats.AutoSize = True
        Me.PWDStats.Location = New System.Drawing.Point(6, 118)
        Me.PWDStats.Name = "PWDStats"
        Me.PWDStats.Size = New System.Drawing.Size(36, 13)
        Me.PWDStats.TabIndex = 7
        Me.PWDStats.Text = "Stats"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(28, 46)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(68, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Gate Bin #"
        '
        'PWDgate
        '
        Me.PWDgate.Location = New System.Drawing.Point(106, 44)
        Me.PWDgate.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.PWDgate.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.PWDgate.Name = "PWDgate"
        Me.PWDgate.Size = New System.Drawing.Size(40, 20)
        Me.PWDgate.TabIndex = 5
        Me.PWDgate.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(28, 22)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 13)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Range Bins"
        '
        'PWDrange
        '
        Me.PWDrange.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PWDrange.Location = New System.Drawing.Point(106, 20)
        Me.PWDrange.Maximum = New Decimal(New Integer() {32, 0, 0, 0})
        Me.PWDrange.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.PWDrange.Name = "PWDrange"
        Me.PWDrange.Size = New System.Drawing.Size(41, 20)
        Me.PWDrange.TabIndex = 3
        Me.PWDrange.Value = New Decimal(New Integer() {16, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(24, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(133, 17)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "PWD CONTROLS"
        '
        'PWDdisplay
        '
        Me.PWDdisplay.FormattingEnabled = True
        Me.PWDdisplay.Items.AddRange(New Object() {"PHASE SHIFT", "TIME DOMAIN"})
        Me.PWDdisplay.Location = New System.Drawing.Point(30, 254)
        Me.PWDdisplay.Name = "PWDdisplay"
        Me.PWDdisplay.Size = New System.Drawing.Size(116, 21)
        Me.PWDdisplay.TabIndex = 0
        Me.PWDdisplay.Text = "PHASE SHIFT"
        '
        'CBVAuto
        '
        Me.CBVAuto.AutoSize = True
        Me.CBVAuto.Location = New System.Drawing.Point(318, 327)
        Me.CBVAuto.Name = "CBVAuto"
        Me.CBVAuto.Size = New System.Drawing.Size(52, 17)
        Me.CBVAuto.TabIndex = 64
        Me.CBVAuto.Text = "Auto"
        Me.CBVAuto.UseVisualStyleBackColor = True
        '
        'CB32Bit
        '
        Me.CB32Bit.AutoSize = True
        Me.CB32Bit.Location = New System.Drawing.Point(261, 327)
        Me.CB32Bit.Name = "CB32Bit"
        Me.CB32Bit.Size = New System.Drawing.Size(59, 17)
        Me.CB32Bit.TabIndex = 63
        Me.CB32Bit.Text = "32 Bit"
        Me.CB32Bit.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(111, 360)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(71, 13)
        Me.Label2.TabIndex = 62
        Me.Label2.Text = "HP Filter fc"
        '
        'HPiirLBL
        '
        Me.HPiirLBL.AutoSize = True
        Me.HPiirLBL.Location = New System.Drawing.Point(157, 384)
        Me.HPiirLBL.Name = "HPiirLBL"
        Me.HPiirLBL.Size = New System.Drawing.Size(33, 13)
        Me.HPiirLBL.TabIndex = 61
        Me.HPiirLBL.Text = "0 Hz"
        '
        'HPiirUPDN
        '
        Me.HPiirUPDN.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HPiirUPDN.Location = New System.Drawing.Point(114, 376)
        Me.HPiirUPDN.Maximum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.HPiirUPDN.Name = "HPiirUPDN"
        Me.HPiirUPDN.Size = New System.Drawing.Size(37, 26)
        Me.HPiirUPDN.TabIndex = 60
        '
        'Chan2on
        '
        Me.Chan2on.AutoSize = True
        Me.Chan2on.Checked = True
        Me.Chan2on.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Chan2on.Location = New System.Drawing.Point(207, 316)
        Me.Chan2on.Name = "Chan2on"
        Me.Chan2on.Size = New System.Drawing.Size(15, 14)
        Me.Chan2on.TabIndex = 48
        Me.Chan2on.UseVisualStyleBackColor = True
        '
        'Chan2
        '
        Me.Chan2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chan2.ForeColor = System.Drawing.Color.Blue
        Me.Chan2.Location = New System.Drawing.Point(183, 308)
        Me.Chan2.Name = "Chan2"
        Me.Chan2.Size = New System.Drawing.Size(18, 26)
        Me.Chan2.TabIndex = 37
        Me.Chan2.Text = "5"
        '
        'H_Sample
        '
        Me.H_Sample.AutoSize = True
        Me.H_Sample.Location = New System.Drawing.Point(403, 322)
        Me.H_Sample.Name = "H_Sample"
        Me.H_Sample.Size = New System.Drawing.Size(75, 13)
        Me.H_Sample.TabIndex = 36
        Me.H_Sample.Text = "625 us/Smp"
        '
        'AGain
        '
        Me.AGain.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AGain.Location = New System.Drawing.Point(318, 379)
        Me.AGain.Maximum = New Decimal(New Integer() {7, 0, 0, 0})
        Me.AGain.Name = "AGain"
        Me.AGain.Size = New System.Drawing.Size(44, 26)
        Me.AGain.TabIndex = 22
        Me.AGain.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Start
        '
        Me.Start.BackColor = System.Drawing.Color.LightGreen
        Me.Start.Location = New System.Drawing.Point(0, 311)
        Me.Start.Name = "Start"
        Me.Start.Size = New System.Drawing.Size(82, 26)
        Me.Start.TabIndex = 29
        Me.Start.Text = "START"
        Me.Start.UseVisualStyleBackColor = False
        '
        'DGain
        '
        Me.DGain.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DGain.Location = New System.Drawing.Point(318, 347)
        Me.DGain.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.DGain.Name = "DGain"
        Me.DGain.Size = New System.Drawing.Size(44, 26)
        Me.DGain.TabIndex = 26
        '
        'DriveLabel
        '
        Me.DriveLabel.AutoSize = True
        Me.DriveLabel.Location = New System.Drawing.Point(258, 379)
        Me.DriveLabel.Name = "DriveLabel"
        Me.DriveLabel.Size = New System.Drawing.Size(46, 26)
        Me.DriveLabel.TabIndex = 35
        Me.DriveLabel.Text = "Analog" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Gain"
        '
        'BitsLabel
        '
        Me.BitsLabel.AutoSize = True
        Me.BitsLabel.Location = New System.Drawing.Point(258, 345)
        Me.BitsLabel.Name = "BitsLabel"
        Me.BitsLabel.Size = New System.Drawing.Size(47, 26)
        Me.BitsLabel.TabIndex = 27
        Me.BitsLabel.Text = "Digital " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Gain"
        '
        'V_Scale
        '
        Me.V_Scale.AutoSize = True
        Me.V_Scale.Location = New System.Drawing.Point(258, 309)
        Me.V_Scale.Name = "V_Scale"
        Me.V_Scale.Size = New System.Drawing.Size(82, 13)
        Me.V_Scale.TabIndex = 32
        Me.V_Scale.Text = "900 mV / Div"
        '
        'SampleLabel
        '
        Me.SampleLabel.AutoSize = True
        Me.SampleLabel.Location = New System.Drawing.Point(403, 383)
        Me.SampleLabel.Name = "SampleLabel"
        Me.SampleLabel.Size = New System.Drawing.Size(83, 13)
        Me.SampleLabel.TabIndex = 34
        Me.SampleLabel.Text = "512  Samples"
        '
        'Readcsv
        '
        Me.Readcsv.Location = New System.Drawing.Point(534, 373)
        Me.Readcsv.Name = "Readcsv"
        Me.Readcsv.Size = New System.Drawing.Size(110, 26)
        Me.Readcsv.TabIndex = 59
        Me.Readcsv.Text = "DIRECT"
        Me.Readcsv.UseVisualStyleBackColor = True
        '
        'RECcsv
        '
        Me.RECcsv.Location = New System.Drawing.Point(533, 345)
        Me.RECcsv.Name = "RECcsv"
        Me.RECcsv.Size = New System.Drawing.Size(160, 22)
        Me.RECcsv.TabIndex = 25
        Me.RECcsv.Text = "RECORDING to .CSV"
        Me.RECcsv.UseVisualStyleBackColor = True
        '
        'PB1
        '
        Me.PB1.BackColor = System.Drawing.Color.FloralWhite
        Me.PB1.Location = New System.Drawing.Point(0, 10)
        Me.PB1.Name = "PB1"
        Me.PB1.Size = New System.Drawing.Size(513, 276)
        Me.PB1.TabIndex = 6
        Me.PB1.TabStop = False
        '
        'Samples_UpDown
        '
        Me.Samples_UpDown.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Samples_UpDown.Location = New System.Drawing.Point(492, 377)
        Me.Samples_UpDown.Maximum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.Samples_UpDown.Name = "Samples_UpDown"
        Me.Samples_UpDown.Size = New System.Drawing.Size(18, 26)
        Me.Samples_UpDown.TabIndex = 33
        '
        'XLbl
        '
        Me.XLbl.AutoSize = True
        Me.XLbl.Location = New System.Drawing.Point(531, 322)
        Me.XLbl.Name = "XLbl"
        Me.XLbl.Size = New System.Drawing.Size(29, 13)
        Me.XLbl.TabIndex = 44
        Me.XLbl.Text = "kHz"
        Me.XLbl.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(403, 350)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(50, 13)
        Me.Label4.TabIndex = 21
        Me.Label4.Text = "Zoom X"
        '
        'Run
        '
        Me.Run.Location = New System.Drawing.Point(0, 343)
        Me.Run.Name = "Run"
        Me.Run.Size = New System.Drawing.Size(82, 26)
        Me.Run.TabIndex = 24
        Me.Run.Text = "RUN/STOP"
        Me.Run.UseVisualStyleBackColor = True
        '
        'XTBar
        '
        Me.XTBar.Location = New System.Drawing.Point(533, 288)
        Me.XTBar.Maximum = 15
        Me.XTBar.Name = "XTBar"
        Me.XTBar.Size = New System.Drawing.Size(161, 45)
        Me.XTBar.TabIndex = 43
        '
        'CVSUpDn
        '
        Me.CVSUpDn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CVSUpDn.Location = New System.Drawing.Point(649, 373)
        Me.CVSUpDn.Name = "CVSUpDn"
        Me.CVSUpDn.Size = New System.Drawing.Size(44, 26)
        Me.CVSUpDn.TabIndex = 47
        Me.CVSUpDn.Visible = False
        '
        'Chan2Label
        '
        Me.Chan2Label.AutoSize = True
        Me.Chan2Label.ForeColor = System.Drawing.Color.Blue
        Me.Chan2Label.Location = New System.Drawing.Point(180, 340)
        Me.Chan2Label.Name = "Chan2Label"
        Me.Chan2Label.Size = New System.Drawing.Size(48, 13)
        Me.Chan2Label.TabIndex = 31
        Me.Chan2Label.Text = "unused"
        '
        'Chan1Label
        '
        Me.Chan1Label.AutoSize = True
        Me.Chan1Label.ForeColor = System.Drawing.Color.Red
        Me.Chan1Label.Location = New System.Drawing.Point(111, 340)
        Me.Chan1Label.Name = "Chan1Label"
        Me.Chan1Label.Size = New System.Drawing.Size(55, 13)
        Me.Chan1Label.TabIndex = 30
        Me.Chan1Label.Text = "DOP00A"
        '
        'Trig1
        '
        Me.Trig1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Trig1.Location = New System.Drawing.Point(0, 375)
        Me.Trig1.Name = "Trig1"
        Me.Trig1.Size = New System.Drawing.Size(82, 26)
        Me.Trig1.TabIndex = 16
        Me.Trig1.Text = "Velocity"
        Me.Trig1.UseVisualStyleBackColor = True
        '
        'XZoom
        '
        Me.XZoom.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XZoom.Location = New System.Drawing.Point(467, 341)
        Me.XZoom.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.XZoom.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.XZoom.Name = "XZoom"
        Me.XZoom.Size = New System.Drawing.Size(43, 26)
        Me.XZoom.TabIndex = 20
        Me.XZoom.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Heading
        '
        Me.Heading.AutoSize = True
        Me.Heading.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Heading.Location = New System.Drawing.Point(0, 289)
        Me.Heading.Name = "Heading"
        Me.Heading.Size = New System.Drawing.Size(501, 17)
        Me.Heading.TabIndex = 28
        Me.Heading.Text = "Trigger Select   1 - CHAN - 2          Vertical  (Y)         Horizontal (X)"
        '
        'Chan1
        '
        Me.Chan1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Chan1.ForeColor = System.Drawing.Color.Red
        Me.Chan1.Location = New System.Drawing.Point(114, 309)
        Me.Chan1.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.Chan1.Name = "Chan1"
        Me.Chan1.Size = New System.Drawing.Size(37, 26)
        Me.Chan1.TabIndex = 9
        Me.Chan1.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'SmpRate
        '
        Me.SmpRate.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SmpRate.Location = New System.Drawing.Point(492, 309)
        Me.SmpRate.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.SmpRate.Name = "SmpRate"
        Me.SmpRate.Size = New System.Drawing.Size(18, 26)
        Me.SmpRate.TabIndex = 13
        Me.SmpRate.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'H_Scale
        '
        Me.H_Scale.AutoSize = True
        Me.H_Scale.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.H_Scale.Location = New System.Drawing.Point(403, 309)
        Me.H_Scale.Name = "H_Scale"
        Me.H_Scale.Size = New System.Drawing.Size(69, 13)
        Me.H_Scale.TabIndex = 14
        Me.H_Scale.Text = "20ms / Div"
        '
        'PkBox
        '
        Me.PkBox.FormattingEnabled = True
        Me.PkBox.Items.AddRange(New Object() {"MEDIAN", "MAXIMUM"})
        Me.PkBox.Location = New System.Drawing.Point(36, 190)
        Me.PkBox.Name = "PkBox"
        Me.PkBox.Size = New System.Drawing.Size(123, 21)
        Me.PkBox.TabIndex = 39
        Me.PkBox.Text = "PEAK DETECT"
        '
        'WinBox
        '
        Me.WinBox.FormattingEnabled = True
        Me.WinBox.Items.AddRange(New Object() {"BLACKMAN HARRIS", "HAMMING", "WELCH", "NOTCH", "RECTANGLE", "HANN", "TRIANGLE", "BLACKMANN", "FLAT TOP"})
        Me.WinBox.Location = New System.Drawing.Point(38, 30)
        Me.WinBox.Name = "WinBox"
        Me.WinBox.Size = New System.Drawing.Size(121, 21)
        Me.WinBox.TabIndex = 38
        Me.WinBox.Text = "WINDOWING"
        '
        'FFTButton
        '
        Me.FFTButton.Location = New System.Drawing.Point(13, 157)
        Me.FFTButton.Name = "FFTButton"
        Me.FFTButton.Size = New System.Drawing.Size(100, 23)
        Me.FFTButton.TabIndex = 37
        Me.FFTButton.Text = "FFT"
        Me.FFTButton.UseVisualStyleBackColor = True
        Me.FFTButton.Visible = False
        '
        'AutoCB
        '
        Me.AutoCB.AutoSize = True
        Me.AutoCB.Location = New System.Drawing.Point(10, 217)
        Me.AutoCB.Name = "AutoCB"
        Me.AutoCB.Size = New System.Drawing.Size(101, 17)
        Me.AutoCB.TabIndex = 46
        Me.AutoCB.Text = "  Auto Centre"
        Me.AutoCB.UseVisualStyleBackColor = True
        '
        'FFTGroup
        '
        Me.FFTGroup.Controls.Add(Me.DebugBox)
        Me.FFTGroup.Controls.Add(Me.Label1)
        Me.FFTGroup.Controls.Add(Me.FltBox)
        Me.FFTGroup.Controls.Add(Me.AvUpDn)
        Me.FFTGroup.Controls.Add(Me.AvTB)
        Me.FFTGroup.Controls.Add(Me.FOBox)
        Me.FFTGroup.Controls.Add(Me.AvCB)
        Me.FFTGroup.Controls.Add(Me.Label3)
        Me.FFTGroup.Controls.Add(Me.PostHpfBinsTB)
        Me.FFTGroup.Controls.Add(Me.FFTBox)
        Me.FFTGroup.Controls.Add(Me.PostFilCB)
        Me.FFTGroup.Controls.Add(Me.AutoCB)
        Me.FFTGroup.Controls.Add(Me.WinBox)
        Me.FFTGroup.Controls.Add(Me.PkBox)
        Me.FFTGroup.Location = New System.Drawing.Point(685, -5)
        Me.FFTGroup.Name = "FFTGroup"
        Me.FFTGroup.Size = New System.Drawing.Size(172, 286)
        Me.FFTGroup.TabIndex = 47
        Me.FFTGroup.TabStop = False
        Me.FFTGroup.Visible = False
        '
        'DebugBox
        '
        Me.DebugBox.DisplayMember = "1"
        Me.DebugBox.FormattingEnabled = True
        Me.DebugBox.Items.AddRange(New Object() {"DEBUG OFF", "FFT DISPLAY", "FFT TRACE", "FFT TEST DATA"})
        Me.DebugBox.Location = New System.Drawing.Point(36, 240)
        Me.DebugBox.Name = "DebugBox"
        Me.DebugBox.Size = New System.Drawing.Size(121, 21)
        Me.DebugBox.TabIndex = 68
        Me.DebugBox.Text = "DEBUG OFF"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(128, 167)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(31, 13)
        Me.Label1.TabIndex = 67
        Me.Label1.Text = "Bins"
        '
        'FltBox
        '
        Me.FltBox.FormattingEnabled = True
        Me.FltBox.Items.AddRange(New Object() {"MOVING AVG", "CONVOLUTION"})
        Me.FltBox.Location = New System.Drawing.Point(38, 137)
        Me.FltBox.Name = "FltBox"
        Me.FltBox.Size = New System.Drawing.Size(121, 21)
        Me.FltBox.TabIndex = 66
        Me.FltBox.Text = "FILTERING"
        '
        'AvUpDn
        '
        Me.AvUpDn.Location = New System.Drawing.Point(38, 164)
        Me.AvUpDn.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.AvUpDn.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.AvUpDn.Name = "AvUpDn"
        Me.AvUpDn.Size = New System.Drawing.Size(35, 20)
        Me.AvUpDn.TabIndex = 65
        Me.AvUpDn.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'AvTB
        '
        Me.AvTB.Location = New System.Drawing.Point(90, 164)
        Me.AvTB.Name = "AvTB"
        Me.AvTB.Size = New System.Drawing.Size(35, 20)
        Me.AvTB.TabIndex = 63
        Me.AvTB.Text = "30"
        Me.AvTB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FOBox
        '
        Me.FOBox.FormattingEnabled = True
        Me.FOBox.Items.AddRange(New Object() {"ENERGY", "MAGNITUDE"})
        Me.FOBox.Location = New System.Drawing.Point(39, 84)
        Me.FOBox.Name = "FOBox"
        Me.FOBox.Size = New System.Drawing.Size(121, 21)
        Me.FOBox.TabIndex = 62
        Me.FOBox.Text = "FFT OUTPUT"
        '
        'AvCB
        '
        Me.AvCB.AutoSize = True
        Me.AvCB.Location = New System.Drawing.Point(10, 140)
        Me.AvCB.Name = "AvCB"
        Me.AvCB.Size = New System.Drawing.Size(15, 14)
        Me.AvCB.TabIndex = 61
        Me.AvCB.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(33, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(126, 17)
        Me.Label3.TabIndex = 58
        Me.Label3.Text = "FFT CONTROLS"
        '
        'PostHpfBinsTB
        '
        Me.PostHpfBinsTB.Location = New System.Drawing.Point(122, 111)
        Me.PostHpfBinsTB.Name = "PostHpfBinsTB"
        Me.PostHpfBinsTB.Size = New System.Drawing.Size(38, 20)
        Me.PostHpfBinsTB.TabIndex = 56
        Me.PostHpfBinsTB.Text = "125"
        Me.PostHpfBinsTB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FFTBox
        '
        Me.FFTBox.FormattingEnabled = True
        Me.FFTBox.Items.AddRange(New Object() {"FFT I", "FFT I & Q"})
        Me.FFTBox.Location = New System.Drawing.Point(38, 57)
        Me.FFTBox.Name = "FFTBox"
        Me.FFTBox.Size = New System.Drawing.Size(121, 21)
        Me.FFTBox.TabIndex = 51
        Me.FFTBox.Text = "FFT I"
        '
        'PostFilCB
        '
        Me.PostFilCB.AutoSize = True
        Me.PostFilCB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PostFilCB.Location = New System.Drawing.Point(10, 113)
        Me.PostFilCB.Name = "PostFilCB"
        Me.PostFilCB.Size = New System.Drawing.Size(115, 17)
        Me.PostFilCB.TabIndex = 50
        Me.PostFilCB.Text = "  Post-HPF Bins"
        Me.PostFilCB.UseVisualStyleBackColor = True
        '
        'PWTestGB
        '
        Me.PWTestGB.Controls.Add(Me.PWLinkBT)
        Me.PWTestGB.Controls.Add(Me.Label14)
        Me.PWTestGB.Controls.Add(Me.PWTDelay)
        Me.PWTestGB.Controls.Add(Me.Label13)
        Me.PWTestGB.Controls.Add(Me.PWTUpdate)
        Me.PWTestGB.Controls.Add(Me.Label12)
        Me.PWTestGB.Controls.Add(Me.PWTRespWidth)
        Me.PWTestGB.Controls.Add(Me.PWTAddr)
        Me.PWTestGB.Controls.Add(Me.Label11)
        Me.PWTestGB.Controls.Add(Me.PWTRetrig)
        Me.PWTestGB.Controls.Add(Me.Label10)
        Me.PWTestGB.Controls.Add(Me.PWTestfq)
        Me.PWTestGB.Location = New System.Drawing.Point(151, 5)
        Me.PWTestGB.Name = "PWTestGB"
        Me.PWTestGB.Size = New System.Drawing.Size(170, 275)
        Me.PWTestGB.TabIndex = 68
        Me.PWTestGB.TabStop = False
        Me.PWTestGB.Text = "Signal Generator Controls"
        Me.PWTestGB.Visible = False
        '
        'PWLinkBT
        '
        Me.PWLinkBT.Location = New System.Drawing.Point(7, 246)
        Me.PWLinkBT.Name = "PWLinkBT"
        Me.PWLinkBT.Size = New System.Drawing.Size(75, 23)
        Me.PWLinkBT.TabIndex = 12
        Me.PWLinkBT.Text = "PWD Link"
        Me.PWLinkBT.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(78, 46)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(89, 13)
        Me.Label14.TabIndex = 11
        Me.Label14.Text = "Resp delay uS"
        '
        'PWTDelay
        '
        Me.PWTDelay.Increment = New Decimal(New Integer() {64, 0, 0, 0})
        Me.PWTDelay.Location = New System.Drawing.Point(6, 41)
        Me.PWTDelay.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.PWTDelay.Name = "PWTDelay"
        Me.PWTDelay.Size = New System.Drawing.Size(65, 20)
        Me.PWTDelay.TabIndex = 10
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(51, 120)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(98, 13)
        Me.Label13.TabIndex = 9
        Me.Label13.Text = "Signal Gen addr"
        '
        'PWTUpdate
        '
        Me.PWTUpdate.Location = New System.Drawing.Point(88, 246)
        Me.PWTUpdate.Name = "PWTUpdate"
        Me.PWTUpdate.Size = New System.Drawing.Size(75, 23)
        Me.PWTUpdate.TabIndex = 8
        Me.PWTUpdate.Text = "Update"
        Me.PWTUpdate.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(78, 94)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(87, 13)
        Me.Label12.TabIndex = 7
        Me.Label12.Text = "Pulsewidth uS"
        '
        'PWTRespWidth
        '
        Me.PWTRespWidth.Increment = New Decimal(New Integer() {64, 0, 0, 0})
        Me.PWTRespWidth.Location = New System.Drawing.Point(7, 92)
        Me.PWTRespWidth.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.PWTRespWidth.Name = "PWTRespWidth"
        Me.PWTRespWidth.Size = New System.Drawing.Size(65, 20)
        Me.PWTRespWidth.TabIndex = 6
        '
        'PWTAddr
        '
        Me.PWTAddr.Location = New System.Drawing.Point(7, 118)
        Me.PWTAddr.Maximum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.PWTAddr.Name = "PWTAddr"
        Me.PWTAddr.Size = New System.Drawing.Size(38, 20)
        Me.PWTAddr.TabIndex = 5
        Me.PWTAddr.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(78, 69)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(82, 13)
        Me.Label11.TabIndex = 4
        Me.Label11.Text = "Re-trigger uS"
        '
        'PWTRetrig
        '
        Me.PWTRetrig.Increment = New Decimal(New Integer() {32, 0, 0, 0})
        Me.PWTRetrig.Location = New System.Drawing.Point(7, 67)
        Me.PWTRetrig.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.PWTRetrig.Name = "PWTRetrig"
        Me.PWTRetrig.Size = New System.Drawing.Size(65, 20)
        Me.PWTRetrig.TabIndex = 3
        Me.PWTRetrig.Value = New Decimal(New Integer() {32, 0, 0, 0})
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(78, 19)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(88, 13)
        Me.Label10.TabIndex = 1
        Me.Label10.Text = "Doppler Fq Hz"
        '
        'PWTestfq
        '
        Me.PWTestfq.Increment = New Decimal(New Integer() {100, 0, 0, 0})
        Me.PWTestfq.Location = New System.Drawing.Point(7, 17)
        Me.PWTestfq.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.PWTestfq.Minimum = New Decimal(New Integer() {10000, 0, 0, -2147483648})
        Me.PWTestfq.Name = "PWTestfq"
        Me.PWTestfq.Size = New System.Drawing.Size(65, 20)
        Me.PWTestfq.TabIndex = 0
        Me.PWTestfq.Value = New Decimal(New Integer() {1000, 0, 0, 0})
        '
        'SigGenBT
        '
        Me.SigGenBT.Location = New System.Drawing.Point(13, 187)
        Me.SigGenBT.Name = "SigGenBT"
        Me.SigGenBT.Size = New System.Drawing.Size(100, 23)
        Me.SigGenBT.TabIndex = 69
        Me.SigGenBT.Text = "Signal Gen."
        Me.SigGenBT.UseVisualStyleBackColor = True
        Me.SigGenBT.Visible = False
        '
        'ToolTip1
        '
        '
        'Diagnostic
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(859, 410)
        Me.Controls.Add(Me.SigGenBT)
        Me.Controls.Add(Me.PWTestGB)
        Me.Controls.Add(Me.FFTGroup)
        Me.Controls.Add(Me.DIAGreturn)
        Me.Controls.Add(Me.CRC)
        Me.Controls.Add(Me.Message)
        Me.Controls.Add(Me.DSO)
        Me.Controls.Add(Me.CommsTest)
        Me.Controls.Add(Me.Wake)
        Me.Controls.Add(Me.Sleep)
        Me.Controls.Add(Me.FFTButton)
        Me.Controls.Add(Me.DSOGroup)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Diagnostic"
        Me.ShowInTaskbar = False
        Me.Text = "Diagnostic"
        Me.DSOGroup.ResumeLayout(False)
        Me.DSOGroup.PerformLayout()
        Me.PWGroup.ResumeLayout(False)
        Me.PWGroup.PerformLayout()
        CType(Me.PWDburst, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PWDrssi, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PWDgate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PWDrange, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HPiirUPDN, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AGain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PB1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Samples_UpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.XTBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CVSUpDn, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.XZoom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Chan1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SmpRate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FFTGroup.ResumeLayout(False)
        Me.FFTGroup.PerformLayout()
        CType(Me.AvUpDn, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PWTestGB.ResumeLayout(False)
        Me.PWTestGB.PerformLayout()
        CType(Me.PWTDelay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PWTRespWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PWTAddr, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PWTRetrig, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PWTestfq, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
