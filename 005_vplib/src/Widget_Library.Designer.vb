<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Widget_Library
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.closeB = New System.Windows.Forms.Button
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.propbox = New System.Windows.Forms.GroupBox
        Me.allw = New System.Windows.Forms.ComboBox
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.WidgetsG = New System.Windows.Forms.GroupBox
        Me.xml = New System.Windows.Forms.ListView
        Me.resizeP = New System.Windows.Forms.Panel
        Me.newB = New System.Windows.Forms.Button
        Me.saveB = New System.Windows.Forms.Button
        Me.resizeB = New System.Windows.Forms.Button
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.propbox.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.WidgetsG.SuspendLayout()
        Me.resizeP.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(79, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Properties of"
        '
        'closeB
        '
        Me.closeB.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.closeB.Font = New System.Drawing.Font("Wingdings 2", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.closeB.Location = New System.Drawing.Point(308, 0)
        Me.closeB.Margin = New System.Windows.Forms.Padding(0)
        Me.closeB.Name = "closeB"
        Me.closeB.Size = New System.Drawing.Size(14, 21)
        Me.closeB.TabIndex = 2
        Me.closeB.Text = ""
        Me.closeB.UseVisualStyleBackColor = True
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 83)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.propbox)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.SplitContainer1)
        Me.SplitContainer2.Size = New System.Drawing.Size(322, 539)
        Me.SplitContainer2.SplitterDistance = 262
        Me.SplitContainer2.TabIndex = 27
        '
        'propbox
        '
        Me.propbox.Controls.Add(Me.allw)
        Me.propbox.Location = New System.Drawing.Point(0, 0)
        Me.propbox.Name = "propbox"
        Me.propbox.Size = New System.Drawing.Size(322, 249)
        Me.propbox.TabIndex = 30
        Me.propbox.TabStop = False
        Me.propbox.Text = "Properties"
        '
        'allw
        '
        Me.allw.Dock = System.Windows.Forms.DockStyle.Top
        Me.allw.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.allw.FormattingEnabled = True
        Me.allw.Location = New System.Drawing.Point(3, 16)
        Me.allw.Name = "allw"
        Me.allw.Size = New System.Drawing.Size(316, 21)
        Me.allw.TabIndex = 1
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.WidgetsG)
        Me.SplitContainer1.Panel2Collapsed = True
        Me.SplitContainer1.Size = New System.Drawing.Size(322, 273)
        Me.SplitContainer1.SplitterDistance = 149
        Me.SplitContainer1.TabIndex = 27
        '
        'WidgetsG
        '
        Me.WidgetsG.Controls.Add(Me.xml)
        Me.WidgetsG.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WidgetsG.Location = New System.Drawing.Point(0, 0)
        Me.WidgetsG.Name = "WidgetsG"
        Me.WidgetsG.Size = New System.Drawing.Size(322, 273)
        Me.WidgetsG.TabIndex = 0
        Me.WidgetsG.TabStop = False
        Me.WidgetsG.Text = "Widget Library"
        '
        'xml
        '
        Me.xml.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xml.FullRowSelect = True
        Me.xml.Location = New System.Drawing.Point(3, 16)
        Me.xml.MultiSelect = False
        Me.xml.Name = "xml"
        Me.xml.Size = New System.Drawing.Size(316, 254)
        Me.xml.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.xml.TabIndex = 1
        Me.xml.TileSize = New System.Drawing.Size(56, 14)
        Me.xml.UseCompatibleStateImageBehavior = False
        Me.xml.View = System.Windows.Forms.View.Tile
        '
        'resizeP
        '
        Me.resizeP.Controls.Add(Me.resizeB)
        Me.resizeP.Controls.Add(Me.newB)
        Me.resizeP.Controls.Add(Me.saveB)
        Me.resizeP.Controls.Add(Me.Label1)
        Me.resizeP.Controls.Add(Me.closeB)
        Me.resizeP.Dock = System.Windows.Forms.DockStyle.Top
        Me.resizeP.Location = New System.Drawing.Point(0, 0)
        Me.resizeP.Name = "resizeP"
        Me.resizeP.Size = New System.Drawing.Size(322, 77)
        Me.resizeP.TabIndex = 28
        '
        'newB
        '
        Me.newB.Location = New System.Drawing.Point(3, 20)
        Me.newB.Name = "newB"
        Me.newB.Size = New System.Drawing.Size(75, 23)
        Me.newB.TabIndex = 4
        Me.newB.Text = "New"
        Me.newB.UseVisualStyleBackColor = True
        '
        'saveB
        '
        Me.saveB.Location = New System.Drawing.Point(84, 20)
        Me.saveB.Name = "saveB"
        Me.saveB.Size = New System.Drawing.Size(75, 23)
        Me.saveB.TabIndex = 3
        Me.saveB.Text = "Save"
        Me.saveB.UseVisualStyleBackColor = True
        '
        'resizeB
        '
        Me.resizeB.Location = New System.Drawing.Point(3, 49)
        Me.resizeB.Name = "resizeB"
        Me.resizeB.Size = New System.Drawing.Size(156, 23)
        Me.resizeB.TabIndex = 5
        Me.resizeB.Text = "Resize page to fit"
        Me.resizeB.UseVisualStyleBackColor = True
        '
        'Widget_Library
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.resizeP)
        Me.Controls.Add(Me.SplitContainer2)
        Me.Name = "Widget_Library"
        Me.Size = New System.Drawing.Size(322, 622)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.ResumeLayout(False)
        Me.propbox.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.WidgetsG.ResumeLayout(False)
        Me.resizeP.ResumeLayout(False)
        Me.resizeP.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents closeB As System.Windows.Forms.Button
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents propbox As System.Windows.Forms.GroupBox
    Friend WithEvents allw As System.Windows.Forms.ComboBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents WidgetsG As System.Windows.Forms.GroupBox
    Friend WithEvents xml As System.Windows.Forms.ListView
    Friend WithEvents resizeP As System.Windows.Forms.Panel
    Friend WithEvents newB As System.Windows.Forms.Button
    Friend WithEvents saveB As System.Windows.Forms.Button
    Friend WithEvents resizeB As System.Windows.Forms.Button

End Class
