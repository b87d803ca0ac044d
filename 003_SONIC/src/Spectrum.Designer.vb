<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Spectrum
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
        Me.components = New System.ComponentModel.Container()
        Me.PB1 = New System.Windows.Forms.PictureBox()
        Me.cbGo = New System.Windows.Forms.Button()
        Me.cbGain = New System.Windows.Forms.Button()
        Me.cbZoom = New System.Windows.Forms.Button()
        Me.RTDBox = New System.Windows.Forms.TextBox()
        Me.RetButton = New System.Windows.Forms.Button()
        Me.MessLbl = New System.Windows.Forms.Label()
        Me.SpectrumTimer = New System.Windows.Forms.Timer(Me.components)
        Me.MultiTrace = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LockVGain = New System.Windows.Forms.CheckBox()
        Me.SquelchUpDn = New System.Windows.Forms.NumericUpDown()
        Me.Squelch = New System.Windows.Forms.Label()
        CType(Me.PB1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SquelchUpDn, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PB1
        '
        Me.PB1.BackColor = System.Drawing.Color.FloralWhite
        Me.PB1.Location = New System.Drawing.Point(0, 0)
        Me.PB1.Name = "PB1"
        Me.PB1.Size = New System.Drawing.Size(1048, 275)
        Me.PB1.TabIndex = 0
        Me.PB1.TabStop = False
        '
        'cbGo
        '
        Me.cbGo.Location = New System.Drawing.Point(12, 293)
        Me.cbGo.Name = "cbGo"
        Me.cbGo.Size = New System.Drawing.Size(75, 23)
        Me.cbGo.TabIndex = 1
        Me.cbGo.Text = "Stop"
        Me.cbGo.UseVisualStyleBackColor = True
        '
        'cbGain
        '
        Me.cbGain.Location = New System.Drawing.Point(93, 293)
        Me.cbGain.Name = "cbGain"
        Me.cbGain.Size = New System.Drawing.Size(75, 23)
        Me.cbGain.TabIndex = 2
        Me.cbGain.Text = "Gain 1"
        Me.cbGain.UseVisualStyleBackColor = True
        '
        'cbZoom
        '
        Me.cbZoom.Location = New System.Drawing.Point(174, 293)
        Me.cbZoom.Name = "cbZoom"
        Me.cbZoom.Size = New System.Drawing.Size(75, 23)
        Me.cbZoom.TabIndex = 5
        Me.cbZoom.Text = "Zoom 1"
        Me.cbZoom.UseVisualStyleBackColor = True
        '
        'RTDBox
        '
        Me.RTDBox.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RTDBox.Location = New System.Drawing.Point(12, 403)
        Me.RTDBox.Name = "RTDBox"
        Me.RTDBox.Size = New System.Drawing.Size(554, 26)
        Me.RTDBox.TabIndex = 4
        '
        'RetButton
        '
        Me.RetButton.BackColor = System.Drawing.Color.SkyBlue
        Me.RetButton.Location = New System.Drawing.Point(255, 293)
        Me.RetButton.Name = "RetButton"
        Me.RetButton.Size = New System.Drawing.Size(75, 23)
        Me.RetButton.TabIndex = 6
        Me.RetButton.Text = "&Return"
        Me.RetButton.UseVisualStyleBackColor = False
        '
        'MessLbl
        '
        Me.MessLbl.AutoSize = True
        Me.MessLbl.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MessLbl.Location = New System.Drawing.Point(719, 293)
        Me.MessLbl.Name = "MessLbl"
        Me.MessLbl.Size = New System.Drawing.Size(0, 17)
        Me.MessLbl.TabIndex = 7
        Me.MessLbl.Visible = False
        '
        'SpectrumTimer
        '
        Me.SpectrumTimer.Interval = 5000
        '
        'MultiTrace
        '
        Me.MultiTrace.AutoSize = True
        Me.MultiTrace.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MultiTrace.Location = New System.Drawing.Point(438, 292)
        Me.MultiTrace.Name = "MultiTrace"
        Me.MultiTrace.Size = New System.Drawing.Size(117, 24)
        Me.MultiTrace.TabIndex = 8
        Me.MultiTrace.Text = "Multi-Trace"
        Me.MultiTrace.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Courier New", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 382)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(538, 18)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Temp  Batt  Depth CW-Vel RSSI Spread E.C. PW-Vel RSSI"
        '
        'LockVGain
        '
        Me.LockVGain.AutoSize = True
        Me.LockVGain.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LockVGain.Location = New System.Drawing.Point(438, 322)
        Me.LockVGain.Name = "LockVGain"
        Me.LockVGain.Size = New System.Drawing.Size(175, 24)
        Me.LockVGain.TabIndex = 12
        Me.LockVGain.Text = "Lock Vertical Gain"
        Me.LockVGain.UseVisualStyleBackColor = True
        '
        'SquelchUpDn
        '
        Me.SquelchUpDn.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SquelchUpDn.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.SquelchUpDn.Location = New System.Drawing.Point(406, 352)
        Me.SquelchUpDn.Name = "SquelchUpDn"
        Me.SquelchUpDn.Size = New System.Drawing.Size(46, 23)
        Me.SquelchUpDn.TabIndex = 13
        '
        'Squelch
        '
        Me.Squelch.AutoSize = True
        Me.Squelch.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Squelch.Location = New System.Drawing.Point(459, 353)
        Me.Squelch.Name = "Squelch"
        Me.Squelch.Size = New System.Drawing.Size(141, 20)
        Me.Squelch.TabIndex = 14
        Me.Squelch.Text = "% Squelch Level"
        '
        'Spectrum
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1052, 441)
        Me.Controls.Add(Me.Squelch)
        Me.Controls.Add(Me.SquelchUpDn)
        Me.Controls.Add(Me.LockVGain)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MultiTrace)
        Me.Controls.Add(Me.MessLbl)
        Me.Controls.Add(Me.RetButton)
        Me.Controls.Add(Me.RTDBox)
        Me.Controls.Add(Me.cbZoom)
        Me.Controls.Add(Me.cbGain)
        Me.Controls.Add(Me.cbGo)
        Me.Controls.Add(Me.PB1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Spectrum"
        Me.ShowInTaskbar = False
        Me.Text = "SONFLO Spectrum"
        CType(Me.PB1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SquelchUpDn, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PB1 As System.Windows.Forms.PictureBox
    Friend WithEvents cbGo As System.Windows.Forms.Button
    Friend WithEvents cbGain As System.Windows.Forms.Button
    Friend WithEvents cbZoom As System.Windows.Forms.Button
    Friend WithEvents RTDBox As System.Windows.Forms.TextBox
    Friend WithEvents RetButton As System.Windows.Forms.Button
    Friend WithEvents MessLbl As System.Windows.Forms.Label
    Friend WithEvents SpectrumTimer As System.Windows.Forms.Timer
    Friend WithEvents MultiTrace As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LockVGain As System.Windows.Forms.CheckBox
    Friend WithEvents SquelchUpDn As System.Windows.Forms.NumericUpDown
    Friend WithEvents Squelch As System.Windows.Forms.Label
End Class
