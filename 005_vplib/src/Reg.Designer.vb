<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Reg
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.regB = New System.Windows.Forms.Button
        Me.notice = New System.Windows.Forms.Label
        Me.daysL = New System.Windows.Forms.Label
        Me.codeT = New System.Windows.Forms.TextBox
        Me.emailT = New System.Windows.Forms.TextBox
        Me.regL = New System.Windows.Forms.LinkLabel
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.regbox = New System.Windows.Forms.GroupBox
        Me.regrs = New System.Windows.Forms.Button
        Me.cogm = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.confL = New System.Windows.Forms.Label
        Me.regbox.SuspendLayout()
        Me.cogm.SuspendLayout()
        Me.SuspendLayout()
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(98, 349)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(138, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel &Registration"
        '
        'regB
        '
        Me.regB.Location = New System.Drawing.Point(252, 16)
        Me.regB.Name = "regB"
        Me.regB.Size = New System.Drawing.Size(95, 39)
        Me.regB.TabIndex = 1
        Me.regB.Text = "Register"
        Me.regB.UseVisualStyleBackColor = True
        '
        'notice
        '
        Me.notice.Location = New System.Drawing.Point(12, 9)
        Me.notice.Name = "notice"
        Me.notice.Size = New System.Drawing.Size(353, 74)
        Me.notice.TabIndex = 2
        '
        'daysL
        '
        Me.daysL.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.daysL.Location = New System.Drawing.Point(12, 75)
        Me.daysL.Name = "daysL"
        Me.daysL.Size = New System.Drawing.Size(376, 45)
        Me.daysL.TabIndex = 3
        Me.daysL.Text = "Input SheeshDB email/registration code."
        '
        'codeT
        '
        Me.codeT.Location = New System.Drawing.Point(86, 39)
        Me.codeT.Name = "codeT"
        Me.codeT.Size = New System.Drawing.Size(160, 20)
        Me.codeT.TabIndex = 6
        '
        'emailT
        '
        Me.emailT.Location = New System.Drawing.Point(86, 13)
        Me.emailT.Name = "emailT"
        Me.emailT.Size = New System.Drawing.Size(160, 20)
        Me.emailT.TabIndex = 5
        '
        'regL
        '
        Me.regL.AutoSize = True
        Me.regL.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.regL.Location = New System.Drawing.Point(12, 137)
        Me.regL.Name = "regL"
        Me.regL.Size = New System.Drawing.Size(165, 20)
        Me.regL.TabIndex = 7
        Me.regL.TabStop = True
        Me.regL.Text = "Register a new code"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(6, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(74, 20)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Email"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(6, 42)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(74, 20)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Reg Code"
        '
        'regbox
        '
        Me.regbox.Controls.Add(Me.Label4)
        Me.regbox.Controls.Add(Me.Label3)
        Me.regbox.Controls.Add(Me.regB)
        Me.regbox.Controls.Add(Me.emailT)
        Me.regbox.Controls.Add(Me.codeT)
        Me.regbox.Location = New System.Drawing.Point(12, 160)
        Me.regbox.Name = "regbox"
        Me.regbox.Size = New System.Drawing.Size(353, 71)
        Me.regbox.TabIndex = 10
        Me.regbox.TabStop = False
        Me.regbox.Text = "Register Now"
        '
        'regrs
        '
        Me.regrs.Location = New System.Drawing.Point(249, 15)
        Me.regrs.Name = "regrs"
        Me.regrs.Size = New System.Drawing.Size(95, 39)
        Me.regrs.TabIndex = 10
        Me.regrs.Text = "Register"
        Me.regrs.UseVisualStyleBackColor = True
        '
        'cogm
        '
        Me.cogm.Controls.Add(Me.Label1)
        Me.cogm.Controls.Add(Me.regrs)
        Me.cogm.Location = New System.Drawing.Point(15, 240)
        Me.cogm.Name = "cogm"
        Me.cogm.Size = New System.Drawing.Size(350, 60)
        Me.cogm.TabIndex = 11
        Me.cogm.TabStop = False
        Me.cogm.Text = "Confirm Registration"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(6, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(237, 20)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Confirm registration"
        '
        'confL
        '
        Me.confL.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.confL.Location = New System.Drawing.Point(8, 303)
        Me.confL.Name = "confL"
        Me.confL.Size = New System.Drawing.Size(357, 45)
        Me.confL.TabIndex = 12
        '
        'Reg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(368, 384)
        Me.Controls.Add(Me.confL)
        Me.Controls.Add(Me.cogm)
        Me.Controls.Add(Me.regbox)
        Me.Controls.Add(Me.regL)
        Me.Controls.Add(Me.daysL)
        Me.Controls.Add(Me.notice)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Reg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Sheesh Registration"
        Me.TopMost = True
        Me.regbox.ResumeLayout(False)
        Me.regbox.PerformLayout()
        Me.cogm.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents regB As System.Windows.Forms.Button
    Friend WithEvents notice As System.Windows.Forms.Label
    Friend WithEvents daysL As System.Windows.Forms.Label
    Friend WithEvents codeT As System.Windows.Forms.TextBox
    Friend WithEvents emailT As System.Windows.Forms.TextBox
    Friend WithEvents regL As System.Windows.Forms.LinkLabel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents regbox As System.Windows.Forms.GroupBox
    Friend WithEvents regrs As System.Windows.Forms.Button
    Friend WithEvents cogm As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents confL As System.Windows.Forms.Label

End Class
