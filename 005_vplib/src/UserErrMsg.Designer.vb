<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserErrMsg
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.panelDevider = New System.Windows.Forms.Panel
    Me.t = New System.Windows.Forms.RichTextBox
    Me.OK_Button = New System.Windows.Forms.Button
    Me.link = New System.Windows.Forms.LinkLabel
    Me.Label = New System.Windows.Forms.Label
    Me.SuspendLayout()
    '
    'panelDevider
    '
    Me.panelDevider.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.panelDevider.Dock = System.Windows.Forms.DockStyle.Top
    Me.panelDevider.Location = New System.Drawing.Point(0, 0)
    Me.panelDevider.Name = "panelDevider"
    Me.panelDevider.Size = New System.Drawing.Size(457, 2)
    Me.panelDevider.TabIndex = 10
    '
    't
    '
    Me.t.BorderStyle = System.Windows.Forms.BorderStyle.None
    Me.t.HideSelection = False
    Me.t.Location = New System.Drawing.Point(5, 6)
    Me.t.Name = "t"
    Me.t.ReadOnly = True
    Me.t.Size = New System.Drawing.Size(447, 197)
    Me.t.TabIndex = 20
    Me.t.Text = ""
    '
    'OK_Button
    '
    Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
    Me.OK_Button.Location = New System.Drawing.Point(240, 254)
    Me.OK_Button.Name = "OK_Button"
    Me.OK_Button.Size = New System.Drawing.Size(215, 29)
    Me.OK_Button.TabIndex = 2
    Me.OK_Button.Text = "back"
    '
    'link
    '
    Me.link.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.link.AutoSize = True
    Me.link.Location = New System.Drawing.Point(43, 224)
    Me.link.Name = "link"
    Me.link.Size = New System.Drawing.Size(59, 13)
    Me.link.TabIndex = 26
    Me.link.TabStop = True
    Me.link.Text = "LinkLabel1"
    '
    'Label
    '
    Me.Label.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.Label.AutoSize = True
    Me.Label.Location = New System.Drawing.Point(12, 206)
    Me.Label.Name = "Label"
    Me.Label.Size = New System.Drawing.Size(273, 13)
    Me.Label.TabIndex = 25
    Me.Label.Text = "Server responce (click on the link to view full responce page):"
    '
    'UserErrMsg
    '
    Me.AcceptButton = Me.OK_Button
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(457, 286)
    Me.Controls.Add(Me.link)
    Me.Controls.Add(Me.Label)
    Me.Controls.Add(Me.OK_Button)
    Me.Controls.Add(Me.t)
    Me.Controls.Add(Me.panelDevider)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "UserErrMsg"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "ERROR. Server responce:"
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Private WithEvents panelDevider As System.Windows.Forms.Panel
  Friend WithEvents t As System.Windows.Forms.RichTextBox
  Friend WithEvents OK_Button As System.Windows.Forms.Button
  Friend WithEvents link As System.Windows.Forms.LinkLabel
  Friend WithEvents Label As System.Windows.Forms.Label
End Class
