Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports vplib
Imports vpwidget

''' <summary>The instrument screens' jobs: the screen tabs found in the screens folder, a widget
''' added from the palette, a widget's properties edited and its type changed, widgets arranged,
''' the screen saved and a new screen made.</summary>
<Collection("vplib globals")>
Public Class ScreenJobTests
    Implements IDisposable

    Private ReadOnly leftAsFound As New ProgramGlobals

    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "vpscreen" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(dir, "plugins"))
        vpwidget.globals.extd = New MExtData With {.appdir = dir, .dir = dir, .visdir = dir, .plugindir = Path.Combine(dir, "plugins"), .mode = 1, .running = False}
        vpwidget.globals.d = New compilerC
        gettypes()
        gtabs = New TabControl
        gtabs.TabPages.Add(New TabPage("first") With {.Tag = "first"})
        File.WriteAllText(Path.Combine(dir, "maindefs.def"),
            "<maindefs><libwidgets><group name=""Displays""><textbox name=""Text"" width=""200"" height=""100""/><Box name=""Box"" width=""50"" height=""60""/></group></libwidgets></maindefs>")
        File.WriteAllText(Path.Combine(dir, "1Scope.xvp"),
            "<vp width=""800"" height=""600""><textbox name=""t1"" left=""10"" top=""20"" width=""100"" height=""50""/><textbox name=""t2"" selector=""AltChop"" left=""200"" top=""24"" width=""90"" height=""50""/></vp>")
        File.WriteAllText(Path.Combine(dir, "xdebug.xvp"), "<vp/>")
        greenL = New Bitmap(8, 8)
        vlib = New Widget_Library
        permi = 15
        extd.scrr = New Rectangle(0, 0, 800, 600)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        vpwidget.globals.extd.editing = False
        If gr IsNot Nothing Then gr.Dispose()
        gr = Nothing
        Directory.Delete(dir, True)
        leftAsFound.Dispose()
    End Sub

    ''' <summary>A designer control (or WithEvents field) of o, by its name.</summary>
    Private Shared Function ctl(ByVal o As Object, ByVal name As String) As Object
        Return o.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(o)
    End Function

    ''' <summary>Loads the screens folder into tabs and shows the one named.</summary>
    Private Function show(ByVal tag As String) As TabPage
        findViews()
        Dim t As TabPage = gtabs.TabPages.Cast(Of TabPage).First(Function(p) CStr(p.Tag) = tag)
        t.Size = New Size(800, 600)
        Assert.True(newview(t, t.Tag, t.Name))
        Return t
    End Function

    <Fact>
    Public Sub ScreensFolderGivesTabsAndAScreenShowsItsWidgets()
        Dim t = show("Scope")
        Assert.Equal({"first", "Scope"}, gtabs.TabPages.Cast(Of TabPage).Select(Function(p) CStr(p.Tag)).ToArray)
        Assert.Same(t, gr.Parent)
        Assert.Equal({"t1", "t2"}, widgets.gChild.Select(Function(w) w.name).ToArray)
        Assert.IsType(Of textboxV)(widgets.gChild(0))
    End Sub

    <Fact>
    Public Sub ScreenShownFirstIsLaidOutToItsPageOnItsColour()
        ' As at a program start: no page has been resized yet.
        extd.scrr = Rectangle.Empty
        findViews()
        Dim t As TabPage = gtabs.TabPages.Cast(Of TabPage).First(Function(p) CStr(p.Tag) = "Scope")
        t.Size = New Size(400, 300)
        Assert.True(newview(t, t.Tag, t.Name))
        Assert.Equal(New Rectangle(5, 10, 50, 25), widgets.gChild(0).scrR)
        Dim h = gr.Handle
        dobigr()
        Using b As New Bitmap(400, 300)
            gr.DrawToBitmap(b, New Rectangle(0, 0, 400, 300))
            Assert.Equal(Color.White.ToArgb, b.GetPixel(300, 250).ToArgb)
        End Using
    End Sub

    <Fact>
    Public Sub PaletteTextIsDrawnAndKeepsWhatIsTyped()
        show("Scope")
        vlib.initlib()
        WidgetBgnd.NewXML(CType(CType(ctl(vlib, "xml"), ListView).Items(0).Tag, xmlelement2))
        Dim w = CType(widgets.gChild.Last, textboxV)
        w._doclick(New Point(120, 120))
        Dim tb = CType(GetType(textboxV).GetField("tb", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(w), TextBox)
        tb.Text = "hello"
        Assert.True(w.doEdit2(tb, EventArgs.Empty))
        Using b As New Bitmap(800, 600), g = Graphics.FromImage(b)
            widgets._Paintimg(g)
        End Using
        Assert.Equal("hello", w.getvs())
    End Sub

    <Fact>
    Public Sub GraphConfigDialogListsTheWidgetsSettings()
        File.WriteAllText(Path.Combine(dir, "1Scope.xvp"), "<vp width=""800"" height=""600""><dso name=""Scope"" labels=""a:1"" high=""50"" width=""400"" height=""300""/></vp>")
        show("Scope")
        extd.curctrl = widgets.gChild(0)
        Dim rows As String() = Nothing
        whenShown(Of PropDial)(Sub(f)
                                   rows = f.p.l.Rows.Cast(Of Data.DataRow).Select(Function(r) String.Format("{0}={1}", r(0), r(1))).ToArray
                                   click(f, "Button1")
                               End Sub)
        ' Outside designer mode a right click on the graph opens its settings.
        gr.GetType().GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(gr, {New MouseEventArgs(MouseButtons.Right, 1, 10, 10, 0)})
        Assert.Equal({"labels=a:1", "min=0", "max=50"}, rows)
        Assert.Equal("50", d.cfg.getEntry("Scope")("max"))
    End Sub

    <Fact>
    Public Sub PrintShowsThePreviewWithItsPrinterButton()
        show("Scope")
        Dim items As String() = Nothing
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Visible).ToArray
                                    ' With no printer installed Mono's preview says so in a message box.
                                    If f.GetType.Name = "MessageBoxForm" Then f.DialogResult = DialogResult.OK
                                    If TypeOf f Is MyPrintPreviewDialogWithPrinterSelect Then
                                        items = f.Controls.OfType(Of ToolStrip).SelectMany(Function(s) s.Items.Cast(Of ToolStripItem)).Select(Function(i) i.Text).ToArray
                                        f.Close()
                                    End If
                                Next
                            End Sub
        tm.Start()
        WidgetBgnd.doPrint(0, String.Empty)
        tm.Stop()
        ' Mono's preview keeps its hidden "Printing" status form open; it is closed as the test found none.
        For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.GetType.Name = "PrintingDialog").ToArray
            f.Dispose()
        Next
        Assert.Contains("Printer", items)
    End Sub

    <Fact>
    Public Sub PaletteDoubleClickAddsTheWidget()
        show("Scope")
        vlib.initlib()
        Dim lv = CType(ctl(vlib, "xml"), ListView)
        Assert.Equal({"Text", "Box"}, lv.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray)
        WidgetBgnd.NewXML(CType(lv.Items(1).Tag, xmlelement2))
        Dim w = widgets.gChild.Last
        Assert.IsType(Of boxV)(w)
        Assert.Same(w, extd.curctrl)
        Assert.Equal(New Rectangle(100, 100, 50, 60), w.relR)
    End Sub

    ''' <summary>The shown page as drawn.</summary>
    Private Shared Function page() As Bitmap
        Dim b As New Bitmap(800, 600)
        gr.DrawToBitmap(b, New Rectangle(0, 0, 800, 600))
        Return b
    End Function

    <Fact>
    Public Sub PropertiesListFollowsTheShownScreen()
        File.WriteAllText(Path.Combine(dir, "2Other.xvp"), "<vp><Box name=""b1"" left=""10"" top=""20"" width=""50"" height=""50""/></vp>")
        show("Scope")
        extd.editing = True
        vlib.updateProp()
        leaveview()
        show("Other")
        Dim allw = CType(ctl(vlib, "allw"), ComboBox)
        Assert.Equal(2, allw.Items.Count)
        allw.SelectedIndex = 1
        Assert.Equal({widgets.gChild(0)}, extd.ctrll)
        Dim n = extd.numpaint
        page().Dispose()
        Assert.Equal(n + 1, extd.numpaint)
        ' Back on the first screen, a widget picked outside designer mode; on the other screen designer
        ' mode switched on shows the shown screen in the grid.
        extd.editing = False
        leaveview()
        show("Scope")
        extd.curctrl = widgets.gChild(0)
        leaveview()
        show("Other")
        Dim h = gr.Handle
        Using m As New m1
            mf = m
            m.changeeditmode(True)
        End Using
        Assert.Same(widgets, vlib.editctrl)
    End Sub

    <Fact>
    Public Sub EditedPropertyRebuildsTheWidgetInPlace()
        show("Scope")
        extd.editing = True
        extd.curctrl = widgets.gChild(0)
        extd.ctrll.Add(extd.curctrl)
        page().Dispose()
        vlib.read()
        Dim p = CType(ctl(vlib, "p"), Properties)
        ' Place, size, range and binding stay out of the grid; the colour row is typed.
        Assert.DoesNotContain("left", p.l.Rows.Cast(Of Data.DataRow).Select(Function(r) CStr(r(0))))
        Assert.Equal("Color", p.l.Rows.Cast(Of Data.DataRow).First(Function(r) CStr(r(0)) = "Color")(2))
        p.addnv("name", "renamed")
        vlib.saveVC(p)
        Dim w = widgets.gChild(0)
        Assert.Equal("renamed", w.name)
        Assert.Same(w, extd.curctrl)
        Assert.Equal(2, widgets.gChild.Count)
        Assert.Equal(New Rectangle(10, 20, 100, 50), w.relR)
        ' The type row (the last) rebuilds it as another widget type.
        vlib.read()
        p.addnv("type", "Box")
        p.addnv("Color", "Red")
        vlib.saveVC(p)
        Assert.IsType(Of boxV)(extd.curctrl)
        Assert.Equal("renamed", extd.curctrl.name)
        Assert.Equal(2, widgets.gChild.Count)
        ' The page shows the new widget at once, and it is the one selected.
        Assert.Equal({extd.curctrl}, extd.ctrll)
        Using b = page()
            Assert.Equal(Color.Red.ToArgb, b.GetPixel(15, 45).ToArgb)
        End Using
    End Sub

    ''' <summary>Runs act on the first open form of type T once a modal dialog is up.</summary>
    Private Shared Sub whenShown(Of T As Form)(ByVal act As Action(Of T))
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                Dim f = Application.OpenForms.OfType(Of T).FirstOrDefault
                                If f Is Nothing Then Return
                                tm.Stop()
                                act(f)
                            End Sub
        tm.Start()
    End Sub

    Private Function click(ByVal o As Object, ByVal name As String) As Object
        Dim c = ctl(o, name)
        c.GetType().GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
        Return c
    End Function

    <Fact>
    Public Sub TypeDialogListsEveryWidgetTypeByGroupAndReturnsThePick()
        whenShown(Of WidgetDialog)(Sub(f)
                                       Dim lv = CType(ctl(f, "lv"), ListView)
                                       Assert.Equal(widgetl.Count, lv.Items.Count)
                                       Dim it = lv.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Box")
                                       Assert.Equal("box", it.Group.Header)
                                       it.Selected = True
                                       click(f, "OK_Button")
                                   End Sub)
        Assert.Equal("Box", gettypew("textbox"))
    End Sub

    <Fact>
    Public Sub AlignSnapsTheSelectionToTheFirstWidgetsEdges()
        show("Scope")
        extd.editing = True
        extd.curctrl = widgets.gChild(0)
        extd.ctrll.AddRange(widgets.gChild)
        click(gr, "AlignToolStripMenuItem")
        Assert.Equal(New Rectangle(200, 20, 90, 50), widgets.gChild(1).relR)
        click(gr, "SizeToolStripMenuItem")
        Assert.Equal(New Size(100, 50), widgets.gChild(1).relR.Size)
        click(gr, "DeleteToolStripMenuItem")
        Assert.Empty(widgets.gChild)
    End Sub

    <Fact>
    Public Sub AddToDefaultKeepsTheWidgetAndRevertBringsItBack()
        show("Scope")
        File.WriteAllText(Path.Combine(dir, "defs.xml"), "<vp/>")
        extd.editing = True
        Dim w = widgets.gChild(0)
        extd.curctrl = w
        extd.ctrll.Add(w)
        click(gr, "SetAsDefaultToolStripMenuItem")
        w.relR = New Rectangle(1, 2, 3, 4)
        click(gr, "RevertToDefaultToolStripMenuItem")
        Assert.NotSame(w, extd.curctrl)
        Assert.Equal("t1", extd.curctrl.name)
        Assert.Equal(New Rectangle(10, 20, 100, 50), extd.curctrl.relR)
        Assert.DoesNotContain(w, widgets.gChild)
        ' A second Add to Default takes the first one's place: Revert brings back the newer one.
        extd.curctrl.relR = New Rectangle(5, 6, 70, 80)
        click(gr, "SetAsDefaultToolStripMenuItem")
        click(gr, "RevertToDefaultToolStripMenuItem")
        Assert.Equal(New Rectangle(5, 6, 70, 80), extd.curctrl.relR)
        ' The page, which draws the selection in designer mode, goes on drawing, and draws the
        ' default widget as the one selected.
        Assert.Equal({extd.curctrl}, extd.ctrll)
        Dim n = extd.numpaint
        page().Dispose()
        Assert.Equal(n + 1, extd.numpaint)
    End Sub

    <Fact>
    Public Sub WidgetRebuiltKeepsItsBindingAndGraphRowsTake()
        File.WriteAllText(Path.Combine(dir, "1Scope.xvp"), "<vp width=""800"" height=""600""><checkbox name=""t2"" selector=""AltChop"" left=""200"" top=""24"" width=""90"" height=""50""/>" &
            "<dso name=""Scope"" left=""10"" top=""100"" width=""400"" height=""300""/></vp>")
        File.WriteAllText(Path.Combine(dir, "defs.xml"), "<vp/>")
        show("Scope")
        extd.editing = True
        Dim p = CType(ctl(vlib, "p"), Properties)
        extd.curctrl = widgets.gChild(0)
        extd.ctrll.Add(extd.curctrl)
        click(gr, "SetAsDefaultToolStripMenuItem")
        ' A colour edited in the grid, then Revert To Default: the check box keeps its place and its one control
        ' on the page, and still sets and shows the screen's function.
        vlib.read()
        p.addnv("Color", "Red")
        vlib.saveVC(p)
        For Each revert In {False, True}
            If revert Then click(gr, "RevertToDefaultToolStripMenuItem")
            Dim w = extd.curctrl
            Assert.Equal({"t2", "Scope"}, widgets.gChild.Select(Function(c) c.name))
            Assert.Same(CType(w, winctrlV).ctrl, Assert.Single(gr.Controls.OfType(Of CheckBox)))
            w.setFunc(w.varp, "On")
            Assert.Equal({"True", "On"}, {CStr(extd.altchop), CStr(w.getFunc(w.varp, 3))})
            w.setFunc(w.varp, "Off")
        Next
        ' Matched to the scope's size, the check box's control takes its new place and size at once.
        Dim box = CType(extd.curctrl, winctrlV).ctrl
        extd.ctrll.Add(widgets.gChild(1))
        extd.curctrl = widgets.gChild(1)
        click(gr, "SizeToolStripMenuItem")
        Assert.Equal(New Rectangle(260, 84, 280, 180), box.Bounds)
        ' The scope's time a division typed in the grid: the graph takes it and the grid reads it again.
        extd.curctrl = widgets.gChild.OfType(Of dsoV).Single
        vlib.read()
        p.addnv("time", "2ms")
        vlib.saveVC(p)
        Assert.Equal(0.002, extd.curctrl.mygraph.timeDiv, 9)
        vlib.read()
        Assert.Equal("2ms", p.l.Rows.Cast(Of Data.DataRow).First(Function(r) CStr(r(0)) = "time")(1))
    End Sub

    <Fact>
    Public Sub SaveWritesTheScreenBackAsItIsRead()
        show("Scope")
        permi = 31
        widgets.gChild(0).name = "changed"
        click(vlib, "saveB")
        Dim t = show("Scope")
        Assert.Equal({"changed", "t2"}, widgets.gChild.Select(Function(w) w.name).ToArray)
        Assert.Equal(New Rectangle(200, 24, 90, 50), widgets.gChild(1).relR)
    End Sub

    <Fact>
    Public Sub NewScreenIsSavedAndGetsItsTab()
        show("Scope")
        whenShown(Of newtab)(Sub(f)
                                 CType(ctl(f, "namet"), TextBox).Text = "Meter"
                                 click(f, "OK_Button")
                             End Sub)
        click(vlib, "newB")
        Assert.True(File.Exists(Path.Combine(dir, "xMeter.xvp")))
        Assert.Contains("Meter", gtabs.TabPages.Cast(Of TabPage).Select(Function(p) CStr(p.Tag)))
    End Sub

    <Fact>
    Public Sub ScreenPictureIsThePageWithAFrame()
        Dim t = show("Scope")
        t.Size = New Size(100, 50)
        gtabs.SelectedTab = t
        Dim b = makepic()
        Assert.Equal(New Size(106, 56), b.Size)
        Assert.Equal(Color.Black.ToArgb, b.GetPixel(2, 2).ToArgb)
    End Sub
    <Fact>
    Public Sub WidgetSelectingAScreenFunctionIsBoundToIt()
        show("Scope")
        Dim w = widgets.gChild(1)
        w.setFunc(w.varp, "On")
        Assert.True(extd.altchop)
        Assert.Equal("On", w.getFunc(w.varp, 3))
        w.setFunc(w.varp, "Off")
        Assert.False(extd.altchop)
    End Sub
    <Fact>
    Public Sub CheckBoxBoundToPausePausesAndResumes()
        File.WriteAllText(Path.Combine(dir, "1Scope.xvp"), "<vp width=""800"" height=""600""><checkbox name=""c"" selector=""pause"" width=""100"" height=""50""/></vp>")
        show("Scope")
        linkG = New linkerc
        Dim cb = CType(CType(widgets.gChild(0), checkboxV).ctrl, CheckBox)
        Dim paint = Sub()
                        Using b As New Bitmap(800, 600), g = Graphics.FromImage(b)
                            widgets._Paintimg(g)
                        End Using
                    End Sub
        ' Ticked while the data comes; a click pauses it, the next resumes it.
        paint()
        Assert.Equal({0, 1}, {extd.paused, If(cb.Checked, 1, 0)})
        For Each paused In {1, 0}
            cb.GetType().GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(cb, {EventArgs.Empty})
            paint()
            Assert.Equal({paused, 1 - paused}, {extd.paused, If(cb.Checked, 1, 0)})
        Next
    End Sub
    <Fact>
    Public Sub UndoWhileEditingTakesBackTheLastWidgetEdit()
        show("Scope")
        Using m As New m1
            extd.editing = True
            extd.addUndo()
            extd.ctrll.Add(widgets.gChild(0))
            click(gr, "DeleteToolStripMenuItem")
            Assert.Single(widgets.gChild)
            click(m, "UndoToolStripMenuItem")
            Assert.Equal({"t1", "t2"}, widgets.gChild.Select(Function(w) w.name).ToArray)
            Assert.Equal(New Rectangle(10, 20, 100, 50), widgets.gChild(0).relR)
        End Using
    End Sub
End Class
