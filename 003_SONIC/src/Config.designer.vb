<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Config
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SaveButton = New System.Windows.Forms.Button()
        Me.RetButton = New System.Windows.Forms.Button()
        Me.SFDPathLabel = New System.Windows.Forms.Label()
        Me.SFPPathLabel = New System.Windows.Forms.Label()
        Me.SFFPathLabel = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.SFDPathBox = New System.Windows.Forms.TextBox()
        Me.SFPPathBox = New System.Windows.Forms.TextBox()
        Me.SFFPathBox = New System.Windows.Forms.TextBox()
        Me.DateBox = New System.Windows.Forms.TextBox()
        Me.TimeBox = New System.Windows.Forms.TextBox()
        Me.SFDPathButton = New System.Windows.Forms.Button()
        Me.SFPPathButton = New System.Windows.Forms.Button()
        Me.SFFPathButton = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.EnableDebug = New System.Windows.Forms.CheckBox()
        Me.MakePRG = New System.Windows.Forms.Button()
        Me.MakeBIN = New System.Windows.Forms.Button()
        Me.ComPort = New System.Windows.Forms.ComboBox()
        Me.ComBaud = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ComParity = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ConfigGroupBox = New System.Windows.Forms.GroupBox()
        Me.IOTraceCB = New System.Windows.Forms.CheckBox()
        Me.EnableAdvance = New System.Windows.Forms.CheckBox()
        Me.ComType = New System.Windows.Forms.ComboBox()
        Me.ConfigGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'SaveButton
        '
        Me.SaveButton.Location = New System.Drawing.Point(7, 252)
        Me.SaveButton.Name = "SaveButton"
        Me.SaveButton.Size = New System.Drawing.Size(75, 36)
        Me.SaveButton.TabIndex = 0
        Me.SaveButton.Text = "Save Config to File"
        Me.SaveButton.UseVisualStyleBackColor = True
        '
        'RetButton
        '
        Me.RetButton.BackColor = System.Drawing.Color.SkyBlue
        Me.RetButton.Location = New System.Drawing.Point(10, 340)
        Me.RetButton.Name = "RetButton"
        Me.RetButton.Size = New System.Drawing.Size(75, 36)
        Me.RetButton.TabIndex = 1
        Me.RetButton.Text = "&Return"
        Me.RetButton.UseVisualStyleBackColor = False
        '
        'SFDPathLabel
        '
        Me.SFDPathLabel.AutoSize = True
        Me.SFDPathLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SFDPathLabel.Location = New System.Drawing.Point(75, 8)
        Me.SFDPathLabel.Name = "SFDPathLabel"
        Me.SFDPathLabel.Size = New System.Drawing.Size(308, 13)
        Me.SFDPathLabel.TabIndex = 2
        Me.SFDPathLabel.Text = "Directory in which QSD DATA (recordings) are stored"
        '
        'SFPPathLabel
        '
        Me.SFPPathLabel.AutoSize = True
        Me.SFPPathLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SFPPathLabel.Location = New System.Drawing.Point(75, 62)
        Me.SFPPathLabel.Name = "SFPPathLabel"
        Me.SFPPathLabel.Size = New System.Drawing.Size(345, 13)
        Me.SFPPathLabel.TabIndex = 3
        Me.SFPPathLabel.Text = "Directory in which the QSD SCHEMES (programs) are found"
        '
        'SFFPathLabel
        '
        Me.SFFPathLabel.AutoSize = True
        Me.SFFPathLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SFFPathLabel.Location = New System.Drawing.Point(75, 114)
        Me.SFFPathLabel.Name = "SFFPathLabel"
        Me.SFFPathLabel.Size = New System.Drawing.Size(281, 13)
        Me.SFFPathLabel.TabIndex = 4
        Me.SFFPathLabel.Text = "Directory in which the QSD FIRMWARE is found"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(6, 210)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(82, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "DATE Format"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(110, 208)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(241, 13)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "TIME Format used in Reports and Graphs"
        '
        'SFDPathBox
        '
        Me.SFDPathBox.BackColor = System.Drawing.SystemColors.Window
        Me.SFDPathBox.Location = New System.Drawing.Point(7, 29)
        Me.SFDPathBox.Name = "SFDPathBox"
        Me.SFDPathBox.ReadOnly = True
        Me.SFDPathBox.Size = New System.Drawing.Size(710, 20)
        Me.SFDPathBox.TabIndex = 9
        '
        'SFPPathBox
        '
        Me.SFPPathBox.BackColor = System.Drawing.SystemColors.Window
        Me.SFPPathBox.Location = New System.Drawing.Point(7, 81)
        Me.SFPPathBox.Name = "SFPPathBox"
        Me.SFPPathBox.ReadOnly = True
        Me.SFPPathBox.Size = New System.Drawing.Size(710, 20)
        Me.SFPPathBox.TabIndex = 10
        '
        'SFFPathBox
        '
        Me.SFFPathBox.BackColor = System.Drawing.SystemColors.Window
        Me.SFFPathBox.Location = New System.Drawing.Point(7, 133)
        Me.SFFPathBox.Name = "SFFPathBox"
        Me.SFFPathBox.ReadOnly = True
        Me.SFFPathBox.Size = New System.Drawing.Size(710, 20)
        Me.SFFPathBox.TabIndex = 11
        '
        'DateBox
        '
        Me.DateBox.BackColor = System.Drawing.SystemColors.Window
        Me.DateBox.Location = New System.Drawing.Point(7, 226)
        Me.DateBox.Name = "DateBox"
        Me.DateBox.Size = New System.Drawing.Size(100, 20)
        Me.DateBox.TabIndex = 13
        '
        'TimeBox
        '
        Me.TimeBox.Location = New System.Drawing.Point(113, 226)
        Me.TimeBox.Name = "TimeBox"
        Me.TimeBox.Size = New System.Drawing.Size(100, 20)
        Me.TimeBox.TabIndex = 14
        '
        'SFDPathButton
        '
        Me.SFDPathButton.Location = New System.Drawing.Point(9, 3)
        Me.SFDPathButton.Name = "SFDPathButton"
        Me.SFDPathButton.Size = New System.Drawing.Size(60, 20)
        Me.SFDPathButton.TabIndex = 16
        Me.SFDPathButton.Text = "Browse.."
        Me.SFDPathButton.UseVisualStyleBackColor = True
        '
        'SFPPathButton
        '
        Me.SFPPathButton.Location = New System.Drawing.Point(7, 55)
        Me.SFPPathButton.Name = "SFPPathButton"
        Me.SFPPathButton.Size = New System.Drawing.Size(60, 20)
        Me.SFPPathButton.TabIndex = 17
        Me.SFPPathButton.Text = "Browse.."
        Me.SFPPathButton.UseVisualStyleBackColor = True
        '
        'SFFPathButton
        '
        Me.SFFPathButton.Location = New System.Drawing.Point(7, 107)
        Me.SFFPathButton.Name = "SFFPathButton"
        Me.SFFPathButton.Size = New System.Drawing.Size(60, 20)
        Me.SFFPathButton.TabIndex = 18
        Me.SFFPathButton.Text = "Browse.."
        Me.SFFPathButton.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(274, 303)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(103, 13)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "SONIC COM Port"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(274, 331)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(108, 13)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = "SONIC COM Type"
        '
        'EnableDebug
        '
        Me.EnableDebug.AutoSize = True
        Me.EnableDebug.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EnableDebug.Location = New System.Drawing.Point(279, 252)
        Me.EnableDebug.Name = "EnableDebug"
        Me.EnableDebug.Size = New System.Drawing.Size(153, 17)
        Me.EnableDebug.TabIndex = 26
        Me.EnableDebug.Text = "Enable DEBUG Server"
        Me.EnableDebug.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.EnableDebug.UseVisualStyleBackColor = True
        '
        'MakePRG
        '
        Me.MakePRG.Location = New System.Drawing.Point(169, 252)
        Me.MakePRG.Name = "MakePRG"
        Me.MakePRG.Size = New System.Drawing.Size(75, 36)
        Me.MakePRG.TabIndex = 27
        Me.MakePRG.Text = "MakePRG"
        Me.MakePRG.UseVisualStyleBackColor = True
        '
        'MakeBIN
        '
        Me.MakeBIN.Location = New System.Drawing.Point(88, 252)
        Me.MakeBIN.Name = "MakeBIN"
        Me.MakeBIN.Size = New System.Drawing.Size(75, 36)
        Me.MakeBIN.TabIndex = 28
        Me.MakeBIN.Text = "MakeBIN"
        Me.MakeBIN.UseVisualStyleBackColor = True
        '
        'ComPort
        '
        Me.ComPort.FormattingEnabled = True
        Me.ComPort.Items.AddRange(New Object() {"AUTO"})
        Me.ComPort.Location = New System.Drawing.Point(388, 300)
        Me.ComPort.Name = "ComPort"
        Me.ComPort.Size = New System.Drawing.Size(98, 21)
        Me.ComPort.TabIndex = 29
        '
        'ComBaud
        '
        Me.ComBaud.FormattingEnabled = True
        Me.ComBaud.Items.AddRange(New Object() {"AUTO", "9600", "19200", "38400", "57600", "115200"})
        Me.ComBaud.Location = New System.Drawing.Point(624, 300)
        Me.ComBaud.Name = "ComBaud"
        Me.ComBaud.Size = New System.Drawing.Size(98, 21)
        Me.ComBaud.TabIndex = 30
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(505, 303)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(113, 13)
        Me.Label3.TabIndex = 31
        Me.Label3.Text = "RS-485 Baud Rate"
        '
        'ComParity
        '
        Me.ComParity.FormattingEnabled = True
        Me.ComParity.Items.AddRange(New Object() {"8-N-1", "8-O-1", "8-E-1", "8-N-2", "8-O-2", "8-E-2"})
        Me.ComParity.Location = New System.Drawing.Point(624, 328)
        Me.ComParity.Name = "ComParity"
        Me.ComParity.Size = New System.Drawing.Size(98, 21)
        Me.ComParity.TabIndex = 32
        Me.ComParity.Text = "8-N-1"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(505, 331)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(105, 13)
        Me.Label4.TabIndex = 33
        Me.Label4.Text = "RS-485 Parity-SB"
        '
        'ConfigGroupBox
        '
        Me.ConfigGroupBox.Controls.Add(Me.IOTraceCB)
        Me.ConfigGroupBox.Controls.Add(Me.MakeBIN)
        Me.ConfigGroupBox.Controls.Add(Me.MakePRG)
        Me.ConfigGroupBox.Controls.Add(Me.EnableDebug)
        Me.ConfigGroupBox.Controls.Add(Me.SFFPathButton)
        Me.ConfigGroupBox.Controls.Add(Me.SFPPathButton)
        Me.ConfigGroupBox.Controls.Add(Me.SFDPathButton)
        Me.ConfigGroupBox.Controls.Add(Me.TimeBox)
        Me.ConfigGroupBox.Controls.Add(Me.DateBox)
        Me.ConfigGroupBox.Controls.Add(Me.SFFPathBox)
        Me.ConfigGroupBox.Controls.Add(Me.SFPPathBox)
        Me.ConfigGroupBox.Controls.Add(Me.SFDPathBox)
        Me.ConfigGroupBox.Controls.Add(Me.Label6)
        Me.ConfigGroupBox.Controls.Add(Me.Label5)
        Me.ConfigGroupBox.Controls.Add(Me.SFFPathLabel)
        Me.ConfigGroupBox.Controls.Add(Me.SFPPathLabel)
        Me.ConfigGroupBox.Controls.Add(Me.SFDPathLabel)
        Me.ConfigGroupBox.Controls.Add(Me.SaveButton)
        Me.ConfigGroupBox.Location = New System.Drawing.Point(3, 1)
        Me.ConfigGroupBox.Name = "ConfigGroupBox"
        Me.ConfigGroupBox.Size = New System.Drawing.Size(729, 299)
        Me.ConfigGroupBox.TabIndex = 37
        Me.ConfigGroupBox.TabStop = False
        Me.ConfigGroupBox.Visible = False
        '
        'IOTraceCB
        '
        Me.IOTraceCB.AutoSize = True
        Me.IOTraceCB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IOTraceCB.Location = New System.Drawing.Point(279, 271)
        Me.IOTraceCB.Name = "IOTraceCB"
        Me.IOTraceCB.Size = New System.Drawing.Size(125, 17)
        Me.IOTraceCB.TabIndex = 29
        Me.IOTraceCB.Text = "Enable I/O Trace"
        Me.IOTraceCB.UseVisualStyleBackColor = True
        '
        'EnableAdvance
        '
        Me.EnableAdvance.AutoSize = True
        Me.EnableAdvance.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EnableAdvance.Location = New System.Drawing.Point(285, 358)
        Me.EnableAdvance.Name = "EnableAdvance"
        Me.EnableAdvance.Size = New System.Drawing.Size(201, 17)
        Me.EnableAdvance.TabIndex = 39
        Me.EnableAdvance.Text = "Enable ADVANCED User Mode"
        Me.EnableAdvance.UseVisualStyleBackColor = True
        '
        'ComType
        '
        Me.ComType.FormattingEnabled = True
        Me.ComType.Items.AddRange(New Object() {"AUTO", "RS-485", "SDI-12"})
        Me.ComType.Location = New System.Drawing.Point(388, 328)
        Me.ComType.Name = "ComType"
        Me.ComType.Size = New System.Drawing.Size(97, 21)
        Me.ComType.TabIndex = 40
        '
        'Config
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(734, 384)
        Me.Controls.Add(Me.ComType)
        Me.Controls.Add(Me.EnableAdvance)
        Me.Controls.Add(Me.ConfigGroupBox)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.ComParity)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ComBaud)
        Me.Controls.Add(Me.ComPort)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.RetButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Config"
        Me.ShowInTaskbar = False
        Me.Text = "SONIC - Configuration Parameters"
        Me.ConfigGroupBox.ResumeLayout(False)
        Me.ConfigGroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SaveButton As System.Windows.Forms.Button
    Friend WithEvents RetButton As System.Windows.Forms.Button
    Friend WithEvents SFDPathLabel As System.Windows.Forms.Label
    Friend WithEvents SFPPathLabel As System.Windows.Forms.Label
    Friend WithEvents SFFPathLabel As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents SFDPathBox As System.Windows.Forms.TextBox
    Friend WithEvents SFPPathBox As System.Windows.Forms.TextBox
    Friend WithEvents SFFPathBox As System.Windows.Forms.TextBox
    Friend WithEvents DateBox As System.Windows.Forms.TextBox
    Friend WithEvents TimeBox As System.Windows.Forms.TextBox
    Friend WithEvents SFDPathButton As System.Windows.Forms.Button
    Friend WithEvents SFPPathButton As System.Windows.Forms.Button
    Friend WithEvents SFFPathButton As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents EnableDebug As System.Windows.Forms.CheckBox
    Friend WithEvents MakePRG As System.Windows.Forms.Button
    Friend WithEvents MakeBIN As System.Windows.Forms.Button
    Friend WithEvents ComPort As System.Windows.Forms.ComboBox
    Friend WithEvents ComBaud As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComParity As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ConfigGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents EnableAdvance As System.Windows.Forms.CheckBox
    Friend WithEvents IOTraceCB As System.Windows.Forms.CheckBox
    Friend WithEvents ComType As System.Windows.Forms.ComboBox
End Class
