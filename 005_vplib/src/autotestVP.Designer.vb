<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class autotestVP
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
    Friend WithEvents outT As System.Windows.Forms.TextBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.outT = New System.Windows.Forms.TextBox
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'outT
        '
        Me.outT.Location = New System.Drawing.Point(17, 34)
        Me.outT.Multiline = True
        Me.outT.Name = "TextBox1"
        Me.outT.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.outT.Size = New System.Drawing.Size(794, 712)
        Me.outT.TabIndex = 0
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 5000
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(17, 12)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(75, 17)
        Me.CheckBox1.TabIndex = 1
        Me.CheckBox1.Text = "auto-test"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'autotestVP
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(823, 770)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.outT)
        Me.Name = "autotestVP"
        Me.Text = "Visual Programming auto-test"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
