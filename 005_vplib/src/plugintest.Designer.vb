<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class plugintest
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
        Me.components = New System.ComponentModel.Container
        Me.tttimer = New System.Windows.Forms.Timer(Me.components)
        Me.tsp = New System.Windows.Forms.ToolStripContainer
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ToolStripTextBox1 = New System.Windows.Forms.ToolStripTextBox
        Me.mToolStrip = New System.Windows.Forms.ToolStrip
        Me.tsp.ContentPanel.SuspendLayout()
        Me.tsp.TopToolStripPanel.SuspendLayout()
        Me.tsp.SuspendLayout()
        Me.mToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'tsp
        '
        Me.tsp.BottomToolStripPanelVisible = False
        '
        'tsp.ContentPanel
        '
        Me.tsp.ContentPanel.Controls.Add(Me.Panel1)
        Me.tsp.ContentPanel.Size = New System.Drawing.Size(744, 380)
        Me.tsp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tsp.LeftToolStripPanelVisible = False
        Me.tsp.Location = New System.Drawing.Point(0, 0)
        Me.tsp.Name = "tsp"
        Me.tsp.RightToolStripPanelVisible = False
        Me.tsp.Size = New System.Drawing.Size(744, 405)
        Me.tsp.TabIndex = 0
        Me.tsp.Text = "ToolStripContainer1"
        '
        'tsp.TopToolStripPanel
        '
        Me.tsp.TopToolStripPanel.Controls.Add(Me.mToolStrip)
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(744, 380)
        Me.Panel1.TabIndex = 1
        '
        'ToolStripTextBox1
        '
        Me.ToolStripTextBox1.Name = "ToolStripTextBox1"
        Me.ToolStripTextBox1.Size = New System.Drawing.Size(100, 25)
        '
        'mToolStrip
        '
        Me.mToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.mToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripTextBox1})
        Me.mToolStrip.Location = New System.Drawing.Point(3, 0)
        Me.mToolStrip.Name = "mToolStrip"
        Me.mToolStrip.Size = New System.Drawing.Size(114, 25)
        Me.mToolStrip.TabIndex = 0
        '
        'plugintest
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(744, 405)
        Me.Controls.Add(Me.tsp)
        Me.Name = "plugintest"
        Me.Text = "Dataset Analysis"
        Me.tsp.ContentPanel.ResumeLayout(False)
        Me.tsp.TopToolStripPanel.ResumeLayout(False)
        Me.tsp.TopToolStripPanel.PerformLayout()
        Me.tsp.ResumeLayout(False)
        Me.tsp.PerformLayout()
        Me.mToolStrip.ResumeLayout(False)
        Me.mToolStrip.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tttimer As System.Windows.Forms.Timer
    Friend WithEvents tsp As System.Windows.Forms.ToolStripContainer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents mToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripTextBox1 As System.Windows.Forms.ToolStripTextBox

End Class
