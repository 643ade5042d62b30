Partial Class m1
    Inherits System.Windows.Forms.Form
    Implements vpwidget.mform

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(m1))
    Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
    Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
    Me.Label4 = New System.Windows.Forms.Label()
    Me.Label8 = New System.Windows.Forms.Label()
    Me.Label9 = New System.Windows.Forms.Label()
    Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
    Me.Label11 = New System.Windows.Forms.Label()
    Me.Label12 = New System.Windows.Forms.Label()
    Me.Label13 = New System.Windows.Forms.Label()
    Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
    Me.Label26 = New System.Windows.Forms.Label()
    Me.Label27 = New System.Windows.Forms.Label()
    Me.Label28 = New System.Windows.Forms.Label()
    Me.TableLayoutPanel7 = New System.Windows.Forms.TableLayoutPanel()
    Me.Label30 = New System.Windows.Forms.Label()
    Me.Label31 = New System.Windows.Forms.Label()
    Me.Label32 = New System.Windows.Forms.Label()
    Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
    Me.Label42 = New System.Windows.Forms.Label()
    Me.Label43 = New System.Windows.Forms.Label()
    Me.Label44 = New System.Windows.Forms.Label()
    Me.TableLayoutPanel10 = New System.Windows.Forms.TableLayoutPanel()
    Me.Label18 = New System.Windows.Forms.Label()
    Me.Label19 = New System.Windows.Forms.Label()
    Me.Label29 = New System.Windows.Forms.Label()
    Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
    Me.TextBox1 = New System.Windows.Forms.TextBox()
    Me.Panel3 = New System.Windows.Forms.Panel()
    Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
    Me.Label20 = New System.Windows.Forms.Label()
    Me.Label21 = New System.Windows.Forms.Label()
    Me.Label22 = New System.Windows.Forms.Label()
    Me.Button2 = New System.Windows.Forms.Button()
    Me.Label23 = New System.Windows.Forms.Label()
    Me.ListBox2 = New System.Windows.Forms.ListBox()
    Me.Button7 = New System.Windows.Forms.Button()
    Me.Button8 = New System.Windows.Forms.Button()
    Me.Label24 = New System.Windows.Forms.Label()
    Me.Label25 = New System.Windows.Forms.Label()
    Me.Label33 = New System.Windows.Forms.Label()
    Me.TableLayoutPanel8 = New System.Windows.Forms.TableLayoutPanel()
    Me.Label34 = New System.Windows.Forms.Label()
    Me.Label35 = New System.Windows.Forms.Label()
    Me.Label36 = New System.Windows.Forms.Label()
    Me.TableLayoutPanel9 = New System.Windows.Forms.TableLayoutPanel()
    Me.Label5 = New System.Windows.Forms.Label()
    Me.Label6 = New System.Windows.Forms.Label()
    Me.Label7 = New System.Windows.Forms.Label()
    Me.RLabel = New System.Windows.Forms.ToolStripStatusLabel()
    Me.HelpStatus = New System.Windows.Forms.ToolStripStatusLabel()
    Me.HelpL = New System.Windows.Forms.ToolStripStatusLabel()
    Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
    Me.Hover = New System.Windows.Forms.Timer(Me.components)
    Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
    Me.UpdateFrame = New System.Windows.Forms.Timer(Me.components)
    Me.iList = New System.Windows.Forms.ImageList(Me.components)
    Me.BottomToolStripPanel = New System.Windows.Forms.ToolStripPanel()
    Me.TopToolStripPanel = New System.Windows.Forms.ToolStripPanel()
    Me.RightToolStripPanel = New System.Windows.Forms.ToolStripPanel()
    Me.LeftToolStripPanel = New System.Windows.Forms.ToolStripPanel()
    Me.ContentPanel = New System.Windows.Forms.ToolStripContentPanel()
    Me.strip = New System.Windows.Forms.StatusStrip()
    Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
    Me.CstatusL = New System.Windows.Forms.ToolStripStatusLabel()
    Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer()
    Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
    Me.vpTabs = New activetabs()
    Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
    Me.FileMenu = New System.Windows.Forms.ToolStripMenuItem()
    Me.NewToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
    Me.OpenToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
    Me.OpenTemplateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.SaveToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
    Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
    Me.WizardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
    Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.SaveCurrentDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.OpenDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
    Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.StreamToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
    Me.RecentFiles = New System.Windows.Forms.ToolStripMenuItem()
    Me.AToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
    Me.AaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.EditMenu = New System.Windows.Forms.ToolStripMenuItem()
    Me.UndoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.RedoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
    Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.CopyToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
    Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
    Me.ProgramPreferencesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
    Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.FindToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.NextSearchResultToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.PreviousSearchResultToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ViewMenu = New System.Windows.Forms.ToolStripMenuItem()
    Me.FullScreenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.DesignerModeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ViewInstrumentedCodeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ViewCodeWithDebugSupportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.PlugInMenu = New System.Windows.Forms.ToolStripMenuItem()
    Me.AddToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ManageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
    Me.RunToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.IdentifyT = New System.Windows.Forms.ToolStripMenuItem()
    Me.CompileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.CompileWithViewPortSupportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
    Me.LoadRam = New System.Windows.Forms.ToolStripMenuItem()
    Me.LoadEEPROM = New System.Windows.Forms.ToolStripMenuItem()
    Me.runRam = New System.Windows.Forms.ToolStripMenuItem()
    Me.runEEPROM = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
    Me.ConnectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.DisconnectM = New System.Windows.Forms.ToolStripMenuItem()
    Me.SetCOMPortToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.UploadDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.DownloadDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.DebugMnu = New System.Windows.Forms.ToolStripMenuItem()
    Me.StartDebugM = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
    Me.PauseM = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
    Me.StopM = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
    Me.StepIntoM = New System.Windows.Forms.ToolStripMenuItem()
    Me.StepOverM = New System.Windows.Forms.ToolStripMenuItem()
    Me.StepOutM = New System.Windows.Forms.ToolStripMenuItem()
    Me.HelpMenu = New System.Windows.Forms.ToolStripMenuItem()
    Me.HelpToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
    Me.CheckForUpdatesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.RegisterProductToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ResourcesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
    Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.TableLayoutPanel2.SuspendLayout()
    Me.TableLayoutPanel3.SuspendLayout()
    Me.TableLayoutPanel6.SuspendLayout()
    Me.TableLayoutPanel7.SuspendLayout()
    Me.TableLayoutPanel1.SuspendLayout()
    Me.TableLayoutPanel4.SuspendLayout()
    Me.TableLayoutPanel10.SuspendLayout()
    Me.SplitContainer2.Panel2.SuspendLayout()
    Me.SplitContainer2.SuspendLayout()
    Me.Panel3.SuspendLayout()
    Me.TableLayoutPanel5.SuspendLayout()
    Me.TableLayoutPanel8.SuspendLayout()
    Me.TableLayoutPanel9.SuspendLayout()
    Me.strip.SuspendLayout()
    Me.ToolStripContainer1.BottomToolStripPanel.SuspendLayout()
    Me.ToolStripContainer1.ContentPanel.SuspendLayout()
    Me.ToolStripContainer1.TopToolStripPanel.SuspendLayout()
    Me.ToolStripContainer1.SuspendLayout()
    Me.SplitContainer1.Panel2.SuspendLayout()
    Me.SplitContainer1.SuspendLayout()
    Me.MenuStrip1.SuspendLayout()
    Me.SuspendLayout()
    '
    'OpenFileDialog1
    '
    Me.OpenFileDialog1.FileName = "OpenFileDialog1"
    '
    'TableLayoutPanel2
    '
    Me.TableLayoutPanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TableLayoutPanel2.ColumnCount = 4
    Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
    Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
    Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
    Me.TableLayoutPanel2.Controls.Add(Me.Label4, 0, 1)
    Me.TableLayoutPanel2.Controls.Add(Me.Label8, 3, 0)
    Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
    Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
    Me.TableLayoutPanel2.RowCount = 2
    Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.TableLayoutPanel2.Size = New System.Drawing.Size(200, 100)
    Me.TableLayoutPanel2.TabIndex = 0
    '
    'Label4
    '
    Me.Label4.AutoSize = True
    Me.Label4.Location = New System.Drawing.Point(3, 20)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(14, 13)
    Me.Label4.TabIndex = 8
    Me.Label4.Text = "Q:"
    '
    'Label8
    '
    Me.Label8.AutoSize = True
    Me.Label8.Location = New System.Drawing.Point(183, 0)
    Me.Label8.Name = "Label8"
    Me.Label8.Size = New System.Drawing.Size(14, 20)
    Me.Label8.TabIndex = 7
    Me.Label8.Text = "of"
    '
    'Label9
    '
    Me.Label9.AutoSize = True
    Me.Label9.Location = New System.Drawing.Point(101, 0)
    Me.Label9.Name = "Label9"
    Me.Label9.Size = New System.Drawing.Size(21, 21)
    Me.Label9.TabIndex = 6
    Me.Label9.Text = "00"
    '
    'TableLayoutPanel3
    '
    Me.TableLayoutPanel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TableLayoutPanel3.ColumnCount = 4
    Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
    Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
    Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
    Me.TableLayoutPanel3.Controls.Add(Me.Label11, 0, 1)
    Me.TableLayoutPanel3.Controls.Add(Me.Label12, 3, 0)
    Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 0)
    Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
    Me.TableLayoutPanel3.RowCount = 2
    Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.TableLayoutPanel3.Size = New System.Drawing.Size(200, 100)
    Me.TableLayoutPanel3.TabIndex = 0
    '
    'Label11
    '
    Me.Label11.AutoSize = True
    Me.Label11.Location = New System.Drawing.Point(3, 20)
    Me.Label11.Name = "Label11"
    Me.Label11.Size = New System.Drawing.Size(14, 13)
    Me.Label11.TabIndex = 8
    Me.Label11.Text = "Q:"
    '
    'Label12
    '
    Me.Label12.AutoSize = True
    Me.Label12.Location = New System.Drawing.Point(183, 0)
    Me.Label12.Name = "Label12"
    Me.Label12.Size = New System.Drawing.Size(14, 20)
    Me.Label12.TabIndex = 7
    Me.Label12.Text = "of"
    '
    'Label13
    '
    Me.Label13.AutoSize = True
    Me.Label13.Location = New System.Drawing.Point(101, 0)
    Me.Label13.Name = "Label13"
    Me.Label13.Size = New System.Drawing.Size(21, 21)
    Me.Label13.TabIndex = 6
    Me.Label13.Text = "00"
    '
    'TableLayoutPanel6
    '
    Me.TableLayoutPanel6.ColumnCount = 4
    Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
    Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
    Me.TableLayoutPanel6.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
    Me.TableLayoutPanel6.Controls.Add(Me.Label26, 0, 1)
    Me.TableLayoutPanel6.Controls.Add(Me.Label27, 3, 0)
    Me.TableLayoutPanel6.Location = New System.Drawing.Point(0, 0)
    Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
    Me.TableLayoutPanel6.RowCount = 2
    Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.TableLayoutPanel6.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.TableLayoutPanel6.Size = New System.Drawing.Size(200, 100)
    Me.TableLayoutPanel6.TabIndex = 0
    '
    'Label26
    '
    Me.Label26.AutoSize = True
    Me.Label26.Location = New System.Drawing.Point(3, 20)
    Me.Label26.Name = "Label26"
    Me.Label26.Size = New System.Drawing.Size(14, 13)
    Me.Label26.TabIndex = 8
    Me.Label26.Text = "Q:"
    '
    'Label27
    '
    Me.Label27.AutoSize = True
    Me.Label27.Location = New System.Drawing.Point(183, 0)
    Me.Label27.Name = "Label27"
    Me.Label27.Size = New System.Drawing.Size(14, 20)
    Me.Label27.TabIndex = 7
    Me.Label27.Text = "of"
    '
    'Label28
    '
    Me.Label28.AutoSize = True
    Me.Label28.Location = New System.Drawing.Point(101, 0)
    Me.Label28.Name = "Label28"
    Me.Label28.Size = New System.Drawing.Size(21, 26)
    Me.Label28.TabIndex = 6
    Me.Label28.Text = "00"
    '
    'TableLayoutPanel7
    '
    Me.TableLayoutPanel7.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TableLayoutPanel7.ColumnCount = 4
    Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel7.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel7.Controls.Add(Me.Label30, 0, 1)
    Me.TableLayoutPanel7.Controls.Add(Me.Label31, 3, 0)
    Me.TableLayoutPanel7.Location = New System.Drawing.Point(0, 0)
    Me.TableLayoutPanel7.Name = "TableLayoutPanel7"
    Me.TableLayoutPanel7.RowCount = 2
    Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.TableLayoutPanel7.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.TableLayoutPanel7.Size = New System.Drawing.Size(200, 100)
    Me.TableLayoutPanel7.TabIndex = 0
    '
    'Label30
    '
    Me.Label30.AutoSize = True
    Me.Label30.Location = New System.Drawing.Point(3, 20)
    Me.Label30.Name = "Label30"
    Me.Label30.Size = New System.Drawing.Size(14, 13)
    Me.Label30.TabIndex = 8
    Me.Label30.Text = "Q:"
    '
    'Label31
    '
    Me.Label31.AutoSize = True
    Me.Label31.Location = New System.Drawing.Point(23, 0)
    Me.Label31.Name = "Label31"
    Me.Label31.Size = New System.Drawing.Size(44, 13)
    Me.Label31.TabIndex = 7
    Me.Label31.Text = "of"
    '
    'Label32
    '
    Me.Label32.AutoSize = True
    Me.Label32.Location = New System.Drawing.Point(113, 0)
    Me.Label32.Name = "Label32"
    Me.Label32.Size = New System.Drawing.Size(34, 13)
    Me.Label32.TabIndex = 6
    Me.Label32.Text = "00"
    '
    'TableLayoutPanel1
    '
    Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TableLayoutPanel1.ColumnCount = 4
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel1.Controls.Add(Me.Label2, 3, 0)
    Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
    Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
    Me.TableLayoutPanel1.RowCount = 2
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.TableLayoutPanel1.Size = New System.Drawing.Size(200, 100)
    Me.TableLayoutPanel1.TabIndex = 0
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Location = New System.Drawing.Point(3, 0)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(44, 13)
    Me.Label2.TabIndex = 7
    Me.Label2.Text = "of"
    '
    'Label3
    '
    Me.Label3.AutoSize = True
    Me.Label3.Location = New System.Drawing.Point(113, 0)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(34, 13)
    Me.Label3.TabIndex = 6
    Me.Label3.Text = "00"
    '
    'TableLayoutPanel4
    '
    Me.TableLayoutPanel4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TableLayoutPanel4.ColumnCount = 4
    Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel4.Controls.Add(Me.Label42, 0, 1)
    Me.TableLayoutPanel4.Controls.Add(Me.Label43, 3, 0)
    Me.TableLayoutPanel4.Location = New System.Drawing.Point(0, 0)
    Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
    Me.TableLayoutPanel4.RowCount = 2
    Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.TableLayoutPanel4.Size = New System.Drawing.Size(200, 100)
    Me.TableLayoutPanel4.TabIndex = 0
    '
    'Label42
    '
    Me.Label42.AutoSize = True
    Me.Label42.Location = New System.Drawing.Point(3, 20)
    Me.Label42.Name = "Label42"
    Me.Label42.Size = New System.Drawing.Size(14, 13)
    Me.Label42.TabIndex = 8
    Me.Label42.Text = "Q:"
    '
    'Label43
    '
    Me.Label43.AutoSize = True
    Me.Label43.Location = New System.Drawing.Point(23, 0)
    Me.Label43.Name = "Label43"
    Me.Label43.Size = New System.Drawing.Size(44, 13)
    Me.Label43.TabIndex = 7
    Me.Label43.Text = "of"
    '
    'Label44
    '
    Me.Label44.AutoSize = True
    Me.Label44.Location = New System.Drawing.Point(113, 0)
    Me.Label44.Name = "Label44"
    Me.Label44.Size = New System.Drawing.Size(34, 13)
    Me.Label44.TabIndex = 6
    Me.Label44.Text = "00"
    '
    'TableLayoutPanel10
    '
    Me.TableLayoutPanel10.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TableLayoutPanel10.ColumnCount = 4
    Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel10.Controls.Add(Me.Label18, 0, 1)
    Me.TableLayoutPanel10.Controls.Add(Me.Label19, 2, 0)
    Me.TableLayoutPanel10.Location = New System.Drawing.Point(0, 0)
    Me.TableLayoutPanel10.Name = "TableLayoutPanel10"
    Me.TableLayoutPanel10.RowCount = 2
    Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.TableLayoutPanel10.Size = New System.Drawing.Size(200, 100)
    Me.TableLayoutPanel10.TabIndex = 0
    '
    'Label18
    '
    Me.Label18.AutoSize = True
    Me.Label18.Location = New System.Drawing.Point(3, 20)
    Me.Label18.Name = "Label18"
    Me.Label18.Size = New System.Drawing.Size(14, 13)
    Me.Label18.TabIndex = 8
    Me.Label18.Text = "Q:"
    '
    'Label19
    '
    Me.Label19.AutoSize = True
    Me.Label19.Location = New System.Drawing.Point(23, 0)
    Me.Label19.Name = "Label19"
    Me.Label19.Size = New System.Drawing.Size(34, 13)
    Me.Label19.TabIndex = 6
    Me.Label19.Text = "00"
    '
    'Label29
    '
    Me.Label29.AutoSize = True
    Me.Label29.Location = New System.Drawing.Point(73, 0)
    Me.Label29.Name = "Label29"
    Me.Label29.Size = New System.Drawing.Size(34, 13)
    Me.Label29.TabIndex = 4
    Me.Label29.Text = "0000"
    '
    'SplitContainer2
    '
    Me.SplitContainer2.BackColor = System.Drawing.SystemColors.Control
    Me.SplitContainer2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.SplitContainer2.Cursor = System.Windows.Forms.Cursors.Arrow
    Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
    Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
    Me.SplitContainer2.Name = "SplitContainer2"
    '
    'SplitContainer2.Panel2
    '
    Me.SplitContainer2.Panel2.Controls.Add(Me.TextBox1)
    Me.SplitContainer2.Panel2.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.SplitContainer2.Size = New System.Drawing.Size(150, 100)
    Me.SplitContainer2.TabIndex = 0
    '
    'TextBox1
    '
    Me.TextBox1.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.TextBox1.Location = New System.Drawing.Point(0, 80)
    Me.TextBox1.Name = "TextBox1"
    Me.TextBox1.Size = New System.Drawing.Size(96, 20)
    Me.TextBox1.TabIndex = 10
    '
    'Panel3
    '
    Me.Panel3.Controls.Add(Me.TableLayoutPanel5)
    Me.Panel3.Controls.Add(Me.Label33)
    Me.Panel3.Location = New System.Drawing.Point(0, 0)
    Me.Panel3.Name = "Panel3"
    Me.Panel3.Size = New System.Drawing.Size(200, 100)
    Me.Panel3.TabIndex = 0
    '
    'TableLayoutPanel5
    '
    Me.TableLayoutPanel5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TableLayoutPanel5.ColumnCount = 4
    Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel5.Controls.Add(Me.Label20, 0, 1)
    Me.TableLayoutPanel5.Controls.Add(Me.Label21, 2, 0)
    Me.TableLayoutPanel5.Controls.Add(Me.Label22, 1, 0)
    Me.TableLayoutPanel5.Controls.Add(Me.Button2, 3, 1)
    Me.TableLayoutPanel5.Controls.Add(Me.Label23, 1, 1)
    Me.TableLayoutPanel5.Controls.Add(Me.ListBox2, 0, 2)
    Me.TableLayoutPanel5.Controls.Add(Me.Button7, 1, 2)
    Me.TableLayoutPanel5.Controls.Add(Me.Button8, 2, 1)
    Me.TableLayoutPanel5.Controls.Add(Me.Label24, 0, 0)
    Me.TableLayoutPanel5.Controls.Add(Me.Label25, 3, 0)
    Me.TableLayoutPanel5.Location = New System.Drawing.Point(32, 168)
    Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
    Me.TableLayoutPanel5.RowCount = 3
    Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.TableLayoutPanel5.Size = New System.Drawing.Size(0, 112)
    Me.TableLayoutPanel5.TabIndex = 12
    '
    'Label20
    '
    Me.Label20.AutoSize = True
    Me.Label20.Location = New System.Drawing.Point(3, 13)
    Me.Label20.Name = "Label20"
    Me.Label20.Size = New System.Drawing.Size(14, 13)
    Me.Label20.TabIndex = 8
    Me.Label20.Text = "Q:"
    '
    'Label21
    '
    Me.Label21.AutoSize = True
    Me.Label21.Location = New System.Drawing.Point(113, 0)
    Me.Label21.Name = "Label21"
    Me.Label21.Size = New System.Drawing.Size(34, 13)
    Me.Label21.TabIndex = 6
    Me.Label21.Text = "00"
    '
    'Label22
    '
    Me.Label22.AutoSize = True
    Me.Label22.Location = New System.Drawing.Point(73, 0)
    Me.Label22.Name = "Label22"
    Me.Label22.Size = New System.Drawing.Size(34, 13)
    Me.Label22.TabIndex = 4
    Me.Label22.Text = "0000"
    '
    'Button2
    '
    Me.Button2.Location = New System.Drawing.Point(153, 16)
    Me.Button2.Name = "Button2"
    Me.Button2.Size = New System.Drawing.Size(23, 21)
    Me.Button2.TabIndex = 5
    Me.Button2.Text = "Button2"
    Me.Button2.UseVisualStyleBackColor = True
    '
    'Label23
    '
    Me.Label23.AutoSize = True
    Me.Label23.Location = New System.Drawing.Point(73, 13)
    Me.Label23.Name = "Label23"
    Me.Label23.Size = New System.Drawing.Size(14, 13)
    Me.Label23.TabIndex = 9
    Me.Label23.Text = "Q:"
    '
    'ListBox2
    '
    Me.ListBox2.FormattingEnabled = True
    Me.ListBox2.Location = New System.Drawing.Point(3, 43)
    Me.ListBox2.Name = "ListBox2"
    Me.ListBox2.Size = New System.Drawing.Size(64, 4)
    Me.ListBox2.TabIndex = 10
    '
    'Button7
    '
    Me.TableLayoutPanel5.SetColumnSpan(Me.Button7, 3)
    Me.Button7.Location = New System.Drawing.Point(73, 43)
    Me.Button7.Name = "Button7"
    Me.Button7.Size = New System.Drawing.Size(144, 21)
    Me.Button7.TabIndex = 11
    Me.Button7.Text = "Button7"
    Me.Button7.UseVisualStyleBackColor = True
    '
    'Button8
    '
    Me.Button8.Location = New System.Drawing.Point(113, 16)
    Me.Button8.Name = "Button8"
    Me.Button8.Size = New System.Drawing.Size(14, 21)
    Me.Button8.TabIndex = 12
    Me.Button8.Text = "Button8"
    Me.Button8.UseVisualStyleBackColor = True
    '
    'Label24
    '
    Me.Label24.AutoSize = True
    Me.Label24.Location = New System.Drawing.Point(3, 0)
    Me.Label24.Name = "Label24"
    Me.Label24.Size = New System.Drawing.Size(46, 13)
    Me.Label24.TabIndex = 3
    Me.Label24.Text = "MP Stats"
    '
    'Label25
    '
    Me.Label25.AutoSize = True
    Me.Label25.Location = New System.Drawing.Point(153, 0)
    Me.Label25.Name = "Label25"
    Me.Label25.Size = New System.Drawing.Size(44, 13)
    Me.Label25.TabIndex = 7
    Me.Label25.Text = "of"
    '
    'Label33
    '
    Me.Label33.AutoSize = True
    Me.Label33.Location = New System.Drawing.Point(0, 157)
    Me.Label33.Name = "Label33"
    Me.Label33.Size = New System.Drawing.Size(46, 13)
    Me.Label33.TabIndex = 11
    Me.Label33.Text = "MP Stats"
    '
    'TableLayoutPanel8
    '
    Me.TableLayoutPanel8.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TableLayoutPanel8.ColumnCount = 4
    Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel8.Controls.Add(Me.Label34, 0, 1)
    Me.TableLayoutPanel8.Controls.Add(Me.Label35, 2, 0)
    Me.TableLayoutPanel8.Location = New System.Drawing.Point(0, 0)
    Me.TableLayoutPanel8.Name = "TableLayoutPanel8"
    Me.TableLayoutPanel8.RowCount = 2
    Me.TableLayoutPanel8.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.TableLayoutPanel8.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.TableLayoutPanel8.Size = New System.Drawing.Size(200, 100)
    Me.TableLayoutPanel8.TabIndex = 0
    '
    'Label34
    '
    Me.Label34.AutoSize = True
    Me.Label34.Location = New System.Drawing.Point(3, 20)
    Me.Label34.Name = "Label34"
    Me.Label34.Size = New System.Drawing.Size(14, 13)
    Me.Label34.TabIndex = 8
    Me.Label34.Text = "Q:"
    '
    'Label35
    '
    Me.Label35.AutoSize = True
    Me.Label35.Location = New System.Drawing.Point(23, 0)
    Me.Label35.Name = "Label35"
    Me.Label35.Size = New System.Drawing.Size(34, 13)
    Me.Label35.TabIndex = 6
    Me.Label35.Text = "00"
    '
    'Label36
    '
    Me.Label36.AutoSize = True
    Me.Label36.Location = New System.Drawing.Point(73, 0)
    Me.Label36.Name = "Label36"
    Me.Label36.Size = New System.Drawing.Size(34, 13)
    Me.Label36.TabIndex = 4
    Me.Label36.Text = "0000"
    '
    'TableLayoutPanel9
    '
    Me.TableLayoutPanel9.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TableLayoutPanel9.ColumnCount = 4
    Me.TableLayoutPanel9.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel9.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel9.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel9.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel9.Controls.Add(Me.Label5, 0, 1)
    Me.TableLayoutPanel9.Controls.Add(Me.Label6, 2, 0)
    Me.TableLayoutPanel9.Location = New System.Drawing.Point(0, 0)
    Me.TableLayoutPanel9.Name = "TableLayoutPanel9"
    Me.TableLayoutPanel9.RowCount = 2
    Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.TableLayoutPanel9.Size = New System.Drawing.Size(200, 100)
    Me.TableLayoutPanel9.TabIndex = 0
    '
    'Label5
    '
    Me.Label5.AutoSize = True
    Me.Label5.Location = New System.Drawing.Point(3, 20)
    Me.Label5.Name = "Label5"
    Me.Label5.Size = New System.Drawing.Size(14, 13)
    Me.Label5.TabIndex = 8
    Me.Label5.Text = "Q:"
    '
    'Label6
    '
    Me.Label6.AutoSize = True
    Me.Label6.Location = New System.Drawing.Point(23, 0)
    Me.Label6.Name = "Label6"
    Me.Label6.Size = New System.Drawing.Size(34, 13)
    Me.Label6.TabIndex = 6
    Me.Label6.Text = "00"
    '
    'Label7
    '
    Me.Label7.AutoSize = True
    Me.Label7.Location = New System.Drawing.Point(73, 0)
    Me.Label7.Name = "Label7"
    Me.Label7.Size = New System.Drawing.Size(34, 13)
    Me.Label7.TabIndex = 4
    Me.Label7.Text = "0000"
    '
    'RLabel
    '
    Me.RLabel.Name = "RLabel"
    Me.RLabel.Size = New System.Drawing.Size(23, 23)
    '
    'HelpStatus
    '
    Me.HelpStatus.Name = "HelpStatus"
    Me.HelpStatus.Size = New System.Drawing.Size(23, 23)
    '
    'HelpL
    '
    Me.HelpL.Name = "HelpL"
    Me.HelpL.Size = New System.Drawing.Size(23, 23)
    '
    'ToolTip
    '
    Me.ToolTip.UseAnimation = False
    Me.ToolTip.UseFading = False
    '
    'UpdateFrame
    '
    Me.UpdateFrame.Enabled = True
    Me.UpdateFrame.Interval = 500
    '
    'iList
    '
    Me.iList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
    Me.iList.ImageSize = New System.Drawing.Size(16, 16)
    Me.iList.TransparentColor = System.Drawing.Color.Transparent
    '
    'BottomToolStripPanel
    '
    Me.BottomToolStripPanel.Location = New System.Drawing.Point(0, 0)
    Me.BottomToolStripPanel.Name = "BottomToolStripPanel"
    Me.BottomToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
    Me.BottomToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
    Me.BottomToolStripPanel.Size = New System.Drawing.Size(0, 0)
    '
    'TopToolStripPanel
    '
    Me.TopToolStripPanel.Location = New System.Drawing.Point(0, 0)
    Me.TopToolStripPanel.Name = "TopToolStripPanel"
    Me.TopToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
    Me.TopToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
    Me.TopToolStripPanel.Size = New System.Drawing.Size(0, 0)
    '
    'RightToolStripPanel
    '
    Me.RightToolStripPanel.Location = New System.Drawing.Point(0, 0)
    Me.RightToolStripPanel.Name = "RightToolStripPanel"
    Me.RightToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
    Me.RightToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
    Me.RightToolStripPanel.Size = New System.Drawing.Size(0, 0)
    '
    'LeftToolStripPanel
    '
    Me.LeftToolStripPanel.Location = New System.Drawing.Point(0, 0)
    Me.LeftToolStripPanel.Name = "LeftToolStripPanel"
    Me.LeftToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
    Me.LeftToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
    Me.LeftToolStripPanel.Size = New System.Drawing.Size(0, 0)
    '
    'ContentPanel
    '
    Me.ContentPanel.AutoScroll = True
    Me.ContentPanel.Size = New System.Drawing.Size(813, 597)
    '
    'strip
    '
    Me.strip.Dock = System.Windows.Forms.DockStyle.None
    Me.strip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel3, Me.CstatusL})
    Me.strip.Location = New System.Drawing.Point(0, 0)
    Me.strip.Name = "strip"
    Me.strip.Padding = New System.Windows.Forms.Padding(1, 0, 19, 0)
    Me.strip.ShowItemToolTips = True
    Me.strip.Size = New System.Drawing.Size(808, 22)
    Me.strip.TabIndex = 8
    Me.strip.Text = "strip"
    '
    'ToolStripStatusLabel3
    '
    Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
    Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(42, 17)
    Me.ToolStripStatusLabel3.Text = "Ready"
    '
    'CstatusL
    '
    Me.CstatusL.AutoSize = False
    Me.CstatusL.BorderStyle = System.Windows.Forms.Border3DStyle.Etched
    Me.CstatusL.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.CstatusL.IsLink = True
    Me.CstatusL.Name = "CstatusL"
    Me.CstatusL.Size = New System.Drawing.Size(250, 17)
    Me.CstatusL.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'ToolStripContainer1
    '
    '
    'ToolStripContainer1.BottomToolStripPanel
    '
    Me.ToolStripContainer1.BottomToolStripPanel.Controls.Add(Me.strip)
    '
    'ToolStripContainer1.ContentPanel
    '
    Me.ToolStripContainer1.ContentPanel.AutoScroll = True
    Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.SplitContainer1)
    Me.ToolStripContainer1.ContentPanel.Margin = New System.Windows.Forms.Padding(0)
    Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(808, 626)
    Me.ToolStripContainer1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.ToolStripContainer1.LeftToolStripPanelVisible = False
    Me.ToolStripContainer1.Location = New System.Drawing.Point(0, 0)
    Me.ToolStripContainer1.Margin = New System.Windows.Forms.Padding(0)
    Me.ToolStripContainer1.Name = "ToolStripContainer1"
    Me.ToolStripContainer1.RightToolStripPanelVisible = False
    Me.ToolStripContainer1.Size = New System.Drawing.Size(808, 672)
    Me.ToolStripContainer1.TabIndex = 18
    Me.ToolStripContainer1.Text = "ToolStripContainer1"
    '
    'ToolStripContainer1.TopToolStripPanel
    '
    Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.MenuStrip1)
    '
    'SplitContainer1
    '
    Me.SplitContainer1.BackColor = System.Drawing.SystemColors.MenuBar
    Me.SplitContainer1.Cursor = System.Windows.Forms.Cursors.Arrow
    Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
    Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
    Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(0)
    Me.SplitContainer1.Name = "SplitContainer1"
    Me.SplitContainer1.Panel1Collapsed = True
    Me.SplitContainer1.Panel1MinSize = 0
    '
    'SplitContainer1.Panel2
    '
    Me.SplitContainer1.Panel2.Controls.Add(Me.vpTabs)
    Me.SplitContainer1.Panel2.Cursor = System.Windows.Forms.Cursors.Default
    Me.SplitContainer1.Size = New System.Drawing.Size(808, 626)
    Me.SplitContainer1.SplitterDistance = 0
    Me.SplitContainer1.TabIndex = 19
    '
    'vpTabs
    '
    Me.vpTabs.Cursor = System.Windows.Forms.Cursors.Default
    Me.vpTabs.Dock = System.Windows.Forms.DockStyle.Fill
    Me.vpTabs.Location = New System.Drawing.Point(0, 0)
    Me.vpTabs.Margin = New System.Windows.Forms.Padding(0)
    Me.vpTabs.Name = "vpTabs"
    Me.vpTabs.SelectedIndex = 0
    Me.vpTabs.ShowToolTips = True
    Me.vpTabs.Size = New System.Drawing.Size(808, 626)
    Me.vpTabs.TabIndex = 1
    '
    'MenuStrip1
    '
    Me.MenuStrip1.BackColor = System.Drawing.SystemColors.MenuBar
    Me.MenuStrip1.Dock = System.Windows.Forms.DockStyle.None
    Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileMenu, Me.EditMenu, Me.ViewMenu, Me.PlugInMenu, Me.RunToolStripMenuItem, Me.DebugMnu, Me.HelpMenu})
    Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
    Me.MenuStrip1.Name = "MenuStrip1"
    Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(8, 2, 0, 2)
    Me.MenuStrip1.Size = New System.Drawing.Size(808, 24)
    Me.MenuStrip1.TabIndex = 20
    Me.MenuStrip1.Text = "MenuStrip1"
    '
    'FileMenu
    '
    Me.FileMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripMenuItem1, Me.OpenToolStripMenuItem1, Me.OpenTemplateToolStripMenuItem, Me.SaveToolStripMenuItem1, Me.SaveAsToolStripMenuItem, Me.ToolStripSeparator9, Me.WizardToolStripMenuItem, Me.ToolStripSeparator12, Me.PrintToolStripMenuItem, Me.SaveCurrentDataToolStripMenuItem, Me.OpenDataToolStripMenuItem, Me.ToolStripSeparator6, Me.CloseToolStripMenuItem, Me.StreamToolStripMenuItem, Me.ToolStripSeparator5, Me.RecentFiles, Me.ToolStripSeparator15, Me.AaToolStripMenuItem, Me.ExitToolStripMenuItem})
    Me.FileMenu.Name = "FileMenu"
    Me.FileMenu.Size = New System.Drawing.Size(37, 20)
    Me.FileMenu.Text = "&File"
    '
    'NewToolStripMenuItem1
    '
    Me.NewToolStripMenuItem1.Name = "NewToolStripMenuItem1"
    Me.NewToolStripMenuItem1.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
    Me.NewToolStripMenuItem1.Size = New System.Drawing.Size(176, 22)
    Me.NewToolStripMenuItem1.Text = "&New"
    '
    'OpenToolStripMenuItem1
    '
    Me.OpenToolStripMenuItem1.Name = "OpenToolStripMenuItem1"
    Me.OpenToolStripMenuItem1.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
    Me.OpenToolStripMenuItem1.Size = New System.Drawing.Size(176, 22)
    Me.OpenToolStripMenuItem1.Text = "&Open..."
    '
    'OpenTemplateToolStripMenuItem
    '
    Me.OpenTemplateToolStripMenuItem.Name = "OpenTemplateToolStripMenuItem"
    Me.OpenTemplateToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
    Me.OpenTemplateToolStripMenuItem.Text = "Open &Template..."
    '
    'SaveToolStripMenuItem1
    '
    Me.SaveToolStripMenuItem1.Name = "SaveToolStripMenuItem1"
    Me.SaveToolStripMenuItem1.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
    Me.SaveToolStripMenuItem1.Size = New System.Drawing.Size(176, 22)
    Me.SaveToolStripMenuItem1.Text = "&Save"
    '
    'SaveAsToolStripMenuItem
    '
    Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
    Me.SaveAsToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
    Me.SaveAsToolStripMenuItem.Text = "Save &As..."
    '
    'ToolStripSeparator9
    '
    Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
    Me.ToolStripSeparator9.Size = New System.Drawing.Size(173, 6)
    '
    'WizardToolStripMenuItem
    '
    Me.WizardToolStripMenuItem.Name = "WizardToolStripMenuItem"
    Me.WizardToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F2
    Me.WizardToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
    Me.WizardToolStripMenuItem.Text = "&Wizard..."
    '
    'ToolStripSeparator12
    '
    Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
    Me.ToolStripSeparator12.Size = New System.Drawing.Size(173, 6)
    '
    'PrintToolStripMenuItem
    '
    Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
    Me.PrintToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
    Me.PrintToolStripMenuItem.Text = "&Print..."
    '
    'SaveCurrentDataToolStripMenuItem
    '
    Me.SaveCurrentDataToolStripMenuItem.Name = "SaveCurrentDataToolStripMenuItem"
    Me.SaveCurrentDataToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
    Me.SaveCurrentDataToolStripMenuItem.Text = "Save Current &Data..."
    Me.SaveCurrentDataToolStripMenuItem.ToolTipText = "Save the current data to a file"
    '
    'OpenDataToolStripMenuItem
    '
    Me.OpenDataToolStripMenuItem.Name = "OpenDataToolStripMenuItem"
    Me.OpenDataToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
    Me.OpenDataToolStripMenuItem.Text = "Open Dat&a..."
    Me.OpenDataToolStripMenuItem.ToolTipText = "Open data saved to a file"
    '
    'ToolStripSeparator6
    '
    Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
    Me.ToolStripSeparator6.Size = New System.Drawing.Size(173, 6)
    '
    'CloseToolStripMenuItem
    '
    Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
    Me.CloseToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.W), System.Windows.Forms.Keys)
    Me.CloseToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
    Me.CloseToolStripMenuItem.Text = "&Close"
    '
    'StreamToolStripMenuItem
    '
    Me.StreamToolStripMenuItem.Name = "StreamToolStripMenuItem"
    Me.StreamToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
    Me.StreamToolStripMenuItem.Text = "S&tream..."
    Me.StreamToolStripMenuItem.ToolTipText = "Stream data to a file"
    '
    'ToolStripSeparator5
    '
    Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
    Me.ToolStripSeparator5.Size = New System.Drawing.Size(173, 6)
    '
    'RecentFiles
    '
    Me.RecentFiles.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AToolStripMenuItem})
    Me.RecentFiles.Name = "RecentFiles"
    Me.RecentFiles.Size = New System.Drawing.Size(176, 22)
    Me.RecentFiles.Text = "&Recent Files"
    '
    'AToolStripMenuItem
    '
    Me.AToolStripMenuItem.Name = "AToolStripMenuItem"
    Me.AToolStripMenuItem.Size = New System.Drawing.Size(80, 22)
    Me.AToolStripMenuItem.Text = "(none)"
    '
    'ToolStripSeparator15
    '
    Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
    Me.ToolStripSeparator15.Size = New System.Drawing.Size(173, 6)
    '
    'AaToolStripMenuItem
    '
    Me.AaToolStripMenuItem.Name = "AaToolStripMenuItem"
    Me.AaToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
    Me.AaToolStripMenuItem.Text = "Aa"
    '
    'ExitToolStripMenuItem
    '
    Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
    Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
    Me.ExitToolStripMenuItem.Text = "E&xit"
    '
    'EditMenu
    '
    Me.EditMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UndoToolStripMenuItem, Me.RedoToolStripMenuItem, Me.ToolStripSeparator7, Me.CutToolStripMenuItem, Me.CopyToolStripMenuItem1, Me.PasteToolStripMenuItem, Me.ToolStripSeparator8, Me.ProgramPreferencesToolStripMenuItem, Me.ToolStripSeparator13, Me.CopyToolStripMenuItem, Me.FindToolStripMenuItem, Me.NextSearchResultToolStripMenuItem, Me.PreviousSearchResultToolStripMenuItem})
    Me.EditMenu.Name = "EditMenu"
    Me.EditMenu.Size = New System.Drawing.Size(39, 20)
    Me.EditMenu.Text = "&Edit"
    '
    'UndoToolStripMenuItem
    '
    Me.UndoToolStripMenuItem.Name = "UndoToolStripMenuItem"
    Me.UndoToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
    Me.UndoToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
    Me.UndoToolStripMenuItem.Text = "&Undo"
    '
    'RedoToolStripMenuItem
    '
    Me.RedoToolStripMenuItem.Name = "RedoToolStripMenuItem"
    Me.RedoToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Y), System.Windows.Forms.Keys)
    Me.RedoToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
    Me.RedoToolStripMenuItem.Text = "&Redo"
    '
    'ToolStripSeparator7
    '
    Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
    Me.ToolStripSeparator7.Size = New System.Drawing.Size(284, 6)
    '
    'CutToolStripMenuItem
    '
    Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
    Me.CutToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
    Me.CutToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
    Me.CutToolStripMenuItem.Text = "Cu&t"
    '
    'CopyToolStripMenuItem1
    '
    Me.CopyToolStripMenuItem1.Name = "CopyToolStripMenuItem1"
    Me.CopyToolStripMenuItem1.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
    Me.CopyToolStripMenuItem1.Size = New System.Drawing.Size(287, 22)
    Me.CopyToolStripMenuItem1.Text = "&Copy"
    '
    'PasteToolStripMenuItem
    '
    Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
    Me.PasteToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
    Me.PasteToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
    Me.PasteToolStripMenuItem.Text = "&Paste"
    '
    'ToolStripSeparator8
    '
    Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
    Me.ToolStripSeparator8.Size = New System.Drawing.Size(284, 6)
    '
    'ProgramPreferencesToolStripMenuItem
    '
    Me.ProgramPreferencesToolStripMenuItem.Name = "ProgramPreferencesToolStripMenuItem"
    Me.ProgramPreferencesToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
    Me.ProgramPreferencesToolStripMenuItem.Text = "Program &Preferences..."
    '
    'ToolStripSeparator13
    '
    Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
    Me.ToolStripSeparator13.Size = New System.Drawing.Size(284, 6)
    '
    'CopyToolStripMenuItem
    '
    Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
    Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
    Me.CopyToolStripMenuItem.Text = "Copy &Image"
    Me.CopyToolStripMenuItem.ToolTipText = "Apply the text filters to all texts"
    '
    'FindToolStripMenuItem
    '
    Me.FindToolStripMenuItem.Name = "FindToolStripMenuItem"
    Me.FindToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
    Me.FindToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
    Me.FindToolStripMenuItem.Text = "&Find..."
    '
    'NextSearchResultToolStripMenuItem
    '
    Me.NextSearchResultToolStripMenuItem.Name = "NextSearchResultToolStripMenuItem"
    Me.NextSearchResultToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.I), System.Windows.Forms.Keys)
    Me.NextSearchResultToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
    Me.NextSearchResultToolStripMenuItem.Text = "Next Search Result"
    '
    'PreviousSearchResultToolStripMenuItem
    '
    Me.PreviousSearchResultToolStripMenuItem.Name = "PreviousSearchResultToolStripMenuItem"
    Me.PreviousSearchResultToolStripMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) Or System.Windows.Forms.Keys.I), System.Windows.Forms.Keys)
    Me.PreviousSearchResultToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
    Me.PreviousSearchResultToolStripMenuItem.Text = "Previous Search Result"
    '
    'ViewMenu
    '
    Me.ViewMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FullScreenToolStripMenuItem, Me.DesignerModeToolStripMenuItem, Me.ViewInstrumentedCodeToolStripMenuItem, Me.ViewCodeWithDebugSupportToolStripMenuItem})
    Me.ViewMenu.Name = "ViewMenu"
    Me.ViewMenu.Size = New System.Drawing.Size(44, 20)
    Me.ViewMenu.Text = "&View"
    '
    'FullScreenToolStripMenuItem
    '
    Me.FullScreenToolStripMenuItem.Name = "FullScreenToolStripMenuItem"
    Me.FullScreenToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
    Me.FullScreenToolStripMenuItem.Text = "&Full Screen"
    Me.FullScreenToolStripMenuItem.ToolTipText = "Show the current view on the full screen"
    '
    'DesignerModeToolStripMenuItem
    '
    Me.DesignerModeToolStripMenuItem.Name = "DesignerModeToolStripMenuItem"
    Me.DesignerModeToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
    Me.DesignerModeToolStripMenuItem.Text = "&Designer Mode"
    '
    'ViewInstrumentedCodeToolStripMenuItem
    '
    Me.ViewInstrumentedCodeToolStripMenuItem.Name = "ViewInstrumentedCodeToolStripMenuItem"
    Me.ViewInstrumentedCodeToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
    Me.ViewInstrumentedCodeToolStripMenuItem.Text = "View &Instrumented Code"
    '
    'ViewCodeWithDebugSupportToolStripMenuItem
    '
    Me.ViewCodeWithDebugSupportToolStripMenuItem.Name = "ViewCodeWithDebugSupportToolStripMenuItem"
    Me.ViewCodeWithDebugSupportToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
    Me.ViewCodeWithDebugSupportToolStripMenuItem.Text = "View Code with &Debug Support"
    '
    'PlugInMenu
    '
    Me.PlugInMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddToolStripMenuItem, Me.ManageToolStripMenuItem, Me.ToolStripSeparator4})
    Me.PlugInMenu.Name = "PlugInMenu"
    Me.PlugInMenu.Size = New System.Drawing.Size(58, 20)
    Me.PlugInMenu.Text = "&PlugIn"
    '
    'AddToolStripMenuItem
    '
    Me.AddToolStripMenuItem.Name = "AddToolStripMenuItem"
    Me.AddToolStripMenuItem.Size = New System.Drawing.Size(126, 22)
    Me.AddToolStripMenuItem.Text = "&Add..."
    '
    'ManageToolStripMenuItem
    '
    Me.ManageToolStripMenuItem.Name = "ManageToolStripMenuItem"
    Me.ManageToolStripMenuItem.Size = New System.Drawing.Size(126, 22)
    Me.ManageToolStripMenuItem.Text = "&Manage..."
    '
    'ToolStripSeparator4
    '
    Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
    Me.ToolStripSeparator4.Size = New System.Drawing.Size(123, 6)
    '
    'RunToolStripMenuItem
    '
    Me.RunToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.IdentifyT, Me.CompileToolStripMenuItem, Me.CompileWithViewPortSupportToolStripMenuItem, Me.ToolStripSeparator11, Me.LoadRam, Me.LoadEEPROM, Me.runRam, Me.runEEPROM, Me.ToolStripSeparator14, Me.ConnectToolStripMenuItem, Me.DisconnectM, Me.SetCOMPortToolStripMenuItem, Me.UploadDataToolStripMenuItem, Me.DownloadDataToolStripMenuItem})
    Me.RunToolStripMenuItem.Name = "RunToolStripMenuItem"
    Me.RunToolStripMenuItem.Size = New System.Drawing.Size(40, 20)
    Me.RunToolStripMenuItem.Text = "&Run"
    '
    'IdentifyT
    '
    Me.IdentifyT.Name = "IdentifyT"
    Me.IdentifyT.ShortcutKeys = System.Windows.Forms.Keys.F7
    Me.IdentifyT.Size = New System.Drawing.Size(288, 22)
    Me.IdentifyT.Text = "&Identify Hardware"
    Me.IdentifyT.ToolTipText = "Find the connected chip and port"
    '
    'CompileToolStripMenuItem
    '
    Me.CompileToolStripMenuItem.Name = "CompileToolStripMenuItem"
    Me.CompileToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F8
    Me.CompileToolStripMenuItem.Size = New System.Drawing.Size(288, 22)
    Me.CompileToolStripMenuItem.Text = "&Compile"
    '
    'CompileWithViewPortSupportToolStripMenuItem
    '
    Me.CompileWithViewPortSupportToolStripMenuItem.Name = "CompileWithViewPortSupportToolStripMenuItem"
    Me.CompileWithViewPortSupportToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.F8), System.Windows.Forms.Keys)
    Me.CompileWithViewPortSupportToolStripMenuItem.Size = New System.Drawing.Size(288, 22)
    Me.CompileWithViewPortSupportToolStripMenuItem.Text = "Compile with &ViewPort Support"
    '
    'ToolStripSeparator11
    '
    Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
    Me.ToolStripSeparator11.Size = New System.Drawing.Size(285, 6)
    '
    'LoadRam
    '
    Me.LoadRam.Name = "LoadRam"
    Me.LoadRam.ShortcutKeys = System.Windows.Forms.Keys.F4
    Me.LoadRam.Size = New System.Drawing.Size(288, 22)
    Me.LoadRam.Text = "Load &RAM"
    '
    'LoadEEPROM
    '
    Me.LoadEEPROM.Name = "LoadEEPROM"
    Me.LoadEEPROM.ShortcutKeys = System.Windows.Forms.Keys.F3
    Me.LoadEEPROM.Size = New System.Drawing.Size(288, 22)
    Me.LoadEEPROM.Text = "Load &EEPROM"
    '
    'runRam
    '
    Me.runRam.Name = "runRam"
    Me.runRam.ShortcutKeys = CType((System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.F4), System.Windows.Forms.Keys)
    Me.runRam.Size = New System.Drawing.Size(288, 22)
    Me.runRam.Text = "Run R&AM"
    '
    'runEEPROM
    '
    Me.runEEPROM.Name = "runEEPROM"
    Me.runEEPROM.ShortcutKeys = CType((System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.F3), System.Windows.Forms.Keys)
    Me.runEEPROM.Size = New System.Drawing.Size(288, 22)
    Me.runEEPROM.Text = "Run EE&PROM"
    '
    'ToolStripSeparator14
    '
    Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
    Me.ToolStripSeparator14.Size = New System.Drawing.Size(285, 6)
    '
    'ConnectToolStripMenuItem
    '
    Me.ConnectToolStripMenuItem.Name = "ConnectToolStripMenuItem"
    Me.ConnectToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F9
    Me.ConnectToolStripMenuItem.Size = New System.Drawing.Size(288, 22)
    Me.ConnectToolStripMenuItem.Text = "C&onnect"
    '
    'DisconnectM
    '
    Me.DisconnectM.Name = "DisconnectM"
    Me.DisconnectM.ShortcutKeys = System.Windows.Forms.Keys.F6
    Me.DisconnectM.Size = New System.Drawing.Size(288, 22)
    Me.DisconnectM.Text = "&Disconnect"
    '
    'SetCOMPortToolStripMenuItem
    '
    Me.SetCOMPortToolStripMenuItem.Name = "SetCOMPortToolStripMenuItem"
    Me.SetCOMPortToolStripMenuItem.Size = New System.Drawing.Size(288, 22)
    Me.SetCOMPortToolStripMenuItem.Text = "Set &COM Port..."
    '
    'UploadDataToolStripMenuItem
    '
    Me.UploadDataToolStripMenuItem.Name = "UploadDataToolStripMenuItem"
    Me.UploadDataToolStripMenuItem.Size = New System.Drawing.Size(288, 22)
    Me.UploadDataToolStripMenuItem.Text = "&Upload Data..."
    Me.UploadDataToolStripMenuItem.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
    Me.UploadDataToolStripMenuItem.ToolTipText = "Upload a file to the device"
    '
    'DownloadDataToolStripMenuItem
    '
    Me.DownloadDataToolStripMenuItem.Name = "DownloadDataToolStripMenuItem"
    Me.DownloadDataToolStripMenuItem.Size = New System.Drawing.Size(288, 22)
    Me.DownloadDataToolStripMenuItem.Text = "Do&wnload Data..."
    '
    'DebugMnu
    '
    Me.DebugMnu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StartDebugM, Me.ToolStripSeparator2, Me.PauseM, Me.ToolStripSeparator3, Me.StopM, Me.ToolStripSeparator10, Me.StepIntoM, Me.StepOverM, Me.StepOutM})
    Me.DebugMnu.Name = "DebugMnu"
    Me.DebugMnu.Size = New System.Drawing.Size(54, 20)
    Me.DebugMnu.Text = "&Debug"
    '
    'StartDebugM
    '
    ' The Debug menu's pictures are missing from the commit; blank placeholders stand in.
    Me.StartDebugM.Image = New System.Drawing.Bitmap(16, 16)
    Me.StartDebugM.Name = "StartDebugM"
    Me.StartDebugM.ShortcutKeys = System.Windows.Forms.Keys.F5
    Me.StartDebugM.Size = New System.Drawing.Size(179, 22)
    Me.StartDebugM.Text = "&Start Debugging"
    '
    'ToolStripSeparator2
    '
    Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
    Me.ToolStripSeparator2.Size = New System.Drawing.Size(176, 6)
    '
    'PauseM
    '
    Me.PauseM.Image = New System.Drawing.Bitmap(16, 16)
    Me.PauseM.Name = "PauseM"
    Me.PauseM.ShortcutKeys = CType((System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.F5), System.Windows.Forms.Keys)
    Me.PauseM.Size = New System.Drawing.Size(179, 22)
    Me.PauseM.Text = "&Pause"
    '
    'ToolStripSeparator3
    '
    Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
    Me.ToolStripSeparator3.Size = New System.Drawing.Size(176, 6)
    '
    'StopM
    '
    Me.StopM.Image = New System.Drawing.Bitmap(16, 16)
    Me.StopM.Name = "StopM"
    Me.StopM.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.F5), System.Windows.Forms.Keys)
    Me.StopM.Size = New System.Drawing.Size(179, 22)
    Me.StopM.Text = "S&top"
    '
    'ToolStripSeparator10
    '
    Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
    Me.ToolStripSeparator10.Size = New System.Drawing.Size(176, 6)
    '
    'StepIntoM
    '
    Me.StepIntoM.Image = New System.Drawing.Bitmap(16, 16)
    Me.StepIntoM.Name = "StepIntoM"
    Me.StepIntoM.ShortcutKeys = System.Windows.Forms.Keys.F10
    Me.StepIntoM.Size = New System.Drawing.Size(179, 22)
    Me.StepIntoM.Text = "Step &Into"
    '
    'StepOverM
    '
    Me.StepOverM.Image = New System.Drawing.Bitmap(16, 16)
    Me.StepOverM.Name = "StepOverM"
    Me.StepOverM.ShortcutKeys = System.Windows.Forms.Keys.F11
    Me.StepOverM.Size = New System.Drawing.Size(179, 22)
    Me.StepOverM.Text = "Step &Over"
    '
    'StepOutM
    '
    Me.StepOutM.Image = New System.Drawing.Bitmap(16, 16)
    Me.StepOutM.Name = "StepOutM"
    Me.StepOutM.ShortcutKeys = System.Windows.Forms.Keys.F12
    Me.StepOutM.Size = New System.Drawing.Size(179, 22)
    Me.StepOutM.Text = "Step O&ut"
    '
    'HelpMenu
    '
    Me.HelpMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpToolStripMenuItem1, Me.CheckForUpdatesToolStripMenuItem, Me.RegisterProductToolStripMenuItem, Me.ResourcesToolStripMenuItem, Me.ToolStripSeparator1, Me.AboutToolStripMenuItem})
    Me.HelpMenu.Name = "HelpMenu"
    Me.HelpMenu.Size = New System.Drawing.Size(44, 20)
    Me.HelpMenu.Text = "&Help"
    '
    'HelpToolStripMenuItem1
    '
    Me.HelpToolStripMenuItem1.Name = "HelpToolStripMenuItem1"
    Me.HelpToolStripMenuItem1.ShortcutKeys = System.Windows.Forms.Keys.F1
    Me.HelpToolStripMenuItem1.Size = New System.Drawing.Size(171, 22)
    Me.HelpToolStripMenuItem1.Text = "&Help"
    Me.HelpToolStripMenuItem1.ToolTipText = "Show the help"
    '
    'CheckForUpdatesToolStripMenuItem
    '
    Me.CheckForUpdatesToolStripMenuItem.Name = "CheckForUpdatesToolStripMenuItem"
    Me.CheckForUpdatesToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
    Me.CheckForUpdatesToolStripMenuItem.Text = "Check for &Updates"
    '
    'RegisterProductToolStripMenuItem
    '
    Me.RegisterProductToolStripMenuItem.Name = "RegisterProductToolStripMenuItem"
    Me.RegisterProductToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
    Me.RegisterProductToolStripMenuItem.Text = "&Register Product..."
    Me.RegisterProductToolStripMenuItem.ToolTipText = "Register this copy"
    '
    'ResourcesToolStripMenuItem
    '
    Me.ResourcesToolStripMenuItem.Name = "ResourcesToolStripMenuItem"
    Me.ResourcesToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
    Me.ResourcesToolStripMenuItem.Text = "R&esources"
    '
    'ToolStripSeparator1
    '
    Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
    Me.ToolStripSeparator1.Size = New System.Drawing.Size(168, 6)
    '
    'AboutToolStripMenuItem
    '
    Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
    Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
    Me.AboutToolStripMenuItem.Text = "&About..."
    Me.AboutToolStripMenuItem.ToolTipText = "Show information about the program"
    '
    'm1
    '
    Me.AllowDrop = True
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(808, 672)
    Me.Controls.Add(Me.ToolStripContainer1)
    Me.MainMenuStrip = Me.MenuStrip1
    Me.Margin = New System.Windows.Forms.Padding(4)
    Me.MinimumSize = New System.Drawing.Size(400, 300)
    Me.Name = "m1"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "RoboPlantino"
    Me.TableLayoutPanel2.ResumeLayout(False)
    Me.TableLayoutPanel2.PerformLayout()
    Me.TableLayoutPanel3.ResumeLayout(False)
    Me.TableLayoutPanel3.PerformLayout()
    Me.TableLayoutPanel6.ResumeLayout(False)
    Me.TableLayoutPanel6.PerformLayout()
    Me.TableLayoutPanel7.ResumeLayout(False)
    Me.TableLayoutPanel7.PerformLayout()
    Me.TableLayoutPanel1.ResumeLayout(False)
    Me.TableLayoutPanel1.PerformLayout()
    Me.TableLayoutPanel4.ResumeLayout(False)
    Me.TableLayoutPanel4.PerformLayout()
    Me.TableLayoutPanel10.ResumeLayout(False)
    Me.TableLayoutPanel10.PerformLayout()
    Me.SplitContainer2.Panel2.ResumeLayout(False)
    Me.SplitContainer2.Panel2.PerformLayout()
    Me.SplitContainer2.ResumeLayout(False)
    Me.Panel3.ResumeLayout(False)
    Me.Panel3.PerformLayout()
    Me.TableLayoutPanel5.ResumeLayout(False)
    Me.TableLayoutPanel5.PerformLayout()
    Me.TableLayoutPanel8.ResumeLayout(False)
    Me.TableLayoutPanel8.PerformLayout()
    Me.TableLayoutPanel9.ResumeLayout(False)
    Me.TableLayoutPanel9.PerformLayout()
    Me.strip.ResumeLayout(False)
    Me.strip.PerformLayout()
    Me.ToolStripContainer1.BottomToolStripPanel.ResumeLayout(False)
    Me.ToolStripContainer1.BottomToolStripPanel.PerformLayout()
    Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
    Me.ToolStripContainer1.TopToolStripPanel.ResumeLayout(False)
    Me.ToolStripContainer1.TopToolStripPanel.PerformLayout()
    Me.ToolStripContainer1.ResumeLayout(False)
    Me.ToolStripContainer1.PerformLayout()
    Me.SplitContainer1.Panel2.ResumeLayout(False)
    Me.SplitContainer1.ResumeLayout(False)
    Me.MenuStrip1.ResumeLayout(False)
    Me.MenuStrip1.PerformLayout()
    Me.ResumeLayout(False)
    ' The form's handlers in m1.3.vb carry no Handles clause; they are hooked here. The tab
    ' switch (selected) is hooked by runonce once startup is over.
    AddHandler Me.Load, AddressOf m1_Load
    AddHandler Me.FormClosing, AddressOf m1_FormClosing
    AddHandler Me.Activated, AddressOf m1_Activated
    AddHandler Me.Deactivate, AddressOf m1_Deactivate
    AddHandler Me.DragEnter, AddressOf m1_DragEnter
    AddHandler Me.DragDrop, AddressOf m1_DragDrop
    AddHandler Me.ResizeEnd, AddressOf setmanresiz
    AddHandler Me.UpdateFrame.Tick, AddressOf RefreshT_Tick
    AddHandler Me.RecentFiles.DropDownOpening, AddressOf recordrecent
    AddHandler Me.ExitToolStripMenuItem.Click, AddressOf closeclicked
    AddHandler Me.CstatusL.Click, AddressOf connectioninfoclicked
    AddHandler Me.AaToolStripMenuItem.Click, AddressOf noop

    End Sub
End Class
