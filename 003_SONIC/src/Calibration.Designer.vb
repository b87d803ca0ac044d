<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Calibration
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
        Me.CalTimer = New System.Windows.Forms.Timer(Me.components)
        Me.PNL1 = New System.Windows.Forms.Panel()
        Me.RetButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'CalTimer
        '
        Me.CalTimer.Interval = 2000
        '
        'PNL1
        '
        Me.PNL1.Location = New System.Drawing.Point(12, 12)
        Me.PNL1.Name = "PNL1"
        Me.PNL1.Size = New System.Drawing.Size(560, 150)
        Me.PNL1.TabIndex = 0
        '
        'RetButton
        '
        Me.RetButton.BackColor = System.Drawing.Color.SkyBlue
        Me.RetButton.Location = New System.Drawing.Point(497, 168)
        Me.RetButton.Name = "RetButton"
        Me.RetButton.Size = New System.Drawing.Size(75, 23)
        Me.RetButton.TabIndex = 1
        Me.RetButton.Text = "&Return"
        Me.RetButton.UseVisualStyleBackColor = False
        '
        'Calibration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 200)
        Me.Controls.Add(Me.RetButton)
        Me.Controls.Add(Me.PNL1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Calibration"
        Me.ShowInTaskbar = False
        Me.Text = "QSD Calibration"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CalTimer As System.Windows.Forms.Timer
    Friend WithEvents PNL1 As System.Windows.Forms.Panel
    Friend WithEvents RetButton As System.Windows.Forms.Button
End Class
