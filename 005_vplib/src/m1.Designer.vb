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
    Me.tlpCurrentSelection = New System.Windows.Forms.TableLayoutPanel()
    Me.lblEQ = New System.Windows.Forms.Label()
    Me.lblEQcount = New System.Windows.Forms.Label()
    Me.lblEQtotal = New System.Windows.Forms.Label()
    Me.tlpIQselection = New System.Windows.Forms.TableLayoutPanel()
    Me.lblIQselectionSource = New System.Windows.Forms.Label()
    Me.lblIQSelectionCount = New System.Windows.Forms.Label()
    Me.lblIQSelectionTotal = New System.Windows.Forms.Label()
    Me.tlpEQcurrent = New System.Windows.Forms.TableLayoutPanel()
    Me.Label16 = New System.Windows.Forms.Label()
    Me.Label17 = New System.Windows.Forms.Label()
    Me.Label18 = New System.Windows.Forms.Label()
    Me.tlpEXImp = New System.Windows.Forms.TableLayoutPanel()
    Me.Label4 = New System.Windows.Forms.Label()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
    Me.Label5 = New System.Windows.Forms.Label()
    Me.Label8 = New System.Windows.Forms.Label()
    Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
    Me.Label11 = New System.Windows.Forms.Label()
    Me.Label12 = New System.Windows.Forms.Label()
    Me.Label13 = New System.Windows.Forms.Label()
    Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
    Me.Label14 = New System.Windows.Forms.Label()
    Me.Label15 = New System.Windows.Forms.Label()
    Me.Label21 = New System.Windows.Forms.Label()
    Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
    Me.TextBox1 = New System.Windows.Forms.TextBox()
    Me.Panel1 = New System.Windows.Forms.Panel()
    Me.tlpMsgFilter = New System.Windows.Forms.TableLayoutPanel()
    Me.Label10 = New System.Windows.Forms.Label()
    Me.Label9 = New System.Windows.Forms.Label()
    Me.Label7 = New System.Windows.Forms.Label()
    Me.Button2 = New System.Windows.Forms.Button()
    Me.Label19 = New System.Windows.Forms.Label()
    Me.lbFilter = New System.Windows.Forms.ListBox()
    Me.btnFilterTxtRefresh = New System.Windows.Forms.Button()
    Me.btnFilterTxtUnref = New System.Windows.Forms.Button()
    Me.Label20 = New System.Windows.Forms.Label()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.Label6 = New System.Windows.Forms.Label()
    Me.tlpRecordNavigation = New System.Windows.Forms.TableLayoutPanel()
    Me.Label37 = New System.Windows.Forms.Label()
    Me.Label35 = New System.Windows.Forms.Label()
    Me.Label34 = New System.Windows.Forms.Label()
    Me.tlpInterviewWindow = New System.Windows.Forms.TableLayoutPanel()
    Me.Label33 = New System.Windows.Forms.Label()
    Me.Label32 = New System.Windows.Forms.Label()
    Me.Label31 = New System.Windows.Forms.Label()
    Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
    Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
    Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
    Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
    Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
    Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
    Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
    Me.ToolStripPanel1 = New System.Windows.Forms.ToolStripPanel()
    Me.ToolStripPanel2 = New System.Windows.Forms.ToolStripPanel()
    Me.ToolStripPanel3 = New System.Windows.Forms.ToolStripPanel()
    Me.ToolStripPanel4 = New System.Windows.Forms.ToolStripPanel()
    Me.ToolStripContentPanel1 = New System.Windows.Forms.ToolStripContentPanel()
    Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
    Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
    Me.ToolStripStatusLabel4 = New System.Windows.Forms.ToolStripStatusLabel()
    Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer()
    Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
    Me.TabControl1 = New System.Windows.Forms.TabControl()
    Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
    Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.NewToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
    Me.OpenToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
    Me.OpenInstanceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.SaveDefaultMnuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.SaveAsMnuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
    Me.RevertToLastMnuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
    Me.OpenTemplateDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.SaveTemplateDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
    Me.CloseAllMnuItem5 = New System.Windows.Forms.ToolStripMenuItem()
    Me.SearchSessionCriteriaMnuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
    Me.RecentlyOpenedInstancesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.RecentFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator20 = New System.Windows.Forms.ToolStripSeparator()
    Me.CurrentInstanceOptionsMnuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ExitMnuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.UndoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.NewTextToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
    Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.EditSnipToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
    Me.AutoCodeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
    Me.ApplyTextFiltersToAllMnuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.FindToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.FindNextToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.FindPreviousToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.InstancesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.DuplicateInstanceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.CreateFilterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.CurrentQuestionOptionsMnuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.CurrentRecordOptionsMnuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.OptionsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
    Me.UserProfileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.UserParametersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator27 = New System.Windows.Forms.ToolStripSeparator()
    Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.CheckSpellingMnuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.NewRecordToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.CloneRecordToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator19 = New System.Windows.Forms.ToolStripSeparator()
    Me.NextToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
    Me.PrevousToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
    Me.LastToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
    Me.FirstToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator26 = New System.Windows.Forms.ToolStripSeparator()
    Me.BeginTextDataToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
    Me.EndOfTextDataMnuItem1 = New System.Windows.Forms.ToolStripMenuItem()
    Me.DeleteRecordBookmarksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.DeleteRecordToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
    Me.OpenInNotepadMnuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.PreviewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.PreviewTextMnuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator36 = New System.Windows.Forms.ToolStripSeparator()
    Me.PreviewTextNearCursorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator37 = New System.Windows.Forms.ToolStripSeparator()
    Me.PreviewTextToShowOpposingSid = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator39 = New System.Windows.Forms.ToolStripSeparator()
    Me.TransferCodesToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
    Me.AlphabetizerTaggerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.DeepCopyToFormsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.HelpToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
    Me.HelpTopicsMnuItem1 = New System.Windows.Forms.ToolStripMenuItem()
    Me.WhatsThisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ContentsMnuItem2 = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolTipsMnuItem = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripSeparator23 = New System.Windows.Forms.ToolStripSeparator()
    Me.AboutToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
    Me.tlpCurrentSelection.SuspendLayout()
    Me.tlpIQselection.SuspendLayout()
    Me.tlpEQcurrent.SuspendLayout()
    Me.tlpEXImp.SuspendLayout()
    Me.TableLayoutPanel1.SuspendLayout()
    Me.TableLayoutPanel2.SuspendLayout()
    Me.TableLayoutPanel3.SuspendLayout()
    Me.SplitContainer1.Panel2.SuspendLayout()
    Me.SplitContainer1.SuspendLayout()
    Me.Panel1.SuspendLayout()
    Me.tlpMsgFilter.SuspendLayout()
    Me.tlpRecordNavigation.SuspendLayout()
    Me.tlpInterviewWindow.SuspendLayout()
    Me.StatusStrip1.SuspendLayout()
    Me.ToolStripContainer1.BottomToolStripPanel.SuspendLayout()
    Me.ToolStripContainer1.ContentPanel.SuspendLayout()
    Me.ToolStripContainer1.TopToolStripPanel.SuspendLayout()
    Me.ToolStripContainer1.SuspendLayout()
    Me.SplitContainer2.Panel2.SuspendLayout()
    Me.SplitContainer2.SuspendLayout()
    Me.MenuStrip1.SuspendLayout()
    Me.SuspendLayout()
    '
    'OpenFileDialog1
    '
    Me.OpenFileDialog1.FileName = "OpenFileDialog1"
    '
    'tlpCurrentSelection
    '
    Me.tlpCurrentSelection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.tlpCurrentSelection.ColumnCount = 4
    Me.tlpCurrentSelection.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.tlpCurrentSelection.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
    Me.tlpCurrentSelection.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
    Me.tlpCurrentSelection.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
    Me.tlpCurrentSelection.Controls.Add(Me.lblEQ, 0, 1)
    Me.tlpCurrentSelection.Controls.Add(Me.lblEQcount, 3, 0)
    Me.tlpCurrentSelection.Location = New System.Drawing.Point(0, 0)
    Me.tlpCurrentSelection.Name = "tlpCurrentSelection"
    Me.tlpCurrentSelection.RowCount = 2
    Me.tlpCurrentSelection.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.tlpCurrentSelection.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.tlpCurrentSelection.Size = New System.Drawing.Size(200, 100)
    Me.tlpCurrentSelection.TabIndex = 0
    '
    'lblEQ
    '
    Me.lblEQ.AutoSize = True
    Me.lblEQ.Location = New System.Drawing.Point(3, 20)
    Me.lblEQ.Name = "lblEQ"
    Me.lblEQ.Size = New System.Drawing.Size(14, 13)
    Me.lblEQ.TabIndex = 8
    Me.lblEQ.Text = "Q:"
    '
    'lblEQcount
    '
    Me.lblEQcount.AutoSize = True
    Me.lblEQcount.Location = New System.Drawing.Point(183, 0)
    Me.lblEQcount.Name = "lblEQcount"
    Me.lblEQcount.Size = New System.Drawing.Size(14, 20)
    Me.lblEQcount.TabIndex = 7
    Me.lblEQcount.Text = "of"
    '
    'lblEQtotal
    '
    Me.lblEQtotal.AutoSize = True
    Me.lblEQtotal.Location = New System.Drawing.Point(101, 0)
    Me.lblEQtotal.Name = "lblEQtotal"
    Me.lblEQtotal.Size = New System.Drawing.Size(21, 21)
    Me.lblEQtotal.TabIndex = 6
    Me.lblEQtotal.Text = "00"
    '
    'tlpIQselection
    '
    Me.tlpIQselection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.tlpIQselection.ColumnCount = 4
    Me.tlpIQselection.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.tlpIQselection.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
    Me.tlpIQselection.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
    Me.tlpIQselection.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
    Me.tlpIQselection.Controls.Add(Me.lblIQselectionSource, 0, 1)
    Me.tlpIQselection.Controls.Add(Me.lblIQSelectionCount, 3, 0)
    Me.tlpIQselection.Location = New System.Drawing.Point(0, 0)
    Me.tlpIQselection.Name = "tlpIQselection"
    Me.tlpIQselection.RowCount = 2
    Me.tlpIQselection.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.tlpIQselection.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.tlpIQselection.Size = New System.Drawing.Size(200, 100)
    Me.tlpIQselection.TabIndex = 0
    '
    'lblIQselectionSource
    '
    Me.lblIQselectionSource.AutoSize = True
    Me.lblIQselectionSource.Location = New System.Drawing.Point(3, 20)
    Me.lblIQselectionSource.Name = "lblIQselectionSource"
    Me.lblIQselectionSource.Size = New System.Drawing.Size(14, 13)
    Me.lblIQselectionSource.TabIndex = 8
    Me.lblIQselectionSource.Text = "Q:"
    '
    'lblIQSelectionCount
    '
    Me.lblIQSelectionCount.AutoSize = True
    Me.lblIQSelectionCount.Location = New System.Drawing.Point(183, 0)
    Me.lblIQSelectionCount.Name = "lblIQSelectionCount"
    Me.lblIQSelectionCount.Size = New System.Drawing.Size(14, 20)
    Me.lblIQSelectionCount.TabIndex = 7
    Me.lblIQSelectionCount.Text = "of"
    '
    'lblIQSelectionTotal
    '
    Me.lblIQSelectionTotal.AutoSize = True
    Me.lblIQSelectionTotal.Location = New System.Drawing.Point(101, 0)
    Me.lblIQSelectionTotal.Name = "lblIQSelectionTotal"
    Me.lblIQSelectionTotal.Size = New System.Drawing.Size(21, 21)
    Me.lblIQSelectionTotal.TabIndex = 6
    Me.lblIQSelectionTotal.Text = "00"
    '
    'tlpEQcurrent
    '
    Me.tlpEQcurrent.ColumnCount = 4
    Me.tlpEQcurrent.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.tlpEQcurrent.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
    Me.tlpEQcurrent.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
    Me.tlpEQcurrent.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
    Me.tlpEQcurrent.Controls.Add(Me.Label16, 0, 1)
    Me.tlpEQcurrent.Controls.Add(Me.Label17, 3, 0)
    Me.tlpEQcurrent.Location = New System.Drawing.Point(0, 0)
    Me.tlpEQcurrent.Name = "tlpEQcurrent"
    Me.tlpEQcurrent.RowCount = 2
    Me.tlpEQcurrent.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.tlpEQcurrent.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.tlpEQcurrent.Size = New System.Drawing.Size(200, 100)
    Me.tlpEQcurrent.TabIndex = 0
    '
    'Label16
    '
    Me.Label16.AutoSize = True
    Me.Label16.Location = New System.Drawing.Point(3, 20)
    Me.Label16.Name = "Label16"
    Me.Label16.Size = New System.Drawing.Size(14, 13)
    Me.Label16.TabIndex = 8
    Me.Label16.Text = "Q:"
    '
    'Label17
    '
    Me.Label17.AutoSize = True
    Me.Label17.Location = New System.Drawing.Point(183, 0)
    Me.Label17.Name = "Label17"
    Me.Label17.Size = New System.Drawing.Size(14, 20)
    Me.Label17.TabIndex = 7
    Me.Label17.Text = "of"
    '
    'Label18
    '
    Me.Label18.AutoSize = True
    Me.Label18.Location = New System.Drawing.Point(101, 0)
    Me.Label18.Name = "Label18"
    Me.Label18.Size = New System.Drawing.Size(21, 26)
    Me.Label18.TabIndex = 6
    Me.Label18.Text = "00"
    '
    'tlpEXImp
    '
    Me.tlpEXImp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.tlpEXImp.ColumnCount = 4
    Me.tlpEXImp.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.tlpEXImp.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.tlpEXImp.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.tlpEXImp.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.tlpEXImp.Controls.Add(Me.Label4, 0, 1)
    Me.tlpEXImp.Controls.Add(Me.Label3, 3, 0)
    Me.tlpEXImp.Location = New System.Drawing.Point(0, 0)
    Me.tlpEXImp.Name = "tlpEXImp"
    Me.tlpEXImp.RowCount = 2
    Me.tlpEXImp.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.tlpEXImp.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.tlpEXImp.Size = New System.Drawing.Size(200, 100)
    Me.tlpEXImp.TabIndex = 0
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
    'Label3
    '
    Me.Label3.AutoSize = True
    Me.Label3.Location = New System.Drawing.Point(23, 0)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(44, 13)
    Me.Label3.TabIndex = 7
    Me.Label3.Text = "of"
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(113, 0)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(34, 13)
    Me.Label1.TabIndex = 6
    Me.Label1.Text = "00"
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
    Me.TableLayoutPanel1.Controls.Add(Me.Label5, 3, 0)
    Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
    Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
    Me.TableLayoutPanel1.RowCount = 2
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.TableLayoutPanel1.Size = New System.Drawing.Size(200, 100)
    Me.TableLayoutPanel1.TabIndex = 0
    '
    'Label5
    '
    Me.Label5.AutoSize = True
    Me.Label5.Location = New System.Drawing.Point(3, 0)
    Me.Label5.Name = "Label5"
    Me.Label5.Size = New System.Drawing.Size(44, 13)
    Me.Label5.TabIndex = 7
    Me.Label5.Text = "of"
    '
    'Label8
    '
    Me.Label8.AutoSize = True
    Me.Label8.Location = New System.Drawing.Point(113, 0)
    Me.Label8.Name = "Label8"
    Me.Label8.Size = New System.Drawing.Size(34, 13)
    Me.Label8.TabIndex = 6
    Me.Label8.Text = "00"
    '
    'TableLayoutPanel2
    '
    Me.TableLayoutPanel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TableLayoutPanel2.ColumnCount = 4
    Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel2.Controls.Add(Me.Label11, 0, 1)
    Me.TableLayoutPanel2.Controls.Add(Me.Label12, 3, 0)
    Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
    Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
    Me.TableLayoutPanel2.RowCount = 2
    Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.TableLayoutPanel2.Size = New System.Drawing.Size(200, 100)
    Me.TableLayoutPanel2.TabIndex = 0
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
    Me.Label12.Location = New System.Drawing.Point(23, 0)
    Me.Label12.Name = "Label12"
    Me.Label12.Size = New System.Drawing.Size(44, 13)
    Me.Label12.TabIndex = 7
    Me.Label12.Text = "of"
    '
    'Label13
    '
    Me.Label13.AutoSize = True
    Me.Label13.Location = New System.Drawing.Point(113, 0)
    Me.Label13.Name = "Label13"
    Me.Label13.Size = New System.Drawing.Size(34, 13)
    Me.Label13.TabIndex = 6
    Me.Label13.Text = "00"
    '
    'TableLayoutPanel3
    '
    Me.TableLayoutPanel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TableLayoutPanel3.ColumnCount = 4
    Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel3.Controls.Add(Me.Label14, 0, 1)
    Me.TableLayoutPanel3.Controls.Add(Me.Label15, 2, 0)
    Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 0)
    Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
    Me.TableLayoutPanel3.RowCount = 2
    Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.TableLayoutPanel3.Size = New System.Drawing.Size(200, 100)
    Me.TableLayoutPanel3.TabIndex = 0
    '
    'Label14
    '
    Me.Label14.AutoSize = True
    Me.Label14.Location = New System.Drawing.Point(3, 20)
    Me.Label14.Name = "Label14"
    Me.Label14.Size = New System.Drawing.Size(14, 13)
    Me.Label14.TabIndex = 8
    Me.Label14.Text = "Q:"
    '
    'Label15
    '
    Me.Label15.AutoSize = True
    Me.Label15.Location = New System.Drawing.Point(23, 0)
    Me.Label15.Name = "Label15"
    Me.Label15.Size = New System.Drawing.Size(34, 13)
    Me.Label15.TabIndex = 6
    Me.Label15.Text = "00"
    '
    'Label21
    '
    Me.Label21.AutoSize = True
    Me.Label21.Location = New System.Drawing.Point(73, 0)
    Me.Label21.Name = "Label21"
    Me.Label21.Size = New System.Drawing.Size(34, 13)
    Me.Label21.TabIndex = 4
    Me.Label21.Text = "0000"
    '
    'SplitContainer1
    '
    Me.SplitContainer1.BackColor = System.Drawing.SystemColors.Control
    Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.SplitContainer1.Cursor = System.Windows.Forms.Cursors.Arrow
    Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
    Me.SplitContainer1.Name = "SplitContainer1"
    '
    'SplitContainer1.Panel2
    '
    Me.SplitContainer1.Panel2.Controls.Add(Me.TextBox1)
    Me.SplitContainer1.Panel2.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.SplitContainer1.Size = New System.Drawing.Size(150, 100)
    Me.SplitContainer1.TabIndex = 0
    '
    'TextBox1
    '
    Me.TextBox1.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.TextBox1.Location = New System.Drawing.Point(0, 80)
    Me.TextBox1.Name = "TextBox1"
    Me.TextBox1.Size = New System.Drawing.Size(96, 20)
    Me.TextBox1.TabIndex = 10
    '
    'Panel1
    '
    Me.Panel1.Controls.Add(Me.tlpMsgFilter)
    Me.Panel1.Controls.Add(Me.Label6)
    Me.Panel1.Location = New System.Drawing.Point(0, 0)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(200, 100)
    Me.Panel1.TabIndex = 0
    '
    'tlpMsgFilter
    '
    Me.tlpMsgFilter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.tlpMsgFilter.ColumnCount = 4
    Me.tlpMsgFilter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.tlpMsgFilter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.tlpMsgFilter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.tlpMsgFilter.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.tlpMsgFilter.Controls.Add(Me.Label10, 0, 1)
    Me.tlpMsgFilter.Controls.Add(Me.Label9, 2, 0)
    Me.tlpMsgFilter.Controls.Add(Me.Label7, 1, 0)
    Me.tlpMsgFilter.Controls.Add(Me.Button2, 3, 1)
    Me.tlpMsgFilter.Controls.Add(Me.Label19, 1, 1)
    Me.tlpMsgFilter.Controls.Add(Me.lbFilter, 0, 2)
    Me.tlpMsgFilter.Controls.Add(Me.btnFilterTxtRefresh, 1, 2)
    Me.tlpMsgFilter.Controls.Add(Me.btnFilterTxtUnref, 2, 1)
    Me.tlpMsgFilter.Controls.Add(Me.Label20, 0, 0)
    Me.tlpMsgFilter.Controls.Add(Me.Label2, 3, 0)
    Me.tlpMsgFilter.Location = New System.Drawing.Point(32, 168)
    Me.tlpMsgFilter.Name = "tlpMsgFilter"
    Me.tlpMsgFilter.RowCount = 3
    Me.tlpMsgFilter.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.tlpMsgFilter.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.tlpMsgFilter.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.tlpMsgFilter.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.tlpMsgFilter.Size = New System.Drawing.Size(0, 112)
    Me.tlpMsgFilter.TabIndex = 12
    '
    'Label10
    '
    Me.Label10.AutoSize = True
    Me.Label10.Location = New System.Drawing.Point(3, 13)
    Me.Label10.Name = "Label10"
    Me.Label10.Size = New System.Drawing.Size(14, 13)
    Me.Label10.TabIndex = 8
    Me.Label10.Text = "Q:"
    '
    'Label9
    '
    Me.Label9.AutoSize = True
    Me.Label9.Location = New System.Drawing.Point(113, 0)
    Me.Label9.Name = "Label9"
    Me.Label9.Size = New System.Drawing.Size(34, 13)
    Me.Label9.TabIndex = 6
    Me.Label9.Text = "00"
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
    'Button2
    '
    Me.Button2.Location = New System.Drawing.Point(153, 16)
    Me.Button2.Name = "Button2"
    Me.Button2.Size = New System.Drawing.Size(23, 21)
    Me.Button2.TabIndex = 5
    Me.Button2.Text = "Button2"
    Me.Button2.UseVisualStyleBackColor = True
    '
    'Label19
    '
    Me.Label19.AutoSize = True
    Me.Label19.Location = New System.Drawing.Point(73, 13)
    Me.Label19.Name = "Label19"
    Me.Label19.Size = New System.Drawing.Size(14, 13)
    Me.Label19.TabIndex = 9
    Me.Label19.Text = "Q:"
    '
    'lbFilter
    '
    Me.lbFilter.FormattingEnabled = True
    Me.lbFilter.Location = New System.Drawing.Point(3, 43)
    Me.lbFilter.Name = "lbFilter"
    Me.lbFilter.Size = New System.Drawing.Size(64, 4)
    Me.lbFilter.TabIndex = 10
    '
    'btnFilterTxtRefresh
    '
    Me.tlpMsgFilter.SetColumnSpan(Me.btnFilterTxtRefresh, 3)
    Me.btnFilterTxtRefresh.Location = New System.Drawing.Point(73, 43)
    Me.btnFilterTxtRefresh.Name = "btnFilterTxtRefresh"
    Me.btnFilterTxtRefresh.Size = New System.Drawing.Size(144, 21)
    Me.btnFilterTxtRefresh.TabIndex = 11
    Me.btnFilterTxtRefresh.Text = "btnFilterTxtRefresh"
    Me.btnFilterTxtRefresh.UseVisualStyleBackColor = True
    '
    'btnFilterTxtUnref
    '
    Me.btnFilterTxtUnref.Location = New System.Drawing.Point(113, 16)
    Me.btnFilterTxtUnref.Name = "btnFilterTxtUnref"
    Me.btnFilterTxtUnref.Size = New System.Drawing.Size(14, 21)
    Me.btnFilterTxtUnref.TabIndex = 12
    Me.btnFilterTxtUnref.Text = "btnFilterTxtUnref"
    Me.btnFilterTxtUnref.UseVisualStyleBackColor = True
    '
    'Label20
    '
    Me.Label20.AutoSize = True
    Me.Label20.Location = New System.Drawing.Point(3, 0)
    Me.Label20.Name = "Label20"
    Me.Label20.Size = New System.Drawing.Size(46, 13)
    Me.Label20.TabIndex = 3
    Me.Label20.Text = "MP Stats"
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Location = New System.Drawing.Point(153, 0)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(44, 13)
    Me.Label2.TabIndex = 7
    Me.Label2.Text = "of"
    '
    'Label6
    '
    Me.Label6.AutoSize = True
    Me.Label6.Location = New System.Drawing.Point(0, 157)
    Me.Label6.Name = "Label6"
    Me.Label6.Size = New System.Drawing.Size(46, 13)
    Me.Label6.TabIndex = 11
    Me.Label6.Text = "MP Stats"
    '
    'tlpRecordNavigation
    '
    Me.tlpRecordNavigation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.tlpRecordNavigation.ColumnCount = 4
    Me.tlpRecordNavigation.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.tlpRecordNavigation.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.tlpRecordNavigation.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.tlpRecordNavigation.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.tlpRecordNavigation.Controls.Add(Me.Label37, 0, 1)
    Me.tlpRecordNavigation.Controls.Add(Me.Label35, 2, 0)
    Me.tlpRecordNavigation.Location = New System.Drawing.Point(0, 0)
    Me.tlpRecordNavigation.Name = "tlpRecordNavigation"
    Me.tlpRecordNavigation.RowCount = 2
    Me.tlpRecordNavigation.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.tlpRecordNavigation.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.tlpRecordNavigation.Size = New System.Drawing.Size(200, 100)
    Me.tlpRecordNavigation.TabIndex = 0
    '
    'Label37
    '
    Me.Label37.AutoSize = True
    Me.Label37.Location = New System.Drawing.Point(3, 20)
    Me.Label37.Name = "Label37"
    Me.Label37.Size = New System.Drawing.Size(14, 13)
    Me.Label37.TabIndex = 8
    Me.Label37.Text = "Q:"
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
    'Label34
    '
    Me.Label34.AutoSize = True
    Me.Label34.Location = New System.Drawing.Point(73, 0)
    Me.Label34.Name = "Label34"
    Me.Label34.Size = New System.Drawing.Size(34, 13)
    Me.Label34.TabIndex = 4
    Me.Label34.Text = "0000"
    '
    'tlpInterviewWindow
    '
    Me.tlpInterviewWindow.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.tlpInterviewWindow.ColumnCount = 4
    Me.tlpInterviewWindow.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.tlpInterviewWindow.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.tlpInterviewWindow.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.tlpInterviewWindow.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.tlpInterviewWindow.Controls.Add(Me.Label33, 0, 1)
    Me.tlpInterviewWindow.Controls.Add(Me.Label32, 2, 0)
    Me.tlpInterviewWindow.Location = New System.Drawing.Point(0, 0)
    Me.tlpInterviewWindow.Name = "tlpInterviewWindow"
    Me.tlpInterviewWindow.RowCount = 2
    Me.tlpInterviewWindow.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.tlpInterviewWindow.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
    Me.tlpInterviewWindow.Size = New System.Drawing.Size(200, 100)
    Me.tlpInterviewWindow.TabIndex = 0
    '
    'Label33
    '
    Me.Label33.AutoSize = True
    Me.Label33.Location = New System.Drawing.Point(3, 20)
    Me.Label33.Name = "Label33"
    Me.Label33.Size = New System.Drawing.Size(14, 13)
    Me.Label33.TabIndex = 8
    Me.Label33.Text = "Q:"
    '
    'Label32
    '
    Me.Label32.AutoSize = True
    Me.Label32.Location = New System.Drawing.Point(23, 0)
    Me.Label32.Name = "Label32"
    Me.Label32.Size = New System.Drawing.Size(34, 13)
    Me.Label32.TabIndex = 6
    Me.Label32.Text = "00"
    '
    'Label31
    '
    Me.Label31.AutoSize = True
    Me.Label31.Location = New System.Drawing.Point(73, 0)
    Me.Label31.Name = "Label31"
    Me.Label31.Size = New System.Drawing.Size(34, 13)
    Me.Label31.TabIndex = 4
    Me.Label31.Text = "0000"
    '
    'ToolStripStatusLabel1
    '
    Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
    Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(23, 23)
    '
    'ToolStripStatusLabel2
    '
    Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
    Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(23, 23)
    '
    'ToolTip1
    '
    Me.ToolTip1.UseAnimation = False
    Me.ToolTip1.UseFading = False
    '
    'Timer2
    '
    Me.Timer2.Enabled = True
    Me.Timer2.Interval = 500
    '
    'ImageList1
    '
    Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
    Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
    Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
    '
    'ToolStripPanel1
    '
    Me.ToolStripPanel1.Location = New System.Drawing.Point(0, 0)
    Me.ToolStripPanel1.Name = "ToolStripPanel1"
    Me.ToolStripPanel1.Orientation = System.Windows.Forms.Orientation.Horizontal
    Me.ToolStripPanel1.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
    Me.ToolStripPanel1.Size = New System.Drawing.Size(0, 0)
    '
    'ToolStripPanel2
    '
    Me.ToolStripPanel2.Location = New System.Drawing.Point(0, 0)
    Me.ToolStripPanel2.Name = "ToolStripPanel2"
    Me.ToolStripPanel2.Orientation = System.Windows.Forms.Orientation.Horizontal
    Me.ToolStripPanel2.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
    Me.ToolStripPanel2.Size = New System.Drawing.Size(0, 0)
    '
    'ToolStripPanel3
    '
    Me.ToolStripPanel3.Location = New System.Drawing.Point(0, 0)
    Me.ToolStripPanel3.Name = "ToolStripPanel3"
    Me.ToolStripPanel3.Orientation = System.Windows.Forms.Orientation.Horizontal
    Me.ToolStripPanel3.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
    Me.ToolStripPanel3.Size = New System.Drawing.Size(0, 0)
    '
    'ToolStripPanel4
    '
    Me.ToolStripPanel4.Location = New System.Drawing.Point(0, 0)
    Me.ToolStripPanel4.Name = "ToolStripPanel4"
    Me.ToolStripPanel4.Orientation = System.Windows.Forms.Orientation.Horizontal
    Me.ToolStripPanel4.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
    Me.ToolStripPanel4.Size = New System.Drawing.Size(0, 0)
    '
    'ToolStripContentPanel1
    '
    Me.ToolStripContentPanel1.AutoScroll = True
    Me.ToolStripContentPanel1.Size = New System.Drawing.Size(813, 597)
    '
    'StatusStrip1
    '
    Me.StatusStrip1.Dock = System.Windows.Forms.DockStyle.None
    Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel3, Me.ToolStripStatusLabel4})
    Me.StatusStrip1.Location = New System.Drawing.Point(0, 0)
    Me.StatusStrip1.Name = "StatusStrip1"
    Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 19, 0)
    Me.StatusStrip1.ShowItemToolTips = True
    Me.StatusStrip1.Size = New System.Drawing.Size(808, 22)
    Me.StatusStrip1.TabIndex = 8
    Me.StatusStrip1.Text = "StatusStrip1"
    '
    'ToolStripStatusLabel3
    '
    Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
    Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(42, 17)
    Me.ToolStripStatusLabel3.Text = "Ready"
    '
    'ToolStripStatusLabel4
    '
    Me.ToolStripStatusLabel4.AutoSize = False
    Me.ToolStripStatusLabel4.BorderStyle = System.Windows.Forms.Border3DStyle.Etched
    Me.ToolStripStatusLabel4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.ToolStripStatusLabel4.IsLink = True
    Me.ToolStripStatusLabel4.Name = "ToolStripStatusLabel4"
    Me.ToolStripStatusLabel4.Size = New System.Drawing.Size(250, 17)
    Me.ToolStripStatusLabel4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'ToolStripContainer1
    '
    '
    'ToolStripContainer1.BottomToolStripPanel
    '
    Me.ToolStripContainer1.BottomToolStripPanel.Controls.Add(Me.StatusStrip1)
    '
    'ToolStripContainer1.ContentPanel
    '
    Me.ToolStripContainer1.ContentPanel.AutoScroll = True
    Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.SplitContainer2)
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
    'SplitContainer2
    '
    Me.SplitContainer2.BackColor = System.Drawing.SystemColors.MenuBar
    Me.SplitContainer2.Cursor = System.Windows.Forms.Cursors.Arrow
    Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
    Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
    Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
    Me.SplitContainer2.Margin = New System.Windows.Forms.Padding(0)
    Me.SplitContainer2.Name = "SplitContainer2"
    Me.SplitContainer2.Panel1Collapsed = True
    Me.SplitContainer2.Panel1MinSize = 0
    '
    'SplitContainer2.Panel2
    '
    Me.SplitContainer2.Panel2.Controls.Add(Me.TabControl1)
    Me.SplitContainer2.Panel2.Cursor = System.Windows.Forms.Cursors.Default
    Me.SplitContainer2.Size = New System.Drawing.Size(808, 626)
    Me.SplitContainer2.SplitterDistance = 0
    Me.SplitContainer2.TabIndex = 19
    '
    'TabControl1
    '
    Me.TabControl1.Cursor = System.Windows.Forms.Cursors.Default
    Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TabControl1.Location = New System.Drawing.Point(0, 0)
    Me.TabControl1.Margin = New System.Windows.Forms.Padding(0)
    Me.TabControl1.Name = "TabControl1"
    Me.TabControl1.SelectedIndex = 0
    Me.TabControl1.ShowToolTips = True
    Me.TabControl1.Size = New System.Drawing.Size(808, 626)
    Me.TabControl1.TabIndex = 1
    '
    'MenuStrip1
    '
    Me.MenuStrip1.BackColor = System.Drawing.SystemColors.MenuBar
    Me.MenuStrip1.Dock = System.Windows.Forms.DockStyle.None
    Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EditToolStripMenuItem, Me.InstancesToolStripMenuItem, Me.OptionsToolStripMenuItem1, Me.ToolsToolStripMenuItem, Me.PreviewToolStripMenuItem, Me.HelpToolStripMenuItem1})
    Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
    Me.MenuStrip1.Name = "MenuStrip1"
    Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(8, 2, 0, 2)
    Me.MenuStrip1.Size = New System.Drawing.Size(808, 24)
    Me.MenuStrip1.TabIndex = 20
    Me.MenuStrip1.Text = "MenuStrip1"
    '
    'FileToolStripMenuItem
    '
    Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripMenuItem1, Me.OpenToolStripMenuItem1, Me.OpenInstanceToolStripMenuItem, Me.SaveDefaultMnuItem, Me.SaveAsMnuItem, Me.ToolStripSeparator1, Me.RevertToLastMnuItem, Me.ToolStripSeparator2, Me.OpenTemplateDataToolStripMenuItem, Me.SaveTemplateDataToolStripMenuItem, Me.ToolStripSeparator14, Me.CloseAllMnuItem5, Me.SearchSessionCriteriaMnuItem, Me.ToolStripSeparator10, Me.RecentlyOpenedInstancesToolStripMenuItem, Me.ToolStripSeparator20, Me.CurrentInstanceOptionsMnuItem, Me.ExitMnuItem})
    Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
    Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
    Me.FileToolStripMenuItem.Text = "&File"
    '
    'NewToolStripMenuItem1
    '
    Me.NewToolStripMenuItem1.Name = "NewToolStripMenuItem1"
    Me.NewToolStripMenuItem1.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
    Me.NewToolStripMenuItem1.Size = New System.Drawing.Size(176, 22)
    Me.NewToolStripMenuItem1.Text = "New Form"
    '
    'OpenToolStripMenuItem1
    '
    Me.OpenToolStripMenuItem1.Name = "OpenToolStripMenuItem1"
    Me.OpenToolStripMenuItem1.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
    Me.OpenToolStripMenuItem1.Size = New System.Drawing.Size(176, 22)
    Me.OpenToolStripMenuItem1.Text = "Open Form"
    '
    'OpenInstanceToolStripMenuItem
    '
    Me.OpenInstanceToolStripMenuItem.Name = "OpenInstanceToolStripMenuItem"
    Me.OpenInstanceToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
    Me.OpenInstanceToolStripMenuItem.Text = "Open Instance "
    '
    'SaveDefaultMnuItem
    '
    Me.SaveDefaultMnuItem.Name = "SaveDefaultMnuItem"
    Me.SaveDefaultMnuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
    Me.SaveDefaultMnuItem.Size = New System.Drawing.Size(176, 22)
    Me.SaveDefaultMnuItem.Text = "Save Form As..."
    '
    'SaveAsMnuItem
    '
    Me.SaveAsMnuItem.Name = "SaveAsMnuItem"
    Me.SaveAsMnuItem.Size = New System.Drawing.Size(176, 22)
    Me.SaveAsMnuItem.Text = "Save Form As..."
    '
    'ToolStripSeparator1
    '
    Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
    Me.ToolStripSeparator1.Size = New System.Drawing.Size(173, 6)
    '
    'RevertToLastMnuItem
    '
    Me.RevertToLastMnuItem.Name = "RevertToLastMnuItem"
    Me.RevertToLastMnuItem.ShortcutKeys = System.Windows.Forms.Keys.F2
    Me.RevertToLastMnuItem.Size = New System.Drawing.Size(176, 22)
    Me.RevertToLastMnuItem.Text = "Revert to Last Save"
    '
    'ToolStripSeparator2
    '
    Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
    Me.ToolStripSeparator2.Size = New System.Drawing.Size(173, 6)
    '
    'OpenTemplateDataToolStripMenuItem
    '
    Me.OpenTemplateDataToolStripMenuItem.Name = "OpenTemplateDataToolStripMenuItem"
    Me.OpenTemplateDataToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
    Me.OpenTemplateDataToolStripMenuItem.Text = "Open Template Data..."
    '
    'SaveTemplateDataToolStripMenuItem
    '
    Me.SaveTemplateDataToolStripMenuItem.Name = "SaveTemplateDataToolStripMenuItem"
    Me.SaveTemplateDataToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
    Me.SaveTemplateDataToolStripMenuItem.Text = "Save Template Data As..."
    Me.SaveTemplateDataToolStripMenuItem.ToolTipText = "Save the template data to a file"
    '
    'ToolStripSeparator14
    '
    Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
    Me.ToolStripSeparator14.Size = New System.Drawing.Size(173, 6)
    '
    'CloseAllMnuItem5
    '
    Me.CloseAllMnuItem5.Name = "CloseAllMnuItem5"
    Me.CloseAllMnuItem5.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.W), System.Windows.Forms.Keys)
    Me.CloseAllMnuItem5.Size = New System.Drawing.Size(176, 22)
    Me.CloseAllMnuItem5.Text = "Close All"
    '
    'SearchSessionCriteriaMnuItem
    '
    Me.SearchSessionCriteriaMnuItem.Name = "SearchSessionCriteriaMnuItem"
    Me.SearchSessionCriteriaMnuItem.Size = New System.Drawing.Size(176, 22)
    Me.SearchSessionCriteriaMnuItem.Text = "Search Criteria"
    Me.SearchSessionCriteriaMnuItem.ToolTipText = "Edit the search criteria"
    '
    'ToolStripSeparator10
    '
    Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
    Me.ToolStripSeparator10.Size = New System.Drawing.Size(173, 6)
    '
    'RecentlyOpenedInstancesToolStripMenuItem
    '
    Me.RecentlyOpenedInstancesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RecentFileToolStripMenuItem})
    Me.RecentlyOpenedInstancesToolStripMenuItem.Name = "RecentlyOpenedInstancesToolStripMenuItem"
    Me.RecentlyOpenedInstancesToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
    Me.RecentlyOpenedInstancesToolStripMenuItem.Text = "Recent Form File"
    '
    'RecentFileToolStripMenuItem
    '
    Me.RecentFileToolStripMenuItem.Name = "RecentFileToolStripMenuItem"
    Me.RecentFileToolStripMenuItem.Size = New System.Drawing.Size(80, 22)
    Me.RecentFileToolStripMenuItem.Text = "(none)"
    '
    'ToolStripSeparator20
    '
    Me.ToolStripSeparator20.Name = "ToolStripSeparator20"
    Me.ToolStripSeparator20.Size = New System.Drawing.Size(173, 6)
    '
    'CurrentInstanceOptionsMnuItem
    '
    Me.CurrentInstanceOptionsMnuItem.Name = "CurrentInstanceOptionsMnuItem"
    Me.CurrentInstanceOptionsMnuItem.Size = New System.Drawing.Size(176, 22)
    Me.CurrentInstanceOptionsMnuItem.Text = "Current Instance Options"
    Me.CurrentInstanceOptionsMnuItem.ToolTipText = "Options of the current instance"
    '
    'ExitMnuItem
    '
    Me.ExitMnuItem.Name = "ExitMnuItem"
    Me.ExitMnuItem.Size = New System.Drawing.Size(176, 22)
    Me.ExitMnuItem.Text = "Exit Form"
    '
    'EditToolStripMenuItem
    '
    Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UndoToolStripMenuItem, Me.NewTextToolStripMenuItem, Me.ToolStripSeparator16, Me.CutToolStripMenuItem, Me.EditSnipToolStripMenuItem, Me.PasteToolStripMenuItem, Me.ToolStripSeparator4, Me.AutoCodeToolStripMenuItem, Me.ToolStripSeparator6, Me.ApplyTextFiltersToAllMnuItem, Me.FindToolStripMenuItem, Me.FindNextToolStripMenuItem, Me.FindPreviousToolStripMenuItem})
    Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
    Me.EditToolStripMenuItem.Size = New System.Drawing.Size(39, 20)
    Me.EditToolStripMenuItem.Text = "Edit"
    '
    'UndoToolStripMenuItem
    '
    Me.UndoToolStripMenuItem.Name = "UndoToolStripMenuItem"
    Me.UndoToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
    Me.UndoToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
    Me.UndoToolStripMenuItem.Text = "&Undo"
    '
    'NewTextToolStripMenuItem
    '
    Me.NewTextToolStripMenuItem.Name = "NewTextToolStripMenuItem"
    Me.NewTextToolStripMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.Shift) Or System.Windows.Forms.Keys.B), System.Windows.Forms.Keys)
    Me.NewTextToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
    Me.NewTextToolStripMenuItem.Text = "Insert/Edit &Comment"
    '
    'ToolStripSeparator16
    '
    Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
    Me.ToolStripSeparator16.Size = New System.Drawing.Size(284, 6)
    '
    'CutToolStripMenuItem
    '
    Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
    Me.CutToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
    Me.CutToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
    Me.CutToolStripMenuItem.Text = "Cu&t"
    '
    'EditSnipToolStripMenuItem
    '
    Me.EditSnipToolStripMenuItem.Name = "EditSnipToolStripMenuItem"
    Me.EditSnipToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
    Me.EditSnipToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
    Me.EditSnipToolStripMenuItem.Text = "&Copy"
    '
    'PasteToolStripMenuItem
    '
    Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
    Me.PasteToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
    Me.PasteToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
    Me.PasteToolStripMenuItem.Text = "&Paste"
    '
    'ToolStripSeparator4
    '
    Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
    Me.ToolStripSeparator4.Size = New System.Drawing.Size(284, 6)
    '
    'AutoCodeToolStripMenuItem
    '
    Me.AutoCodeToolStripMenuItem.Name = "AutoCodeToolStripMenuItem"
    Me.AutoCodeToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
    Me.AutoCodeToolStripMenuItem.Text = "Auto &Code"
    '
    'ToolStripSeparator6
    '
    Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
    Me.ToolStripSeparator6.Size = New System.Drawing.Size(284, 6)
    '
    'ApplyTextFiltersToAllMnuItem
    '
    Me.ApplyTextFiltersToAllMnuItem.Name = "ApplyTextFiltersToAllMnuItem"
    Me.ApplyTextFiltersToAllMnuItem.Size = New System.Drawing.Size(287, 22)
    Me.ApplyTextFiltersToAllMnuItem.Text = "Apply Filters To All"
    Me.ApplyTextFiltersToAllMnuItem.ToolTipText = "Apply the text filters to all texts"
    '
    'FindToolStripMenuItem
    '
    Me.FindToolStripMenuItem.Name = "FindToolStripMenuItem"
    Me.FindToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
    Me.FindToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
    Me.FindToolStripMenuItem.Text = "Find Text..."
    '
    'FindNextToolStripMenuItem
    '
    Me.FindNextToolStripMenuItem.Name = "FindNextToolStripMenuItem"
    Me.FindNextToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.I), System.Windows.Forms.Keys)
    Me.FindNextToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
    Me.FindNextToolStripMenuItem.Text = "Find Next"
    '
    'FindPreviousToolStripMenuItem
    '
    Me.FindPreviousToolStripMenuItem.Name = "FindPreviousToolStripMenuItem"
    Me.FindPreviousToolStripMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) Or System.Windows.Forms.Keys.I), System.Windows.Forms.Keys)
    Me.FindPreviousToolStripMenuItem.Size = New System.Drawing.Size(287, 22)
    Me.FindPreviousToolStripMenuItem.Text = "Find Previous"
    '
    'InstancesToolStripMenuItem
    '
    Me.InstancesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DuplicateInstanceToolStripMenuItem, Me.CreateFilterToolStripMenuItem, Me.CurrentQuestionOptionsMnuItem, Me.CurrentRecordOptionsMnuItem})
    Me.InstancesToolStripMenuItem.Name = "InstancesToolStripMenuItem"
    Me.InstancesToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
    Me.InstancesToolStripMenuItem.Text = "Instances"
    '
    'DuplicateInstanceToolStripMenuItem
    '
    Me.DuplicateInstanceToolStripMenuItem.Name = "DuplicateInstanceToolStripMenuItem"
    Me.DuplicateInstanceToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
    Me.DuplicateInstanceToolStripMenuItem.Text = "Duplicate Instance"
    Me.DuplicateInstanceToolStripMenuItem.ToolTipText = "Duplicate the current instance"
    '
    'CreateFilterToolStripMenuItem
    '
    Me.CreateFilterToolStripMenuItem.Name = "CreateFilterToolStripMenuItem"
    Me.CreateFilterToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
    Me.CreateFilterToolStripMenuItem.Text = "Create Filter"
    '
    'CurrentQuestionOptionsMnuItem
    '
    Me.CurrentQuestionOptionsMnuItem.Name = "CurrentQuestionOptionsMnuItem"
    Me.CurrentQuestionOptionsMnuItem.Size = New System.Drawing.Size(250, 22)
    Me.CurrentQuestionOptionsMnuItem.Text = "Current Question Options"
    '
    'CurrentRecordOptionsMnuItem
    '
    Me.CurrentRecordOptionsMnuItem.Name = "CurrentRecordOptionsMnuItem"
    Me.CurrentRecordOptionsMnuItem.Size = New System.Drawing.Size(250, 22)
    Me.CurrentRecordOptionsMnuItem.Text = "Current Record Options"
    '
    'OptionsToolStripMenuItem1
    '
    Me.OptionsToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UserProfileToolStripMenuItem, Me.UserParametersToolStripMenuItem, Me.ToolStripSeparator27})
    Me.OptionsToolStripMenuItem1.Name = "OptionsToolStripMenuItem1"
    Me.OptionsToolStripMenuItem1.Size = New System.Drawing.Size(58, 20)
    Me.OptionsToolStripMenuItem1.Text = "Options"
    '
    'UserProfileToolStripMenuItem
    '
    Me.UserProfileToolStripMenuItem.Name = "UserProfileToolStripMenuItem"
    Me.UserProfileToolStripMenuItem.Size = New System.Drawing.Size(126, 22)
    Me.UserProfileToolStripMenuItem.Text = "User Profile"
    '
    'UserParametersToolStripMenuItem
    '
    Me.UserParametersToolStripMenuItem.Name = "UserParametersToolStripMenuItem"
    Me.UserParametersToolStripMenuItem.Size = New System.Drawing.Size(126, 22)
    Me.UserParametersToolStripMenuItem.Text = "User Parameters"
    '
    'ToolStripSeparator27
    '
    Me.ToolStripSeparator27.Name = "ToolStripSeparator27"
    Me.ToolStripSeparator27.Size = New System.Drawing.Size(123, 6)
    '
    'ToolsToolStripMenuItem
    '
    Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CheckSpellingMnuItem, Me.NewRecordToolStripMenuItem, Me.CloneRecordToolStripMenuItem, Me.ToolStripSeparator19, Me.NextToolStripMenuItem1, Me.PrevousToolStripMenuItem1, Me.LastToolStripMenuItem1, Me.FirstToolStripMenuItem1, Me.ToolStripSeparator26, Me.BeginTextDataToolStripMenuItem1, Me.EndOfTextDataMnuItem1, Me.DeleteRecordBookmarksToolStripMenuItem, Me.DeleteRecordToolStripMenuItem1, Me.OpenInNotepadMnuItem})
    Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
    Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(40, 20)
    Me.ToolsToolStripMenuItem.Text = "Tools"
    '
    'CheckSpellingMnuItem
    '
    Me.CheckSpellingMnuItem.Name = "CheckSpellingMnuItem"
    Me.CheckSpellingMnuItem.ShortcutKeys = System.Windows.Forms.Keys.F7
    Me.CheckSpellingMnuItem.Size = New System.Drawing.Size(288, 22)
    Me.CheckSpellingMnuItem.Text = "Check Spelling"
    Me.CheckSpellingMnuItem.ToolTipText = "Check the spelling of the current text"
    '
    'NewRecordToolStripMenuItem
    '
    Me.NewRecordToolStripMenuItem.Name = "NewRecordToolStripMenuItem"
    Me.NewRecordToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F8
    Me.NewRecordToolStripMenuItem.Size = New System.Drawing.Size(288, 22)
    Me.NewRecordToolStripMenuItem.Text = "New Record"
    '
    'CloneRecordToolStripMenuItem
    '
    Me.CloneRecordToolStripMenuItem.Name = "CloneRecordToolStripMenuItem"
    Me.CloneRecordToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.F8), System.Windows.Forms.Keys)
    Me.CloneRecordToolStripMenuItem.Size = New System.Drawing.Size(288, 22)
    Me.CloneRecordToolStripMenuItem.Text = "Clone Current Record"
    '
    'ToolStripSeparator19
    '
    Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
    Me.ToolStripSeparator19.Size = New System.Drawing.Size(285, 6)
    '
    'NextToolStripMenuItem1
    '
    Me.NextToolStripMenuItem1.Name = "NextToolStripMenuItem1"
    Me.NextToolStripMenuItem1.ShortcutKeys = System.Windows.Forms.Keys.F4
    Me.NextToolStripMenuItem1.Size = New System.Drawing.Size(288, 22)
    Me.NextToolStripMenuItem1.Text = "Next"
    '
    'PrevousToolStripMenuItem1
    '
    Me.PrevousToolStripMenuItem1.Name = "PrevousToolStripMenuItem1"
    Me.PrevousToolStripMenuItem1.ShortcutKeys = System.Windows.Forms.Keys.F3
    Me.PrevousToolStripMenuItem1.Size = New System.Drawing.Size(288, 22)
    Me.PrevousToolStripMenuItem1.Text = "Previous"
    '
    'LastToolStripMenuItem1
    '
    Me.LastToolStripMenuItem1.Name = "LastToolStripMenuItem1"
    Me.LastToolStripMenuItem1.ShortcutKeys = CType((System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.F4), System.Windows.Forms.Keys)
    Me.LastToolStripMenuItem1.Size = New System.Drawing.Size(288, 22)
    Me.LastToolStripMenuItem1.Text = "Last"
    '
    'FirstToolStripMenuItem1
    '
    Me.FirstToolStripMenuItem1.Name = "FirstToolStripMenuItem1"
    Me.FirstToolStripMenuItem1.ShortcutKeys = CType((System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.F3), System.Windows.Forms.Keys)
    Me.FirstToolStripMenuItem1.Size = New System.Drawing.Size(288, 22)
    Me.FirstToolStripMenuItem1.Text = "First"
    '
    'ToolStripSeparator26
    '
    Me.ToolStripSeparator26.Name = "ToolStripSeparator26"
    Me.ToolStripSeparator26.Size = New System.Drawing.Size(285, 6)
    '
    'BeginTextDataToolStripMenuItem1
    '
    Me.BeginTextDataToolStripMenuItem1.Name = "BeginTextDataToolStripMenuItem1"
    Me.BeginTextDataToolStripMenuItem1.ShortcutKeys = System.Windows.Forms.Keys.F9
    Me.BeginTextDataToolStripMenuItem1.Size = New System.Drawing.Size(288, 22)
    Me.BeginTextDataToolStripMenuItem1.Text = "Begin Text Data"
    '
    'EndOfTextDataMnuItem1
    '
    Me.EndOfTextDataMnuItem1.Name = "EndOfTextDataMnuItem1"
    Me.EndOfTextDataMnuItem1.ShortcutKeys = System.Windows.Forms.Keys.F6
    Me.EndOfTextDataMnuItem1.Size = New System.Drawing.Size(288, 22)
    Me.EndOfTextDataMnuItem1.Text = "End of Text Data"
    '
    'DeleteRecordBookmarksToolStripMenuItem
    '
    Me.DeleteRecordBookmarksToolStripMenuItem.Name = "DeleteRecordBookmarksToolStripMenuItem"
    Me.DeleteRecordBookmarksToolStripMenuItem.Size = New System.Drawing.Size(288, 22)
    Me.DeleteRecordBookmarksToolStripMenuItem.Text = "Delete Current Record Bookmark"
    '
    'DeleteRecordToolStripMenuItem1
    '
    Me.DeleteRecordToolStripMenuItem1.Name = "DeleteRecordToolStripMenuItem1"
    Me.DeleteRecordToolStripMenuItem1.Size = New System.Drawing.Size(288, 22)
    Me.DeleteRecordToolStripMenuItem1.Text = "Delete Current Record"
    Me.DeleteRecordToolStripMenuItem1.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
    Me.DeleteRecordToolStripMenuItem1.ToolTipText = "Delete current record"
    '
    'OpenInNotepadMnuItem
    '
    Me.OpenInNotepadMnuItem.Name = "OpenInNotepadMnuItem"
    Me.OpenInNotepadMnuItem.Size = New System.Drawing.Size(288, 22)
    Me.OpenInNotepadMnuItem.Text = "Open Current Text in Notepad"
    '
    'PreviewToolStripMenuItem
    '
    Me.PreviewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PreviewTextMnuItem, Me.ToolStripSeparator36, Me.PreviewTextNearCursorToolStripMenuItem, Me.ToolStripSeparator37, Me.PreviewTextToShowOpposingSid, Me.ToolStripSeparator39, Me.TransferCodesToolStripMenuItem1, Me.AlphabetizerTaggerToolStripMenuItem, Me.DeepCopyToFormsToolStripMenuItem})
    Me.PreviewToolStripMenuItem.Name = "PreviewToolStripMenuItem"
    Me.PreviewToolStripMenuItem.Size = New System.Drawing.Size(54, 20)
    Me.PreviewToolStripMenuItem.Text = "Preview"
    '
    'PreviewTextMnuItem
    '
    Me.PreviewTextMnuItem.Image = CType(resources.GetObject("PreviewTextMnuItem.Image"), System.Drawing.Image)
    Me.PreviewTextMnuItem.Name = "PreviewTextMnuItem"
    Me.PreviewTextMnuItem.ShortcutKeys = System.Windows.Forms.Keys.F5
    Me.PreviewTextMnuItem.Size = New System.Drawing.Size(179, 22)
    Me.PreviewTextMnuItem.Text = "Preview Text..."
    '
    'ToolStripSeparator36
    '
    Me.ToolStripSeparator36.Name = "ToolStripSeparator36"
    Me.ToolStripSeparator36.Size = New System.Drawing.Size(176, 6)
    '
    'PreviewTextNearCursorToolStripMenuItem
    '
    Me.PreviewTextNearCursorToolStripMenuItem.Image = CType(resources.GetObject("PreviewTextNearCursorToolStripMenuItem.Image"), System.Drawing.Image)
    Me.PreviewTextNearCursorToolStripMenuItem.Name = "PreviewTextNearCursorToolStripMenuItem"
    Me.PreviewTextNearCursorToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.F5), System.Windows.Forms.Keys)
    Me.PreviewTextNearCursorToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
    Me.PreviewTextNearCursorToolStripMenuItem.Text = "Preview Text Near Cursor"
    '
    'ToolStripSeparator37
    '
    Me.ToolStripSeparator37.Name = "ToolStripSeparator37"
    Me.ToolStripSeparator37.Size = New System.Drawing.Size(176, 6)
    '
    'PreviewTextToShowOpposingSid
    '
    Me.PreviewTextToShowOpposingSid.Image = CType(resources.GetObject("PreviewTextToShowOpposingSid.Image"), System.Drawing.Image)
    Me.PreviewTextToShowOpposingSid.Name = "PreviewTextToShowOpposingSid"
    Me.PreviewTextToShowOpposingSid.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.F5), System.Windows.Forms.Keys)
    Me.PreviewTextToShowOpposingSid.Size = New System.Drawing.Size(179, 22)
    Me.PreviewTextToShowOpposingSid.Text = "Current Answer vs Baseline"
    '
    'ToolStripSeparator39
    '
    Me.ToolStripSeparator39.Name = "ToolStripSeparator39"
    Me.ToolStripSeparator39.Size = New System.Drawing.Size(176, 6)
    '
    'TransferCodesToolStripMenuItem1
    '
    Me.TransferCodesToolStripMenuItem1.Image = CType(resources.GetObject("TransferCodesToolStripMenuItem1.Image"), System.Drawing.Image)
    Me.TransferCodesToolStripMenuItem1.Name = "TransferCodesToolStripMenuItem1"
    Me.TransferCodesToolStripMenuItem1.ShortcutKeys = System.Windows.Forms.Keys.F10
    Me.TransferCodesToolStripMenuItem1.Size = New System.Drawing.Size(179, 22)
    Me.TransferCodesToolStripMenuItem1.Text = "Transfer Codes"
    '
    'AlphabetizerTaggerToolStripMenuItem
    '
    Me.AlphabetizerTaggerToolStripMenuItem.Image = CType(resources.GetObject("AlphabetizerTaggerToolStripMenuItem.Image"), System.Drawing.Image)
    Me.AlphabetizerTaggerToolStripMenuItem.Name = "AlphabetizerTaggerToolStripMenuItem"
    Me.AlphabetizerTaggerToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F11
    Me.AlphabetizerTaggerToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
    Me.AlphabetizerTaggerToolStripMenuItem.Text = "Alphabetizer Tagger"
    '
    'DeepCopyToFormsToolStripMenuItem
    '
    Me.DeepCopyToFormsToolStripMenuItem.Image = CType(resources.GetObject("DeepCopyToFormsToolStripMenuItem.Image"), System.Drawing.Image)
    Me.DeepCopyToFormsToolStripMenuItem.Name = "DeepCopyToFormsToolStripMenuItem"
    Me.DeepCopyToFormsToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F12
    Me.DeepCopyToFormsToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
    Me.DeepCopyToFormsToolStripMenuItem.Text = "DeepCopyToForms"
    '
    'HelpToolStripMenuItem1
    '
    Me.HelpToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpTopicsMnuItem1, Me.WhatsThisToolStripMenuItem, Me.ContentsMnuItem2, Me.ToolTipsMnuItem, Me.ToolStripSeparator23, Me.AboutToolStripMenuItem1})
    Me.HelpToolStripMenuItem1.Name = "HelpToolStripMenuItem1"
    Me.HelpToolStripMenuItem1.Size = New System.Drawing.Size(44, 20)
    Me.HelpToolStripMenuItem1.Text = "Help"
    '
    'HelpTopicsMnuItem1
    '
    Me.HelpTopicsMnuItem1.Name = "HelpTopicsMnuItem1"
    Me.HelpTopicsMnuItem1.ShortcutKeys = System.Windows.Forms.Keys.F1
    Me.HelpTopicsMnuItem1.Size = New System.Drawing.Size(171, 22)
    Me.HelpTopicsMnuItem1.Text = "Help Topics"
    Me.HelpTopicsMnuItem1.ToolTipText = "Show the help topics"
    '
    'WhatsThisToolStripMenuItem
    '
    Me.WhatsThisToolStripMenuItem.Name = "WhatsThisToolStripMenuItem"
    Me.WhatsThisToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
    Me.WhatsThisToolStripMenuItem.Text = "What's This"
    '
    'ContentsMnuItem2
    '
    Me.ContentsMnuItem2.Name = "ContentsMnuItem2"
    Me.ContentsMnuItem2.Size = New System.Drawing.Size(171, 22)
    Me.ContentsMnuItem2.Text = "Contents"
    Me.ContentsMnuItem2.ToolTipText = "Show the help contents"
    '
    'ToolTipsMnuItem
    '
    Me.ToolTipsMnuItem.Name = "ToolTipsMnuItem"
    Me.ToolTipsMnuItem.Size = New System.Drawing.Size(171, 22)
    Me.ToolTipsMnuItem.Text = "Tooltips Enabled"
    Me.ToolTipsMnuItem.ToolTipText = "Turn tooltips on or off"
    '
    'ToolStripSeparator23
    '
    Me.ToolStripSeparator23.Name = "ToolStripSeparator23"
    Me.ToolStripSeparator23.Size = New System.Drawing.Size(168, 6)
    '
    'AboutToolStripMenuItem1
    '
    Me.AboutToolStripMenuItem1.Name = "AboutToolStripMenuItem1"
    Me.AboutToolStripMenuItem1.Size = New System.Drawing.Size(171, 22)
    Me.AboutToolStripMenuItem1.Text = "About ..."
    Me.AboutToolStripMenuItem1.ToolTipText = "Show information about the program"
    '
    'm1
    '
    Me.AllowDrop = True
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(808, 672)
    Me.Controls.Add(Me.ToolStripContainer1)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Margin = New System.Windows.Forms.Padding(4)
    Me.MinimumSize = New System.Drawing.Size(400, 300)
    Me.Name = "m1"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "RoboPlantino"
    Me.tlpCurrentSelection.ResumeLayout(False)
    Me.tlpCurrentSelection.PerformLayout()
    Me.tlpIQselection.ResumeLayout(False)
    Me.tlpIQselection.PerformLayout()
    Me.tlpEQcurrent.ResumeLayout(False)
    Me.tlpEQcurrent.PerformLayout()
    Me.tlpEXImp.ResumeLayout(False)
    Me.tlpEXImp.PerformLayout()
    Me.TableLayoutPanel1.ResumeLayout(False)
    Me.TableLayoutPanel1.PerformLayout()
    Me.TableLayoutPanel2.ResumeLayout(False)
    Me.TableLayoutPanel2.PerformLayout()
    Me.TableLayoutPanel3.ResumeLayout(False)
    Me.TableLayoutPanel3.PerformLayout()
    Me.SplitContainer1.Panel2.ResumeLayout(False)
    Me.SplitContainer1.Panel2.PerformLayout()
    Me.SplitContainer1.ResumeLayout(False)
    Me.Panel1.ResumeLayout(False)
    Me.Panel1.PerformLayout()
    Me.tlpMsgFilter.ResumeLayout(False)
    Me.tlpMsgFilter.PerformLayout()
    Me.tlpRecordNavigation.ResumeLayout(False)
    Me.tlpRecordNavigation.PerformLayout()
    Me.tlpInterviewWindow.ResumeLayout(False)
    Me.tlpInterviewWindow.PerformLayout()
    Me.StatusStrip1.ResumeLayout(False)
    Me.StatusStrip1.PerformLayout()
    Me.ToolStripContainer1.BottomToolStripPanel.ResumeLayout(False)
    Me.ToolStripContainer1.BottomToolStripPanel.PerformLayout()
    Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
    Me.ToolStripContainer1.TopToolStripPanel.ResumeLayout(False)
    Me.ToolStripContainer1.TopToolStripPanel.PerformLayout()
    Me.ToolStripContainer1.ResumeLayout(False)
    Me.ToolStripContainer1.PerformLayout()
    Me.SplitContainer2.Panel2.ResumeLayout(False)
    Me.SplitContainer2.ResumeLayout(False)
    Me.MenuStrip1.ResumeLayout(False)
    Me.MenuStrip1.PerformLayout()
    Me.ResumeLayout(False)

    End Sub
End Class
