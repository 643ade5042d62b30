<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EZLog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EZLog))
        Me.textB = New System.Windows.Forms.TextBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.linkT = New System.Windows.Forms.ToolStripStatusLabel()
        Me.statusT = New System.Windows.Forms.ToolStripStatusLabel()
        Me.probS = New System.Windows.Forms.ToolStripStatusLabel()
        Me.updateT = New System.Windows.Forms.Timer(Me.components)
        Me.whenB = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.displayT = New System.Windows.Forms.Timer(Me.components)
        Me.fnameT = New System.Windows.Forms.Label()
        Me.mainF = New System.Windows.Forms.ToolStrip()
        Me.startB = New System.Windows.Forms.ToolStripButton()
        Me.stopB = New System.Windows.Forms.ToolStripButton()
        Me.StatusStrip1.SuspendLayout()
        Me.mainF.SuspendLayout()
        Me.SuspendLayout()
        '
        'textB
        '
        Me.textB.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.textB.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.textB.Location = New System.Drawing.Point(12, 54)
        Me.textB.Multiline = True
        Me.textB.Name = "textB"
        Me.textB.Size = New System.Drawing.Size(272, 33)
        Me.textB.TabIndex = 2
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.linkT, Me.statusT, Me.probS})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 90)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(298, 22)
        Me.StatusStrip1.TabIndex = 4
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'linkT
        '
        Me.linkT.IsLink = True
        Me.linkT.Name = "linkT"
        Me.linkT.Size = New System.Drawing.Size(0, 17)
        '
        'statusT
        '
        Me.statusT.Name = "statusT"
        Me.statusT.Size = New System.Drawing.Size(97, 17)
        Me.statusT.Text = "ToolStripStatusLabel1"
        '
        'probS
        '
        Me.probS.Name = "probS"
        Me.probS.Size = New System.Drawing.Size(97, 17)
        Me.probS.Text = "ToolStripStatusLabel1"
        '
        'updateT
        '
        '
        'whenB
        '
        Me.whenB.Enabled = True
        Me.whenB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.whenB.FormattingEnabled = True
        Me.whenB.Items.AddRange(New Object() {"never", "every hour", "every minute", "every second", "every 1/10 second"})
        Me.whenB.Location = New System.Drawing.Point(12, 28)
        Me.whenB.Name = "whenB"
        Me.whenB.Size = New System.Drawing.Size(111, 21)
        Me.whenB.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(129, 31)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "ToolStripLabel1"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(174, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(0, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Enabled = True
        '
        'displayT
        '
        Me.displayT.Enabled = True
        '
        'fnameT
        '
        Me.fnameT.BackColor = System.Drawing.Color.White
        Me.fnameT.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.fnameT.Location = New System.Drawing.Point(208, 28)
        Me.fnameT.Name = "fnameT"
        Me.fnameT.Padding = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.fnameT.Size = New System.Drawing.Size(73, 20)
        Me.fnameT.TabIndex = 10
        Me.fnameT.Text = "ToolStripLabel1"
        '
        'mainF
        '
        Me.mainF.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.mainF.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.startB, Me.stopB})
        Me.mainF.Location = New System.Drawing.Point(0, 0)
        Me.mainF.Name = "mainF"
        Me.mainF.Size = New System.Drawing.Size(298, 25)
        Me.mainF.TabIndex = 11
        Me.mainF.Text = "mainF"
        '
        'startB
        '
        Me.startB.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        ' The buttons' pictures are missing from the commit (they show text only); blank placeholders.
        Me.startB.Image = New System.Drawing.Bitmap(16, 16)
        Me.startB.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.startB.Name = "startB"
        Me.startB.Size = New System.Drawing.Size(28, 22)
        Me.startB.Text = "start"
        Me.startB.ToolTipText = "start connection and write log"
        '
        'stopB
        '
        Me.stopB.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.stopB.Image = New System.Drawing.Bitmap(16, 16)
        Me.stopB.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.stopB.Name = "stopB"
        Me.stopB.Size = New System.Drawing.Size(29, 22)
        Me.stopB.Text = "stop"
        Me.stopB.ToolTipText = "stop connection and log"
        '
        'EZLog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(298, 112)
        Me.Controls.Add(Me.textB)
        Me.Controls.Add(Me.fnameT)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.whenB)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.mainF)
        Me.MinimumSize = New System.Drawing.Size(314, 150)
        Me.Name = "EZLog"
        Me.Text = "EZLog"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.mainF.ResumeLayout(False)
        Me.mainF.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents textB As System.Windows.Forms.TextBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents statusT As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents updateT As System.Windows.Forms.Timer
    Friend WithEvents linkT As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents whenB As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents displayT As System.Windows.Forms.Timer
    Friend WithEvents fnameT As System.Windows.Forms.Label
    Friend WithEvents probS As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents mainF As System.Windows.Forms.ToolStrip
    Friend WithEvents startB As System.Windows.Forms.ToolStripButton
    Friend WithEvents stopB As System.Windows.Forms.ToolStripButton

End Class
