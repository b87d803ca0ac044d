<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SDI12Config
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
        Me.PNL1 = New System.Windows.Forms.Panel()
        Me.ReturnBT = New System.Windows.Forms.Button()
        Me.SaveBT = New System.Windows.Forms.Button()
        Me.ModbusBT = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'PNL1
        '
        Me.PNL1.Location = New System.Drawing.Point(13, 13)
        Me.PNL1.Name = "PNL1"
        Me.PNL1.Size = New System.Drawing.Size(495, 228)
        Me.PNL1.TabIndex = 0
        '
        'ReturnBT
        '
        Me.ReturnBT.BackColor = System.Drawing.Color.SkyBlue
        Me.ReturnBT.Location = New System.Drawing.Point(13, 247)
        Me.ReturnBT.Name = "ReturnBT"
        Me.ReturnBT.Size = New System.Drawing.Size(75, 36)
        Me.ReturnBT.TabIndex = 0
        Me.ReturnBT.Text = "&Return"
        Me.ReturnBT.UseVisualStyleBackColor = False
        '
        'SaveBT
        '
        Me.SaveBT.BackColor = System.Drawing.Color.Pink
        Me.SaveBT.Location = New System.Drawing.Point(119, 247)
        Me.SaveBT.Name = "SaveBT"
        Me.SaveBT.Size = New System.Drawing.Size(75, 36)
        Me.SaveBT.TabIndex = 1
        Me.SaveBT.Text = "SAVE"
        Me.SaveBT.UseVisualStyleBackColor = False
        '
        'ModbusBT
        '
        Me.ModbusBT.Location = New System.Drawing.Point(433, 247)
        Me.ModbusBT.Name = "ModbusBT"
        Me.ModbusBT.Size = New System.Drawing.Size(75, 36)
        Me.ModbusBT.TabIndex = 2
        Me.ModbusBT.Text = "SDI-12 Parameters"
        Me.ModbusBT.UseVisualStyleBackColor = True
        '
        'SDI12Config
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(532, 294)
        Me.Controls.Add(Me.ModbusBT)
        Me.Controls.Add(Me.ReturnBT)
        Me.Controls.Add(Me.SaveBT)
        Me.Controls.Add(Me.PNL1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SDI12Config"
        Me.Text = "SDI-12 & Modbus Channel Configuration"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PNL1 As System.Windows.Forms.Panel
    Friend WithEvents SaveBT As System.Windows.Forms.Button
    Friend WithEvents ReturnBT As System.Windows.Forms.Button
    Friend WithEvents ModbusBT As System.Windows.Forms.Button
End Class
