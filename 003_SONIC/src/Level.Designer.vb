<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Level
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
        Me.LevelTimer = New System.Windows.Forms.Timer(Me.components)
        Me.RetBut = New System.Windows.Forms.Button()
        Me.PB1 = New System.Windows.Forms.PictureBox()
        Me.SoundBT = New System.Windows.Forms.Button()
        CType(Me.PB1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LevelTimer
        '
        Me.LevelTimer.Interval = 250
        '
        'RetBut
        '
        Me.RetBut.BackColor = System.Drawing.Color.SkyBlue
        Me.RetBut.Font = New System.Drawing.Font("Microsoft Sans Serif", 30.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RetBut.Location = New System.Drawing.Point(0, 100)
        Me.RetBut.Name = "RetBut"
        Me.RetBut.Size = New System.Drawing.Size(120, 480)
        Me.RetBut.TabIndex = 0
        Me.RetBut.Text = "&R" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "e" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "t" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "u" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "r" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "n"
        Me.RetBut.UseVisualStyleBackColor = False
        '
        'PB1
        '
        Me.PB1.Location = New System.Drawing.Point(120, 0)
        Me.PB1.Name = "PB1"
        Me.PB1.Size = New System.Drawing.Size(580, 580)
        Me.PB1.TabIndex = 2
        Me.PB1.TabStop = False
        '
        'SoundBT
        '
        Me.SoundBT.BackColor = System.Drawing.Color.Pink
        Me.SoundBT.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SoundBT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SoundBT.Location = New System.Drawing.Point(13, 13)
        Me.SoundBT.Name = "SoundBT"
        Me.SoundBT.Size = New System.Drawing.Size(94, 69)
        Me.SoundBT.TabIndex = 3
        Me.SoundBT.Text = "Sound ON"
        Me.SoundBT.UseVisualStyleBackColor = False
        '
        'Level
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(700, 580)
        Me.Controls.Add(Me.SoundBT)
        Me.Controls.Add(Me.PB1)
        Me.Controls.Add(Me.RetBut)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Level"
        Me.Text = "QSD Level Adjustment"
        CType(Me.PB1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LevelTimer As System.Windows.Forms.Timer
    Friend WithEvents RetBut As System.Windows.Forms.Button
    Friend WithEvents PB1 As System.Windows.Forms.PictureBox
    Friend WithEvents SoundBT As System.Windows.Forms.Button
End Class
