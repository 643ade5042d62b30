Imports vpwidget

Partial Class Editor
    Inherits DebItem

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Editor))
        Me.NewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.editorToolStrip = New System.Windows.Forms.ToolStrip
        Me.runB = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.loadB = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.debugB = New System.Windows.Forms.ToolStripButton
        Me.playB = New System.Windows.Forms.ToolStripButton
        Me.pauseB = New System.Windows.Forms.ToolStripButton
        Me.stop2B = New System.Windows.Forms.ToolStripButton
        Me.stepIntoB = New System.Windows.Forms.ToolStripButton
        Me.stepOverB = New System.Windows.Forms.ToolStripButton
        Me.stepOutB = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.saveb = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.toggleB = New System.Windows.Forms.ToolStripButton
        Me.prevB = New System.Windows.Forms.ToolStripButton
        Me.nextB = New System.Windows.Forms.ToolStripButton
        Me.saveenc = New System.Windows.Forms.ToolStripButton
        Me.close1b = New System.Windows.Forms.ToolStripButton
        Me.ContextMenuStrip1.SuspendLayout()
        Me.editorToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'NewToolStripMenuItem
        '
        Me.NewToolStripMenuItem.Name = co(1280473658)
        Me.NewToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
        Me.NewToolStripMenuItem.Text = co(1280470737)
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Name = co(1280473623)
        Me.SaveToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
        Me.SaveToolStripMenuItem.Text = co(1280470326)
        '
        'CloseToolStripMenuItem
        '
        Me.CloseToolStripMenuItem.Name = co(1280473715)
        Me.CloseToolStripMenuItem.Size = New System.Drawing.Size(103, 22)
        Me.CloseToolStripMenuItem.Text = co(1280470671)
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripMenuItem, Me.SaveToolStripMenuItem, Me.CloseToolStripMenuItem})
        Me.ContextMenuStrip1.Name = co(1280473710)
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(104, 70)
        '
        'editorToolStrip
        '
        Me.editorToolStrip.BackColor = System.Drawing.Color.White
        Me.editorToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.editorToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.runB, Me.ToolStripSeparator3, Me.loadB, Me.ToolStripSeparator1, Me.debugB, Me.playB, Me.pauseB, Me.stop2B, Me.stepIntoB, Me.stepOverB, Me.stepOutB, Me.ToolStripSeparator5, Me.saveb, Me.ToolStripSeparator2, Me.toggleB, Me.prevB, Me.nextB, Me.saveenc, Me.close1b})
        Me.editorToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.editorToolStrip.Name = co(1280473670)
        Me.editorToolStrip.Size = New System.Drawing.Size(534, 25)
        Me.editorToolStrip.TabIndex = 1
        Me.editorToolStrip.Text = co(1280473784)
        '
        'runB
        '
        Me.runB.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.runB.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.runB.Image = CType(resources.GetObject(co(1280473775)), System.Drawing.Image)
        Me.runB.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.runB.Name = co(1280473758)
        Me.runB.Size = New System.Drawing.Size(32, 22)
        Me.runB.Text = co(1280473739)
        Me.runB.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.runB.ToolTipText = co(1280473841)
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = co(1280473820)
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'loadB
        '
        Me.loadB.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.loadB.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.loadB.Image = CType(resources.GetObject(co(1280473402)), System.Drawing.Image)
        Me.loadB.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.loadB.Name = co(1280473384)
        Me.loadB.Size = New System.Drawing.Size(37, 22)
        Me.loadB.Text = co(1280473364)
        Me.loadB.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.loadB.ToolTipText = co(1280473345)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = co(1280473445)
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'debugB
        '
        Me.debugB.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.debugB.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.debugB.Image = CType(resources.GetObject(co(1280473411)), System.Drawing.Image)
        Me.debugB.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.debugB.Name = co(1280473520)
        Me.debugB.Size = New System.Drawing.Size(46, 22)
        Me.debugB.Text = co(1280473507)
        Me.debugB.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        Me.debugB.ToolTipText = co(1280473519)
        '
        'playB
        '
        Me.playB.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.playB.Image = CType(resources.GetObject(co(1280473569)), System.Drawing.Image)
        Me.playB.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.playB.Name = co(1280473559)
        Me.playB.Size = New System.Drawing.Size(23, 22)
        Me.playB.Text = co(1280470864)
        Me.playB.ToolTipText = co(1280473539)
        '
        'pauseB
        '
        Me.pauseB.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.pauseB.Enabled = False
        Me.pauseB.Image = CType(resources.GetObject(co(1280473141)), System.Drawing.Image)
        Me.pauseB.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.pauseB.Name = co(1280473130)
        Me.pauseB.Size = New System.Drawing.Size(23, 22)
        Me.pauseB.Text = co(1280470795)
        Me.pauseB.ToolTipText = co(1280473109)
        '
        'stop2B
        '
        Me.stop2B.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.stop2B.Image = CType(resources.GetObject(co(1280473089)), System.Drawing.Image)
        Me.stop2B.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.stop2B.Name = co(1280473206)
        Me.stop2B.Size = New System.Drawing.Size(23, 22)
        Me.stop2B.Text = co(1280473185)
        Me.stop2B.ToolTipText = co(1280473198)
        '
        'stepIntoB
        '
        Me.stepIntoB.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.stepIntoB.Enabled = False
        Me.stepIntoB.Image = CType(resources.GetObject(co(1280473179)), System.Drawing.Image)
        Me.stepIntoB.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.stepIntoB.Name = co(1280473165)
        Me.stepIntoB.Size = New System.Drawing.Size(23, 22)
        Me.stepIntoB.Text = co(1280473277)
        Me.stepIntoB.ToolTipText = co(1280473261)
        '
        'stepOverB
        '
        Me.stepOverB.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.stepOverB.Enabled = False
        Me.stepOverB.Image = CType(resources.GetObject(co(1280473245)), System.Drawing.Image)
        Me.stepOverB.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.stepOverB.Name = co(1280473335)
        Me.stepOverB.Size = New System.Drawing.Size(23, 22)
        Me.stepOverB.Text = co(1280473319)
        Me.stepOverB.ToolTipText = co(1280473303)
        '
        'stepOutB
        '
        Me.stepOutB.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.stepOutB.Enabled = False
        Me.stepOutB.Image = CType(resources.GetObject(co(1280473287)), System.Drawing.Image)
        Me.stepOutB.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.stepOutB.Name = co(1280472890)
        Me.stepOutB.Size = New System.Drawing.Size(23, 22)
        Me.stepOutB.Text = co(1280472875)
        Me.stepOutB.ToolTipText = co(1280472852)
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = co(1280472837)
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'saveb
        '
        Me.saveb.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.saveb.Image = CType(resources.GetObject(co(1280472931)), System.Drawing.Image)
        Me.saveb.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.saveb.Name = co(1280472913)
        Me.saveb.Size = New System.Drawing.Size(23, 22)
        Me.saveb.Text = co(1280472925)
        Me.saveb.ToolTipText = co(1280473014)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = co(1280472998)
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'toggleB
        '
        Me.toggleB.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toggleB.Image = CType(resources.GetObject(co(1280472988)), System.Drawing.Image)
        Me.toggleB.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toggleB.Name = co(1280473072)
        Me.toggleB.Size = New System.Drawing.Size(23, 22)
        Me.toggleB.Text = co(1280472925)
        Me.toggleB.ToolTipText = co(1280473058)
        '
        'prevB
        '
        Me.prevB.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.prevB.Image = CType(resources.GetObject(co(1280473044)), System.Drawing.Image)
        Me.prevB.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.prevB.Name = co(1280473034)
        Me.prevB.Size = New System.Drawing.Size(23, 22)
        Me.prevB.Text = co(1280472630)
        Me.prevB.ToolTipText = co(1280472623)
        '
        'nextB
        '
        Me.nextB.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.nextB.Image = CType(resources.GetObject(co(1280472583)), System.Drawing.Image)
        Me.nextB.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.nextB.Name = co(1280472693)
        Me.nextB.Size = New System.Drawing.Size(23, 22)
        Me.nextB.Text = co(1280472673)
        Me.nextB.ToolTipText = co(1280472666)
        '
        'saveenc
        '
        Me.saveenc.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.saveenc.Image = CType(resources.GetObject(co(1280472654)), System.Drawing.Image)
        Me.saveenc.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.saveenc.Name = co(1280472738)
        Me.saveenc.Size = New System.Drawing.Size(23, 22)
        Me.saveenc.Text = co(1280472925)
        Me.saveenc.ToolTipText = co(1280472748)
        Me.saveenc.Visible = False
        '
        'close1b
        '
        Me.close1b.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.close1b.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.close1b.Font = New System.Drawing.Font(co(1280472733), 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.close1b.Image = CType(resources.GetObject(co(1280472713)), System.Drawing.Image)
        Me.close1b.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.close1b.Margin = New System.Windows.Forms.Padding(0, 1, 3, 2)
        Me.close1b.Name = co(1280472829)
        Me.close1b.Size = New System.Drawing.Size(23, 22)
        Me.close1b.Text = co(1280472815)
        Me.close1b.ToolTipText = co(1280470671)
        '
        'Editor
        '
        Me.Controls.Add(Me.editorToolStrip)
        Me.Name = co(1280472791)
        Me.Size = New System.Drawing.Size(534, 301)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.editorToolStrip.ResumeLayout(False)
        Me.editorToolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents editorToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents toggleB As System.Windows.Forms.ToolStripButton
    Friend WithEvents prevB As System.Windows.Forms.ToolStripButton
    Friend WithEvents nextB As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents saveb As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents close1b As System.Windows.Forms.ToolStripButton
    Friend WithEvents saveenc As System.Windows.Forms.ToolStripButton
    Friend WithEvents loadB As System.Windows.Forms.ToolStripButton
    Friend WithEvents playB As System.Windows.Forms.ToolStripButton
    Friend WithEvents pauseB As System.Windows.Forms.ToolStripButton
    Friend WithEvents stop2B As System.Windows.Forms.ToolStripButton
    Friend WithEvents stepIntoB As System.Windows.Forms.ToolStripButton
    Friend WithEvents stepOverB As System.Windows.Forms.ToolStripButton
    Friend WithEvents stepOutB As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents runB As System.Windows.Forms.ToolStripButton
    Friend WithEvents debugB As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
End Class
