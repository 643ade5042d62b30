' A panel that lists files with a fixed set of extensions from one folder, with a drop-down of
' remembered folders and a Browse button. newDir picks a folder that exists, saves it to E.firmdir
' and E.otherfirmware, and calls fillList to rebuild fileL and set lastDir. upd then copies
' E.otherfirmware into pathL and the combo, and fileL into the list view, rebuilding each control
' only when its contents differ. A FileSystemWatcher that upd points at lastDir rescans when files
' are created or deleted. The incombo flag keeps changeDir from reacting while code sets the combo
' selection.
Imports vpwidget
Imports vpwidget.Forms

Public Class filesP
    Inherits DebItem
    ''' <summary>
    ''' Folder last scanned by fillList; upd points the watcher at it and selects it in the combo.
    ''' </summary>
    Dim lastDir As String
    ''' <summary>
    ''' Full folder paths in combo order, so combo index i maps to pathL(i); upd refills it from
    ''' E.otherfirmware.
    ''' </summary>
    Public pathL As New List(Of String)
    Public fileL As New List(Of String)
    ''' <summary>
    ''' True while code changes the combo's selection, so changeDir ignores those
    ''' SelectedIndexChanged events.
    ''' </summary>
    Dim incombo As Boolean
    Dim FileSysWatch As IO.FileSystemWatcher

    Public Sub New()

        InitializeComponent()

        ' Only file and folder name changes are watched, and SynchronizingObject makes the
        ' handlers run on this control's thread; Path is set later, in upd.
        FileSysWatch = New IO.FileSystemWatcher
        With FileSysWatch
            .NotifyFilter = IO.NotifyFilters.DirectoryName
            .NotifyFilter = .NotifyFilter Or IO.NotifyFilters.FileName
            .SynchronizingObject = Me
            AddHandler FileSysWatch.Created, AddressOf FileSysWatch_Event
            AddHandler FileSysWatch.Deleted, AddressOf FileSysWatch_Event
        End With

        ' Add any initialization after the InitializeComponent() call.
        mFileV = New ListView
        browseB = New Button
        mPathCB = New ComboBox
        fbd = New FolderBrowserDialog
        Me.SuspendLayout()
        ' 
        ' LView
        ' 
        mFileV.Size = New System.Drawing.Size(224, 217)
        mFileV.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        mFileV.Location = New System.Drawing.Point(-1, 20)
        mFileV.Name = "LView"
        mFileV.HeaderStyle = ColumnHeaderStyle.None
        mFileV.TabIndex = 0
        mFileV.UseCompatibleStateImageBehavior = False
        mFileV.View = System.Windows.Forms.View.Details
        mFileV.HideSelection = False
        ' 
        ' browseB
        ' 
        browseB.Anchor = CType(System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        browseB.Location = New System.Drawing.Point(172, 0)
        browseB.Name = "browseB"
        browseB.Size = New System.Drawing.Size(52, 19)
        browseB.TabIndex = 1
        browseB.Text = "Browse"
        browseB.UseVisualStyleBackColor = True
        browseB.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        ' 
        ' pathCB
        ' 
        mPathCB.FormattingEnabled = True
        mPathCB.Location = New System.Drawing.Point(-1, -1)
        mPathCB.Name = "pathCB"
        mPathCB.Size = New System.Drawing.Size(176, 21)
        mPathCB.DropDownStyle = ComboBoxStyle.DropDownList
        mPathCB.TabIndex = 2
        mPathCB.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        ' 
        ' FilesP
        ' 
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(mPathCB)
        Me.Controls.Add(browseB)
        Me.Controls.Add(mFileV)
        Me.Name = "FilesP"
        Me.Size = New System.Drawing.Size(222, 238)
        ' Passing Nothing fails the Directory.Exists test, so the saved folder or a fallback is
        ' used; the controls are filled only when upd runs.
        newDir(Nothing)
        Me.ResumeLayout(False)

    End Sub

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        Try
            ' Tag holds the full path. With nothing selected, SelectedItems(0) throws and the
            ' Catch stays silent because the count is zero.
            IO.File.Delete(mFileV.SelectedItems(0).Tag)
            newDir(lastDir)
            upd()
        Catch ex As Exception
            If mFileV.SelectedItems.Count > 0 Then System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub LView_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mFileV.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ContextMenuStrip1.Show(Me, e.Location)
        End If
    End Sub

    Private Sub FileSysWatch_Event(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs)
        If noupd Then Return
        fillList(lastDir)
        upd()
    End Sub

    Public Sub newDir(ByVal s As String)
        ' Fallback order: the given folder, then E.firmdir, then the first entry of
        ' E.otherfirmware, then userdir\firmware, which is used without an existence check.
        If Not IO.Directory.Exists(s) Then
            s = E.firmdir
            If Not IO.Directory.Exists(s) Then
                s = split(E.otherfirmware, ";")(0)
                If Not IO.Directory.Exists(s) Then s = pcmb(extd.userdir, "firmware")
            End If
        End If
        E.firmdir = s

        ' A folder already in the list (compared case-insensitively) is only rescanned. For
        ' example, with "C:\A;C:\B" and s = "c:\b", nothing is appended.
        For Each sa In split(E.otherfirmware, ";")
            If s.ToLower <> sa.ToLower Then Continue For
            fillList(s)
            E.Save()
            Return
        Next
        ' Appends to pathL, which upd filled from E.otherfirmware, and writes the joined list
        ' back.
        pathL.Add(s)
        E.otherfirmware = joinc(pathL, ";")
        fillList(s)
        E.Save()
    End Sub

    Private Sub fillList(ByVal n As String)
        Dim di = New IO.DirectoryInfo(n)
        Dim fia As IO.FileInfo()
        Dim fi As IO.FileInfo
        Dim fd As ExtData.firmwareData = Nothing
        fileL.Clear()
        Try
            ' Each pattern gets its own GetFiles call. An exception, such as a missing folder,
            ' ends the scan with whatever was already collected, and lastDir is still set.
            For Each sa In "*.evo,*.vcz,*.vci,*.vcd,*.bolin,*.dlx,*.phex,*.fr,*.atcx,*.pal,*.atcd".Split(","c)
                fia = di.GetFiles(sa)
                For Each fi In fia
                    ' Matched by exact, case-sensitive name.
                    If fi.Name = "neb.vcz" Then Continue For
                    fileL.Add(fi.FullName)
                Next
            Next
        Catch
        End Try
        ' All entries share one folder, so sorting the full paths orders them by file name.
        fileL.Sort()
        lastDir = n
    End Sub

    Public Overrides Sub upd()
        Dim ch As ColumnHeader
        Dim changed As Boolean
        Dim d As String()
        Dim i As Integer
        Dim li As ListViewItem
        Dim la As List(Of String)
        Dim llm As List(Of ListViewItem)
        Dim index As Integer
        Dim [short] As String
        Try
            llm = New List(Of ListViewItem)
            ch = New ColumnHeader
            Try
                ' Setting Path throws for a missing or empty folder; the error is swallowed and
                ' the watcher keeps its previous state.
                FileSysWatch.Path = lastDir
                FileSysWatch.EnableRaisingEvents = True
            Catch ex As Exception

            End Try
            changed = False
            la = New List(Of String)
            pathL.Clear()
            index = -1

            ' i starts at 0. The combo is marked for rebuild when an entry has no item at its
            ' position or its shortened text differs from that item's text. Shortening depends on
            ' the combo's width, which is why a resize changes the entries.
            For Each n In split(E.otherfirmware, ";")
                [short] = extd.makeFileShort(n, mPathCB.Width - 20, mPathCB.Font)
                If i >= mPathCB.Items.Count OrElse _
                          [short] <> mPathCB.Items.Item(i).ToString Then
                    changed = True
                End If
                ' index stays -1 when lastDir is not in the list, which leaves the combo with no
                ' selection.
                If String.Equals(n, lastDir, StringComparison.CurrentCultureIgnoreCase) Then index = i
                la.Add([short])
                pathL.Add(n)
                i += 1
            Next
            i = 0
            If changed Then
                mPathCB.Items.Clear()
                incombo = True
                mPathCB.Items.AddRange(la.ToArray)
                mPathCB.SelectedIndex = index
                incombo = False
            Else
                If mPathCB.SelectedIndex <> index Then
                    incombo = True
                    mPathCB.SelectedIndex = index
                    incombo = False
                End If
            End If
            i = 0
            With mFileV
                ' A rebuild happens when the counts differ or a tag at the same position differs.
                ' Items are built on every call but used only for a rebuild.
                changed = fileL.Count <> .Items.Count()
                index = -1
                d = fileL.ToArray
                For Each tfp In d
                    li = New ListViewItem(IO.Path.GetFileName(tfp))
                    li.Tag = tfp
                    If i < .Items.Count _
                           AndAlso _
                          tfp <> CStr(.Items(i).Tag) Then
                        changed = True

                    End If
                    llm.Add(li)
                    ' Selects the file whose path equals mEditor.mdata.fn.
                    If tfp = mEditor.mdata.fn Then index = i
                    i += 1
                Next
                If changed Then
                    .BeginUpdate()
                    ' Clear also removes the columns, so the single header column is added again,
                    ' 22 pixels narrower than the view.
                    .Clear()
                    .Items.AddRange(llm.ToArray)
                    ch.Text = "Hardware"
                    ch.Width = mFileV.Width - 22

                    .Columns.Add(ch)
                    .EndUpdate()
                End If
                .SelectedIndices.Clear()
                ' Only the matching item is selected and scrolled into view; with index -1 the
                ' view is left with no selection.
                If .Items.Count > 0 And index > -1 Then
                    .Items(index).Selected() = True
                    .Items(index).EnsureVisible()
                End If
            End With
        Catch ex As Exception
            Tracer("filesP.upd() " & ex.Message, 0)
        End Try
    End Sub

 
    Private Sub filesP_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Try
            ' Keeps Browse flush with the right edge and lets the combo fill the rest. upd then
            ' shortens the paths again for the new width.
            browseB.Left = Me.Width - browseB.Width
            mPathCB.Width = browseB.Left - 2
            If mFileV.Columns.Count > 0 Then
                mFileV.Columns.Item(0).Width = mFileV.Width - 22
            End If
            upd()
        Catch ex As Exception
            Tracer("filesP_Resize() " & ex.Message, 0)
        End Try


    End Sub

    Private Sub getFolder(ByVal sender As Object, ByVal e As System.EventArgs) Handles browseB.Click
        With fbd
            .SelectedPath = extd.dir
            If .ShowDialog(Globals.mf) = DialogResult.OK Then
                ' Held across newDir and upd so the combo changes they cause do not call changeDir
                ' again.
                incombo = True

                newDir(.SelectedPath)
                upd()
                incombo = False

            End If
        End With
    End Sub

    Private Sub changeMode(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mFileV.DoubleClick
        ' Passes the item's full path from Tag; with no selection, SelectedItems(0) throws.
        mdbg.selectFile(mFileV.SelectedItems(0).Tag, String.Empty)
    End Sub

    Private Sub changeDir(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mPathCB.SelectedIndexChanged
        Try
            If incombo Then Exit Sub
            If mPathCB.SelectedIndex = -1 Then Exit Sub
            ' Goes through pathL because the combo shows only shortened paths.
            newDir(pathL(mPathCB.SelectedIndex))

            upd()
        Catch ex As Exception

        End Try
    End Sub

End Class
