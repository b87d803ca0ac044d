<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Settings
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
        Me.WriteCDT = New System.Windows.Forms.Button
        Me.ResFactory = New System.Windows.Forms.Button
        Me.SaveFactory = New System.Windows.Forms.Button
        Me.ExitSettings = New System.Windows.Forms.Button
        Me.CALIBbutton = New System.Windows.Forms.Button
        Me.SaveConfig = New System.Windows.Forms.Button
        Me.LoadConfig = New System.Windows.Forms.Button
        Me.PNL1 = New System.Windows.Forms.Panel
        Me.ZeroButton = New System.Windows.Forms.Button
        Me.ConfSDI12 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'WriteCDT
        '
        Me.WriteCDT.Enabled = False
        Me.WriteCDT.Location = New System.Drawing.Point(12, 12)
        Me.WriteCDT.Name = "WriteCDT"
        Me.WriteCDT.Size = New System.Drawing.Size(75, 36)
        Me.WriteCDT.TabIndex = 2
        Me.WriteCDT.Text = "UPDATE"
        Me.WriteCDT.UseVisualStyleBackColor = True
        '
        'ResFactory
        '
        Me.ResFactory.Enabled = False
        Me.ResFactory.Location = New System.Drawing.Point(12, 341)
        Me.ResFactory.Name = "ResFactory"
        Me.ResFactory.Size = New System.Drawing.Size(75, 36)
        Me.ResFactory.TabIndex = 3
        Me.ResFactory.Text = "Restore from Factory"
        Me.ResFactory.UseVisualStyleBackColor = True
        '
        'SaveFactory
        '
        Me.SaveFactory.Location = New System.Drawing.Point(12, 383)
        Me.SaveFactory.Name = "SaveFactory"
        Me.SaveFactory.Size = New System.Drawing.Size(75, 36)
        Me.SaveFactory.TabIndex = 4
        Me.SaveFactory.Text = "Save to Factory"
        Me.SaveFactory.UseVisualStyleBackColor = True
        Me.SaveFactory.Visible = False
        '
        'ExitSettings
        '
        Me.ExitSettings.BackColor = System.Drawing.Color.SkyBlue
        Me.ExitSettings.Location = New System.Drawing.Point(12, 468)
        Me.ExitSettings.Name = "ExitSettings"
        Me.ExitSettings.Size = New System.Drawing.Size(75, 36)
        Me.ExitSettings.TabIndex = 5
        Me.ExitSettings.Text = "&Return"
        Me.ExitSettings.UseVisualStyleBackColor = False
        '
        'CALIBbutton
        '
        Me.CALIBbutton.Location = New System.Drawing.Point(12, 64)
        Me.CALIBbutton.Name = "CALIBbutton"
        Me.CALIBbutton.Size = New System.Drawing.Size(75, 36)
        Me.CALIBbutton.TabIndex = 9
        Me.CALIBbutton.Text = "CALIBRATE"
        Me.CALIBbutton.UseVisualStyleBackColor = True
        Me.CALIBbutton.Visible = False
        '
        'SaveConfig
        '
        Me.SaveConfig.Location = New System.Drawing.Point(12, 193)
        Me.SaveConfig.Name = "SaveConfig"
        Me.SaveConfig.Size = New System.Drawing.Size(75, 36)
        Me.SaveConfig.TabIndex = 10
        Me.SaveConfig.Text = "Save Config"
        Me.SaveConfig.UseVisualStyleBackColor = True
        Me.SaveConfig.Visible = False
        '
        'LoadConfig
        '
        Me.LoadConfig.Location = New System.Drawing.Point(12, 235)
        Me.LoadConfig.Name = "LoadConfig"
        Me.LoadConfig.Size = New System.Drawing.Size(75, 36)
        Me.LoadConfig.TabIndex = 11
        Me.LoadConfig.Text = "Load Config"
        Me.LoadConfig.UseVisualStyleBackColor = True
        Me.LoadConfig.Visible = False
        '
        'PNL1
        '
        Me.PNL1.AutoScroll = True
        Me.PNL1.Location = New System.Drawing.Point(103, 12)
        Me.PNL1.Name = "PNL1"
        Me.PNL1.Size = New System.Drawing.Size(940, 537)
        Me.PNL1.TabIndex = 12
        '
        'ZeroButton
        '
        Me.ZeroButton.Location = New System.Drawing.Point(12, 148)
        Me.ZeroButton.Name = "ZeroButton"
        Me.ZeroButton.Size = New System.Drawing.Size(75, 36)
        Me.ZeroButton.TabIndex = 13
        Me.ZeroButton.Text = "Water Level Adjust"
        Me.ZeroButton.UseVisualStyleBackColor = True
        Me.ZeroButton.Visible = False
        '
        'ConfSDI12
        '
        Me.ConfSDI12.Location = New System.Drawing.Point(13, 106)
        Me.ConfSDI12.Name = "ConfSDI12"
        Me.ConfSDI12.Size = New System.Drawing.Size(75, 36)
        Me.ConfSDI12.TabIndex = 14
        Me.ConfSDI12.Text = "Configure SDI-12"
        Me.ConfSDI12.UseVisualStyleBackColor = True
        '
        'Settings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1044, 551)
        Me.Controls.Add(Me.ConfSDI12)
        Me.Controls.Add(Me.ZeroButton)
        Me.Controls.Add(Me.PNL1)
        Me.Controls.Add(Me.LoadConfig)
        Me.Controls.Add(Me.SaveConfig)
        Me.Controls.Add(Me.CALIBbutton)
        Me.Controls.Add(Me.ExitSettings)
        Me.Controls.Add(Me.SaveFactory)
        Me.Controls.Add(Me.ResFactory)
        Me.Controls.Add(Me.WriteCDT)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Settings"
        Me.ShowInTaskbar = False
        Me.Text = "QSD Configuration Settings"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WriteCDT As System.Windows.Forms.Button
    Friend WithEvents ResFactory As System.Windows.Forms.Button
    Friend WithEvents SaveFactory As System.Windows.Forms.Button
    Friend WithEvents ExitSettings As System.Windows.Forms.Button
    Friend WithEvents CALIBbutton As System.Windows.Forms.Button
    Friend WithEvents SaveConfig As System.Windows.Forms.Button
    Friend WithEvents LoadConfig As System.Windows.Forms.Button
    Friend WithEvents PNL1 As System.Windows.Forms.Panel
    Friend WithEvents ZeroButton As System.Windows.Forms.Button
    Friend WithEvents ConfSDI12 As System.Windows.Forms.Button
End Class
