<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LMsg
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.panelDevider = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Ignore_Button = New System.Windows.Forms.Button
        Me.Abort_Button = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'panelDevider
        '
        Me.panelDevider.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelDevider.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelDevider.Location = New System.Drawing.Point(0, 0)
        Me.panelDevider.Name = "panelDevider"
        Me.panelDevider.Size = New System.Drawing.Size(457, 2)
        Me.panelDevider.TabIndex = 10
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(2, 87)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(273, 13)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "查看FoM++系统日志文件："
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(33, 105)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(59, 13)
        Me.LinkLabel1.TabIndex = 22
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "LinkLabel1"
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Location = New System.Drawing.Point(5, 8)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(440, 80)
        Me.TextBox1.TabIndex = 23
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OK_Button.Location = New System.Drawing.Point(370, 125)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.TabIndex = 24
        Me.OK_Button.Text = "OK"
        Me.OK_Button.UseVisualStyleBackColor = True
        '
        'Ignore_Button
        '
        Me.Ignore_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Ignore_Button.Location = New System.Drawing.Point(289, 125)
        Me.Ignore_Button.Name = "Ignore_Button"
        Me.Ignore_Button.Size = New System.Drawing.Size(75, 23)
        Me.Ignore_Button.TabIndex = 25
        Me.Ignore_Button.Text = "Ignore"
        Me.Ignore_Button.UseVisualStyleBackColor = True
        '
        'Abort_Button
        '
        Me.Abort_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Abort_Button.Location = New System.Drawing.Point(208, 125)
        Me.Abort_Button.Name = "Abort_Button"
        Me.Abort_Button.Size = New System.Drawing.Size(75, 23)
        Me.Abort_Button.TabIndex = 26
        Me.Abort_Button.Text = "Abort"
        Me.Abort_Button.UseVisualStyleBackColor = True
        '
        'LMsg
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(457, 154)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Ignore_Button)
        Me.Controls.Add(Me.Abort_Button)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.panelDevider)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(400, 160)
        Me.Name = "LMsg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "LMsg"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Private WithEvents panelDevider As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Ignore_Button As System.Windows.Forms.Button
    Friend WithEvents Abort_Button As System.Windows.Forms.Button
End Class
