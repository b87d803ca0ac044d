<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SDI12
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
        Me.IBut = New System.Windows.Forms.Button()
        Me.MBut = New System.Windows.Forms.Button()
        Me.D0But = New System.Windows.Forms.Button()
        Me.CBut = New System.Windows.Forms.Button()
        Me.R0But = New System.Windows.Forms.Button()
        Me.RC0But = New System.Windows.Forms.Button()
        Me.Response = New System.Windows.Forms.TextBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SDIreturn = New System.Windows.Forms.Button()
        Me.SDIAddr = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BBut = New System.Windows.Forms.Button()
        Me.MCBut = New System.Windows.Forms.Button()
        Me.X0But = New System.Windows.Forms.Button()
        Me.XPrm = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CMBox = New System.Windows.Forms.TextBox()
        Me.CMBut = New System.Windows.Forms.Button()
        Me.XprmTB = New System.Windows.Forms.TextBox()
        CType(Me.SDIAddr, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.XPrm, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'IBut
        '
        Me.IBut.Location = New System.Drawing.Point(95, 0)
        Me.IBut.Name = "IBut"
        Me.IBut.Size = New System.Drawing.Size(75, 23)
        Me.IBut.TabIndex = 0
        Me.IBut.Text = "I"
        Me.IBut.UseVisualStyleBackColor = True
        '
        'MBut
        '
        Me.MBut.Location = New System.Drawing.Point(0, 0)
        Me.MBut.Name = "MBut"
        Me.MBut.Size = New System.Drawing.Size(75, 23)
        Me.MBut.TabIndex = 1
        Me.MBut.Text = "M"
        Me.MBut.UseVisualStyleBackColor = True
        '
        'D0But
        '
        Me.D0But.Location = New System.Drawing.Point(0, 29)
        Me.D0But.Name = "D0But"
        Me.D0But.Size = New System.Drawing.Size(75, 23)
        Me.D0But.TabIndex = 2
        Me.D0But.Text = "D0"
        Me.D0But.UseVisualStyleBackColor = True
        '
        'CBut
        '
        Me.CBut.Location = New System.Drawing.Point(0, 58)
        Me.CBut.Name = "CBut"
        Me.CBut.Size = New System.Drawing.Size(75, 23)
        Me.CBut.TabIndex = 3
        Me.CBut.Text = "C + D0"
        Me.CBut.UseVisualStyleBackColor = True
        '
        'R0But
        '
        Me.R0But.Location = New System.Drawing.Point(0, 116)
        Me.R0But.Name = "R0But"
        Me.R0But.Size = New System.Drawing.Size(75, 23)
        Me.R0But.TabIndex = 4
        Me.R0But.Text = "R0"
        Me.R0But.UseVisualStyleBackColor = True
        '
        'RC0But
        '
        Me.RC0But.Location = New System.Drawing.Point(0, 145)
        Me.RC0But.Name = "RC0But"
        Me.RC0But.Size = New System.Drawing.Size(75, 23)
        Me.RC0But.TabIndex = 5
        Me.RC0But.Text = "RC0"
        Me.RC0But.UseVisualStyleBackColor = True
        '
        'Response
        '
        Me.Response.Location = New System.Drawing.Point(0, 174)
        Me.Response.Multiline = True
        Me.Response.Name = "Response"
        Me.Response.ReadOnly = True
        Me.Response.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Response.Size = New System.Drawing.Size(310, 274)
        Me.Response.TabIndex = 6
        '
        'Timer1
        '
        '
        'SDIreturn
        '
        Me.SDIreturn.BackColor = System.Drawing.Color.SkyBlue
        Me.SDIreturn.Location = New System.Drawing.Point(235, 145)
        Me.SDIreturn.Name = "SDIreturn"
        Me.SDIreturn.Size = New System.Drawing.Size(75, 23)
        Me.SDIreturn.TabIndex = 8
        Me.SDIreturn.Text = "&Return"
        Me.SDIreturn.UseVisualStyleBackColor = False
        '
        'SDIAddr
        '
        Me.SDIAddr.Location = New System.Drawing.Point(276, 29)
        Me.SDIAddr.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.SDIAddr.Name = "SDIAddr"
        Me.SDIAddr.Size = New System.Drawing.Size(34, 20)
        Me.SDIAddr.TabIndex = 9
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(194, 31)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 13)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "SDI-12 Addr"
        '
        'BBut
        '
        Me.BBut.Location = New System.Drawing.Point(95, 116)
        Me.BBut.Name = "BBut"
        Me.BBut.Size = New System.Drawing.Size(75, 23)
        Me.BBut.TabIndex = 11
        Me.BBut.Text = "BREAK"
        Me.BBut.UseVisualStyleBackColor = True
        '
        'MCBut
        '
        Me.MCBut.Location = New System.Drawing.Point(0, 87)
        Me.MCBut.Name = "MCBut"
        Me.MCBut.Size = New System.Drawing.Size(75, 23)
        Me.MCBut.TabIndex = 12
        Me.MCBut.Text = "MC + D0"
        Me.MCBut.UseVisualStyleBackColor = True
        '
        'X0But
        '
        Me.X0But.Location = New System.Drawing.Point(95, 58)
        Me.X0But.Name = "X0But"
        Me.X0But.Size = New System.Drawing.Size(75, 23)
        Me.X0But.TabIndex = 13
        Me.X0But.Text = "X + >>>>"
        Me.X0But.UseVisualStyleBackColor = True
        '
        'XPrm
        '
        Me.XPrm.Location = New System.Drawing.Point(295, 58)
        Me.XPrm.Maximum = New Decimal(New Integer() {35, 0, 0, 0})
        Me.XPrm.Name = "XPrm"
        Me.XPrm.Size = New System.Drawing.Size(15, 20)
        Me.XPrm.TabIndex = 14
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(194, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(73, 13)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "X Command"
        '
        'CMBox
        '
        Me.CMBox.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CMBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CMBox.Location = New System.Drawing.Point(197, 87)
        Me.CMBox.Name = "CMBox"
        Me.CMBox.Size = New System.Drawing.Size(111, 20)
        Me.CMBox.TabIndex = 16
        '
        'CMBut
        '
        Me.CMBut.Location = New System.Drawing.Point(95, 87)
        Me.CMBut.Name = "CMBut"
        Me.CMBut.Size = New System.Drawing.Size(75, 23)
        Me.CMBut.TabIndex = 17
        Me.CMBut.Text = "Command >"
        Me.CMBut.UseVisualStyleBackColor = True
        '
        'XprmTB
        '
        Me.XprmTB.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XprmTB.Location = New System.Drawing.Point(276, 58)
        Me.XprmTB.Name = "XprmTB"
        Me.XprmTB.Size = New System.Drawing.Size(18, 22)
        Me.XprmTB.TabIndex = 18
        Me.XprmTB.Text = "0"
        '
        'SDI12
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(313, 452)
        Me.Controls.Add(Me.XprmTB)
        Me.Controls.Add(Me.CMBut)
        Me.Controls.Add(Me.CMBox)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.XPrm)
        Me.Controls.Add(Me.X0But)
        Me.Controls.Add(Me.MCBut)
        Me.Controls.Add(Me.BBut)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.SDIAddr)
        Me.Controls.Add(Me.SDIreturn)
        Me.Controls.Add(Me.Response)
        Me.Controls.Add(Me.RC0But)
        Me.Controls.Add(Me.R0But)
        Me.Controls.Add(Me.CBut)
        Me.Controls.Add(Me.D0But)
        Me.Controls.Add(Me.MBut)
        Me.Controls.Add(Me.IBut)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "SDI12"
        Me.ShowInTaskbar = False
        Me.Text = "SDI12"
        CType(Me.SDIAddr, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.XPrm, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents IBut As System.Windows.Forms.Button
    Friend WithEvents MBut As System.Windows.Forms.Button
    Friend WithEvents D0But As System.Windows.Forms.Button
    Friend WithEvents CBut As System.Windows.Forms.Button
    Friend WithEvents R0But As System.Windows.Forms.Button
    Friend WithEvents RC0But As System.Windows.Forms.Button
    Friend WithEvents Response As System.Windows.Forms.TextBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents SDIreturn As System.Windows.Forms.Button
    Friend WithEvents SDIAddr As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BBut As System.Windows.Forms.Button
    Friend WithEvents MCBut As System.Windows.Forms.Button
    Friend WithEvents X0But As System.Windows.Forms.Button
    Friend WithEvents XPrm As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CMBox As System.Windows.Forms.TextBox
    Friend WithEvents CMBut As System.Windows.Forms.Button
    Friend WithEvents XprmTB As System.Windows.Forms.TextBox
End Class
