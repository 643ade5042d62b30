' Runs a folder-and-file picker with four parts: a lazily expanded folder tree, a breadcrumb of
' the current folder's ancestors, a list of that folder's subfolders and matching files, and a
' filter box that chooses which name patterns are listed. The owner sets filter, mdir and, if it
' wants, filename, then calls load. load parses the filter, and selecting the first filter entry
' loads its patterns and builds every view through prep. All views follow the shared mdir: each
' navigation handler sets mdir and calls prep, which holds cbl True so the control events it
' causes are ignored. The chosen path ends in fname, and close raises hclose and sets done.
#Region " Imports "

Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Drawing.Design
Imports vpwidget

#End Region

Partial Public Class hfile
    Implements hform

#Region " Variables "

    '
    ' Output
    '

    Public done As Boolean
    ''' <summary>
    ''' Only read here: while it is False, TreeView1_BeforeExpand ignores expansions.
    ''' </summary>
    Public loaded As Boolean
    ''' <summary>
    ''' Result path; it is empty after Cancel or when no name was given.
    ''' </summary>
    Public fname As String = String.Empty

    '
    ' handles...
    '

    Public Event hclose() Implements hform.hclose

    '
    ' stuff
    '

    Public filter As String
    ''' <summary>
    ''' Current folder that the tree, breadcrumb and list all show; load turns it into a full path.
    ''' </summary>
    Public mdir As String

#End Region

#Region " hform Functions "

    '
    ' close all windows
    '

    Public Overloads Sub close() Implements hform.close
        ' done is set only after hclose handlers have run, so those handlers still see it False.
        MyBase.Close()
        RaiseEvent hclose()
        done = True
    End Sub

#End Region

#Region " Local Variables "

    '
    ' in breadcrumb
    '

    Private cbl As Boolean

    '
    ' names of special folders
    '

    Private sff As New List(Of String)

    '
    ' full paths in breadcrumb
    '

    Private sfp As New List(Of String)

    '
    ' full paths of special folders
    '

    Private sffp As New List(Of String)

    '
    ' list of patterns
    '

    Private pats As String()

    '
    ' list of filters
    '

    Private flts As New List(Of flt)

#End Region

    ' --------------------------------------------------------------------------------------------------------------
    ' BEGIN
    ' --------------------------------------------------------------------------------------------------------------

#Region " Constructor "

    Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' Name to preselect: a list item whose name equals it is selected, and the name is put in the
    ''' text box.
    ''' </summary>
    Public filename As String

#End Region

#Region " Local Helper Routines "

    Private Declare Function ExtractIconEx Lib "shell32.dll" Alias "ExtractIconExA" (ByVal lpszFile As String, ByVal nIconIndex As Integer, ByRef phiconLarge As IntPtr, ByRef phiconSmall As IntPtr, _
                                            ByVal nIcons As Integer) As Integer

    ''' <summary>
    ''' The empty child gives the node an expand glyph, and expFolders swaps it for real subfolders
    ''' on expansion.
    ''' </summary>
    Private Sub add_tn(ByVal txt As String, ByVal fpath As String)
        Dim tn As New TreeNode
        tn.Text = txt
        tn.Tag = fpath
        tn.Nodes.Add("")
        TreeView1.Nodes.Add(tn)
    End Sub

    Private Sub expand_td()
        ' pull in drives
        Dim drives() As DriveInfo = DriveInfo.GetDrives()

        ' get rid of all tree nodes 
        TreeView1.Nodes.Clear()

        ' add our special tree nodes
        For idd As Integer = 0 To sff.Count - 1
            ' sff and sffp are parallel lists, so index idd pairs a label with its path.
            add_tn(sff(idd), sffp(idd))
        Next

        '
        ' add icon
        '

        Dim oldtil As ImageList = TreeView1.ImageList()
        ' The old image list is disposed only after the new one is attached, so the tree never
        ' holds a disposed list.
        TreeView1.ImageList() = New ImageList
        If oldtil IsNot Nothing Then oldtil.Dispose()

        Dim idx As Integer = get_ii(TreeView1.ImageList())

        '
        ' add drives...
        '

        For Each drv In drives
            ' A drive node's tag is its root, such as "C:\", which expand matches against
            ' lower-cased paths.
            add_tn(drv.Name, drv.Name)
        Next

        '
        ' expand
        '

        If Not (Directory.Exists(mdir)) Then Exit Sub
        ' Setting SelectedNode raises AfterSelect, but prep has cbl set, so that handler returns
        ' without rebuilding again.
        TreeView1.SelectedNode = expand(mdir, idx)
    End Sub

    Private Sub setup_cb()
        '
        ' clear everything
        '

        breadcrumb.Items.Clear()

        '
        ' get path
        '

        Dim path As New IO.DirectoryInfo(mdir)

        '
        ' try for special folder
        '

        Dim btk As Integer = -1
        For i As Integer = 0 To sff.Count - 1
            ' The loop does not stop at a match, so the last special folder whose path prefixes
            ' mdir is used.
            If mdir.StartsWith(sffp(i), StringComparison.CurrentCultureIgnoreCase) Then btk = i
        Next

        '
        ' add tokens to box
        '

        sfp.Clear()

        Do While Not (path Is Nothing)
            If btk > -1 AndAlso path.FullName.Length >= sffp(btk).Length Then
                breadcrumb.Items.Add(sff(btk) + path.FullName.Substring(sffp(btk).Length))
            Else
                breadcrumb.Items.Add(path.FullName)
            End If
            ' sfp keeps the real path at the same index as the displayed text, and breadcrumb_sc
            ' depends on that pairing.
            sfp.Add(path.FullName)
            path = path.Parent
        Loop

        ' The change event this raises is ignored because setup_cb runs only inside prep, while
        ' cbl is True.
        breadcrumb.SelectedIndex = 0
    End Sub

    Private Function get_ii(ByVal imgs As ImageList) As Integer
        Dim [lib] As String = "shell32.dll"
        Dim large As IntPtr, small As IntPtr

        Dim ret As Icon

        ' Under Mono a 1x1 blank bitmap stands in for the shell icon, so the "opened" key always
        ' exists.
        If vpwidget.globals.extd.mono Then
            imgs.Images.Add("opened", New Bitmap(1, 1))
        Else
            ExtractIconEx([lib], 3, large, small, 1)
            ret = Icon.FromHandle(small)
            imgs.Images.Add("opened", ret)
        End If

        ' The index is looked up by key rather than assumed, so the caller gets the right slot
        ' whatever the list held.
        Return imgs.Images.IndexOfKey("opened")
    End Function

    Private Sub expand_sd()
        Dim idf As Integer

        Try
            ' sets icon and get handle
            filedir.Items.Clear()
            Dim oldfil As ImageList = filedir.SmallImageList
            filedir.SmallImageList = New ImageList
            If oldfil IsNot Nothing Then oldfil.Dispose()
            Me.filedir.View = View.List

            Dim idx As Integer = get_ii(filedir.SmallImageList())

            '
            ' add items for each directory
            '

            For Each path As String In Directory.GetDirectories(mdir)
                Dim lvi As New ListViewItem()
                ' Folder tags carry the DIR_CUE prefix and the full path, while file tags hold
                ' only the bare name. The click handlers tell the two apart by the first
                ' character.
                lvi.Tag = Globals.DIR_CUE + path
                lvi.Text = New DirectoryInfo(path).Name
                lvi.ImageIndex = idx
                filedir.Items.Add(lvi)
            Next

            '
            ' get icon for file
            '

            For Each pat As String In pats
                Dim list As String() = Directory.GetFiles(mdir, "*" + pat)
                Dim l As New List(Of ListViewItem)
                For Each fi As String In list
                    Dim tmp As New ListViewItem
                    Dim fil As New FileInfo(fi)
                    tmp.Text = fil.Name
                    tmp.Tag = fil.Name
                    ' Icons are cached under their extension key, so each extension is extracted
                    ' only once per refresh.
                    idf = filedir.SmallImageList.Images.IndexOfKey(fil.Extension)
                    If idf = -1 Then
                        Dim ico As Icon = Icon.ExtractAssociatedIcon(fi)
                        filedir.SmallImageList.Images.Add(fil.Extension, ico)
                        idf = filedir.SmallImageList.Images.IndexOfKey(fil.Extension)
                    End If
                    tmp.ImageIndex = idf
                    ' The comparison is exact and case-sensitive against filename.
                    If CStr(tmp.Tag) = filename Then tmp.Selected = True
                    filedir.Items.Add(tmp)
                Next
            Next

            If filename > String.Empty Then
                setftb(filename)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' b chooses whether the tree is rebuilt too. Tree-driven handlers pass False so that the
    ''' selection they came from is kept.
    ''' </summary>
    Private Sub prep(ByVal b As Boolean)
        cbl = True

        If b Then
            expand_td()
        End If

        setup_cb()
        expand_sd()

        cbl = False
    End Sub

#End Region

#Region " Initialization "

    Public Sub load() Implements hform.load
        '
        ' setup special folders
        '

        sff.AddRange("Documents,Desktop".Split(","c))
        sffp.Add(My.Computer.FileSystem.SpecialDirectories.MyDocuments)
        sffp.Add(My.Computer.FileSystem.SpecialDirectories.Desktop)

        ' An empty or relative mdir is resolved against the process's current directory here.
        mdir = (New DirectoryInfo(mdir)).FullName

        '
        ' set filter
        '

        getfilter()
    End Sub

    Public Sub focus() Implements hform.focus
        Me.filedir.Focus()
    End Sub

    '
    ' run thru filters and set filterb
    '

    Public Sub getfilter()
        ' Tokens are separated by Chr(0) and patterns within a token by Chr(3). Example: "Text"
        ' Chr(0) ".txt" Chr(3) ".log" gives the label "Text" with the patterns .txt and .log.
        If filter = String.Empty Then filter = "All Files(*.*)" + Chr(0) + "*.*"

        Dim emt, emd As Match
        Dim pat As flt
        Dim token As List(Of String)

        ' The appended Chr(0) ends the last token; each label and the patterns after its Chr(0)
        ' become one entry in flts and filterb, in order. A label with no patterns gets an empty one.
        For Each emt In Regex.Matches(filter + Chr(0), "(?<token>.*?)" + Chr(0) + "(?<pats>.*?)(?:" + Chr(0) + "|$)")
            pat.str = emt.Groups(1).Value
            token = New List(Of String)
            For Each emd In Regex.Matches(emt.Groups(2).Value + Chr(3), "(?<pats>.*?)" + Chr(3))
                token.Add(emd.Groups(1).Value)
            Next
            pat.pat = token.ToArray
            ' flt is a structure, so Add stores a copy, and reusing pat on the next pass does not
            ' change earlier entries.
            flts.Add(pat)
            filterb.Items.Add(pat.str)
        Next

        ' Going from -1 to 0 raises SelectedIndexChanged, which sets pats and builds the views.
        filterb.SelectedIndex = 0
    End Sub

#End Region

#Region " Special Function: Lazy Expand Directory Structure "

    '
    ' expand dir listing for current path and delta of 1
    '

    Public Function expFolders(ByVal tn As TreeNode, ByVal path As String, ByVal nn As Integer) As TreeNode
        Dim dirs() As String

        dirs = Directory.GetDirectories(path)
        tn.Nodes.Clear()
        ' Every caller here has cbl set at this point, so a BeforeExpand raised by Expand is
        ' ignored.
        tn.Expand()
        For Each dir As String In dirs
            Dim author As New TreeNode()

            author.Tag = dir
            author.Text = New DirectoryInfo(dir).Name
            author.ImageIndex = nn
            author.Nodes.Add("")
            tn.Nodes.Add(author)
        Next

        expFolders = tn
    End Function

    '
    ' my god what a mess...
    '

    Public Function expand(ByVal d As String, ByVal nn As Integer) As TreeNode
        ' In VB, a Nothing string equals String.Empty, so a root whose parent is Nothing also ends
        ' up at the first root node.
        If d = String.Empty Then Return TreeView1.Nodes(0)
        ' Lower-cased only to match the tags; a folder is listed by its tag, as the disk names it.
        d = d.ToLower()
        Dim tn As TreeNode

        ' Roots are checked first. So a path inside a special folder climbs only to that special
        ' node, not to its drive.
        For Each ltn As TreeNode In TreeView1.Nodes()
            If CStr(ltn.Tag).ToLower() = d Then
                expand = expFolders(ltn, CStr(ltn.Tag), nn)
                Exit Function
            End If
        Next

        ' Recursion climbs toward a root, then opens one level per return. Example: "c:\a\b"
        ' expands "c:\", finds "c:\a" among its children and expands it, then finds "c:\a\b".
        tn = expand(IO.Path.GetDirectoryName(d), nn)
        For Each ltn As TreeNode In tn.Nodes()
            If CStr(ltn.Tag).ToLower() = d Then
                expand = expFolders(ltn, CStr(ltn.Tag), nn)
                Exit Function
            End If
        Next

        ' If the folder is not found among the children, the deepest node reached is returned
        ' instead.
        expand = tn
    End Function

#End Region

#Region " Events "

    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TreeView1.AfterSelect
        If cbl Then Exit Sub
        If TreeView1.SelectedNode Is Nothing Then Exit Sub

        ' Tag is an Object here and is converted implicitly to a String.
        mdir = TreeView1.SelectedNode.Tag

        prep(False)
    End Sub

    Private Function getd() As String
        If filedir.SelectedItems.Count = 0 Then Return String.Empty
        Return filedir.SelectedItems(0).Tag
    End Function

    Private Sub filedir_click(ByVal sender As Object, ByVal e As System.EventArgs) Handles filedir.Click
        Dim tmp = getd()

        If tmp = String.Empty Then Exit Sub

        If tmp(0) = Globals.DIR_CUE Then
            mdir = tmp.Substring(1)
            prep(True)
            ' After moving into a folder, the name box is cleared so it shows no file from the
            ' previous folder.
            setftb(String.Empty)
        Else
            setftb(tmp)
        End If
    End Sub

    Private Sub filedir_dbl(ByVal sender As Object, ByVal e As System.EventArgs) Handles filedir.DoubleClick
        Dim tmp = getd()

        If tmp = String.Empty Then Exit Sub

        If tmp(0) = Globals.DIR_CUE Then
            mdir = tmp.Substring(1)
            prep(True)
        Else
            ' Double-clicking a file accepts it at once without going through OK_Button_Click.
            fname = Globals.pcmb(mdir, tmp)
            close()
        End If
    End Sub

    '
    ' handles file changes
    '

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim nil As Boolean

        If ftb.Text = String.Empty Then
            fname = String.Empty
        Else
            ' With a specific filter, a name that ends in none of its patterns gets the first one
            ' added. Example: with .txt and .log, "notes" becomes "notes.txt" and "a.log" is kept.
            If pats(0) <> "*.*" Then
                For Each pat As String In pats
                    If ftb.Text.ToLower.EndsWith(pat.ToLower) Then nil = True
                Next

                'if we have no nil option, add our default from pats...
                If Not (nil) Then ftb.Text = ftb.Text + pats(0)
            End If

            ' A name of blanks leaves fname empty, so the dialog stays open.
            fname = If(ftb.Text.Trim = String.Empty, String.Empty, Globals.pcmb(mdir, ftb.Text))
        End If

        If fname > String.Empty Then close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        fname = String.Empty
        close()
    End Sub

    Private Sub TreeView1_BeforeExpand(ByVal sender As Object, ByVal e As TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand

        If cbl Or Not (loaded) Then Exit Sub

        ' clear out so longs as we are not a special dir, at which point we 
        ' should continue
        e.Node.Nodes.Clear()

        ' The node's real children are filled only after prep, because prep(False) leaves the tree
        ' alone.
        mdir = e.Node.Tag
        prep(False)

        ' cbl keeps the selection change below from running AfterSelect's prep a second time.
        cbl = True
        expFolders(e.Node, mdir, 0)
        TreeView1.SelectedNode = e.Node
        cbl = False
    End Sub

#End Region

#Region " Updatebox "

    '
    ' set filename text box and fix localname
    '

    Public Sub setftb(ByVal p As String)
        ' Example: with pats(0) ".txt", "report.log" is shown as "report.txt".
        If pats(0) <> "*.*" Then p = Path.GetFileNameWithoutExtension(p) + pats(0)
        ' f_modran marks this change as made by code, so the TextChanged handler does not clear
        ' the list selection.
        f_modran = True
        ftb.Text = p
        f_modran = False
    End Sub

    Private f_modran As Boolean

    Private Sub filterb_textchanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ftb.TextChanged
        If f_modran Then Exit Sub
        ' Only typing by the user reaches this line, and it drops the list selection because the
        ' box no longer names that item.
        filedir.SelectedItems.Clear()
    End Sub

    Private Sub filterb_selected(ByVal sender As Object, ByVal e As System.EventArgs) Handles filterb.SelectedIndexChanged
        pats = flts(filterb.SelectedIndex).pat

        prep(True)
    End Sub

    '
    ' set new folder from breadcrumb
    '

    Private Sub breadcrumb_sc(ByVal sender As Object, ByVal e As System.EventArgs) Handles breadcrumb.SelectedIndexChanged
        If cbl Then Exit Sub
        ' SelectedIndex maps straight into sfp, which setup_cb filled in the same order.
        mdir = sfp(breadcrumb.SelectedIndex)
        prep(True)
    End Sub

#End Region

    Public Structure flt
        Public str As String
        Public pat As String()
    End Structure

End Class
