<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class genEdit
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.customE = New System.Windows.Forms.PictureBox
        Me.loadB = New System.Windows.Forms.Button
        Me.saveB = New System.Windows.Forms.Button
        Me.UpdateB = New System.Windows.Forms.Button
        Me.max = New System.Windows.Forms.TextBox
        Me.min = New System.Windows.Forms.TextBox
        Me.ofs = New System.Windows.Forms.TextBox
        Me.amp = New System.Windows.Forms.TextBox
        Me.frq = New System.Windows.Forms.TextBox
        Me.prd = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.customE, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(665, 287)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(76, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(285, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "click on chart and drag mouse to edit stimulus amplitude"
        '
        'customE
        '
        Me.customE.BackColor = System.Drawing.Color.White
        Me.customE.Location = New System.Drawing.Point(12, 25)
        Me.customE.Name = "customE"
        Me.customE.Size = New System.Drawing.Size(640, 256)
        Me.customE.TabIndex = 2
        Me.customE.TabStop = False
        '
        'loadB
        '
        Me.loadB.Location = New System.Drawing.Point(14, 287)
        Me.loadB.Name = "loadB"
        Me.loadB.Size = New System.Drawing.Size(58, 22)
        Me.loadB.TabIndex = 3
        Me.loadB.Text = "load"
        Me.loadB.UseVisualStyleBackColor = True
        '
        'saveB
        '
        Me.saveB.Location = New System.Drawing.Point(78, 287)
        Me.saveB.Name = "saveB"
        Me.saveB.Size = New System.Drawing.Size(58, 22)
        Me.saveB.TabIndex = 4
        Me.saveB.Text = "save as ..."
        Me.saveB.UseVisualStyleBackColor = True
        '
        'UpdateB
        '
        Me.UpdateB.Location = New System.Drawing.Point(142, 287)
        Me.UpdateB.Name = "UpdateB"
        Me.UpdateB.Size = New System.Drawing.Size(58, 22)
        Me.UpdateB.TabIndex = 5
        Me.UpdateB.Text = "update"
        Me.UpdateB.UseVisualStyleBackColor = True
        '
        'max
        '
        Me.max.Location = New System.Drawing.Point(738, 25)
        Me.max.Name = "max"
        Me.max.Size = New System.Drawing.Size(70, 20)
        Me.max.TabIndex = 6
        '
        'min
        '
        Me.min.Location = New System.Drawing.Point(738, 261)
        Me.min.Name = "min"
        Me.min.Size = New System.Drawing.Size(70, 20)
        Me.min.TabIndex = 7
        '
        'ofs
        '
        Me.ofs.Location = New System.Drawing.Point(738, 138)
        Me.ofs.Name = "ofs"
        Me.ofs.Size = New System.Drawing.Size(70, 20)
        Me.ofs.TabIndex = 8
        '
        'amp
        '
        Me.amp.Location = New System.Drawing.Point(738, 115)
        Me.amp.Name = "amp"
        Me.amp.Size = New System.Drawing.Size(70, 20)
        Me.amp.TabIndex = 9
        '
        'frq
        '
        Me.frq.Location = New System.Drawing.Point(738, 162)
        Me.frq.Name = "frq"
        Me.frq.Size = New System.Drawing.Size(70, 20)
        Me.frq.TabIndex = 10
        '
        'prd
        '
        Me.prd.Location = New System.Drawing.Point(738, 188)
        Me.prd.Name = "prd"
        Me.prd.Size = New System.Drawing.Size(70, 20)
        Me.prd.TabIndex = 11
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(658, 28)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(30, 13)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "max:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(655, 264)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(27, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "min:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(658, 118)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(74, 13)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "amplitude (v):"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(658, 141)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(38, 13)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "offset:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(658, 165)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(60, 13)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "freq. (Hz):"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(658, 191)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(40, 13)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "prd (s)"
        '
        'genEdit
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(823, 328)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.prd)
        Me.Controls.Add(Me.frq)
        Me.Controls.Add(Me.amp)
        Me.Controls.Add(Me.ofs)
        Me.Controls.Add(Me.min)
        Me.Controls.Add(Me.max)
        Me.Controls.Add(Me.UpdateB)
        Me.Controls.Add(Me.saveB)
        Me.Controls.Add(Me.loadB)
        Me.Controls.Add(Me.customE)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "genEdit"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "custom generator editor"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.customE, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents customE As System.Windows.Forms.PictureBox
    Friend WithEvents loadB As System.Windows.Forms.Button
    Friend WithEvents saveB As System.Windows.Forms.Button
    Friend WithEvents UpdateB As System.Windows.Forms.Button
    Friend WithEvents max As System.Windows.Forms.TextBox
    Friend WithEvents min As System.Windows.Forms.TextBox
    Friend WithEvents ofs As System.Windows.Forms.TextBox
    Friend WithEvents amp As System.Windows.Forms.TextBox
    Friend WithEvents frq As System.Windows.Forms.TextBox
    Friend WithEvents prd As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label

End Class
