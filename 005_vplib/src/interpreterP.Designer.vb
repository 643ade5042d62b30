Partial Class interpreterP
  Inherits DebItem

  Friend WithEvents tt As TextBox

  Private Sub InitializeComponent()
    tt = new TextBox

    SuspendLayout()

    tt.AcceptsReturn = True
    tt.AcceptsTab = True
    tt.Dock = System.Windows.Forms.DockStyle.Fill
    tt.Location = New System.Drawing.Point(0, 0)
    tt.Multiline = True
    tt.Name = co(1280469730)
    tt.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
    tt.Size = New System.Drawing.Size(150, 150)
    tt.TabIndex = 0
    tt.WordWrap = False
    AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Controls.Add(tt)
    Name = co(1280469737)

    ResumeLayout(False)
    PerformLayout()
  End Sub
End Class
