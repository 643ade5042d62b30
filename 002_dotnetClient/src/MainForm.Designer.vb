<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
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
        Me.components = New System.ComponentModel.Container
        Me.Label7 = New System.Windows.Forms.Label
        Me.requestformat = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.disconnectB = New System.Windows.Forms.Button
        Me.connectB = New System.Windows.Forms.Button
        Me.pokeC = New System.Windows.Forms.ComboBox
        Me.requestC = New System.Windows.Forms.ComboBox
        Me.executeC = New System.Windows.Forms.ComboBox
        Me.resultT = New System.Windows.Forms.TextBox
        Me.pokeB = New System.Windows.Forms.Button
        Me.requestB = New System.Windows.Forms.Button
        Me.pokeDataT = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.executeB = New System.Windows.Forms.Button
        Me.statusT = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.AdviseT = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.AdviseFormatT = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.stopAdvise = New System.Windows.Forms.Button
        Me.startAdviseB = New System.Windows.Forms.Button
        Me.adviseC = New System.Windows.Forms.ComboBox
        Me.AdviseTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(248, 113)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(85, 13)
        Me.Label7.TabIndex = 46
        Me.Label7.Text = "Request Format:"
        '
        'requestformat
        '
        Me.requestformat.Location = New System.Drawing.Point(335, 108)
        Me.requestformat.Name = "requestformat"
        Me.requestformat.Size = New System.Drawing.Size(58, 20)
        Me.requestformat.TabIndex = 45
        Me.requestformat.Text = "1"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(132, 83)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(61, 13)
        Me.Label6.TabIndex = 44
        Me.Label6.Text = "Poke Data:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(75, 144)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(40, 13)
        Me.Label3.TabIndex = 43
        Me.Label3.Text = "Result:"
        '
        'disconnectB
        '
        Me.disconnectB.Location = New System.Drawing.Point(229, 12)
        Me.disconnectB.Name = "disconnectB"
        Me.disconnectB.Size = New System.Drawing.Size(75, 20)
        Me.disconnectB.TabIndex = 42
        Me.disconnectB.Text = "Disconnect"
        Me.disconnectB.UseVisualStyleBackColor = True
        '
        'connectB
        '
        Me.connectB.Location = New System.Drawing.Point(148, 12)
        Me.connectB.Name = "connectB"
        Me.connectB.Size = New System.Drawing.Size(75, 20)
        Me.connectB.TabIndex = 41
        Me.connectB.Text = "Connect"
        Me.connectB.UseVisualStyleBackColor = True
        '
        'pokeC
        '
        Me.pokeC.FormattingEnabled = True
        Me.pokeC.Location = New System.Drawing.Point(8, 79)
        Me.pokeC.Name = "pokeC"
        Me.pokeC.Size = New System.Drawing.Size(121, 21)
        Me.pokeC.TabIndex = 40
        '
        'requestC
        '
        Me.requestC.FormattingEnabled = True
        Me.requestC.Location = New System.Drawing.Point(8, 110)
        Me.requestC.Name = "requestC"
        Me.requestC.Size = New System.Drawing.Size(223, 21)
        Me.requestC.TabIndex = 39
        '
        'executeC
        '
        Me.executeC.FormattingEnabled = True
        Me.executeC.Location = New System.Drawing.Point(8, 52)
        Me.executeC.Name = "executeC"
        Me.executeC.Size = New System.Drawing.Size(386, 21)
        Me.executeC.TabIndex = 38
        '
        'resultT
        '
        Me.resultT.Location = New System.Drawing.Point(121, 137)
        Me.resultT.Multiline = True
        Me.resultT.Name = "resultT"
        Me.resultT.Size = New System.Drawing.Size(354, 47)
        Me.resultT.TabIndex = 37
        '
        'pokeB
        '
        Me.pokeB.Location = New System.Drawing.Point(400, 83)
        Me.pokeB.Name = "pokeB"
        Me.pokeB.Size = New System.Drawing.Size(75, 20)
        Me.pokeB.TabIndex = 36
        Me.pokeB.Text = "Poke"
        Me.pokeB.UseVisualStyleBackColor = True
        '
        'requestB
        '
        Me.requestB.Location = New System.Drawing.Point(400, 110)
        Me.requestB.Name = "requestB"
        Me.requestB.Size = New System.Drawing.Size(75, 20)
        Me.requestB.TabIndex = 35
        Me.requestB.Text = "Request"
        Me.requestB.UseVisualStyleBackColor = True
        '
        'pokeDataT
        '
        Me.pokeDataT.Location = New System.Drawing.Point(219, 80)
        Me.pokeDataT.Name = "pokeDataT"
        Me.pokeDataT.Size = New System.Drawing.Size(175, 20)
        Me.pokeDataT.TabIndex = 34
        Me.pokeDataT.Text = "10000"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(54, 13)
        Me.Label1.TabIndex = 33
        Me.Label1.Text = "Command"
        '
        'executeB
        '
        Me.executeB.Location = New System.Drawing.Point(400, 53)
        Me.executeB.Name = "executeB"
        Me.executeB.Size = New System.Drawing.Size(75, 20)
        Me.executeB.TabIndex = 32
        Me.executeB.Text = "Execute"
        Me.executeB.UseVisualStyleBackColor = True
        '
        'statusT
        '
        Me.statusT.Location = New System.Drawing.Point(57, 265)
        Me.statusT.Multiline = True
        Me.statusT.Name = "statusT"
        Me.statusT.Size = New System.Drawing.Size(424, 37)
        Me.statusT.TabIndex = 48
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 268)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 13)
        Me.Label2.TabIndex = 47
        Me.Label2.Text = "Status:"
        '
        'AdviseT
        '
        Me.AdviseT.Location = New System.Drawing.Point(126, 235)
        Me.AdviseT.Name = "AdviseT"
        Me.AdviseT.Size = New System.Drawing.Size(270, 20)
        Me.AdviseT.TabIndex = 55
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(251, 211)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(77, 13)
        Me.Label5.TabIndex = 54
        Me.Label5.Text = "Advise Format:"
        '
        'AdviseFormatT
        '
        Me.AdviseFormatT.Location = New System.Drawing.Point(338, 206)
        Me.AdviseFormatT.Name = "AdviseFormatT"
        Me.AdviseFormatT.Size = New System.Drawing.Size(58, 20)
        Me.AdviseFormatT.TabIndex = 53
        Me.AdviseFormatT.Text = "1"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(78, 238)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(42, 13)
        Me.Label4.TabIndex = 52
        Me.Label4.Text = "Advise:"
        '
        'stopAdvise
        '
        Me.stopAdvise.Location = New System.Drawing.Point(403, 230)
        Me.stopAdvise.Name = "stopAdvise"
        Me.stopAdvise.Size = New System.Drawing.Size(75, 20)
        Me.stopAdvise.TabIndex = 51
        Me.stopAdvise.Text = "Stop Advise"
        Me.stopAdvise.UseVisualStyleBackColor = True
        '
        'startAdviseB
        '
        Me.startAdviseB.Location = New System.Drawing.Point(403, 204)
        Me.startAdviseB.Name = "startAdviseB"
        Me.startAdviseB.Size = New System.Drawing.Size(75, 20)
        Me.startAdviseB.TabIndex = 50
        Me.startAdviseB.Text = "Start Advise"
        Me.startAdviseB.UseVisualStyleBackColor = True
        '
        'adviseC
        '
        Me.adviseC.FormattingEnabled = True
        Me.adviseC.Location = New System.Drawing.Point(11, 203)
        Me.adviseC.Name = "adviseC"
        Me.adviseC.Size = New System.Drawing.Size(223, 21)
        Me.adviseC.TabIndex = 49
        '
        'AdviseTimer
        '
        Me.AdviseTimer.Enabled = True
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(597, 399)
        Me.Controls.Add(Me.AdviseT)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.AdviseFormatT)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.stopAdvise)
        Me.Controls.Add(Me.startAdviseB)
        Me.Controls.Add(Me.adviseC)
        Me.Controls.Add(Me.statusT)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.requestformat)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.disconnectB)
        Me.Controls.Add(Me.connectB)
        Me.Controls.Add(Me.pokeC)
        Me.Controls.Add(Me.requestC)
        Me.Controls.Add(Me.executeC)
        Me.Controls.Add(Me.resultT)
        Me.Controls.Add(Me.pokeB)
        Me.Controls.Add(Me.requestB)
        Me.Controls.Add(Me.pokeDataT)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.executeB)
        Me.Name = "MainForm"
        Me.Text = "ViewPort Sample VB.NET Integration"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents requestformat As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents disconnectB As System.Windows.Forms.Button
    Friend WithEvents connectB As System.Windows.Forms.Button
    Friend WithEvents pokeC As System.Windows.Forms.ComboBox
    Friend WithEvents requestC As System.Windows.Forms.ComboBox
    Friend WithEvents executeC As System.Windows.Forms.ComboBox
    Friend WithEvents resultT As System.Windows.Forms.TextBox
    Friend WithEvents pokeB As System.Windows.Forms.Button
    Friend WithEvents requestB As System.Windows.Forms.Button
    Friend WithEvents pokeDataT As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents executeB As System.Windows.Forms.Button
    Friend WithEvents statusT As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents AdviseT As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents AdviseFormatT As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents stopAdvise As System.Windows.Forms.Button
    Friend WithEvents startAdviseB As System.Windows.Forms.Button
    Friend WithEvents adviseC As System.Windows.Forms.ComboBox
    Friend WithEvents AdviseTimer As System.Windows.Forms.Timer

End Class
