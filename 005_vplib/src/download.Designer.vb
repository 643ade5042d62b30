<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class download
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
        Me.chsel = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.hexc = New System.Windows.Forms.RadioButton()
        Me.rawc = New System.Windows.Forms.RadioButton()
        Me.intc = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dataT = New System.Windows.Forms.TextBox()
        Me.copyB = New System.Windows.Forms.Button()
        Me.saveB = New System.Windows.Forms.Button()
        Me.refreshb = New System.Windows.Forms.Button()
        Me.upload = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.history = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'chsel
        '
        Me.chsel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chsel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.chsel.FormattingEnabled = True
        Me.chsel.Location = New System.Drawing.Point(97, 4)
        Me.chsel.Name = "chsel"
        Me.chsel.Size = New System.Drawing.Size(623, 21)
        Me.chsel.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Channel"
        '
        'hexc
        '
        Me.hexc.AutoSize = True
        Me.hexc.Location = New System.Drawing.Point(150, 41)
        Me.hexc.Name = "hexc"
        Me.hexc.Size = New System.Drawing.Size(47, 17)
        Me.hexc.TabIndex = 3
        Me.hexc.TabStop = True
        Me.hexc.Text = "hex-0"
        Me.hexc.UseVisualStyleBackColor = True
        '
        'rawc
        '
        Me.rawc.AutoSize = True
        Me.rawc.Location = New System.Drawing.Point(97, 41)
        Me.rawc.Name = "rawc"
        Me.rawc.Size = New System.Drawing.Size(47, 17)
        Me.rawc.TabIndex = 4
        Me.rawc.TabStop = True
        Me.rawc.Text = "raw"
        Me.rawc.UseVisualStyleBackColor = True
        '
        'intc
        '
        Me.intc.AutoSize = True
        Me.intc.Location = New System.Drawing.Point(210, 41)
        Me.intc.Name = "intc"
        Me.intc.Size = New System.Drawing.Size(58, 17)
        Me.intc.TabIndex = 5
        Me.intc.TabStop = True
        Me.intc.Text = "integer"
        Me.intc.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 43)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(42, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Display"
        '
        'dataT
        '
        Me.dataT.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dataT.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dataT.Location = New System.Drawing.Point(16, 72)
        Me.dataT.Multiline = True
        Me.dataT.Name = "dataT"
        Me.dataT.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dataT.Size = New System.Drawing.Size(702, 324)
        Me.dataT.TabIndex = 7
        '
        'copyB
        '
        Me.copyB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.copyB.Location = New System.Drawing.Point(16, 402)
        Me.copyB.Name = "copyB"
        Me.copyB.Size = New System.Drawing.Size(135, 23)
        Me.copyB.TabIndex = 8
        Me.copyB.Text = "copy to clipboard"
        Me.copyB.UseVisualStyleBackColor = True
        '
        'saveB
        '
        Me.saveB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.saveB.Location = New System.Drawing.Point(583, 402)
        Me.saveB.Name = "saveB"
        Me.saveB.Size = New System.Drawing.Size(135, 23)
        Me.saveB.TabIndex = 9
        Me.saveB.Text = "save to file"
        Me.saveB.UseVisualStyleBackColor = True
        '
        'refreshb
        '
        Me.refreshb.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.refreshb.Location = New System.Drawing.Point(585, 38)
        Me.refreshb.Name = "refreshb"
        Me.refreshb.Size = New System.Drawing.Size(135, 23)
        Me.refreshb.TabIndex = 11
        Me.refreshb.Text = "refresh"
        Me.refreshb.UseVisualStyleBackColor = True
        '
        'upload
        '
        Me.upload.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.upload.Location = New System.Drawing.Point(444, 38)
        Me.upload.Name = "upload"
        Me.upload.Size = New System.Drawing.Size(135, 23)
        Me.upload.TabIndex = 12
        Me.upload.Text = "upload changes"
        Me.upload.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        '
        'history
        '
        Me.history.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.history.AutoSize = True
        Me.history.Location = New System.Drawing.Point(170, 406)
        Me.history.Name = "history"
        Me.history.Size = New System.Drawing.Size(86, 17)
        Me.history.TabIndex = 13
        Me.history.Text = "save history"
        Me.history.UseVisualStyleBackColor = True
        '
        'download
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(730, 447)
        Me.Controls.Add(Me.history)
        Me.Controls.Add(Me.upload)
        Me.Controls.Add(Me.refreshb)
        Me.Controls.Add(Me.saveB)
        Me.Controls.Add(Me.copyB)
        Me.Controls.Add(Me.dataT)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.intc)
        Me.Controls.Add(Me.rawc)
        Me.Controls.Add(Me.hexc)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chsel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(578, 338)
        Me.Name = "download"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Download/Edit Channel Data"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chsel As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents hexc As System.Windows.Forms.RadioButton
    Friend WithEvents rawc As System.Windows.Forms.RadioButton
    Friend WithEvents intc As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dataT As System.Windows.Forms.TextBox
    Friend WithEvents copyB As System.Windows.Forms.Button
    Friend WithEvents saveB As System.Windows.Forms.Button
    Friend WithEvents refreshb As System.Windows.Forms.Button
    Friend WithEvents upload As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents history As System.Windows.Forms.CheckBox
End Class
