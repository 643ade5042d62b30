<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Plugins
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
    Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
    Me.OK_Button = New System.Windows.Forms.Button
    Me.Cancel_Button = New System.Windows.Forms.Button
    Me.pL = New System.Windows.Forms.ListBox
    Me.addB = New System.Windows.Forms.Button
    Me.infoB = New System.Windows.Forms.Button
    Me.delB = New System.Windows.Forms.Button
    Me.TableLayoutPanel1.SuspendLayout()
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
    Me.TableLayoutPanel1.Location = New System.Drawing.Point(238, 170)
    Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
    Me.TableLayoutPanel1.RowCount = 1
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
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
    Me.OK_Button.Text = "Quit"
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
    '
    'pL
    '
    Me.pL.FormattingEnabled = True
    Me.pL.HorizontalScrollbar = True
    Me.pL.Location = New System.Drawing.Point(31, 37)
    Me.pL.Name = "pL"
    Me.pL.Size = New System.Drawing.Size(191, 160)
    Me.pL.TabIndex = 1
    '
    'addB
    '
    Me.addB.Location = New System.Drawing.Point(240, 37)
    Me.addB.Name = "addB"
    Me.addB.Size = New System.Drawing.Size(147, 28)
    Me.addB.TabIndex = 2
    Me.addB.Text = "Install new ... "
    Me.addB.UseVisualStyleBackColor = True
    '
    'infoB
    '
    Me.infoB.Location = New System.Drawing.Point(240, 71)
    Me.infoB.Name = "infoB"
    Me.infoB.Size = New System.Drawing.Size(147, 28)
    Me.infoB.TabIndex = 3
    Me.infoB.Text = "Info ..."
    Me.infoB.UseVisualStyleBackColor = True
    '
    'delB
    '
    Me.delB.Location = New System.Drawing.Point(240, 105)
    Me.delB.Name = "delB"
    Me.delB.Size = New System.Drawing.Size(147, 28)
    Me.delB.TabIndex = 4
    Me.delB.Text = "Delete"
    Me.delB.UseVisualStyleBackColor = True
    '
    'Plugins
    '
    Me.AcceptButton = Me.OK_Button
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.CancelButton = Me.Cancel_Button
    Me.ClientSize = New System.Drawing.Size(396, 211)
    Me.Controls.Add(Me.delB)
    Me.Controls.Add(Me.infoB)
    Me.Controls.Add(Me.addB)
    Me.Controls.Add(Me.pL)
    Me.Controls.Add(Me.TableLayoutPanel1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "Plugins"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Plugins"
    Me.TableLayoutPanel1.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents OK_Button As System.Windows.Forms.Button
  Friend WithEvents Cancel_Button As System.Windows.Forms.Button
  Friend WithEvents pL As System.Windows.Forms.ListBox
  Friend WithEvents addB As System.Windows.Forms.Button
  Friend WithEvents infoB As System.Windows.Forms.Button
  Friend WithEvents delB As System.Windows.Forms.Button

End Class
