<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StreamC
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
        Me.ftpHost = New System.Windows.Forms.TextBox
        Me.ftpPath = New System.Windows.Forms.TextBox
        Me.ftpUser = New System.Windows.Forms.TextBox
        Me.ftpPass = New System.Windows.Forms.TextBox
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.SaveC = New System.Windows.Forms.CheckBox
        Me.UploadC = New System.Windows.Forms.CheckBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.secT = New System.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.ExecuteC = New System.Windows.Forms.CheckBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.executeFile = New System.Windows.Forms.TextBox
        Me.saveFileT = New System.Windows.Forms.TextBox
        Me.BrowseS = New System.Windows.Forms.Button
        Me.BrowseE = New System.Windows.Forms.Button
        Me.AppendC = New System.Windows.Forms.CheckBox
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(183, 268)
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
        Me.OK_Button.Text = "OK"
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
        'ftpHost
        '
        Me.ftpHost.Location = New System.Drawing.Point(157, 147)
        Me.ftpHost.Name = "ftpHost"
        Me.ftpHost.Size = New System.Drawing.Size(113, 20)
        Me.ftpHost.TabIndex = 2
        Me.ftpHost.Text = "rsfs.io.reading.ac.uk"
        '
        'ftpPath
        '
        Me.ftpPath.Location = New System.Drawing.Point(157, 171)
        Me.ftpPath.Name = "ftpPath"
        Me.ftpPath.Size = New System.Drawing.Size(113, 20)
        Me.ftpPath.TabIndex = 6
        Me.ftpPath.Text = "ic.blogr.php"
        '
        'ftpUser
        '
        Me.ftpUser.Location = New System.Drawing.Point(157, 195)
        Me.ftpUser.Name = "ftpUser"
        Me.ftpUser.Size = New System.Drawing.Size(113, 20)
        Me.ftpUser.TabIndex = 8
        '
        'ftpPass
        '
        Me.ftpPass.Location = New System.Drawing.Point(157, 220)
        Me.ftpPass.Name = "ftpPass"
        Me.ftpPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.ftpPass.Size = New System.Drawing.Size(113, 20)
        Me.ftpPass.TabIndex = 10
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Button1, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Button2, 1, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(183, 268)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel2.TabIndex = 0
        '
        'Button1
        '
        Me.Button1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button1.Location = New System.Drawing.Point(3, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(67, 23)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "OK"
        '
        'Button2
        '
        Me.Button2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button2.Location = New System.Drawing.Point(76, 3)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(67, 23)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "Cancel"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(87, 152)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(64, 13)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "ftp server : "
        '
        'SaveC
        '
        Me.SaveC.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.SaveC.Location = New System.Drawing.Point(12, 25)
        Me.SaveC.Name = "SaveC"
        Me.SaveC.Size = New System.Drawing.Size(267, 34)
        Me.SaveC.TabIndex = 3
        Me.SaveC.Text = "Save streaming data to file (see available settings by selecting Open-&>Options)" & _
            ""
        Me.SaveC.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.SaveC.UseVisualStyleBackColor = True
        '
        'UploadC
        '
        Me.UploadC.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.UploadC.Location = New System.Drawing.Point(12, 124)
        Me.UploadC.Name = "UploadC"
        Me.UploadC.Size = New System.Drawing.Size(139, 19)
        Me.UploadC.TabIndex = 4
        Me.UploadC.Text = "upload latest ini"
        Me.UploadC.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.UploadC.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(87, 176)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(32, 13)
        Me.Label8.TabIndex = 5
        Me.Label8.Text = "path:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(87, 200)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(58, 13)
        Me.Label9.TabIndex = 7
        Me.Label9.Text = "username:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(87, 225)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(53, 13)
        Me.Label10.TabIndex = 9
        Me.Label10.Text = "password:"
        '
        'secT
        '
        Me.secT.Location = New System.Drawing.Point(224, 6)
        Me.secT.Name = "secT"
        Me.secT.Size = New System.Drawing.Size(46, 20)
        Me.secT.TabIndex = 12
        Me.secT.Text = "30"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(276, 9)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(50, 13)
        Me.Label12.TabIndex = 13
        Me.Label12.Text = "seconds"
        '
        'ExecuteC
        '
        Me.ExecuteC.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ExecuteC.Location = New System.Drawing.Point(12, 75)
        Me.ExecuteC.Name = "ExecuteC"
        Me.ExecuteC.Size = New System.Drawing.Size(267, 34)
        Me.ExecuteC.TabIndex = 14
        Me.ExecuteC.Text = "Execute script:"
        Me.ExecuteC.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ExecuteC.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(9, 9)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(199, 13)
        Me.Label13.TabIndex = 15
        Me.Label13.Text = "Repeatedly run stream (every n seconds)"
        '
        'executeFile
        '
        Me.executeFile.Location = New System.Drawing.Point(157, 89)
        Me.executeFile.Name = "executeFile"
        Me.executeFile.Size = New System.Drawing.Size(113, 20)
        Me.executeFile.TabIndex = 16
        '
        'saveFileT
        '
        Me.saveFileT.Location = New System.Drawing.Point(157, 48)
        Me.saveFileT.Name = "saveFileT"
        Me.saveFileT.Size = New System.Drawing.Size(113, 20)
        Me.saveFileT.TabIndex = 17
        '
        'BrowseS
        '
        Me.BrowseS.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BrowseS.Location = New System.Drawing.Point(276, 46)
        Me.BrowseS.Name = "BrowseS"
        Me.BrowseS.Size = New System.Drawing.Size(62, 23)
        Me.BrowseS.TabIndex = 18
        Me.BrowseS.Text = "Browse"
        '
        'BrowseE
        '
        Me.BrowseE.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.BrowseE.Location = New System.Drawing.Point(276, 89)
        Me.BrowseE.Name = "BrowseE"
        Me.BrowseE.Size = New System.Drawing.Size(62, 23)
        Me.BrowseE.TabIndex = 19
        Me.BrowseE.Text = "Browse"
        '
        'AppendC
        '
        Me.AppendC.AutoSize = True
        Me.AppendC.Location = New System.Drawing.Point(88, 51)
        Me.AppendC.Name = "AppendC"
        Me.AppendC.Size = New System.Drawing.Size(63, 17)
        Me.AppendC.TabIndex = 20
        Me.AppendC.Text = "append"
        Me.AppendC.UseVisualStyleBackColor = True
        '
        'StreamC
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(341, 309)
        Me.Controls.Add(Me.AppendC)
        Me.Controls.Add(Me.BrowseE)
        Me.Controls.Add(Me.BrowseS)
        Me.Controls.Add(Me.saveFileT)
        Me.Controls.Add(Me.executeFile)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.ExecuteC)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.secT)
        Me.Controls.Add(Me.ftpPass)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.ftpUser)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.ftpPath)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.UploadC)
        Me.Controls.Add(Me.SaveC)
        Me.Controls.Add(Me.ftpHost)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "StreamC"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Stream data"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents ftpHost As System.Windows.Forms.TextBox
    Friend WithEvents ftpPath As System.Windows.Forms.TextBox
    Friend WithEvents ftpUser As System.Windows.Forms.TextBox
    Friend WithEvents ftpPass As System.Windows.Forms.TextBox
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents SaveC As System.Windows.Forms.CheckBox
    Friend WithEvents UploadC As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents secT As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents ExecuteC As System.Windows.Forms.CheckBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents executeFile As System.Windows.Forms.TextBox
    Friend WithEvents saveFileT As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents BrowseS As System.Windows.Forms.Button
    Friend WithEvents BrowseE As System.Windows.Forms.Button
    Friend WithEvents AppendC As System.Windows.Forms.CheckBox
End Class
