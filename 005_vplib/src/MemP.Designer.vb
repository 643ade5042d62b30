Partial Class MemP

    Private Sub InitializeComponent()
        Me.updm = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'updm
        '
        Me.updm.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.updm.Location = New System.Drawing.Point(70, 0)
        Me.updm.Name = "updm"
        Me.updm.Size = New System.Drawing.Size(75, 23)
        Me.updm.TabIndex = 0
        Me.updm.Text = "&Update"
        Me.updm.UseVisualStyleBackColor = True
        '
        'MemP
        '
        Me.Controls.Add(Me.updm)
        Me.Name = "MemP"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents updm As System.Windows.Forms.Button

End Class
