' Runs the screen editor's side panel: a grid of properties for the selected widget, a list of
' every widget on the shown screen, and a palette of library widgets read from XML. updateProp
' walks the widget tree into two parallel lists, one of them shown in allw. Picking from allw sets
' extd.curctrl and calls read, which fills the grid from the widget's XML. The grid's save event
' comes to saveVC, which builds a new widget of the chosen type from the grid rows and puts it in
' the old one's place. The palette is loaded by initlib through loadl and readxml, and a
' double-click hands an entry's element to WidgetBgnd.NewXML.
Imports vpwidget
Imports System.Xml
Imports System.Data

Public Class Widget_Library
    ''' <summary>
    ''' libilist and allwidgets are filled side by side by findAllW, so item i of allw and
    ''' allwidgets(i) are the same widget.
    ''' </summary>
    Dim libilist As New List(Of String)()
    Dim allwidgets As New List(Of wc)()

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Visible = False
        ' The grid's save event is handled by saveVC, since p is declared WithEvents.
        p = New Properties()
        p.Dock = DockStyle.Fill
        propbox.Controls.Add(p)
    End Sub

    Dim imagel As New ImageList
    ''' <summary>
    ''' Index the next loaded palette image gets; readxml starts it at 1 because index 0 holds the
    ''' default image.
    ''' </summary>
    Dim nimid As Integer
    Private WithEvents p As Properties
    ''' <summary>
    ''' Widget that read() shows in the grid and saveVC replaces; it is set to the new widget after
    ''' each save.
    ''' </summary>
    Public editctrl As wc
    Dim nallwidgets As Integer
    Dim nsel As Integer
    Dim busy As Boolean
    Dim suppress As Boolean

    Public Sub read()
        ' Read only of widget, button etc to properties
        If Not extd.editing Then Return
        ' Attributes named here get no grid row, so they cannot be edited from the grid.
        Dim noread As String() = "int,high,lines,low,Color,height,left,location,Location,selector,top,width".Split(","c)

        Dim doc As New xmldocument2
        editctrl = extd.curctrl
        If editctrl Is Nothing Then
            ' With nothing selected, the grid shows the screen's root widget.
            editctrl = Globals.widgets
        End If
        Dim pm As xmlelement2

        With editctrl
            suppress = True
            suppress = False
            pm = .toXML(doc)
            p.clear()
            ' Row order is relied on by saveVC: the tag name is row 0, the six graph values follow
            ' when there is a graph, and the type row is added last.
            p.addnv(TAGNAME, pm.GetAttribute(TAGNAME), Nothing)
            If Not .mygraph Is Nothing Then
                p.addnv(GRNAME, .mygraph.name, Nothing)
                p.addnv(VSTR, .mygraph.viewS, Nothing)
                p.addnv(TRACES, .mygraph.tr.cfgstr, Nothing)
                p.addnv(TIME, .mygraph.timeStr, Nothing)
                p.addnv(TIMEOFF, .mygraph.timeoffS, Nothing)
                p.addnv(cursS, .mygraph.cursS, Nothing)
            End If
            For Each a As XmlAttribute In pm.Attributes
                If Array.IndexOf(noread, a.Name) = -1 Then
                    p.addnv(a.Name, a.Value, Nothing)
                End If
            Next
            p.addnv(ASPECT, If(.aspect, "T", "F"), Nothing)
            p.addnv(FONT, font2str(.fontr), FONT)
            p.addnv(COLOR, conv.color2str(.colorP), COLOR)
            p.addnv(BGND, .bgndfn, IMAGEFILE)
            ' One row per part image, named PART plus its index, for example PART0 and PART1 for
            ' two parts.
            For i As Integer = 0 To .nParts - 1
                p.addnv(PART & i.ToString, .partsfn(i), IMAGEFILE)
            Next
            p.addnv([TYPE], .type, [TYPE])
        End With
        p.done()
    End Sub

    Public Sub saveVC(ByVal p As Properties) Handles p.save
        If editctrl Is Nothing Then Return
        With editctrl
            Dim dt As DataTable = p.l
            ' The last row is the type row read() adds last, so a changed type makes a widget of
            ' the new type.
            Dim t As String = dt.Rows(dt.Rows.Count - 1).Item(1).ToString
            Dim c As wc = newvisc(.parent, t)
            Dim dc As New xmldocument2
            Dim el As xmlelement2 = CType(dc.CreateElement(t), xmlelement2)
            ' What read() leaves out of the grid (noread: place, size, range, binding) is kept.
            For Each a As XmlAttribute In .toXML(dc).Attributes
                el.SetAttribute(a.Name, a.Value)
            Next
            Dim an As String
            Dim av As String
            Dim i As Integer
            'nx,name,viewopt,traces,time,timeOF,cursors
            an = dt.Rows(i).Item(0).ToString
            av = dt.Rows(i).Item(1).ToString
            el.SetAttribute(an, av)
            i = 1
            If Not .mygraph Is Nothing Then
                Dim s As Integer = i
                ' With a graph, rows 1 to 6 are the graph values in the order read() adds them:
                ' name, view, traces, time, time offset, cursors. They go to the graph, so any change
                ' of order in read() needs the same change here.
                For i = s To s + 5
                    an = dt.Rows(i).Item(0).ToString
                    av = dt.Rows(i).Item(1).ToString
                    ' The element takes them too, over the graph's old settings copied into it, as fromXML reads them from it.
                    el.SetAttribute(an, av)
                    Select Case i - s
                        Case 0
                            .mygraph.name = av
                        Case 1
                            .mygraph.viewS = av
                        Case 2
                            .mygraph.tr.cfgstr = av
                        Case 3
                            .mygraph.timeStr = av
                        Case 4
                            .mygraph.timeoffS = av
                        Case 5
                            .mygraph.cursS = av
                    End Select
                Next
            End If
            ' Without a graph this starts at row 1. With a graph the loop above leaves i at 7, so
            ' the attributes, aspect, font, colour, background, parts and type follow from there;
            ' for example, a graph widget with 15 rows copies rows 7 to 14.
            For i = i To dt.Rows.Count - 1
                an = dt.Rows(i).Item(0).ToString
                av = dt.Rows(i).Item(1).ToString
                el.SetAttribute(an, av)
            Next
            c.fromXML(el, .mygraph, .myplot, True)
            ' Bound as a screen's load binds it: to its selector's function or channel, and its cfg entry.
            c.layoutwithcfg()
            c.gChild = .gChild
            ' The old widget is ended (its control leaves the page) without the children it handed on.
            .gChild = Nothing : ._del()
            If .parent Is Nothing Then
                Globals.widgets = c
            Else
                ' Removing c first, in case it was already added to the parent's children, keeps
                ' it there only once, in the old widget's slot.
                .parent.gChild.Remove(c)
                .parent.gChild(.parent.gChild.IndexOf(extd.curctrl)) = c
                ' The new widget takes the old one's place among its parent's children, in the selection and the list, and the
                ' page is painted again, so the edit shows at once.
                If extd.ctrll.Contains(extd.curctrl) Then extd.ctrll(extd.ctrll.IndexOf(extd.curctrl)) = c
                If allwidgets.Contains(editctrl) Then allwidgets(allwidgets.IndexOf(editctrl)) = c
                extd.curctrl = c
                extd.curctrl.recalc()
                extd.curctrl._ToScreen(extd.scrr, True)
            End If
            editctrl = c
            extd.bigr = True
        End With
    End Sub

    Public Sub updateView()
        Dim i As imageV = CType(Globals.widgets, imageV)
        ' The "Properties of" list follows the screen now shown.
        updateProp()
    End Sub

    Private Sub updateAllW(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim iv As imageV = CType(Globals.widgets, imageV)
        gtabs.SelectedTab.Text = iv.name
    End Sub

    Private Sub allfs(ByVal sender As Object, ByVal e As System.EventArgs) Handles allw.SelectedIndexChanged
        If allw.SelectedIndex = -1 Then Return
        ' allw items and allwidgets share indices, as findAllW fills them together.
        extd.curctrl = allwidgets.Item(allw.SelectedIndex)
        ' A widget outside the current selection becomes the only selected one; a widget already
        ' in a multi-selection leaves the selection as is.
        If extd.ctrll.IndexOf(extd.curctrl) = -1 Then
            extd.ctrll.Clear()
            extd.ctrll.Add(extd.curctrl)
        End If
        read()
    End Sub

    Private Sub findAllW(ByVal wc As wc, ByVal ol As List(Of String), ByVal ow As List(Of wc))
        ' Preorder: each widget is listed before its children, with the text "name:type".
        ol.Add(String.Format("{0}:{1}", wc.name, wc.type))
        ow.Add(wc)
        If Not wc.gChild Is Nothing Then
            For Each w As wc In wc.gChild
                findAllW(w, ol, ow)
            Next
        End If
    End Sub

    Public Sub updateProp()
        libilist.Clear()
        allwidgets.Clear()
        allw.BeginUpdate()
        allw.Items.Clear()
        findAllW(Globals.widgets, libilist, allwidgets)
        ' A widget of a screen no longer shown gives way to the shown screen's.
        If Not allwidgets.Contains(extd.curctrl) Then extd.curctrl = Nothing
        ' read runs before the list is filled. Setting SelectedIndex afterwards to a widget's
        ' index raises SelectedIndexChanged, so allfs reads it again; with no widget the index is
        ' -1 and allfs returns at once.
        read()
        allw.Items.AddRange(libilist.ToArray)
        allw.SelectedIndex = allwidgets.IndexOf(extd.curctrl)
        allw.EndUpdate()
    End Sub

    Public Function addFirstImage(ByVal x As xmlelement2) As Integer
        ' The element is checked first, then its children depth-first. The first BGND found
        ' decides; if that image fails to load, 0 is returned without searching further.
        If x.GetAttribute(BGND) > String.Empty Then
            Dim im As Image

            Try
                im = Image.FromFile(pcmb(extd.visdir, x.GetAttribute(BGND)))
            Catch
                Return 0
            End Try
            ' For example, the first image loaded after readxml gets index 1 and nimid becomes 2.
            imagel.Images.Add(String.Empty, im)
            nimid += 1
            Return nimid - 1
        End If

        If x.HasChildNodes Then
            For Each e As xmlelement2 In x.ChildNodes
                Dim i As Integer = addFirstImage(e)
                ' 0 means nothing was found under that child, so the next child is tried.
                If i > 0 Then Return i
            Next
        End If
        Return 0
    End Function

    Public Sub readxml(ByVal x As xmlelement2)
        xml.Groups.Clear()
        xml.Items.Clear()
        imagel.Images.Clear()
        nimid = 1
        imagel.Images.Add(String.Empty, greenL)
        xml.LargeImageList = imagel
        Dim ii As Integer
        Dim title As String
        For Each e As xmlelement2 In x.ChildNodes
            ' Only children that have children become groups; each of their children becomes a
            ' palette item.
            If e.HasChildNodes Then
                Dim g As New ListViewGroup(e.GetAttribute(TAGNAME))
                xml.Groups.Add(g)
                Dim n As Integer = 1
                For Each h As xmlelement2 In e.ChildNodes
                    ii = addFirstImage(h)
                    title = h.GetAttribute(TAGNAME)
                    If title = String.Empty Then
                        ' Untitled items are numbered by their 1-based position in the group; for
                        ' example, the third is "3".
                        title = n.ToString
                    End If
                    n += 1
                    Dim l As New ListViewItem(title, ii, g)
                    l.Name = l.Text

                    ' Tag keeps the element for the double-click handler.
                    l.Tag = h
                    xml.Items.Add(l)
                Next
            End If
        Next
    End Sub

    Public Sub initlib()
        Dim d As New xmldocument2

        Try
            d.Loadfile(pcmb(extd.visdir, "maindefs.def"))
            ' Only the first libwidgets element is used. If there is none, the empty element fails
            ' during loading and, like a missing file, ends as the exception below carrying the
            ' cause's message.
            vlib.loadl(CType(d.GetElementsByTagName("libwidgets").Item(0), xmlelement2))
        Catch ex As Exception
            Throw New Exception("Unable to read pallet file for widgets. " & ex.Message)
        End Try
    End Sub

    Public Sub loadl(ByVal x As xmlelement2)
        readxml(x)
        xml.Refresh()
    End Sub

    Private Sub closeB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles closeB.Click
        ' Closing leaves edit mode only when mfvp is set.
        If Not mfvp Is Nothing Then mfvp.changeeditmode(False)
    End Sub

    Private Sub xml_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles xml.DoubleClick
        If Not gr Is Nothing Then
            WidgetBgnd.NewXML(CType(Me.xml.SelectedItems(0).Tag, xmlelement2))
        End If
    End Sub

    Private Sub saveB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles saveB.Click
        ' Without this permission nothing is saved.
        If Not extd.allow(4) Then
            extd.msg("Permission denied: cannot edit the screen", TAGNAME)
            Return
        End If
        If Not gr Is Nothing Then
            WidgetBgnd.save()
        End If
    End Sub

    Private Sub newB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles newB.Click
        Using a As New newtab
            If a.ShowDialog(Me) <> DialogResult.OK Then Return
            Dim n As String = pcmb(extd.visdir, String.Format(TAB, a.namet.Text))
            If gr Is Nothing Then
                extd.msg("Cannot start a new screen", TAGNAME)
                Return
            End If
            ' grfile takes the new path before the save and stays on it even if saving or adding
            ' the tab fails.
            grfile = n
            Try
                WidgetBgnd.save()
                Globals.addTab(n)
            Catch ex As Exception
                extd.msg("Unable to create a new screen: " & n, TAGNAME)
            End Try
        End Using

    End Sub

    Private Sub resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles resizeB.Click
        If gr Is Nothing Then
            extd.msg("Screen not displayed", TAGNAME)
            Return
        End If
        ' The form's size minus gr's size is the space around gr; adding it to 800 and 600 asks
        ' for a gr of 800 by 600. For example, a 1000x700 form holding a 900x560 gr becomes
        ' 900x740.
        mfvp.Size = New System.Drawing.Size(800 + mfvp.Width - gr.Width, 600 + mfvp.Height - gr.Height)
    End Sub
End Class
