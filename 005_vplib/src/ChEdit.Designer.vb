<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChEdit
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
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.tabs = New System.Windows.Forms.TabControl()
        Me.chgeneraltab = New System.Windows.Forms.TabPage()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.editMin = New System.Windows.Forms.TextBox()
        Me.editMax = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.decctrlht = New System.Windows.Forms.Label()
        Me.u1 = New System.Windows.Forms.Button()
        Me.gmode = New System.Windows.Forms.ComboBox()
        Me.cFormat = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.cformula = New System.Windows.Forms.TextBox()
        Me.cunit = New System.Windows.Forms.TextBox()
        Me.cname = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.chgraphtab = New System.Windows.Forms.TabPage()
        Me.u2 = New System.Windows.Forms.Button()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.isgraph = New System.Windows.Forms.CheckBox()
        Me.goffset = New System.Windows.Forms.TextBox()
        Me.gscale = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.chedittab = New System.Windows.Forms.TabPage()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.u3 = New System.Windows.Forms.Button()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.editvch = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.lv = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.editLabels = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.chbittab = New System.Windows.Forms.TabPage()
        Me.u4 = New System.Windows.Forms.Button()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.bitgroupgv = New System.Windows.Forms.DataGridView()
        Me.bitnamegv = New System.Windows.Forms.DataGridView()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.chdecodetab = New System.Windows.Forms.TabPage()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.u5 = New System.Windows.Forms.Button()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.decStart = New System.Windows.Forms.ComboBox()
        Me.decEnd = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.decVarL = New System.Windows.Forms.ComboBox()
        Me.delCh = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.titleL = New System.Windows.Forms.Label()
        Me.titleT = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.addDecB = New System.Windows.Forms.Button()
        Me.addCtrlChB = New System.Windows.Forms.Button()
        Me.varL = New System.Windows.Forms.ListBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.saveB = New System.Windows.Forms.Button()
        Me.copyB = New System.Windows.Forms.Button()
        Me.revertB = New System.Windows.Forms.Button()
        Me.cfgT = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.tabs.SuspendLayout()
        Me.chgeneraltab.SuspendLayout()
        Me.chgraphtab.SuspendLayout()
        Me.chedittab.SuspendLayout()
        Me.chbittab.SuspendLayout()
        CType(Me.bitgroupgv, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bitnamegv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.chdecodetab.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(622, 580)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 29.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "&Save"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.Visible = False
        '
        'tabs
        '
        Me.tabs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabs.Controls.Add(Me.chgeneraltab)
        Me.tabs.Controls.Add(Me.chgraphtab)
        Me.tabs.Controls.Add(Me.chedittab)
        Me.tabs.Controls.Add(Me.chbittab)
        Me.tabs.Controls.Add(Me.chdecodetab)
        Me.tabs.Location = New System.Drawing.Point(153, 18)
        Me.tabs.Name = "tabs"
        Me.tabs.SelectedIndex = 0
        Me.tabs.Size = New System.Drawing.Size(598, 279)
        Me.tabs.TabIndex = 7
        '
        'chgeneraltab
        '
        Me.chgeneraltab.Controls.Add(Me.Label36)
        Me.chgeneraltab.Controls.Add(Me.Label37)
        Me.chgeneraltab.Controls.Add(Me.editMin)
        Me.chgeneraltab.Controls.Add(Me.editMax)
        Me.chgeneraltab.Controls.Add(Me.Label17)
        Me.chgeneraltab.Controls.Add(Me.Label16)
        Me.chgeneraltab.Controls.Add(Me.decctrlht)
        Me.chgeneraltab.Controls.Add(Me.u1)
        Me.chgeneraltab.Controls.Add(Me.gmode)
        Me.chgeneraltab.Controls.Add(Me.cFormat)
        Me.chgeneraltab.Controls.Add(Me.Label1)
        Me.chgeneraltab.Controls.Add(Me.Label35)
        Me.chgeneraltab.Controls.Add(Me.Label20)
        Me.chgeneraltab.Controls.Add(Me.Label44)
        Me.chgeneraltab.Controls.Add(Me.Label24)
        Me.chgeneraltab.Controls.Add(Me.Label23)
        Me.chgeneraltab.Controls.Add(Me.Label22)
        Me.chgeneraltab.Controls.Add(Me.cformula)
        Me.chgeneraltab.Controls.Add(Me.cunit)
        Me.chgeneraltab.Controls.Add(Me.cname)
        Me.chgeneraltab.Controls.Add(Me.Label26)
        Me.chgeneraltab.Controls.Add(Me.Label27)
        Me.chgeneraltab.Controls.Add(Me.Label28)
        Me.chgeneraltab.Controls.Add(Me.Label9)
        Me.chgeneraltab.Location = New System.Drawing.Point(4, 22)
        Me.chgeneraltab.Name = "chgeneraltab"
        Me.chgeneraltab.Padding = New System.Windows.Forms.Padding(3)
        Me.chgeneraltab.Size = New System.Drawing.Size(590, 253)
        Me.chgeneraltab.TabIndex = 0
        Me.chgeneraltab.Text = "General Properties"
        Me.chgeneraltab.UseVisualStyleBackColor = True
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.Location = New System.Drawing.Point(262, 92)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(210, 13)
        Me.Label36.TabIndex = 54
        Me.Label36.Text = "Used if the maximum is set to a non-zero value"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.Location = New System.Drawing.Point(262, 118)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(71, 13)
        Me.Label37.TabIndex = 55
        Me.Label37.Text = "(Recalibrate)"
        '
        'editMin
        '
        Me.editMin.Location = New System.Drawing.Point(149, 89)
        Me.editMin.Name = "editMin"
        Me.editMin.Size = New System.Drawing.Size(106, 20)
        Me.editMin.TabIndex = 53
        '
        'editMax
        '
        Me.editMax.Location = New System.Drawing.Point(149, 115)
        Me.editMax.Name = "editMax"
        Me.editMax.Size = New System.Drawing.Size(106, 20)
        Me.editMax.TabIndex = 52
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(30, 118)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(27, 13)
        Me.Label17.TabIndex = 51
        Me.Label17.Text = "Max"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(30, 89)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(24, 13)
        Me.Label16.TabIndex = 50
        Me.Label16.Text = "Min"
        '
        'decctrlht
        '
        Me.decctrlht.AutoSize = True
        Me.decctrlht.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.decctrlht.Location = New System.Drawing.Point(31, 216)
        Me.decctrlht.Name = "decctrlht"
        Me.decctrlht.Size = New System.Drawing.Size(274, 13)
        Me.decctrlht.TabIndex = 49
        Me.decctrlht.Text = "Used by Voltmeter, AC Meter, Interval Logger and Analog Chart"
        '
        'u1
        '
        Me.u1.Location = New System.Drawing.Point(452, 224)
        Me.u1.Name = "u1"
        Me.u1.Size = New System.Drawing.Size(132, 23)
        Me.u1.TabIndex = 48
        Me.u1.Text = "Go back next to Integrate"
        '
        'gmode
        '
        Me.gmode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.gmode.FormattingEnabled = True
        Me.gmode.Items.AddRange(New Object() {"Voltmeter", "AC Meter", "Interval Logger"})
        Me.gmode.Location = New System.Drawing.Point(150, 166)
        Me.gmode.Name = "gmode"
        Me.gmode.Size = New System.Drawing.Size(106, 21)
        Me.gmode.TabIndex = 44
        '
        'cFormat
        '
        Me.cFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cFormat.FormattingEnabled = True
        Me.cFormat.Items.AddRange(New Object() {"10 bits (integer)", "16 bits (integer)", "24 bits (integer)", "32 bits (integer)", "Signed integers", "Floating point"})
        Me.cFormat.Location = New System.Drawing.Point(150, 192)
        Me.cFormat.Name = "cFormat"
        Me.cFormat.Size = New System.Drawing.Size(106, 21)
        Me.cFormat.TabIndex = 43
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(262, 195)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(165, 13)
        Me.Label1.TabIndex = 42
        Me.Label1.Text = "The data type used within VP10"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.Location = New System.Drawing.Point(262, 169)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(285, 13)
        Me.Label35.TabIndex = 40
        Me.Label35.Text = "Displays accordingly and used by Voltmeter and AC Meter"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(31, 169)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(84, 13)
        Me.Label20.TabIndex = 38
        Me.Label20.Text = "Value of control"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(31, 195)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(39, 13)
        Me.Label44.TabIndex = 30
        Me.Label44.Text = "Appear"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(262, 144)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(323, 13)
        Me.Label24.TabIndex = 28
        Me.Label24.Text = ""
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(262, 65)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(101, 13)
        Me.Label23.TabIndex = 27
        Me.Label23.Text = "Color and Zorder"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(261, 40)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(157, 13)
        Me.Label22.TabIndex = 26
        Me.Label22.Text = "Demeaning by averaging over"
        '
        'cformula
        '
        Me.cformula.Location = New System.Drawing.Point(150, 141)
        Me.cformula.Name = "cformula"
        Me.cformula.Size = New System.Drawing.Size(106, 20)
        Me.cformula.TabIndex = 21
        '
        'cunit
        '
        Me.cunit.Location = New System.Drawing.Point(150, 62)
        Me.cunit.Name = "cunit"
        Me.cunit.Size = New System.Drawing.Size(106, 20)
        Me.cunit.TabIndex = 20
        '
        'cname
        '
        Me.cname.Location = New System.Drawing.Point(149, 37)
        Me.cname.Name = "cname"
        Me.cname.Size = New System.Drawing.Size(106, 20)
        Me.cname.TabIndex = 19
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(30, 65)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(26, 13)
        Me.Label26.TabIndex = 16
        Me.Label26.Text = ""
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(30, 144)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(97, 13)
        Me.Label27.TabIndex = 15
        Me.Label27.Text = ""
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(30, 40)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(35, 13)
        Me.Label28.TabIndex = 14
        Me.Label28.Text = "Name"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(6, 15)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(229, 16)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = ""
        '
        'chgraphtab
        '
        Me.chgraphtab.Controls.Add(Me.u2)
        Me.chgraphtab.Controls.Add(Me.Label34)
        Me.chgraphtab.Controls.Add(Me.Label33)
        Me.chgraphtab.Controls.Add(Me.isgraph)
        Me.chgraphtab.Controls.Add(Me.goffset)
        Me.chgraphtab.Controls.Add(Me.gscale)
        Me.chgraphtab.Controls.Add(Me.Label21)
        Me.chgraphtab.Controls.Add(Me.Label19)
        Me.chgraphtab.Controls.Add(Me.Label8)
        Me.chgraphtab.Location = New System.Drawing.Point(4, 22)
        Me.chgraphtab.Name = "chgraphtab"
        Me.chgraphtab.Padding = New System.Windows.Forms.Padding(3)
        Me.chgraphtab.Size = New System.Drawing.Size(590, 253)
        Me.chgraphtab.TabIndex = 1
        Me.chgraphtab.Text = "Traces, Grid Box and FFT"
        Me.chgraphtab.UseVisualStyleBackColor = True
        '
        'u2
        '
        Me.u2.Location = New System.Drawing.Point(452, 224)
        Me.u2.Name = "u2"
        Me.u2.Size = New System.Drawing.Size(132, 23)
        Me.u2.TabIndex = 49
        Me.u2.Text = "Go back next to Integrate"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.Location = New System.Drawing.Point(253, 88)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(116, 13)
        Me.Label34.TabIndex = 29
        Me.Label34.Text = ""
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(253, 63)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(87, 13)
        Me.Label33.TabIndex = 28
        Me.Label33.Text = ""
        '
        'isgraph
        '
        Me.isgraph.AutoSize = True
        Me.isgraph.Location = New System.Drawing.Point(48, 34)
        Me.isgraph.Name = "isgraph"
        Me.isgraph.Size = New System.Drawing.Size(96, 17)
        Me.isgraph.TabIndex = 27
        Me.isgraph.Text = ""
        Me.isgraph.UseVisualStyleBackColor = True
        '
        'goffset
        '
        Me.goffset.Location = New System.Drawing.Point(141, 85)
        Me.goffset.Name = "goffset"
        Me.goffset.Size = New System.Drawing.Size(106, 20)
        Me.goffset.TabIndex = 10
        '
        'gscale
        '
        Me.gscale.Location = New System.Drawing.Point(141, 60)
        Me.gscale.Name = "gscale"
        Me.gscale.Size = New System.Drawing.Size(106, 20)
        Me.gscale.TabIndex = 9
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(44, 88)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(35, 13)
        Me.Label21.TabIndex = 6
        Me.Label21.Text = ""
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(45, 63)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(68, 13)
        Me.Label19.TabIndex = 4
        Me.Label19.Text = ""
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(6, 15)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(286, 16)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = ""
        '
        'chedittab
        '
        Me.chedittab.Controls.Add(Me.Label3)
        Me.chedittab.Controls.Add(Me.u3)
        Me.chedittab.Controls.Add(Me.Label43)
        Me.chedittab.Controls.Add(Me.Label42)
        Me.chedittab.Controls.Add(Me.editvch)
        Me.chedittab.Controls.Add(Me.Label38)
        Me.chedittab.Controls.Add(Me.lv)
        Me.chedittab.Controls.Add(Me.editLabels)
        Me.chedittab.Controls.Add(Me.Label18)
        Me.chedittab.Controls.Add(Me.Label6)
        Me.chedittab.Location = New System.Drawing.Point(4, 22)
        Me.chedittab.Name = "chedittab"
        Me.chedittab.Padding = New System.Windows.Forms.Padding(3)
        Me.chedittab.Size = New System.Drawing.Size(590, 253)
        Me.chedittab.TabIndex = 3
        Me.chedittab.Text = ""
        Me.chedittab.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(372, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(136, 13)
        Me.Label3.TabIndex = 50
        Me.Label3.Text = ""
        '
        'u3
        '
        Me.u3.Location = New System.Drawing.Point(452, 224)
        Me.u3.Name = "u3"
        Me.u3.Size = New System.Drawing.Size(132, 23)
        Me.u3.TabIndex = 49
        Me.u3.Text = "Go back next to Integrate"
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label43.Location = New System.Drawing.Point(372, 205)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(168, 13)
        Me.Label43.TabIndex = 32
        Me.Label43.Text = ""
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(31, 202)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(166, 13)
        Me.Label42.TabIndex = 31
        Me.Label42.Text = ""
        '
        'editvch
        '
        Me.editvch.Location = New System.Drawing.Point(234, 202)
        Me.editvch.Name = "editvch"
        Me.editvch.Size = New System.Drawing.Size(123, 20)
        Me.editvch.TabIndex = 30
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label38.Location = New System.Drawing.Point(372, 179)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(181, 13)
        Me.Label38.TabIndex = 29
        Me.Label38.Text = ""
        '
        'lv
        '
        Me.lv.CheckBoxes = True
        Me.lv.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lv.HideSelection = False
        Me.lv.Location = New System.Drawing.Point(64, 34)
        Me.lv.MultiSelect = False
        Me.lv.Name = "lv"
        Me.lv.Size = New System.Drawing.Size(293, 84)
        Me.lv.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lv.TabIndex = 11
        Me.lv.UseCompatibleStateImageBehavior = False
        Me.lv.View = System.Windows.Forms.View.SmallIcon
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = ""
        Me.ColumnHeader1.Width = 126
        '
        'editLabels
        '
        Me.editLabels.Location = New System.Drawing.Point(234, 176)
        Me.editLabels.Name = "editLabels"
        Me.editLabels.Size = New System.Drawing.Size(123, 20)
        Me.editLabels.TabIndex = 8
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(31, 179)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(122, 13)
        Me.Label18.TabIndex = 6
        Me.Label18.Text = ""
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(6, 15)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(291, 16)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = ""
        '
        'chbittab
        '
        Me.chbittab.Controls.Add(Me.u4)
        Me.chbittab.Controls.Add(Me.Label32)
        Me.chbittab.Controls.Add(Me.Label31)
        Me.chbittab.Controls.Add(Me.Label30)
        Me.chbittab.Controls.Add(Me.Label29)
        Me.chbittab.Controls.Add(Me.bitgroupgv)
        Me.chbittab.Controls.Add(Me.bitnamegv)
        Me.chbittab.Controls.Add(Me.Label7)
        Me.chbittab.Location = New System.Drawing.Point(4, 22)
        Me.chbittab.Name = "chbittab"
        Me.chbittab.Padding = New System.Windows.Forms.Padding(3)
        Me.chbittab.Size = New System.Drawing.Size(590, 253)
        Me.chbittab.TabIndex = 2
        Me.chbittab.Text = "Bitmasks/Control"
        Me.chbittab.UseVisualStyleBackColor = True
        '
        'u4
        '
        Me.u4.Location = New System.Drawing.Point(452, 224)
        Me.u4.Name = "u4"
        Me.u4.Size = New System.Drawing.Size(132, 23)
        Me.u4.TabIndex = 49
        Me.u4.Text = "Go back next to Integrate"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label32.Location = New System.Drawing.Point(344, 196)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(123, 16)
        Me.Label32.TabIndex = 9
        Me.Label32.Text = "Choose from List"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.Location = New System.Drawing.Point(141, 196)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(99, 16)
        Me.Label31.TabIndex = 8
        Me.Label31.Text = "Enter manually"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(288, 42)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(192, 16)
        Me.Label30.TabIndex = 7
        Me.Label30.Text = ""
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label29.Location = New System.Drawing.Point(59, 42)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(161, 16)
        Me.Label29.TabIndex = 6
        Me.Label29.Text = ""
        '
        'bitgroupgv
        '
        Me.bitgroupgv.AllowUserToResizeColumns = False
        Me.bitgroupgv.AllowUserToResizeRows = False
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.bitgroupgv.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle5
        Me.bitgroupgv.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.bitgroupgv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.bitgroupgv.Location = New System.Drawing.Point(291, 61)
        Me.bitgroupgv.Name = "bitgroupgv"
        Me.bitgroupgv.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.bitgroupgv.Size = New System.Drawing.Size(195, 132)
        Me.bitgroupgv.TabIndex = 5
        '
        'bitnamegv
        '
        Me.bitnamegv.AllowUserToResizeColumns = False
        Me.bitnamegv.AllowUserToResizeRows = False
        DataGridViewCellStyle6.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.bitnamegv.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle6
        Me.bitnamegv.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.bitnamegv.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.bitnamegv.Location = New System.Drawing.Point(62, 61)
        Me.bitnamegv.Name = "bitnamegv"
        Me.bitnamegv.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.bitnamegv.Size = New System.Drawing.Size(195, 132)
        Me.bitnamegv.TabIndex = 4
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(3, 15)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(309, 16)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = ""
        '
        'chdecodetab
        '
        Me.chdecodetab.Controls.Add(Me.Label2)
        Me.chdecodetab.Controls.Add(Me.u5)
        Me.chdecodetab.Controls.Add(Me.Label41)
        Me.chdecodetab.Controls.Add(Me.Label40)
        Me.chdecodetab.Controls.Add(Me.Label39)
        Me.chdecodetab.Controls.Add(Me.Label14)
        Me.chdecodetab.Controls.Add(Me.Label13)
        Me.chdecodetab.Controls.Add(Me.Label12)
        Me.chdecodetab.Controls.Add(Me.decStart)
        Me.chdecodetab.Controls.Add(Me.decEnd)
        Me.chdecodetab.Controls.Add(Me.Label4)
        Me.chdecodetab.Controls.Add(Me.decVarL)
        Me.chdecodetab.Location = New System.Drawing.Point(4, 22)
        Me.chdecodetab.Name = "chdecodetab"
        Me.chdecodetab.Size = New System.Drawing.Size(590, 253)
        Me.chdecodetab.TabIndex = 4
        Me.chdecodetab.Text = ""
        Me.chdecodetab.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(54, 121)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(209, 16)
        Me.Label2.TabIndex = 50
        Me.Label2.Text = ""
        '
        'u5
        '
        Me.u5.Location = New System.Drawing.Point(452, 224)
        Me.u5.Name = "u5"
        Me.u5.Size = New System.Drawing.Size(132, 23)
        Me.u5.TabIndex = 49
        Me.u5.Text = "Go back next to Integrate"
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label41.Location = New System.Drawing.Point(268, 100)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(94, 13)
        Me.Label41.TabIndex = 29
        Me.Label41.Text = ""
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.Location = New System.Drawing.Point(268, 73)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(97, 13)
        Me.Label40.TabIndex = 28
        Me.Label40.Text = ""
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.Location = New System.Drawing.Point(268, 46)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(235, 13)
        Me.Label39.TabIndex = 27
        Me.Label39.Text = ""
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(54, 100)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(41, 13)
        Me.Label14.TabIndex = 6
        Me.Label14.Text = ""
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(54, 73)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(44, 13)
        Me.Label13.TabIndex = 5
        Me.Label13.Text = ""
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(54, 46)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(82, 13)
        Me.Label12.TabIndex = 4
        Me.Label12.Text = ""
        '
        'decStart
        '
        Me.decStart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.decStart.FormattingEnabled = True
        Me.decStart.Location = New System.Drawing.Point(139, 70)
        Me.decStart.Name = "decStart"
        Me.decStart.Size = New System.Drawing.Size(123, 21)
        Me.decStart.TabIndex = 3
        '
        'decEnd
        '
        Me.decEnd.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.decEnd.FormattingEnabled = True
        Me.decEnd.Location = New System.Drawing.Point(139, 97)
        Me.decEnd.Name = "decEnd"
        Me.decEnd.Size = New System.Drawing.Size(123, 21)
        Me.decEnd.TabIndex = 2
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(3, 15)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(417, 16)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = ""
        '
        'decVarL
        '
        Me.decVarL.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.decVarL.FormattingEnabled = True
        Me.decVarL.Location = New System.Drawing.Point(139, 43)
        Me.decVarL.Name = "decVarL"
        Me.decVarL.Size = New System.Drawing.Size(123, 21)
        Me.decVarL.TabIndex = 0
        '
        'delCh
        '
        Me.delCh.Location = New System.Drawing.Point(10, 76)
        Me.delCh.Name = "delCh"
        Me.delCh.Size = New System.Drawing.Size(137, 21)
        Me.delCh.TabIndex = 28
        Me.delCh.Text = "Freeze and Process"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(9, 9)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(0, 16)
        Me.Label10.TabIndex = 8
        '
        'titleL
        '
        Me.titleL.AutoSize = True
        Me.titleL.Location = New System.Drawing.Point(6, 16)
        Me.titleL.Name = "titleL"
        Me.titleL.Size = New System.Drawing.Size(27, 13)
        Me.titleL.TabIndex = 31
        Me.titleL.Text = ""
        '
        'titleT
        '
        Me.titleT.Location = New System.Drawing.Point(154, 13)
        Me.titleT.Name = "titleT"
        Me.titleT.Size = New System.Drawing.Size(259, 20)
        Me.titleT.TabIndex = 32
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.titleL)
        Me.GroupBox1.Controls.Add(Me.titleT)
        Me.GroupBox1.Location = New System.Drawing.Point(11, 49)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(758, 40)
        Me.GroupBox1.TabIndex = 35
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = ""
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(419, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(136, 13)
        Me.Label5.TabIndex = 39
        Me.Label5.Text = ""
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.BackColor = System.Drawing.Color.White
        Me.GroupBox2.Controls.Add(Me.addDecB)
        Me.GroupBox2.Controls.Add(Me.addCtrlChB)
        Me.GroupBox2.Controls.Add(Me.varL)
        Me.GroupBox2.Controls.Add(Me.delCh)
        Me.GroupBox2.Controls.Add(Me.tabs)
        Me.GroupBox2.Controls.Add(Me.TextBox1)
        Me.GroupBox2.Location = New System.Drawing.Point(11, 95)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(758, 303)
        Me.GroupBox2.TabIndex = 36
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = ""
        '
        'addDecB
        '
        Me.addDecB.Location = New System.Drawing.Point(10, 49)
        Me.addDecB.Name = "addDecB"
        Me.addDecB.Size = New System.Drawing.Size(137, 21)
        Me.addDecB.TabIndex = 41
        Me.addDecB.Text = ""
        '
        'addCtrlChB
        '
        Me.addCtrlChB.Location = New System.Drawing.Point(10, 22)
        Me.addCtrlChB.Name = "addCtrlChB"
        Me.addCtrlChB.Size = New System.Drawing.Size(137, 21)
        Me.addCtrlChB.TabIndex = 31
        Me.addCtrlChB.Text = ""
        '
        'varL
        '
        Me.varL.FormattingEnabled = True
        Me.varL.Location = New System.Drawing.Point(9, 105)
        Me.varL.Name = "varL"
        Me.varL.Size = New System.Drawing.Size(138, 186)
        Me.varL.TabIndex = 29
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.Location = New System.Drawing.Point(154, 19)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(590, 248)
        Me.TextBox1.TabIndex = 40
        Me.TextBox1.Text = ""
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.saveB)
        Me.GroupBox3.Controls.Add(Me.copyB)
        Me.GroupBox3.Controls.Add(Me.revertB)
        Me.GroupBox3.Controls.Add(Me.cfgT)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 404)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(758, 133)
        Me.GroupBox3.TabIndex = 37
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Raw file"
        '
        'saveB
        '
        Me.saveB.Location = New System.Drawing.Point(9, 46)
        Me.saveB.Name = "saveB"
        Me.saveB.Size = New System.Drawing.Size(137, 26)
        Me.saveB.TabIndex = 42
        Me.saveB.Text = "Auto-highlight"
        '
        'copyB
        '
        Me.copyB.Location = New System.Drawing.Point(9, 78)
        Me.copyB.Name = "copyB"
        Me.copyB.Size = New System.Drawing.Size(137, 23)
        Me.copyB.TabIndex = 39
        Me.copyB.Text = "Copy text"
        '
        'revertB
        '
        Me.revertB.Location = New System.Drawing.Point(9, 17)
        Me.revertB.Name = "revertB"
        Me.revertB.Size = New System.Drawing.Size(137, 23)
        Me.revertB.TabIndex = 40
        Me.revertB.Text = "Restore system settings"
        '
        'cfgT
        '
        Me.cfgT.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cfgT.BackColor = System.Drawing.Color.White
        Me.cfgT.Location = New System.Drawing.Point(156, 19)
        Me.cfgT.Multiline = True
        Me.cfgT.Name = "cfgT"
        Me.cfgT.ReadOnly = True
        Me.cfgT.Size = New System.Drawing.Size(594, 108)
        Me.cfgT.TabIndex = 38
        '
        'TextBox2
        '
        Me.TextBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox2.Location = New System.Drawing.Point(12, 3)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(756, 40)
        Me.TextBox2.TabIndex = 39
        Me.TextBox2.Text = ""
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 300
        '
        'ChEdit
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(780, 621)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ChEdit"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Channel Editor"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.tabs.ResumeLayout(False)
        Me.chgeneraltab.ResumeLayout(False)
        Me.chgeneraltab.PerformLayout()
        Me.chgraphtab.ResumeLayout(False)
        Me.chgraphtab.PerformLayout()
        Me.chedittab.ResumeLayout(False)
        Me.chedittab.PerformLayout()
        Me.chbittab.ResumeLayout(False)
        Me.chbittab.PerformLayout()
        CType(Me.bitgroupgv, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bitnamegv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.chdecodetab.ResumeLayout(False)
        Me.chdecodetab.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents tabs As System.Windows.Forms.TabControl
    Friend WithEvents chgeneraltab As System.Windows.Forms.TabPage
    Friend WithEvents chgraphtab As System.Windows.Forms.TabPage
    Friend WithEvents chbittab As System.Windows.Forms.TabPage
    Friend WithEvents chdecodetab As System.Windows.Forms.TabPage
    Friend WithEvents decStart As System.Windows.Forms.ComboBox
    Friend WithEvents decEnd As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents decVarL As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents gscale As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents bitnamegv As System.Windows.Forms.DataGridView
    Friend WithEvents cformula As System.Windows.Forms.TextBox
    Friend WithEvents cunit As System.Windows.Forms.TextBox
    Friend WithEvents cname As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents goffset As System.Windows.Forms.TextBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents bitgroupgv As System.Windows.Forms.DataGridView
    Friend WithEvents isgraph As System.Windows.Forms.CheckBox
    Friend WithEvents delCh As System.Windows.Forms.Button
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents titleL As System.Windows.Forms.Label
    Friend WithEvents titleT As System.Windows.Forms.TextBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents varL As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cfgT As System.Windows.Forms.TextBox
    Friend WithEvents revertB As System.Windows.Forms.Button
    Friend WithEvents copyB As System.Windows.Forms.Button
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents addCtrlChB As System.Windows.Forms.Button
    Friend WithEvents cFormat As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents gmode As System.Windows.Forms.ComboBox
    Friend WithEvents saveB As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents u1 As System.Windows.Forms.Button
    Friend WithEvents u2 As System.Windows.Forms.Button
    Friend WithEvents u4 As System.Windows.Forms.Button
    Friend WithEvents u5 As System.Windows.Forms.Button
    Friend WithEvents addDecB As System.Windows.Forms.Button
    Friend WithEvents decctrlht As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents editMin As System.Windows.Forms.TextBox
    Friend WithEvents editMax As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents chedittab As System.Windows.Forms.TabPage
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents u3 As System.Windows.Forms.Button
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents editvch As System.Windows.Forms.TextBox
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents lv As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents editLabels As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
End Class
