<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PortManager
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
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.autoC = New System.Windows.Forms.CheckBox()
        Me.ListBox2 = New System.Windows.Forms.ListBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.uploadPort = New System.Windows.Forms.ComboBox()
        Me.uploadUSB = New System.Windows.Forms.Button()
        Me.TXt = New System.Windows.Forms.TextBox()
        Me.txl = New System.Windows.Forms.Label()
        Me.useBT = New System.Windows.Forms.CheckBox()
        Me.rxT = New System.Windows.Forms.TextBox()
        Me.rxl = New System.Windows.Forms.Label()
        Me.speedC = New System.Windows.Forms.ComboBox()
        Me.portT = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.nameT = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.includeInAuto = New System.Windows.Forms.CheckBox()
        Me.descT = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.portDetailsL = New System.Windows.Forms.ListBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(461, 332)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 27)
        Me.Cancel_Button.TabIndex = 16
        Me.Cancel_Button.Text = "Cancel"
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OK_Button.Location = New System.Drawing.Point(389, 332)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 26)
        Me.OK_Button.TabIndex = 40
        Me.OK_Button.Text = "OK"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(12, 38)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(516, 288)
        Me.TabControl1.TabIndex = 43
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.autoC)
        Me.TabPage1.Controls.Add(Me.ListBox2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(508, 262)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Port Status"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'autoC
        '
        Me.autoC.AutoSize = True
        Me.autoC.Location = New System.Drawing.Point(6, 224)
        Me.autoC.Name = "autoC"
        Me.autoC.Size = New System.Drawing.Size(149, 17)
        Me.autoC.TabIndex = 49
        Me.autoC.Text = "Automatically detect port"
        Me.autoC.UseVisualStyleBackColor = True
        '
        'ListBox2
        '
        Me.ListBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ListBox2.FormattingEnabled = True
        Me.ListBox2.Location = New System.Drawing.Point(6, 6)
        Me.ListBox2.Name = "ListBox2"
        Me.ListBox2.Size = New System.Drawing.Size(461, 212)
        Me.ListBox2.TabIndex = 48
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.uploadPort)
        Me.TabPage2.Controls.Add(Me.uploadUSB)
        Me.TabPage2.Controls.Add(Me.TXt)
        Me.TabPage2.Controls.Add(Me.txl)
        Me.TabPage2.Controls.Add(Me.includeInAuto)
        Me.TabPage2.Controls.Add(Me.useBT)
        Me.TabPage2.Controls.Add(Me.rxT)
        Me.TabPage2.Controls.Add(Me.rxl)
        Me.TabPage2.Controls.Add(Me.speedC)
        Me.TabPage2.Controls.Add(Me.portT)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.nameT)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.descT)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Controls.Add(Me.Label1)
        Me.TabPage2.Controls.Add(Me.portDetailsL)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(508, 262)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Port Setting"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'uploadPort
        '
        Me.uploadPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.uploadPort.FormattingEnabled = True
        Me.uploadPort.Location = New System.Drawing.Point(431, 210)
        Me.uploadPort.Name = "uploadPort"
        Me.uploadPort.Size = New System.Drawing.Size(74, 21)
        Me.uploadPort.TabIndex = 60
        '
        'uploadUSB
        '
        Me.uploadUSB.Location = New System.Drawing.Point(229, 208)
        Me.uploadUSB.Name = "uploadUSB"
        Me.uploadUSB.Size = New System.Drawing.Size(196, 23)
        Me.uploadUSB.TabIndex = 58
        Me.uploadUSB.Text = "Upload USB Config >>"
        Me.uploadUSB.UseVisualStyleBackColor = True
        '
        'TXt
        '
        Me.TXt.Location = New System.Drawing.Point(385, 182)
        Me.TXt.Name = "TXt"
        Me.TXt.Size = New System.Drawing.Size(40, 20)
        Me.TXt.TabIndex = 57
        '
        'txl
        '
        Me.txl.AutoSize = True
        Me.txl.Location = New System.Drawing.Point(260, 185)
        Me.txl.Name = "txl"
        Me.txl.Size = New System.Drawing.Size(128, 13)
        Me.txl.TabIndex = 52
        Me.txl.Text = "Transmitter buffer length:"
        '
        'useBT
        '
        Me.useBT.AutoSize = True
        Me.useBT.Location = New System.Drawing.Point(198, 135)
        Me.useBT.Name = "useBT"
        Me.useBT.Size = New System.Drawing.Size(163, 17)
        Me.useBT.TabIndex = 55
        Me.useBT.Text = "Display Bluetooth delay menu"
        Me.useBT.UseVisualStyleBackColor = True
        '
        'rxT
        '
        Me.rxT.Location = New System.Drawing.Point(385, 152)
        Me.rxT.Name = "rxT"
        Me.rxT.Size = New System.Drawing.Size(40, 20)
        Me.rxT.TabIndex = 56
        '
        'rxl
        '
        Me.rxl.AutoSize = True
        Me.rxl.Location = New System.Drawing.Point(223, 155)
        Me.rxl.Name = "rxl"
        Me.rxl.Size = New System.Drawing.Size(165, 13)
        Me.rxl.TabIndex = 51
        Me.rxl.Text = "Receive buffer package interval:"
        '
        'speedC
        '
        Me.speedC.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.speedC.FormattingEnabled = True
        Me.speedC.Items.AddRange(New Object() {"1200", "2400", "4800", "9600", "19200", "115200"})
        Me.speedC.Location = New System.Drawing.Point(271, 72)
        Me.speedC.Name = "speedC"
        Me.speedC.Size = New System.Drawing.Size(235, 21)
        Me.speedC.TabIndex = 54
        '
        'portT
        '
        Me.portT.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.portT.Location = New System.Drawing.Point(271, 101)
        Me.portT.Name = "portT"
        Me.portT.ReadOnly = True
        Me.portT.Size = New System.Drawing.Size(234, 20)
        Me.portT.TabIndex = 50
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(195, 104)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(26, 13)
        Me.Label5.TabIndex = 49
        Me.Label5.Text = "Port"
        '
        'nameT
        '
        Me.nameT.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nameT.Location = New System.Drawing.Point(271, 16)
        Me.nameT.Name = "nameT"
        Me.nameT.Size = New System.Drawing.Size(234, 20)
        Me.nameT.TabIndex = 53
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(195, 19)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(35, 13)
        Me.Label4.TabIndex = 48
        Me.Label4.Text = "Name"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(34, 13)
        Me.Label3.TabIndex = 47
        Me.Label3.Text = "Name"
        '
        'includeInAuto
        '
        Me.includeInAuto.AutoSize = True
        Me.includeInAuto.Location = New System.Drawing.Point(229, 237)
        Me.includeInAuto.Name = "includeInAuto"
        Me.includeInAuto.Size = New System.Drawing.Size(143, 17)
        Me.includeInAuto.TabIndex = 59
        Me.includeInAuto.Text = "Include in auto detection"
        Me.includeInAuto.UseVisualStyleBackColor = True
        '
        'descT
        '
        Me.descT.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.descT.Location = New System.Drawing.Point(271, 46)
        Me.descT.Name = "descT"
        Me.descT.ReadOnly = True
        Me.descT.Size = New System.Drawing.Size(234, 20)
        Me.descT.TabIndex = 46
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(195, 76)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 13)
        Me.Label2.TabIndex = 45
        Me.Label2.Text = "Speed"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(195, 49)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 13)
        Me.Label1.TabIndex = 44
        Me.Label1.Text = "Description"
        '
        'portDetailsL
        '
        Me.portDetailsL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.portDetailsL.FormattingEnabled = True
        Me.portDetailsL.Location = New System.Drawing.Point(27, 16)
        Me.portDetailsL.Name = "portDetailsL"
        Me.portDetailsL.Size = New System.Drawing.Size(162, 225)
        Me.portDetailsL.TabIndex = 43
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 9)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(39, 13)
        Me.Label6.TabIndex = 44
        Me.Label6.Text = "Label6"
        Me.Label6.Visible = False
        '
        'PortManager
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(538, 370)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "PortManager"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Manage the serial ports "
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents uploadPort As System.Windows.Forms.ComboBox
    Friend WithEvents uploadUSB As System.Windows.Forms.Button
    Friend WithEvents TXt As System.Windows.Forms.TextBox
    Friend WithEvents txl As System.Windows.Forms.Label
    Friend WithEvents useBT As System.Windows.Forms.CheckBox
    Friend WithEvents rxT As System.Windows.Forms.TextBox
    Friend WithEvents rxl As System.Windows.Forms.Label
    Friend WithEvents speedC As System.Windows.Forms.ComboBox
    Friend WithEvents portT As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents nameT As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents includeInAuto As System.Windows.Forms.CheckBox
    Friend WithEvents descT As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents portDetailsL As System.Windows.Forms.ListBox
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents autoC As System.Windows.Forms.CheckBox

End Class
