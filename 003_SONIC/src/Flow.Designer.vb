<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Flow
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
        Me.FlowTimer = New System.Windows.Forms.Timer(Me.components)
        Me.PB1 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PWDrange = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PWDgate = New System.Windows.Forms.NumericUpDown()
        Me.Values = New System.Windows.Forms.Label()
        Me.RetButton = New System.Windows.Forms.Button()
        CType(Me.PB1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PWDrange, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PWDgate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FlowTimer
        '
        Me.FlowTimer.Interval = 2000
        '
        'PB1
        '
        Me.PB1.BackColor = System.Drawing.Color.FloralWhite
        Me.PB1.Location = New System.Drawing.Point(12, 12)
        Me.PB1.Name = "PB1"
        Me.PB1.Size = New System.Drawing.Size(420, 400)
        Me.PB1.TabIndex = 0
        Me.PB1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(445, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(62, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Range Bins"
        '
        'PWDrange
        '
        Me.PWDrange.Location = New System.Drawing.Point(530, 12)
        Me.PWDrange.Maximum = New Decimal(New Integer() {32, 0, 0, 0})
        Me.PWDrange.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.PWDrange.Name = "PWDrange"
        Me.PWDrange.Size = New System.Drawing.Size(50, 20)
        Me.PWDrange.TabIndex = 2
        Me.PWDrange.Value = New Decimal(New Integer() {16, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(445, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(58, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Gate Bin #"
        '
        'PWDgate
        '
        Me.PWDgate.Location = New System.Drawing.Point(530, 38)
        Me.PWDgate.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.PWDgate.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.PWDgate.Name = "PWDgate"
        Me.PWDgate.Size = New System.Drawing.Size(50, 20)
        Me.PWDgate.TabIndex = 4
        Me.PWDgate.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Values
        '
        Me.Values.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Values.Location = New System.Drawing.Point(445, 70)
        Me.Values.Name = "Values"
        Me.Values.Size = New System.Drawing.Size(230, 300)
        Me.Values.TabIndex = 5
        '
        'RetButton
        '
        Me.RetButton.BackColor = System.Drawing.Color.SkyBlue
        Me.RetButton.Location = New System.Drawing.Point(600, 389)
        Me.RetButton.Name = "RetButton"
        Me.RetButton.Size = New System.Drawing.Size(75, 23)
        Me.RetButton.TabIndex = 6
        Me.RetButton.Text = "&Return"
        Me.RetButton.UseVisualStyleBackColor = False
        '
        'Flow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(687, 424)
        Me.Controls.Add(Me.RetButton)
        Me.Controls.Add(Me.Values)
        Me.Controls.Add(Me.PWDgate)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.PWDrange)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PB1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Flow"
        Me.ShowInTaskbar = False
        Me.Text = "QSD Flow Profile"
        CType(Me.PB1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PWDrange, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PWDgate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FlowTimer As System.Windows.Forms.Timer
    Friend WithEvents PB1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PWDrange As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PWDgate As System.Windows.Forms.NumericUpDown
    Friend WithEvents Values As System.Windows.Forms.Label
    Friend WithEvents RetButton As System.Windows.Forms.Button
End Class
