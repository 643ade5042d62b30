<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WidgetBgnd
    Inherits System.Windows.Forms.UserControl

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.rightclick = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AlignToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SetAsDefaultToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RevertToDefaultToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MatchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FontToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ColorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PointsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LabelsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SizeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SpaceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ScalePointsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OriginalAspectRatioToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.tttimer = New System.Windows.Forms.Timer(Me.components)
        Me.tooltip = New System.Windows.Forms.Label
        Me.SetParentToToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.rightclick.SuspendLayout()
        Me.SuspendLayout()
        '
        'rightclick
        '
        Me.rightclick.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeleteToolStripMenuItem, Me.SetAsDefaultToolStripMenuItem, Me.RevertToDefaultToolStripMenuItem, Me.MatchToolStripMenuItem, Me.AlignToolStripMenuItem, Me.SpaceToolStripMenuItem, Me.ScalePointsToolStripMenuItem, Me.OriginalAspectRatioToolStripMenuItem, Me.SetParentToToolStripMenuItem})
        Me.rightclick.Name = "rightclick"
        Me.rightclick.Size = New System.Drawing.Size(186, 202)
        '
        'AlignToolStripMenuItem
        '
        Me.AlignToolStripMenuItem.Name = "AlignToolStripMenuItem"
        Me.AlignToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.AlignToolStripMenuItem.Text = "Align"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'SetAsDefaultToolStripMenuItem
        '
        Me.SetAsDefaultToolStripMenuItem.Name = "SetAsDefaultToolStripMenuItem"
        Me.SetAsDefaultToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.SetAsDefaultToolStripMenuItem.Text = "Add to Default"
        '
        'RevertToDefaultToolStripMenuItem
        '
        Me.RevertToDefaultToolStripMenuItem.Name = "RevertToDefaultToolStripMenuItem"
        Me.RevertToDefaultToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.RevertToDefaultToolStripMenuItem.Text = "Revert To Default"
        '
        'MatchToolStripMenuItem
        '
        Me.MatchToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FontToolStripMenuItem, Me.ColorToolStripMenuItem, Me.PointsToolStripMenuItem, Me.LabelsToolStripMenuItem, Me.SizeToolStripMenuItem})
        Me.MatchToolStripMenuItem.Name = "MatchToolStripMenuItem"
        Me.MatchToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.MatchToolStripMenuItem.Text = "Match"
        '
        'FontToolStripMenuItem
        '
        Me.FontToolStripMenuItem.Name = "FontToolStripMenuItem"
        Me.FontToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.FontToolStripMenuItem.Text = "Font"
        '
        'ColorToolStripMenuItem
        '
        Me.ColorToolStripMenuItem.Name = "ColorToolStripMenuItem"
        Me.ColorToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.ColorToolStripMenuItem.Text = "Color"
        '
        'PointsToolStripMenuItem
        '
        Me.PointsToolStripMenuItem.Name = "PointsToolStripMenuItem"
        Me.PointsToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.PointsToolStripMenuItem.Text = "Points"
        '
        'LabelsToolStripMenuItem
        '
        Me.LabelsToolStripMenuItem.Name = "LabelsToolStripMenuItem"
        Me.LabelsToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.LabelsToolStripMenuItem.Text = "Labels"
        '
        'SizeToolStripMenuItem
        '
        Me.SizeToolStripMenuItem.Name = "SizeToolStripMenuItem"
        Me.SizeToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.SizeToolStripMenuItem.Text = "Size"
        '
        'SpaceToolStripMenuItem
        '
        Me.SpaceToolStripMenuItem.Name = "SpaceToolStripMenuItem"
        Me.SpaceToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.SpaceToolStripMenuItem.Text = "Space Equally"
        '
        'ScalePointsToolStripMenuItem
        '
        Me.ScalePointsToolStripMenuItem.Name = "ScalePointsToolStripMenuItem"
        Me.ScalePointsToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.ScalePointsToolStripMenuItem.Text = "Scale Points"
        '
        'OriginalAspectRatioToolStripMenuItem
        '
        Me.OriginalAspectRatioToolStripMenuItem.Name = "OriginalAspectRatioToolStripMenuItem"
        Me.OriginalAspectRatioToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.OriginalAspectRatioToolStripMenuItem.Text = "Original Aspect Ratio"
        '
        'tooltip
        '
        Me.tooltip.AutoSize = True
        Me.tooltip.BackColor = System.Drawing.Color.White
        Me.tooltip.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tooltip.Location = New System.Drawing.Point(342, 254)
        Me.tooltip.Name = "tooltip"
        Me.tooltip.Size = New System.Drawing.Size(41, 15)
        Me.tooltip.TabIndex = 1
        Me.tooltip.Text = "Label1"
        Me.tooltip.Visible = False
        '
        'SetParentToToolStripMenuItem
        '
        Me.SetParentToToolStripMenuItem.Name = "SetParentToToolStripMenuItem"
        Me.SetParentToToolStripMenuItem.Size = New System.Drawing.Size(185, 22)
        Me.SetParentToToolStripMenuItem.Text = "Set Parent To"
        '
        'WidgetBgnd
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ContextMenuStrip = Me.rightclick
        Me.Controls.Add(Me.tooltip)
        Me.Name = "WidgetBgnd"
        Me.Size = New System.Drawing.Size(563, 344)
        Me.rightclick.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rightclick As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AlignToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetAsDefaultToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RevertToDefaultToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MatchToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FontToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PointsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LabelsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SizeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpaceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScalePointsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OriginalAspectRatioToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tttimer As System.Windows.Forms.Timer
    Friend WithEvents tooltip As System.Windows.Forms.Label
    Friend WithEvents SetParentToToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
