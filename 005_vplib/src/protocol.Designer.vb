<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Protocol
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.TriggerTB = New System.Windows.Forms.TextBox
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.timescroll = New System.Windows.Forms.HScrollBar
        Me.timingP = New System.Windows.Forms.Panel
        Me.Label4 = New System.Windows.Forms.Label
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TriggerT = New System.Windows.Forms.TabPage
        Me.TriggerP = New System.Windows.Forms.Panel
        Me.ChannelT = New System.Windows.Forms.TabPage
        Me.channelsP = New System.Windows.Forms.Panel
        Me.channelsTB = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.DetailT = New System.Windows.Forms.TabPage
        Me.dP = New System.Windows.Forms.Panel
        Me.listscroll = New System.Windows.Forms.VScrollBar
        Me.packetP = New System.Windows.Forms.Panel
        Me.Label3 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TriggerT.SuspendLayout()
        Me.ChannelT.SuspendLayout()
        Me.DetailT.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(0, 176)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(99, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Command Syntax:"
        '
        'TriggerTB
        '
        Me.TriggerTB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TriggerTB.Location = New System.Drawing.Point(2, 192)
        Me.TriggerTB.Multiline = True
        Me.TriggerTB.Name = "TriggerTB"
        Me.TriggerTB.Size = New System.Drawing.Size(393, 43)
        Me.TriggerTB.TabIndex = 3
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.timescroll)
        Me.SplitContainer1.Panel1.Controls.Add(Me.timingP)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label4)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(636, 498)
        Me.SplitContainer1.SplitterDistance = 199
        Me.SplitContainer1.TabIndex = 4
        '
        'timescroll
        '
        Me.timescroll.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.timescroll.Location = New System.Drawing.Point(0, 182)
        Me.timescroll.Maximum = 1000000
        Me.timescroll.Name = "timescroll"
        Me.timescroll.Size = New System.Drawing.Size(634, 15)
        Me.timescroll.TabIndex = 0
        '
        'timingP
        '
        Me.timingP.Dock = System.Windows.Forms.DockStyle.Fill
        Me.timingP.Location = New System.Drawing.Point(0, 13)
        Me.timingP.Name = "timingP"
        Me.timingP.Size = New System.Drawing.Size(634, 184)
        Me.timingP.TabIndex = 8
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label4.Location = New System.Drawing.Point(0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(54, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Timing info"
        '
        'SplitContainer2
        '
        Me.SplitContainer2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.TextBox1)
        Me.SplitContainer2.Panel1.Controls.Add(Me.TabControl1)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.listscroll)
        Me.SplitContainer2.Panel2.Controls.Add(Me.packetP)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Label3)
        Me.SplitContainer2.Size = New System.Drawing.Size(636, 295)
        Me.SplitContainer2.SplitterDistance = 408
        Me.SplitContainer2.TabIndex = 0
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.Location = New System.Drawing.Point(3, 270)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(401, 20)
        Me.TextBox1.TabIndex = 1
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TriggerT)
        Me.TabControl1.Controls.Add(Me.ChannelT)
        Me.TabControl1.Controls.Add(Me.DetailT)
        Me.TabControl1.Location = New System.Drawing.Point(3, 2)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(406, 264)
        Me.TabControl1.TabIndex = 0
        '
        'TriggerT
        '
        Me.TriggerT.Controls.Add(Me.TriggerP)
        Me.TriggerT.Controls.Add(Me.TriggerTB)
        Me.TriggerT.Controls.Add(Me.Label1)
        Me.TriggerT.Location = New System.Drawing.Point(4, 22)
        Me.TriggerT.Name = "TriggerT"
        Me.TriggerT.Padding = New System.Windows.Forms.Padding(3)
        Me.TriggerT.Size = New System.Drawing.Size(398, 238)
        Me.TriggerT.TabIndex = 0
        Me.TriggerT.Text = "Trigger"
        Me.TriggerT.UseVisualStyleBackColor = True
        '
        'TriggerP
        '
        Me.TriggerP.AutoScroll = True
        Me.TriggerP.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TriggerP.Location = New System.Drawing.Point(3, 3)
        Me.TriggerP.Name = "TriggerP"
        Me.TriggerP.Size = New System.Drawing.Size(392, 232)
        Me.TriggerP.TabIndex = 4
        '
        'ChannelT
        '
        Me.ChannelT.Controls.Add(Me.channelsP)
        Me.ChannelT.Controls.Add(Me.channelsTB)
        Me.ChannelT.Controls.Add(Me.Label2)
        Me.ChannelT.Location = New System.Drawing.Point(4, 22)
        Me.ChannelT.Name = "ChannelT"
        Me.ChannelT.Padding = New System.Windows.Forms.Padding(3)
        Me.ChannelT.Size = New System.Drawing.Size(396, 236)
        Me.ChannelT.TabIndex = 1
        Me.ChannelT.Text = "Channels"
        Me.ChannelT.UseVisualStyleBackColor = True
        '
        'channelsP
        '
        Me.channelsP.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.channelsP.AutoScroll = True
        Me.channelsP.Location = New System.Drawing.Point(-1, 1)
        Me.channelsP.Name = "channelsP"
        Me.channelsP.Size = New System.Drawing.Size(406, 189)
        Me.channelsP.TabIndex = 7
        '
        'channelsTB
        '
        Me.channelsTB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.channelsTB.Location = New System.Drawing.Point(2, 209)
        Me.channelsTB.Multiline = True
        Me.channelsTB.Name = "channelsTB"
        Me.channelsTB.Size = New System.Drawing.Size(452, 43)
        Me.channelsTB.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(0, 193)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(99, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Command Syntax:"
        '
        'DetailT
        '
        Me.DetailT.Controls.Add(Me.dP)
        Me.DetailT.Location = New System.Drawing.Point(4, 22)
        Me.DetailT.Name = "DetailT"
        Me.DetailT.Padding = New System.Windows.Forms.Padding(3)
        Me.DetailT.Size = New System.Drawing.Size(396, 236)
        Me.DetailT.TabIndex = 2
        Me.DetailT.Text = "Detail"
        Me.DetailT.UseVisualStyleBackColor = True
        '
        'dP
        '
        Me.dP.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dP.AutoScroll = True
        Me.dP.Location = New System.Drawing.Point(6, 6)
        Me.dP.Name = "dP"
        Me.dP.Size = New System.Drawing.Size(447, 243)
        Me.dP.TabIndex = 10
        '
        'listscroll
        '
        Me.listscroll.Dock = System.Windows.Forms.DockStyle.Right
        Me.listscroll.Location = New System.Drawing.Point(204, 13)
        Me.listscroll.Maximum = 1000000
        Me.listscroll.Name = "listscroll"
        Me.listscroll.Size = New System.Drawing.Size(18, 280)
        Me.listscroll.TabIndex = 0
        '
        'packetP
        '
        Me.packetP.AutoScroll = True
        Me.packetP.AutoSize = True
        Me.packetP.Dock = System.Windows.Forms.DockStyle.Fill
        Me.packetP.Location = New System.Drawing.Point(0, 13)
        Me.packetP.Name = "packetP"
        Me.packetP.Size = New System.Drawing.Size(222, 280)
        Me.packetP.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(158, 13)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Currently displayed packets"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(32, 23)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(32, 23)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 0
        Me.Button2.Text = "Button1"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Protocol
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "Protocol"
        Me.Size = New System.Drawing.Size(636, 498)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.PerformLayout()
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        Me.SplitContainer2.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TriggerT.ResumeLayout(False)
        Me.TriggerT.PerformLayout()
        Me.ChannelT.ResumeLayout(False)
        Me.ChannelT.PerformLayout()
        Me.DetailT.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TriggerTB As System.Windows.Forms.TextBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TriggerP As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents timingP As System.Windows.Forms.Panel
    Friend WithEvents packetP As System.Windows.Forms.Panel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TriggerT As System.Windows.Forms.TabPage
    Friend WithEvents ChannelT As System.Windows.Forms.TabPage
    Friend WithEvents channelsP As System.Windows.Forms.Panel
    Friend WithEvents channelsTB As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents DetailT As System.Windows.Forms.TabPage
    Friend WithEvents dP As System.Windows.Forms.Panel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents timescroll As System.Windows.Forms.HScrollBar
    Friend WithEvents listscroll As System.Windows.Forms.VScrollBar

End Class
