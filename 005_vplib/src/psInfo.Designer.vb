<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class psInfo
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Button1 = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cardt = New System.Windows.Forms.TextBox
        Me.eepromT = New System.Windows.Forms.TextBox
        Me.calit = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(403, 411)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(71, 28)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Close"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(32, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Card"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "EEPROM"
        '
        'cardt
        '
        Me.cardt.Location = New System.Drawing.Point(77, 6)
        Me.cardt.Name = "cardt"
        Me.cardt.ReadOnly = True
        Me.cardt.Size = New System.Drawing.Size(397, 20)
        Me.cardt.TabIndex = 3
        '
        'eepromT
        '
        Me.eepromT.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.eepromT.Location = New System.Drawing.Point(77, 42)
        Me.eepromT.Multiline = True
        Me.eepromT.Name = "eepromT"
        Me.eepromT.ReadOnly = True
        Me.eepromT.Size = New System.Drawing.Size(397, 137)
        Me.eepromT.TabIndex = 4
        '
        'calit
        '
        Me.calit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.calit.Location = New System.Drawing.Point(77, 194)
        Me.calit.Multiline = True
        Me.calit.Name = "calit"
        Me.calit.ReadOnly = True
        Me.calit.Size = New System.Drawing.Size(397, 211)
        Me.calit.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 197)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(59, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Calibration"
        '
        'psInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(486, 451)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.calit)
        Me.Controls.Add(Me.eepromT)
        Me.Controls.Add(Me.cardt)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button1)
        Me.Name = "psInfo"
        Me.Text = "psInfo"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cardt As System.Windows.Forms.TextBox
    Friend WithEvents eepromT As System.Windows.Forms.TextBox
    Friend WithEvents calit As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
