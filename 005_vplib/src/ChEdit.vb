' Edits the channel list of the loaded configuration through a tabbed dialog, with `chn` selecting
' the channel `ext` and `changech` looking up its matching graph entry `gch` and editor entry
' `ech` by name. Values flow both ways: `showinput` fills the controls of tab `curtab` from those
' objects, and `getinput` writes the same tab's controls back and then refreshes the configuration
' text through `updatech`. Every action that leaves the current state first calls `getinput` so
' unsaved edits are kept. Switching tab, switching channel, adding a channel and OK all do this. A
' timer reloads the dialog whenever it is not the active form.
Option Strict Off
Option Explicit On
Imports System.Text.RegularExpressions
Imports vpwidget
Partial Public Class ChEdit
    ''' <summary>
    ''' Index into d.dat.ch of the channel being edited; `changech` sets it to -1 when the list is
    ''' empty.
    ''' </summary>
    Public chn As Integer
    ''' <summary>
    ''' `gch` and `ech` stay Nothing when the channel has no entry on the first graph or in the
    ''' editor; `changech` clears and re-finds them on every call.
    ''' </summary>
    Public gch As graphCh : Public ech As editCh : Public ext As extch
    ''' <summary>
    ''' Tab whose controls currently hold channel values: 0 general, 1 graph, 2 editing, 3 bits, 4
    ''' decode.
    ''' </summary>
    Public curtab As Integer
    ''' <summary>
    ''' Rebuilt by `getbits2` each time the bits tab is shown, with columns name and control value,
    ''' and read back row by row in `getbitsfromgrids`.
    ''' </summary>
    Public bitnamedb As DataTable
    ''' <summary>
    ''' Group rows of label and range text, in the same form that `getbitsfromgrids` parses.
    ''' </summary>
    Public bitgroupdb As DataTable

    Private Sub titleT_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles titleT.TextChanged
        d.cfg.title = titleT.Text
        ' The main form caption is rebuilt from the fixed title plus the edited config title on
        ' every keystroke.
        mf.Text = extd.mtitle & " - " & d.cfg.title
        updatech()
    End Sub

    Private Sub isgraph_CheckedChanged(sender As Object, e As System.EventArgs) Handles isgraph.CheckedChanged
        ' Exits when the checkbox already matches whether a graph entry exists, so the assignment
        ' in `showinput` does not toggle the graph a second time.
        If (isgraph.Checked = (gch IsNot Nothing)) Then Exit Sub

        If extd.allgraphs.Count > 0 Then
            ' Only the first graph is toggled; `changech` then re-looks up `gch` so the tab
            ' reflects the new state.
            extd.allgraphs(0).toggle(chn, 0)
        End If
        changech(chn)
        showinput()
        updatech()
    End Sub

    Private Sub getinput()
        'get data back from input panels
        Try
            Dim i As Integer
            ' Each case reads only the controls of the tab being left, so `curtab` must still name
            ' that tab when this runs.
            Select Case curtab
                Case 4 'decode channel
                    If ext.type = 3 Then
                        ext.decCh = d.dat.ch(decVarL.SelectedIndex)
                        ext.isframe = ext.decCh.isframe
                        ext.decV1 = decStart.SelectedIndex
                        ext.decV2 = decEnd.SelectedIndex
                        ' Derived decode values are recomputed only after all three inputs are
                        ' stored.
                        ext.calcdecode()
                    End If
                Case 2
                    Dim headerfound As Boolean = False

                    Dim hl As New List(Of String)
                    For i = 0 To Me.lv.Items.Count - 1
                        If lv.Items(i).Checked Then
                            hl.Add(lv.Items(i).Text)
                            headerfound = True
                        End If
                    Next
                    With CType(extd.editor, editorV)
                        ' With at least one template checked, a fresh `editCh` is built and passed
                        ' to the editor as text. With none checked, any existing editor entry with
                        ' this channel's name is removed.
                        If headerfound Then
                            ech = New editCh
                            ech.ext = Me.ext
                            ech.vch = Nothing
                            ' Comparing with > String.Empty is true for any non-empty text, so the
                            ' lookup runs only when a name was typed.
                            If Me.editvch.Text > String.Empty Then
                                ech.vch = d.dat.lookup(Me.editvch.Text, True)
                            End If
                            ech.labelstr = Me.editLabels.Text
                            ech.mode = hl.ToArray
                            .addch(ech.ToString) 'add to editor
                        Else
                            i = .lookupint(ext.name)
                            If (i > -1) Then .rmch(i)
                        End If

                        .parent._ToScreen(extd.scrr, True)

                    End With 'editing channel
                Case 1 'graph channel
                    If (gch IsNot Nothing) Then
                        gch.cntPdiv = val(gscale.Text)
                        ' The offset is typed in display units and converted with `ext.mul`;
                        ' `showinput` reverses this with `ext.div`.
                        gch.cntmid = ext.mul(val(goffset.Text))
                        If extd.allgraphs.Count > 0 Then
                            extd.allgraphs(0).grmode = 1
                        End If
                    End If

                Case 0 'General properties tab
                    ' The format combo index selects a base from `extd.basecnv`, and `showinput`
                    ' maps it back with Array.IndexOf.
                    ext.base = extd.basecnv(Me.cFormat.SelectedIndex)
                    ext.unit = cunit.Text

                    ext.fstr = cformula.Text
                    ext.acdcMode = gmode.SelectedIndex
                    ' On rename the graph and editor config names follow the new name. `changech`
                    ' refreshes both list boxes and re-finds `gch` and `ech` under it.
                    If (ext.name <> cname.Text) Then 'change name
                        ext.name = cname.Text
                        ext.gcfgs = ext.name
                        ext.ecfgs = ext.name
                        changech(chn)
                        If (Not (gr Is Nothing)) Then
                            For Each gp As graphV In extd.allgraphs
                                gp.autoinit()
                            Next
                        End If
                    End If
                    ' An empty box is stored as NaN, and `showinput` turns NaN back into an empty
                    ' box.
                    ext.minv = If(editMin.Text = String.Empty _
                        , Double.NaN, val(editMin.Text))
                    ext.maxv = If(editMax.Text = String.Empty _
                        , Double.NaN, val(editMax.Text))
                Case 3
                    getbitsfromgrids()
            End Select
            'automatically update graph
            updatech()
        Catch ex As Exception
            ' Any exception aborts the rest of the tab and skips `updatech`, since that call sits
            ' inside the Try.
            extd.errmsg(ex, "Error updating channel", String.Empty)
        End Try
    End Sub

    Private Sub showinput()
        'fill input panels from the current channel
        Select Case curtab
            Case 4
                If ext.type = 3 Then
                    ' IndexOf returns -1 when the decode source is not in the channel list, which
                    ' leaves the combo with no selection.
                    decVarL.SelectedIndex = d.dat.ch.IndexOf(ext.decCh)
                    decStart.SelectedIndex = ext.decV1
                    decEnd.SelectedIndex = ext.decV2
                End If
            Case 2
                Dim li As ListViewItem
                ' The template list is rebuilt each time, and an item is checked when its text
                ' appears in `ech.mode`.
                lv.Items.Clear()
                editvch.Text = String.Empty
                For Each tpl As xmlelement2 In CType(extd.editor, editorV).templates
                    li = New ListViewItem(CType(tpl, System.Xml.XmlElement).GetAttribute(""))
                    lv.Items.Add(li)
                    If ech IsNot Nothing AndAlso Array.IndexOf(ech.mode, li.Text) > -1 Then
                        li.Checked = True
                    End If
                Next
                If ech Is Nothing Then
                    editLabels.Text = String.Empty
                Else
                    editLabels.Text = ech.labelstr
                    If ech.vch IsNot Nothing Then
                        editvch.Text = ech.vch.name
                    End If
                End If
            Case 1
                ' Setting the checkbox raises CheckedChanged, whose guard exits because the state
                ' already matches.
                isgraph.Checked = Not (gch Is Nothing)
                If gch Is Nothing Then
                    gscale.Text = String.Empty
                    goffset.Text = String.Empty
                    gmode.Text = String.Empty
                Else
                    gscale.Text = gch.cntPdiv.ToString
                    goffset.Text = ext.div(gch.cntmid).ToString
                End If
            Case 0
                cname.Text = ext.name
                cunit.Text = ext.unit
                cformula.Text = ext.fstr
                gmode.SelectedIndex = ext.acdcMode
                cFormat.SelectedIndex = Array.IndexOf(extd.basecnv, ext.base)
                Select Case ext.type
                    Case 1
                        decctrlht.Text = ""
                    Case 3
                        decctrlht.Text = ""
                    Case 2
                        decctrlht.Text = ""
                    Case 0
                        decctrlht.Text = ""
                End Select
                ' NaN limits are shown as empty boxes, matching how `getinput` reads them.
                editMin.Text = If(Double.IsNaN(ext.minv), String.Empty, ext.minv.ToString)
                editMax.Text = If(Double.IsNaN(ext.maxv), String.Empty, ext.maxv.ToString)
            Case 3
                ' Tables are rebuilt from `ext.bits` before binding, so grid edits from a previous
                ' visit are replaced.
                getbits2()
                bitnamegv.DataSource = bitnamedb
                bitgroupgv.DataSource = bitgroupdb
        End Select
    End Sub

    ''' <summary>
    ''' Rebuilds `ext.bits` from the two grids, group rows first and then name rows. `groupSep`
    ''' stores the running bit count after each group, that is each group's exclusive end index.
    ''' Example: group "Mode" with "ch 4==1 &amp;&amp; ch 7==1" gives bitMap 4,5,6,7 named "4".."7"
    ''' and groupSep [4]. Name row "Run",5 renames index 1. Name row "Err",9 is not mapped, so it
    ''' appends bit 9 as an unnamed group, giving groupSep [4,5].
    ''' </summary>
    Private Sub getbitsfromgrids()
        Dim bitv As Integer, trypos As Integer
        Dim bitstart As Integer, bitend As Integer
        Dim pos As Integer = 0
        Dim groupNames As New List(Of String)
        Dim groupSep As New List(Of Integer)
        Dim curBit As Integer = 0
        Dim allnames As New List(Of String)
        Dim allbitmap As New List(Of Integer)
        Dim GroupName As String
        Dim ctrlstr As String
        Dim m As Match

        Try
            With ext.bits
                For i As Integer = 0 To Me.bitgroupdb.Rows.Count - 1
                    GroupName = Me.bitgroupdb.Rows(i)(0).ToString
                    ctrlstr = Me.bitgroupdb.Rows(i)(1).ToString
                    'look for labels of which ch0=1...
                    m = Regex.Match(ctrlstr, "ch ([0-9]+)[=][=]1.*ch ([0-9]+)[=][=]1")
                    If m.Success Then
                        bitstart = vali(m.Groups(1).Value)
                        bitend = vali(m.Groups(2).Value)
                        For curBit = bitstart To bitend
                            allbitmap.Add(curBit)
                            allnames.Add(curBit.ToString)
                        Next
                        groupNames.Add(GroupName)
                        groupSep.Add(allbitmap.Count)
                    Else
                        ' Splits on "ch" and drops the empty leading piece when the text starts
                        ' with "ch". For example "ch 2 ch 5" yields " 2 " and " 5", and each
                        ' becomes a bit with an empty name.
                        For Each m2 As String In split(ctrlstr, "ch").Skip(If(ctrlstr.TrimStart.StartsWith("ch"), 1, 0))
                            bitv = vali(m2)
                            allbitmap.Add(bitv)
                            allnames.Add(String.Empty)
                        Next
                        groupNames.Add(GroupName)
                        groupSep.Add(allbitmap.Count)
                    End If
                Next

                For i As Integer = 0 To Me.bitnamedb.Rows.Count - 1
                    GroupName = Me.bitnamedb.Rows(i)(0).ToString
                    ctrlstr = Me.bitnamedb.Rows(i)(1).ToString
                    curBit = vali(ctrlstr)
                    trypos = allbitmap.IndexOf(curBit)
                    ' A bit already placed by a group only gets its name replaced; otherwise it
                    ' forms its own single-bit group with an empty label.
                    If (trypos > -1) Then
                        allnames(trypos) = GroupName
                    Else
                        allbitmap.Add(curBit) : allnames.Add(GroupName)
                        groupNames.Add(String.Empty)
                        groupSep.Add(allbitmap.Count)
                    End If
                Next
                ' A final total is appended, so `bitgroupsep` has one more entry than there are
                ' groups.
                groupSep.Add(allbitmap.Count)

                .numbits = allbitmap.Count
                .bitName = allnames.ToArray
                .bitMap = allbitmap.ToArray
                ReDim .bitmask(.numbits - 1)
                For i As Integer = 0 To .numbits - 1
                    ' One mask per mapped bit; VB takes Integer shift counts modulo 32, so bit 31
                    ' sets the sign bit.
                    .bitmask(i) = 1 << (.bitMap(i))
                Next
                .numbitgroups = groupNames.Count
                .bitgroupsep = groupSep.ToArray
                .bitgroup = groupNames.ToArray
            End With
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Builds the two grid tables from `ext.bits`, the reverse of `getbitsfromgrids`. Names that
    ''' are empty or start with a digit are skipped, because range expansion names bits by their
    ''' number. A group walk keeps `st` as the first index of the current group, with `en` one less
    ''' than its separator. Example: bitgroupsep [4,5], bitgroup ["Mode",""] gives one row "ch 4==1
    ''' &amp;&amp; ch 7==1" when bitMap is 4..7. The unnamed group only advances `st` to 5.
    ''' </summary>
    Private Sub getbits2()
        bitnamedb = New DataTable("naming column")
        With bitnamedb
            .Columns.Add("Name")
            .Columns.Add("Control value")
            For i As Integer = 0 To ext.bits.numbits - 1
                If ext.bits.bitName(i) > String.Empty AndAlso Not Char.IsDigit(ext.bits.bitName(i), 0) Then
                    .Rows.Add(ext.bits.bitName(i), ext.bits.bitMap(i))
                End If
            Next
        End With

        bitgroupdb = New DataTable("grouping column")
        With bitgroupdb
            .Columns.Add("Label under")
            .Columns.Add("Range")
            Dim st As Integer = 0, en As Integer
            For i As Integer = 0 To ext.bits.numbitgroups - 1
                en = ext.bits.bitgroupsep(i) - 1
                If ext.bits.bitgroup(i) = String.Empty Then
                    st = en + 1
                Else
                    ' A one-bit group is written as a single test, since the range pattern needs
                    ' two numbers.
                    If en = st Then
                        .Rows.Add(ext.bits.bitgroup(i), String.Format("ch {0}==1", ext.bits.bitMap(st)))
                    ElseIf st < 32 Then
                        .Rows.Add(ext.bits.bitgroup(i), String.Format("ch {0}==1 && ch {1}==1", ext.bits.bitMap(st), ext.bits.bitMap(en)))
                    End If
                    st = en + 1
                End If
            Next
        End With

    End Sub

    Private Sub tabs_Selected(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles tabs.Selected
        'e.TabPageIndex index of tab page that appears
        'tabs.SelectedIndex -ive when first opening
        getinput()
        ' The tab index is updated only between the two calls, so input is read from the old tab
        ' and shown on the new one.
        curtab = e.TabPageIndex
        showinput()
    End Sub

    Public Sub changech(ByVal i As Integer)
        ' An out-of-range index falls back to channel 0, or to -1 when there are no channels;
        ' nothing else is refreshed then.
        If (i >= d.dat.ch.Count) Then
            i = -1
        End If
        If i = -1 Then 'reset
            chn = If(d.dat.ch.Count > 0, 0, -1)
        Else
            chn = i
        End If
        If chn = -1 Then Exit Sub
        Dim lblist As New List(Of String)
        For Each v As extch In d.dat.ch 'search for edit controls
            lblist.Add(v.name)
        Next
        varL.Items.Clear()
        varL.Items.AddRange(lblist.ToArray)
        Me.decVarL.Items.Clear()
        Me.decVarL.Items.AddRange(lblist.ToArray)
        lblist.Clear()
        ' Offers bit positions 0 to 31 as the decode start and end choices.
        For i = 0 To 31 '32 bits
            lblist.Add(i.ToString)
        Next
        decStart.Items.Clear()
        decStart.Items.AddRange(lblist.ToArray)
        decEnd.Items.Clear()
        decEnd.Items.AddRange(lblist.ToArray)


        gch = Nothing : ech = Nothing
        ' `chn` is already set, so the SelectedIndexChanged handler sees no change and exits
        ' instead of re-entering.
        varL.SelectedIndex = chn 'triggers update again
        ext = d.dat.ch(chn)
        'determine if graph is present, display values accordingly
        Dim iG As Integer
        Dim gP As graphV = Nothing
        If extd.allgraphs.Count > 0 Then gP = extd.allgraphs(0)
        If gP IsNot Nothing Then
            ' Only the first graph is searched, by channel name.
            iG = gP.lookupint(ext.name)
            If (iG > -1) Then
                gch = gP.ch(iG)
            End If
        End If

        Dim we As editorV = CType(extd.editor, editorV)
        iG = we.lookupint(ext.name)
        If (iG > -1) Then
            ech = we.ch(iG)
        End If

    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Input is read only while the tabs are shown, which happens only when channels exist.
        If (tabs.Visible) Then getinput()
        Me.DialogResult = System.Windows.Forms.DialogResult.None
        Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        Try
            ' Reloading only while another form is active keeps values current without overwriting
            ' typing in this dialog; load errors are ignored.
            If (ActiveForm IsNot Me) Then
                ChEdit_Load()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' With no channels, the add, delete and tab controls are disabled and loading stops before
    ''' `changech`.
    ''' </summary>
    Private Sub ChEdit_Load()
        Dim tobool As Boolean
        titleT.Text = d.cfg.title
        updatech()
        tobool = (d.dat.ch.Count > 0)
        addCtrlChB.Enabled = tobool
        addDecB.Enabled = tobool
        delCh.Enabled = tobool
        tabs.Visible = tobool
        If Not tobool Then Exit Sub
        changech(chn) 'automatically updates text
        showinput()
    End Sub

    Private Sub ChEdit_Closed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        chm = Nothing
    End Sub

    Private Sub ChEdit_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    End Sub

    Private Sub ChEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ChEdit_Load()
        Me.Focus()
    End Sub

    Private Sub varL_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles varL.SelectedIndexChanged
        Dim i As Integer = varL.SelectedIndex 'select from list
        ' Ignores the event when the index already matches, which covers the assignment made
        ' inside `changech`.
        If chn = i Then Exit Sub
        getinput()
        changech(i)
        showinput()
    End Sub

    ''' <summary>
    ''' Inserts a type 1 channel just after the last channel that is not type 3, with the next
    ''' offset. Example: types [1,1,3,3] walk back to i=1. The new channel goes to index 2 with
    ''' ch(1).boffset + 1.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles addCtrlChB.Click
        'Insert channel here, update everything
        getinput()
        ext = New extch(d)
        ext.parse("cn 0")
        ext.base = 10
        ext.type = 1
        Dim i As Integer = d.dat.numCh - 1
        While i >= 0 AndAlso d.dat.ch(i).type = 3
            i -= 1
        End While

        ext.boffset = d.dat.ch(i).boffset + 1
        d.dat.ch.Insert(i + 1, ext)
        d.dat.numCh += 1
        changech(i + 1)
        CType(CType(extd.obj, Dictionary(Of String, Object))(extra.typeObj), extra).dothis(3, Nothing)
        If (gr IsNot Nothing) Then
            widgets._ToScreen(extd.scrr, True)
        End If
        ' Shows the new channel's defaults, then reads them straight back so the configuration
        ' text is refreshed.
        showinput() : getinput()
    End Sub
    ''' <summary>
    ''' Appends a decode channel at the end of the list, whose decode string refers to the first
    ''' channel's name.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles addDecB.Click
        'add another decode box here
        getinput()
        ext = New extch(d)
        ext.parse("cn 0")
        ext.base = 10
        ext.decodeS = String.Format("ch {0}==3", d.dat.ch(0).name)
        d.dat.ch.Add(ext)
        d.dat.numCh += 1
        changech(d.dat.numCh - 1)
        CType(CType(extd.obj, Dictionary(Of String, Object))(extra.typeObj), extra).dothis(3, Nothing)
        If (gr IsNot Nothing) Then
            widgets._ToScreen(extd.scrr, True)
        End If
        showinput() : getinput()
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles delCh.Click
        ' Only type 1 and type 3 channels can be deleted. The channels after the deleted one
        ' receive consecutive offsets starting from its offset, so a deleted offset of 5 gives the
        ' following channels 5, 6 and so on.
        If (ext.type = 1 Or ext.type = 3) Then
            Dim bst As Integer = ext.boffset
            Dim j As Integer
            For j = chn + 1 To d.dat.numCh - 1
                d.dat.ch(j).boffset = bst
                bst += 1
            Next
            d.dat.ch.Remove(ext)
            d.dat.numCh -= 1
            CType(CType(extd.obj, Dictionary(Of String, Object))(extra.typeObj), extra).dothis(3, Nothing)
            If (gr IsNot Nothing) Then
                widgets._ToScreen(extd.scrr, True)
            End If
            chn = 0 'reset
            ' After deletion the dialog is reloaded at channel 0.
            ChEdit_Load(Nothing, Nothing)
        Else
            extd.msg("Select Raw or Bit channel to delete", "Error")
        End If
    End Sub

    Private Sub revertB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles revertB.Click
        ' Reprocesses the stored configuration through `fileio.processcfg`, then reloads from
        ' channel 0.
        fileio.processcfg(d.com.cfg)
        chn = 0
        ChEdit_Load(Nothing, Nothing)
    End Sub
    Private Sub updatech()
        'makes a copy of the calib panel
        Me.cfgT.Text = extd.getcfgtext("s")
    End Sub

    Private Sub integrate_Click(sender As System.Object, e As System.EventArgs) Handles saveB.Click
        CType(adb, debuglogic).integratecfg()
    End Sub
    Private Sub copybuf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles copyB.Click
        Try
            ' Copies the same configuration text that `cfgT` shows; clipboard failures are
            ' reported rather than thrown.
            extd.setclipboardtxt(extd.getcfgtext("s"))
            extd.msg("Copied configuration off by default into clipboard", "Clipboard updated")
        Catch ex As Exception
            extd.errmsg(ex, "Clipboard access denied", String.Empty)
        End Try
    End Sub
    Private Sub u1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles u1.Click, u2.Click, u3.Click, u4.Click, u5.Click
        ' All five buttons only commit the current tab's values.
        getinput()
    End Sub
End Class
