<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GC
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BeginB = New System.Windows.Forms.Button
        Me.BackB = New System.Windows.Forms.Button
        Me.ExitB = New System.Windows.Forms.Button
        Me.ForwardB = New System.Windows.Forms.Button
        Me.EndB = New System.Windows.Forms.Button
        Me.XYZero = New System.Windows.Forms.Button
        Me.XShrink = New System.Windows.Forms.Button
        Me.XExpand = New System.Windows.Forms.Button
        Me.YExpand = New System.Windows.Forms.Button
        Me.YShrink = New System.Windows.Forms.Button
        Me.YChange = New System.Windows.Forms.Button
        Me.YUp = New System.Windows.Forms.Button
        Me.YDown = New System.Windows.Forms.Button
        Me.CBRed = New System.Windows.Forms.ComboBox
        Me.CBBlu = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'BeginB
        '
        Me.BeginB.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BeginB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BeginB.Location = New System.Drawing.Point(12, 28)
        Me.BeginB.Name = "BeginB"
        Me.BeginB.Size = New System.Drawing.Size(29, 23)
        Me.BeginB.TabIndex = 0
        Me.BeginB.Text = "<<"
        Me.BeginB.UseVisualStyleBackColor = True
        '
        'BackB
        '
        Me.BackB.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BackB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BackB.Location = New System.Drawing.Point(47, 28)
        Me.BackB.Name = "BackB"
        Me.BackB.Size = New System.Drawing.Size(23, 23)
        Me.BackB.TabIndex = 1
        Me.BackB.Text = "<"
        Me.BackB.UseVisualStyleBackColor = True
        '
        'ExitB
        '
        Me.ExitB.BackColor = System.Drawing.Color.SkyBlue
        Me.ExitB.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ExitB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExitB.ForeColor = System.Drawing.Color.White
        Me.ExitB.Location = New System.Drawing.Point(76, 28)
        Me.ExitB.Name = "ExitB"
        Me.ExitB.Size = New System.Drawing.Size(23, 23)
        Me.ExitB.TabIndex = 2
        Me.ExitB.Text = "X"
        Me.ExitB.UseVisualStyleBackColor = False
        '
        'ForwardB
        '
        Me.ForwardB.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ForwardB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForwardB.Location = New System.Drawing.Point(105, 28)
        Me.ForwardB.Name = "ForwardB"
        Me.ForwardB.Size = New System.Drawing.Size(23, 23)
        Me.ForwardB.TabIndex = 3
        Me.ForwardB.Text = ">"
        Me.ForwardB.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.ForwardB.UseVisualStyleBackColor = True
        '
        'EndB
        '
        Me.EndB.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.EndB.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EndB.Location = New System.Drawing.Point(134, 28)
        Me.EndB.Name = "EndB"
        Me.EndB.Size = New System.Drawing.Size(29, 23)
        Me.EndB.TabIndex = 4
        Me.EndB.Text = ">>"
        Me.EndB.UseVisualStyleBackColor = True
        '
        'XYZero
        '
        Me.XYZero.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.XYZero.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.XYZero.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XYZero.Location = New System.Drawing.Point(226, 28)
        Me.XYZero.Name = "XYZero"
        Me.XYZero.Size = New System.Drawing.Size(23, 23)
        Me.XYZero.TabIndex = 5
        Me.XYZero.Text = "O"
        Me.XYZero.UseVisualStyleBackColor = False
        '
        'XShrink
        '
        Me.XShrink.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.XShrink.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.XShrink.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XShrink.ForeColor = System.Drawing.SystemColors.ControlText
        Me.XShrink.Location = New System.Drawing.Point(197, 28)
        Me.XShrink.Name = "XShrink"
        Me.XShrink.Size = New System.Drawing.Size(23, 23)
        Me.XShrink.TabIndex = 6
        Me.XShrink.Text = "-"
        Me.XShrink.UseVisualStyleBackColor = False
        '
        'XExpand
        '
        Me.XExpand.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.XExpand.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.XExpand.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XExpand.Location = New System.Drawing.Point(255, 28)
        Me.XExpand.Name = "XExpand"
        Me.XExpand.Size = New System.Drawing.Size(23, 23)
        Me.XExpand.TabIndex = 7
        Me.XExpand.Text = "+"
        Me.XExpand.UseVisualStyleBackColor = False
        '
        'YExpand
        '
        Me.YExpand.BackColor = System.Drawing.Color.Red
        Me.YExpand.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.YExpand.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.YExpand.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.YExpand.Location = New System.Drawing.Point(226, -1)
        Me.YExpand.Name = "YExpand"
        Me.YExpand.Size = New System.Drawing.Size(23, 23)
        Me.YExpand.TabIndex = 8
        Me.YExpand.Text = "+"
        Me.YExpand.UseVisualStyleBackColor = False
        '
        'YShrink
        '
        Me.YShrink.BackColor = System.Drawing.Color.Red
        Me.YShrink.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.YShrink.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.YShrink.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.YShrink.Location = New System.Drawing.Point(226, 57)
        Me.YShrink.Name = "YShrink"
        Me.YShrink.Size = New System.Drawing.Size(23, 23)
        Me.YShrink.TabIndex = 9
        Me.YShrink.Text = "-"
        Me.YShrink.UseVisualStyleBackColor = False
        '
        'YChange
        '
        Me.YChange.BackColor = System.Drawing.Color.Blue
        Me.YChange.Location = New System.Drawing.Point(197, 3)
        Me.YChange.Name = "YChange"
        Me.YChange.Size = New System.Drawing.Size(15, 15)
        Me.YChange.TabIndex = 10
        Me.YChange.UseVisualStyleBackColor = False
        '
        'YUp
        '
        Me.YUp.BackColor = System.Drawing.Color.Red
        Me.YUp.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.YUp.Font = New System.Drawing.Font("Wingdings 3", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.YUp.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.YUp.Location = New System.Drawing.Point(255, -1)
        Me.YUp.Name = "YUp"
        Me.YUp.Size = New System.Drawing.Size(23, 23)
        Me.YUp.TabIndex = 11
        Me.YUp.Text = "+"
        Me.YUp.UseVisualStyleBackColor = False
        '
        'YDown
        '
        Me.YDown.BackColor = System.Drawing.Color.Red
        Me.YDown.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.YDown.Font = New System.Drawing.Font("Wingdings 3", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.YDown.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.YDown.Location = New System.Drawing.Point(255, 57)
        Me.YDown.Name = "YDown"
        Me.YDown.Size = New System.Drawing.Size(23, 23)
        Me.YDown.TabIndex = 12
        Me.YDown.Text = ","
        Me.YDown.UseVisualStyleBackColor = False
        '
        'CBRed
        '
        Me.CBRed.BackColor = System.Drawing.Color.Tomato
        Me.CBRed.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.CBRed.FormattingEnabled = True
        Me.CBRed.Location = New System.Drawing.Point(47, 3)
        Me.CBRed.Name = "CBRed"
        Me.CBRed.Size = New System.Drawing.Size(116, 21)
        Me.CBRed.TabIndex = 14
        '
        'CBBlu
        '
        Me.CBBlu.BackColor = System.Drawing.Color.DodgerBlue
        Me.CBBlu.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.CBBlu.FormattingEnabled = True
        Me.CBBlu.Location = New System.Drawing.Point(47, 57)
        Me.CBBlu.Name = "CBBlu"
        Me.CBBlu.Size = New System.Drawing.Size(116, 21)
        Me.CBBlu.TabIndex = 15
        '
        'GC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(279, 82)
        Me.Controls.Add(Me.CBBlu)
        Me.Controls.Add(Me.CBRed)
        Me.Controls.Add(Me.YDown)
        Me.Controls.Add(Me.YUp)
        Me.Controls.Add(Me.YChange)
        Me.Controls.Add(Me.YShrink)
        Me.Controls.Add(Me.YExpand)
        Me.Controls.Add(Me.XExpand)
        Me.Controls.Add(Me.XShrink)
        Me.Controls.Add(Me.XYZero)
        Me.Controls.Add(Me.EndB)
        Me.Controls.Add(Me.ForwardB)
        Me.Controls.Add(Me.ExitB)
        Me.Controls.Add(Me.BackB)
        Me.Controls.Add(Me.BeginB)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "GC"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BeginB As System.Windows.Forms.Button
    Friend WithEvents BackB As System.Windows.Forms.Button
    Friend WithEvents ExitB As System.Windows.Forms.Button
    Friend WithEvents ForwardB As System.Windows.Forms.Button
    Friend WithEvents EndB As System.Windows.Forms.Button
    Friend WithEvents XYZero As System.Windows.Forms.Button
    Friend WithEvents XShrink As System.Windows.Forms.Button
    Friend WithEvents XExpand As System.Windows.Forms.Button
    Friend WithEvents YExpand As System.Windows.Forms.Button
    Friend WithEvents YShrink As System.Windows.Forms.Button
    Friend WithEvents YChange As System.Windows.Forms.Button
    Friend WithEvents YUp As System.Windows.Forms.Button
    Friend WithEvents YDown As System.Windows.Forms.Button
    Friend WithEvents CBRed As System.Windows.Forms.ComboBox
    Friend WithEvents CBBlu As System.Windows.Forms.ComboBox
End Class
