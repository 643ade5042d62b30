<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreferencesC
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.baudB = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.AutoL = New System.Windows.Forms.ComboBox
        Me.defaultB = New System.Windows.Forms.Button
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.startview = New System.Windows.Forms.CheckBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.showHintsC = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.GammaT = New System.Windows.Forms.TextBox
        Me.ContrastT = New System.Windows.Forms.TextBox
        Me.brightT = New System.Windows.Forms.TextBox
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.sampleT = New System.Windows.Forms.TextBox
        Me.cloader = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.cspin = New System.Windows.Forms.TextBox
        Me.cCompiler = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.cspinlib = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.cLib = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.folderL = New System.Windows.Forms.ListBox
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.delB = New System.Windows.Forms.Button
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.tabsize = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.pbasic = New System.Windows.Forms.TextBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.maintainBAK = New System.Windows.Forms.CheckBox
        Me.moveOld = New System.Windows.Forms.CheckBox
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.spinInc = New System.Windows.Forms.TextBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.urlAdd = New System.Windows.Forms.Button
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.urldelete = New System.Windows.Forms.Button
        Me.urlList = New System.Windows.Forms.ListBox
        Me.urlT = New System.Windows.Forms.TextBox
        Me.urlName = New System.Windows.Forms.TextBox
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OK_Button.Location = New System.Drawing.Point(365, 466)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 26)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(437, 466)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 27)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Button1)
        Me.GroupBox2.Controls.Add(Me.baudB)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(429, 66)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Auto Register and Compile Connect Baud Speed"
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.None
        Me.Button1.Location = New System.Drawing.Point(224, 39)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(199, 21)
        Me.Button1.TabIndex = 9
        Me.Button1.Text = "Reports available serial port names (COM1: ...)"
        '
        'baudB
        '
        Me.baudB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.baudB.FormattingEnabled = True
        Me.baudB.Items.AddRange(New Object() {"1M", "460.8k", "230.4k", "115.2k", "9600", "38400"})
        Me.baudB.Location = New System.Drawing.Point(224, 15)
        Me.baudB.Name = "baudB"
        Me.baudB.Size = New System.Drawing.Size(101, 21)
        Me.baudB.TabIndex = 5
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 22)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(123, 13)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "Network select2 Polling"
        Me.Label8.UseWaitCursor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(191, 66)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(47, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "baud rate"
        '
        'AutoL
        '
        Me.AutoL.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AutoL.FormattingEnabled = True
        Me.AutoL.Location = New System.Drawing.Point(74, 63)
        Me.AutoL.Name = "AutoL"
        Me.AutoL.Size = New System.Drawing.Size(101, 21)
        Me.AutoL.TabIndex = 2
        '
        'defaultB
        '
        Me.defaultB.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.defaultB.Location = New System.Drawing.Point(292, 466)
        Me.defaultB.Name = "defaultB"
        Me.defaultB.Size = New System.Drawing.Size(67, 26)
        Me.defaultB.TabIndex = 2
        Me.defaultB.Text = "default"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.startview)
        Me.GroupBox1.Controls.Add(Me.Label20)
        Me.GroupBox1.Controls.Add(Me.AutoL)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.showHintsC)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 76)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(428, 93)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Device Connect Baud Speed"
        '
        'startview
        '
        Me.startview.AutoSize = True
        Me.startview.Location = New System.Drawing.Point(9, 40)
        Me.startview.Name = "startview"
        Me.startview.Size = New System.Drawing.Size(248, 17)
        Me.startview.TabIndex = 15
        Me.startview.Text = "keep start view"
        Me.startview.UseVisualStyleBackColor = True
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(6, 66)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(54, 13)
        Me.Label20.TabIndex = 14
        Me.Label20.Text = "Auto Poll"
        Me.Label20.UseWaitCursor = True
        '
        'showHintsC
        '
        Me.showHintsC.AutoSize = True
        Me.showHintsC.Location = New System.Drawing.Point(9, 19)
        Me.showHintsC.Name = "showHintsC"
        Me.showHintsC.Size = New System.Drawing.Size(96, 17)
        Me.showHintsC.TabIndex = 0
        Me.showHintsC.Text = "enable tooltip hints while editing  (changes take effect at next restart)"
        Me.showHintsC.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 65)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(43, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "GammaT"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 39)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Contrast"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Brightness"
        '
        'GammaT
        '
        Me.GammaT.Location = New System.Drawing.Point(104, 62)
        Me.GammaT.Name = "GammaT"
        Me.GammaT.Size = New System.Drawing.Size(100, 20)
        Me.GammaT.TabIndex = 2
        '
        'ContrastT
        '
        Me.ContrastT.Location = New System.Drawing.Point(104, 36)
        Me.ContrastT.Name = "ContrastT"
        Me.ContrastT.Size = New System.Drawing.Size(100, 20)
        Me.ContrastT.TabIndex = 1
        '
        'brightT
        '
        Me.brightT.Location = New System.Drawing.Point(104, 10)
        Me.brightT.Name = "brightT"
        Me.brightT.Size = New System.Drawing.Size(100, 20)
        Me.brightT.TabIndex = 0
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.Label7)
        Me.GroupBox9.Controls.Add(Me.sampleT)
        Me.GroupBox9.Location = New System.Drawing.Point(6, 175)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(210, 47)
        Me.GroupBox9.TabIndex = 3
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "terminal image adjust"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(9, 22)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(80, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Default sample frequency"
        '
        'sampleT
        '
        Me.sampleT.Location = New System.Drawing.Point(104, 18)
        Me.sampleT.Name = "sampleT"
        Me.sampleT.Size = New System.Drawing.Size(100, 20)
        Me.sampleT.TabIndex = 3
        '
        'cloader
        '
        Me.cloader.Location = New System.Drawing.Point(112, 119)
        Me.cloader.Name = "cloader"
        Me.cloader.Size = New System.Drawing.Size(311, 20)
        Me.cloader.TabIndex = 22
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(6, 122)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(40, 13)
        Me.Label11.TabIndex = 21
        Me.Label11.Text = "propeller utility path"
        '
        'cspin
        '
        Me.cspin.Location = New System.Drawing.Point(112, 68)
        Me.cspin.Name = "cspin"
        Me.cspin.Size = New System.Drawing.Size(311, 20)
        Me.cspin.TabIndex = 19
        '
        'cCompiler
        '
        Me.cCompiler.Location = New System.Drawing.Point(112, 13)
        Me.cCompiler.Name = "cCompiler"
        Me.cCompiler.Size = New System.Drawing.Size(311, 20)
        Me.cCompiler.TabIndex = 18
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 97)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(62, 13)
        Me.Label9.TabIndex = 17
        Me.Label9.Text = "Label9"
        '
        'cspinlib
        '
        Me.cspinlib.Location = New System.Drawing.Point(112, 94)
        Me.cspinlib.Name = "cspinlib"
        Me.cspinlib.Size = New System.Drawing.Size(311, 20)
        Me.cspinlib.TabIndex = 17
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(5, 71)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(71, 13)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "SpinCompiler"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(47, 13)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "ccompiler"
        '
        'cLib
        '
        Me.cLib.Location = New System.Drawing.Point(112, 39)
        Me.cLib.Name = "cLib"
        Me.cLib.Size = New System.Drawing.Size(311, 20)
        Me.cLib.TabIndex = 14
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 42)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(70, 13)
        Me.Label10.TabIndex = 13
        Me.Label10.Text = "Label10"
        '
        'folderL
        '
        Me.folderL.FormattingEnabled = True
        Me.folderL.Location = New System.Drawing.Point(145, 24)
        Me.folderL.Name = "folderL"
        Me.folderL.Size = New System.Drawing.Size(283, 69)
        Me.folderL.TabIndex = 6
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.delB)
        Me.GroupBox6.Controls.Add(Me.folderL)
        Me.GroupBox6.Location = New System.Drawing.Point(6, 317)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(429, 99)
        Me.GroupBox6.TabIndex = 7
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Binary Loader"
        '
        'delB
        '
        Me.delB.Location = New System.Drawing.Point(53, 23)
        Me.delB.Name = "delB"
        Me.delB.Size = New System.Drawing.Size(86, 37)
        Me.delB.TabIndex = 7
        Me.delB.Text = "Clear Cache"
        Me.delB.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Button3)
        Me.GroupBox8.Controls.Add(Me.Button2)
        Me.GroupBox8.Controls.Add(Me.tabsize)
        Me.GroupBox8.Controls.Add(Me.Label15)
        Me.GroupBox8.Location = New System.Drawing.Point(230, 175)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(205, 141)
        Me.GroupBox8.TabIndex = 7
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Terminal Preferences"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(10, 75)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(189, 25)
        Me.Button3.TabIndex = 10
        Me.Button3.Text = "clear Layouts"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(10, 15)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(189, 25)
        Me.Button2.TabIndex = 8
        Me.Button2.Text = "Change..."
        Me.Button2.UseVisualStyleBackColor = True
        '
        'tabsize
        '
        Me.tabsize.Location = New System.Drawing.Point(104, 49)
        Me.tabsize.Name = "tabsize"
        Me.tabsize.Size = New System.Drawing.Size(95, 20)
        Me.tabsize.TabIndex = 8
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(9, 52)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(57, 13)
        Me.Label15.TabIndex = 7
        Me.Label15.Text = "editor tab width"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(6, 25)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(84, 13)
        Me.Label14.TabIndex = 23
        Me.Label14.Text = "propbasic"
        '
        'pbasic
        '
        Me.pbasic.Location = New System.Drawing.Point(112, 22)
        Me.pbasic.Name = "pbasic"
        Me.pbasic.Size = New System.Drawing.Size(311, 20)
        Me.pbasic.TabIndex = 3
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(16, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(488, 448)
        Me.TabControl1.TabIndex = 9
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox5)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.GroupBox6)
        Me.TabPage1.Controls.Add(Me.GroupBox8)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.GroupBox9)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(480, 422)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "General"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.maintainBAK)
        Me.GroupBox5.Controls.Add(Me.moveOld)
        Me.GroupBox5.Location = New System.Drawing.Point(6, 226)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(210, 90)
        Me.GroupBox5.TabIndex = 7
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "General"
        '
        'maintainBAK
        '
        Me.maintainBAK.AutoSize = True
        Me.maintainBAK.Location = New System.Drawing.Point(9, 42)
        Me.maintainBAK.Name = "maintainBAK"
        Me.maintainBAK.Size = New System.Drawing.Size(167, 17)
        Me.maintainBAK.TabIndex = 17
        Me.maintainBAK.Text = "maintainBAK"
        Me.maintainBAK.UseVisualStyleBackColor = True
        '
        'moveOld
        '
        Me.moveOld.AutoSize = True
        Me.moveOld.Location = New System.Drawing.Point(9, 19)
        Me.moveOld.Name = "moveOld"
        Me.moveOld.Size = New System.Drawing.Size(192, 17)
        Me.moveOld.TabIndex = 16
        Me.moveOld.Text = "moveOld"
        Me.moveOld.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox7)
        Me.TabPage3.Controls.Add(Me.GroupBox4)
        Me.TabPage3.Controls.Add(Me.GroupBox3)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(480, 422)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Compiler"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Label13)
        Me.GroupBox7.Controls.Add(Me.spinInc)
        Me.GroupBox7.Location = New System.Drawing.Point(9, 246)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(429, 76)
        Me.GroupBox7.TabIndex = 25
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Misc Paths"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(6, 25)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(98, 13)
        Me.Label13.TabIndex = 23
        Me.Label13.Text = "Label13"
        '
        'spinInc
        '
        Me.spinInc.Location = New System.Drawing.Point(112, 22)
        Me.spinInc.Multiline = True
        Me.spinInc.Name = "spinInc"
        Me.spinInc.ReadOnly = True
        Me.spinInc.Size = New System.Drawing.Size(311, 48)
        Me.spinInc.TabIndex = 3
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.Label9)
        Me.GroupBox4.Controls.Add(Me.cloader)
        Me.GroupBox4.Controls.Add(Me.cspinlib)
        Me.GroupBox4.Controls.Add(Me.cCompiler)
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Controls.Add(Me.cspin)
        Me.GroupBox4.Controls.Add(Me.cLib)
        Me.GroupBox4.Location = New System.Drawing.Point(9, 6)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(429, 174)
        Me.GroupBox4.TabIndex = 25
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "ccompiler"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label14)
        Me.GroupBox3.Controls.Add(Me.pbasic)
        Me.GroupBox3.Location = New System.Drawing.Point(9, 186)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(429, 54)
        Me.GroupBox3.TabIndex = 24
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "GroupBox3"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GammaT)
        Me.TabPage2.Controls.Add(Me.brightT)
        Me.TabPage2.Controls.Add(Me.ContrastT)
        Me.TabPage2.Controls.Add(Me.Label1)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(480, 422)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Terminal"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.urlAdd)
        Me.TabPage4.Controls.Add(Me.Label19)
        Me.TabPage4.Controls.Add(Me.Label18)
        Me.TabPage4.Controls.Add(Me.Label17)
        Me.TabPage4.Controls.Add(Me.urldelete)
        Me.TabPage4.Controls.Add(Me.urlList)
        Me.TabPage4.Controls.Add(Me.urlT)
        Me.TabPage4.Controls.Add(Me.urlName)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(480, 422)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Help Links"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'urlAdd
        '
        Me.urlAdd.Location = New System.Drawing.Point(374, 29)
        Me.urlAdd.Name = "urlAdd"
        Me.urlAdd.Size = New System.Drawing.Size(86, 20)
        Me.urlAdd.TabIndex = 13
        Me.urlAdd.Text = "Change..."
        Me.urlAdd.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(217, 32)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(32, 13)
        Me.Label19.TabIndex = 12
        Me.Label19.Text = "Label19"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(30, 32)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(38, 13)
        Me.Label18.TabIndex = 11
        Me.Label18.Text = "Button Text"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(14, 3)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(304, 13)
        Me.Label17.TabIndex = 10
        Me.Label17.Text = "Label17"
        '
        'urldelete
        '
        Me.urldelete.Location = New System.Drawing.Point(17, 100)
        Me.urldelete.Name = "urldelete"
        Me.urldelete.Size = New System.Drawing.Size(86, 37)
        Me.urldelete.TabIndex = 9
        Me.urldelete.Text = "Clear Cache"
        Me.urldelete.UseVisualStyleBackColor = True
        '
        'urlList
        '
        Me.urlList.FormattingEnabled = True
        Me.urlList.Location = New System.Drawing.Point(109, 101)
        Me.urlList.Name = "urlList"
        Me.urlList.Size = New System.Drawing.Size(283, 69)
        Me.urlList.TabIndex = 8
        '
        'urlT
        '
        Me.urlT.Location = New System.Drawing.Point(255, 29)
        Me.urlT.Name = "urlT"
        Me.urlT.Size = New System.Drawing.Size(100, 20)
        Me.urlT.TabIndex = 1
        '
        'urlName
        '
        Me.urlName.Location = New System.Drawing.Point(111, 29)
        Me.urlName.Name = "urlName"
        Me.urlName.Size = New System.Drawing.Size(100, 20)
        Me.urlName.TabIndex = 0
        '
        'PreferencesC
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(511, 504)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.defaultB)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PreferencesC"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Popeye Preferences"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents AutoL As System.Windows.Forms.ComboBox
    Friend WithEvents defaultB As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents showHintsC As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GammaT As System.Windows.Forms.TextBox
    Friend WithEvents ContrastT As System.Windows.Forms.TextBox
    Friend WithEvents brightT As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents sampleT As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents baudB As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cLib As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cspin As System.Windows.Forms.TextBox
    Friend WithEvents cCompiler As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cspinlib As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents folderL As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents delB As System.Windows.Forms.Button
    Friend WithEvents cloader As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents pbasic As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents spinInc As System.Windows.Forms.TextBox
    Friend WithEvents tabsize As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents urlAdd As System.Windows.Forms.Button
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents urldelete As System.Windows.Forms.Button
    Friend WithEvents urlList As System.Windows.Forms.ListBox
    Friend WithEvents urlT As System.Windows.Forms.TextBox
    Friend WithEvents urlName As System.Windows.Forms.TextBox
    Friend WithEvents startview As System.Windows.Forms.CheckBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents maintainBAK As System.Windows.Forms.CheckBox
    Friend WithEvents moveOld As System.Windows.Forms.CheckBox

End Class
