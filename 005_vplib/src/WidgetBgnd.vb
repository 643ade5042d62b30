Imports System.Text
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports vpwidget
Imports System.Xml
Imports System.IO
Imports vpe
Imports System.Drawing.Printing
Partial Public Class WidgetBgnd
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' dragPos is where the button went down; dragstep is the last point a drag step was applied
    ''' from, so each move applies only the distance since the previous move.
    ''' </summary>
    Public dragPos As Point
    Public dragstep As Point
    Dim selcount As Integer = 0
    Dim namelist As List(Of String)
    Dim curattr As xmlelement2
    Public mattr As xmlelement2
    Dim dos As DateTime
    Dim paintcount As Integer
    ''' <summary>
    ''' X coordinate where the tooltip was last placed; mouse moves at this same X return before the
    ''' timer restarts or the tip is hidden, so the tip stays up while the pointer moves straight up
    ''' or down.
    ''' </summary>
    Dim tttext As Integer
    Dim ptd As Point
    Dim dragcount As Integer
    Dim snapdist As Integer = 15
    Dim lastctrl As wc
    Public ps As Size
    Dim inpaint As Boolean = False
    ''' <summary>
    ''' Graphics that draws into the cached bitmap timg; it is disposed and recreated together with
    ''' timg whenever the control's size changes.
    ''' </summary>
    Dim drawtmp As Graphics
    ''' <summary>
    ''' Last position handled by graph_mousemove; a move event at the same point is ignored, so the
    ''' timer and hit-test run once per real move.
    ''' </summary>
    Dim lastposX As Integer
    Dim lastposY As Integer

    ''' <summary>
    ''' Raised when the mouse is pressed over no widget while the control sits inside a FullScreen
    ''' parent.
    ''' </summary>
    Public Event Done()

    ''' <summary>
    ''' Outside edit mode the context menu is removed. Painting is double buffered and done entirely
    ''' in WM_PAINT, which pairs with the empty OnPaintBackground. Mouse events drive hover,
    ''' selection and dragging, and the timer tick shows tooltips.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        If Not extd.editing Then
            ContextMenuStrip = Nothing
        End If
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        DoubleBuffered = True
        Dock = DockStyle.Fill
        AddHandler MouseMove, AddressOf graph_mousemove
        AddHandler MouseUp, AddressOf graph_mouseup
        AddHandler MouseDown, AddressOf Me.graph_mousedown
        AddHandler tttimer.Tick, AddressOf Ooh
        ' The screen's own functions, bound by layoutwithcfg to widgets whose selector names them.
        For Each f In {New wc.funcEntry With {.name = "MainSwitch", .g = AddressOf getMainSwitch, .s = AddressOf setMainSwitch},
                       New wc.funcEntry With {.name = "pause", .g = AddressOf getpause, .s = AddressOf setpause},
                       New wc.funcEntry With {.name = "AltChop", .g = AddressOf getAltChop, .s = AddressOf setAltChop},
                       New wc.funcEntry With {.name = "formfile", .s = AddressOf setformfile},
                       New wc.funcEntry With {.name = "Print", .s = AddressOf doPrint}}
            ' Entries are stored by name, so a later entry with the same name replaces an earlier
            ' one.
            wc.funcs(f.name) = f
        Next
        ' The scope's settings as its window takes them (mform.setv codes 3 and 4 the x centre and y
        ' width, 7, 100 and 101 the inputs' coupling, 102 the second input): "setv3" and so on.
        For Each code As Integer In {3, 4, 7, 100, 101, 102}
            ' c is copied on each pass so each lambda keeps its own code. k is only read when c is
            ' 100 or more: 100 gives "oscset0", and 101 and 102 both give "oscset1" because of the
            ' Math.Min.
            Dim c As Integer = code, k As String = "oscset" & Math.Min(code - 100, 1)
            ' The getter returns extd.data(k) for codes of 100 and up, or an empty string when the
            ' key is absent. For lower codes it returns channel c's editValue, or an empty string
            ' when c is past the channel count. The setter converts the text with val and passes
            ' it to setv with the same code.
            wc.funcs("setv" & c) = New wc.funcEntry With {.name = "setv" & c,
                .g = Function(p, m) If(c >= 100, If(extd.data.ContainsKey(k), extd.data(k), String.Empty), If(c < d.dat.ch.Count, CObj(d.dat.ch(c).editValue), String.Empty)),
                .s = Function(p, v) CType(md, mform).setv(c, val(v))}
        Next
    End Sub
    ''' <summary>
    ''' Adds the difference between olds and gr's size to mf's size. For example, mf 800x600, gr
    ''' 700x500 and olds 640x480 give a new mf size of 740x580. A full repaint follows.
    ''' </summary>
    Public Shared Sub bestsize(ByVal olds As Size)
        mf.Size = New Size(mf.Width - gr.Width + olds.Width, mf.Height - gr.Height + olds.Height)
        dobigr()
    End Sub

    ''' <summary>
    ''' Only invalidates, so drawing waits for the next paint message instead of happening
    ''' synchronously.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Invalidate()
    End Sub
    Dim timg As Image
    ''' <summary>
    ''' Paints in two layers. Widget images are kept in the cached bitmap timg: every widget is
    ''' redrawn into it when extd.bigr is set, otherwise only the widgets queued in extd.updatel
    ''' are. The cache is then copied to the screen, and foreground parts are drawn straight onto
    ''' the screen on every paint.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim g As Graphics
        Try
            Dim ct As wc
            If Not extd.draw Then 'only draw the main screen once during file load, to speed that up
                Exit Sub
            End If
            extd.drawing = True

            ' A size change makes the cache unusable, so the bitmap and its Graphics are both
            ' dropped and rebuilt below at the new size.
            If Not timg Is Nothing AndAlso (Not timg.Width = Me.Width Or Not timg.Height = Me.Height) Then
                timg.Dispose()
                drawtmp.Dispose()
                timg = Nothing
            End If
            If timg Is Nothing Then
                timg = New Bitmap(Me.Width, Me.Height)
                drawtmp = Graphics.FromImage(timg)
            End If
            ' A full redraw clears the flag, so later paints reuse the cache until another full
            ' redraw is requested.
            If extd.bigr Then
                widgets._Paintimg(drawtmp)
                extd.bigr = False
            End If
            If extd.updatel.Count > 0 Then
                ' Walks a copy of the queue so it may change while widgets paint; clearing it
                ' afterwards means each queued widget is drawn once per request.
                For Each ct In extd.updatel.ToArray
                    ct._Paintimg(drawtmp)
                Next
                extd.updatel.Clear()
            End If
            g = e.Graphics
            g.DrawImage(timg, 0, 0)

            ' Foreground drawing is not cached, so it is redone on every paint over the copied
            ' bitmap.
            widgets._PaintImgF(g)

            ' In edit mode the selected widgets are painted again on top, with their active
            ' marker, so they stay visible over overlapping widgets.
            If extd.editing AndAlso extd.ctrll.Count > 0 Then
                For Each ct In extd.ctrll
                    ct._Paintimg(g)
                    ct._PaintImgF(g)
                    ct.drawActive(g)
                Next
            End If
            extd.numpaint += 1
        Catch ex As vpwidget.globals.vpex
            extd.errmsg(ex, String.Empty, String.Empty)
        Catch ex As Exception
            extd.errmsg(ex, "Drawing Error", String.Empty)
            Tracer("Draw Error Msg=" + ex.Message, 0)
        End Try
        ' Reset after the Try so the flag is cleared even when drawing threw.
        extd.drawing = False
    End Sub

    Private Sub Ooh(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Ooh ala the flash to display tooptip help
        'if the mouse moves before the timer expires then it is called again to create a new timer.
        Try
            Dim length As Integer
            If System.Windows.Forms.Control.MouseButtons <> System.Windows.Forms.MouseButtons.None Then
                'if dragging then the tooltip is annoying
                Exit Sub
            End If
            'get the mouse position in client coordinates and look for a widget alreay the currently over
            Dim posi As Point = PointToClient(System.Windows.Forms.Cursor.Position)
            If extd.hovctrl Is Nothing Then Exit Sub
            If Not My.Settings.showHints Then Exit Sub
            If posi.X > Me.Right Or posi.Y > Me.Bottom Then
                tooltip.Visible = False
                Exit Sub
            End If
            tooltip.Text = extd.hovctrl.gettooltip(posi.X, posi.Y) 'get the text for this poin within this widget
            If tooltip.Text = String.Empty Then Exit Sub
            ' Remembered so graph_mousemove leaves the tip alone while the pointer keeps this X.
            tttext = posi.X
            ' Text width measured with a 1000 pixel wrapping width, plus 4 pixels of padding.
            length = CInt(globalgfx.MeasureString(tooltip.Text, tooltip.Font, 1000).Width) + 4
            'adjust make sure not off screen to the right
            length = If(posi.X + length > Me.Width, Me.Width - posi.X - length, 0)
            ' Places the tip just below the cursor: the cursor height plus 2 pixels down.
            posi.Offset(length, (Cursor.Size.Height + 2))
            tooltip.Location = posi
            tooltip.Visible = True
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Left empty so the background is never erased; OnPaint covers the whole area with the cached
    ''' bitmap, which avoids flicker.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
    End Sub

    ''' <summary>
    ''' Creates the generator editor once and reuses it afterwards. Before showing it, "new2d.gen"
    ''' is sent to the channel found under "generatorfile". Both arguments are ignored.
    ''' </summary>
    Public Function setformfile(ByVal varp As Integer, ByVal v As String) As Boolean
        If mpscope.geneditD Is Nothing Then
            mpscope.geneditD = New genEdit(CType(extd.obj.Item("vp"), generator))
        End If
        extd.sendStrToCh(d.dat.lookup("generatorfile", True), "new2d.gen")
        mpscope.geneditD.Show(mf)
        mpscope.geneditD.Focus()
    End Function

    ''' <summary>
    ''' Shows a print preview with printer selection for a new document whose pages are drawn by
    ''' printpage. The Using block disposes the document once the dialog closes, and errors are
    ''' reported instead of thrown.
    ''' </summary>
    Public Shared Function doPrint(ByVal varp As Integer, ByVal v As String) As Boolean
        Try
            Using doc As New PrintDocument
                AddHandler doc.PrintPage, AddressOf printpage
                Dim dialog As New MyPrintPreviewDialogWithPrinterSelect
                dialog.Document = doc
                dialog.ShowDialog(mf)
            End Using
        Catch ex As Exception
            extd.errmsg(ex, "Print Error", String.Empty)
        End Try
    End Function

    Private Shared Sub printpage(ByVal o As Object, ByVal e As PrintPageEventArgs)
        Dim img = makepic()  'get image to print
        ' Adjust the size of the image to the page
        Dim w, h As Integer
        Dim marg = e.MarginBounds
        ' Fits the image inside the margins without changing its shape, by comparing
        ' width-to-height ratios. For example, an 800x600 image on 650x900 margins is relatively
        ' wider, so w = 650 and h = 650*600\800 = 487.
        If img.Width / img.Height > marg.Width / marg.Height Then
            w = marg.Width
            h = w * img.Height \ img.Width
        Else
            h = marg.Height
            w = h * img.Width \ img.Height
        End If

        e.Graphics.DrawImage(img, marg.Left, marg.Top, w, h)
    End Sub

    ''' <summary>
    ''' Returns d.connected in the form requested by md, through widgets.modeRet.
    ''' </summary>
    Public Function getMainSwitch(ByVal varp As Integer, ByVal md As Integer) As Object
        Return widgets.modeRet(md, d.connected)
    End Function
    Public Function setMainSwitch(ByVal varp As Integer, ByVal v As String) As Boolean
        ' Only the exact text "Disconnect" disconnects; any other value connects.
        If v = "Disconnect" Then
            extd.disconnectProp()
        Else
            extd.connectProp(False)
        End If
    End Function

    Public Function getpause(ByVal varp As Integer, ByVal md As Integer) As Object
        ' Returns 0 while paused (extd.paused above 0) and 1 otherwise.
        Return If(extd.paused > 0, 0, 1)
    End Function
    Public Function setpause(ByVal varp As Integer, ByVal v As String) As Boolean
        ' Ignores v and calls extd.pause on every set.
        extd.pause()
    End Function
    '********************************************
    Public Function getAltChop(ByVal varp As Integer, ByVal md As Integer) As Object
        Return widgets.modeRet(md, extd.altchop)
    End Function
    Public Function setAltChop(ByVal varp As Integer, ByVal v As String) As Boolean
        ' Only the exact text "On" enables; any other value disables.
        extd.altchop = (v = "On")
    End Function
    '------------------------------------------------------

    Private Sub graph_mousedown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim f As Form = FindForm()
        f.SelectNextControl(f.ActiveControl, True, True, True, True)
        f.ActiveControl.Focus()
        Try
            vpwidget.globals.trace("graph_mousedown")
            If extd.hovctrl IsNot Nothing Then
                vpwidget.globals.trace("mousedown hov ctrl=" + extd.hovctrl.name)
                If My.Computer.Keyboard.CtrlKeyDown Then
                    If extd.ctrll.IndexOf(extd.hovctrl) = -1 Then
                        extd.ctrll.Add(extd.hovctrl)
                    End If
                Else
                    extd.ctrll.Clear()
                    extd.ctrll.Add(extd.hovctrl)
                End If
                extd.curctrl = extd.hovctrl
                extd.curmode = extd.hovmode
                extd.curctrl.recalc()
                ' The undo step is taken before any drag or click changes the widget.
                If extd.editing Then extd.addUndo()
                dragPos = e.Location
                dragstep = dragPos
                ptd = PointToScreen(e.Location)
                ' Counts move events during the press; graph_mouseup treats fewer than 2 as a
                ' click rather than a drag.
                dragcount = 0
                extd.indrag = extd.curctrl
            Else
                extd.ctrll.Clear()
                extd.curctrl = Nothing
                extd.indrag = Nothing
            End If
            ' A pressed widget gets the click and a full repaint is requested. A press on empty
            ' space inside FullScreen raises Done.
            If extd.curctrl IsNot Nothing OrElse TypeOf Parent Is FullScreen Then
                Parent.Focus()
                If extd.curctrl IsNot Nothing Then
                    extd.curctrl._doclick(e.Location)
                    extd.bigr = True
                ElseIf TypeOf Parent Is FullScreen Then
                    RaiseEvent Done()
                End If
            End If
            ' Runs the move logic at once, so the pointer shape matches the new state without
            ' waiting for motion.
            graph_mousemove(sender, e) 'for change of pointer
        Catch ex As Exception
            extd.errmsg(ex, "Mouse Down Error", String.Empty)
            extd.indrag = Nothing ' dont want to trap double click
            extd.curctrl = Nothing
        End Try
        vpwidget.globals.trace("graph_mousedown x")
    End Sub

    ''' <summary>
    ''' With the right button, run mode opens the properties dialog for the current widget. In edit
    ''' mode, the context menu items are enabled by selection size: Align, Match and Space need at
    ''' least two widgets, while the others need one. With other buttons the page is repainted, the
    ''' drag ends, and a press with under 2 moves gets the post-click call.
    ''' </summary>
    Private Sub graph_mouseup(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            Tracer("graph_mouseup", 0)
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Dim more As Boolean = extd.ctrll.Count > 1
                Dim some As Boolean = extd.ctrll.Count > 0
                extd.indrag = Nothing
                If Not extd.editing Then
                    propertiesconfig()
                    Exit Sub
                End If
                For Each w As ToolStripMenuItem In rightclick.Items
                    Select Case w.Text
                        Case AlignToolStripMenuItem.Text, MatchToolStripMenuItem.Text, SpaceToolStripMenuItem.Text
                            w.Enabled = more
                        Case SetParentToToolStripMenuItem.Text
                            w.Enabled = some
                            ' The parent submenu is rebuilt each time from the containers under
                            ' the first selected widget.
                            If some Then fillMatchMenu(w)
                        Case Else
                            w.Enabled = some
                    End Select
                Next
                Exit Sub
            End If
            dobigr()
            extd.indrag = Nothing
            ' Presses with at most one move event count as clicks; longer drags skip the
            ' post-click.
            If extd.curctrl IsNot Nothing AndAlso dragcount < 2 Then
                extd.curctrl._dopostclick(e.Location)
                graph_mousemove(sender, e) 'for change of pointer
            End If
            'This line is slowing up messages to minibloq but commenting out breaks the arrow keys
            globals.vlib.updateProp()
            'end of fprocess after drag or click.
            '  (only of the object that the mouse was down on)
        Catch ex As Exception
            extd.errmsg(ex, "Mouse Up Error", String.Empty)
            extd.indrag = Nothing
            extd.curctrl = Nothing
        End Try
    End Sub
    Dim lastposi As Point
    ''' <summary>
    ''' Every real move restarts the 700 ms tooltip timer, so a tip appears only after the pointer
    ''' rests. The move also hides any shown tip, records the position in client and screen
    ''' coordinates, and then drags or hit-tests.
    ''' </summary>
    Private Sub graph_mousemove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If extd.inactive Then
            Exit Sub
        End If
        If e.X = lastposX And e.Y = lastposY Then Exit Sub
        lastposX = e.X : lastposY = e.Y
        If e.X = tttext Then Exit Sub
        tttimer.Stop()
        tttimer.Interval = 700
        tttimer.Start()
        Try
            extd.curpos = e.Location
            extd.scrpos = PointToScreen(e.Location)
            tooltip.Visible = False
            graph_mouseMovePass2(e.Location)
            'shows line and tool bar even when not over active module
        Catch ex As Exception
            Tracer("mouse move error" + ex.Message, 0)
        End Try
        ' In mode 1, showtrig is set only when hovering a scrollerV in hover mode 1 or a dsoV in
        ' hover mode 20 or 21.
        If extd.mode = 1 Then
            extd.showtrig = TypeOf extd.hovctrl Is scrollerV AndAlso extd.hovmode = 1 OrElse
                              TypeOf extd.hovctrl Is dsoV AndAlso (extd.hovmode = 20 Or extd.hovmode = 21)
        End If
    End Sub

    ''' <summary>
    ''' While dragging, the distance since the last step is applied to every selected widget in the
    ''' way extd.curmode selects. When not dragging, a hit-test sets the hovered widget, its mode
    ''' and the cursor.
    ''' </summary>
    Private Sub graph_mouseMovePass2(ByVal b As Point)
        If extd.indrag IsNot Nothing Then
            dragcount += 1
            ' to left and up negative numbers, down and right positive
            If extd.curctrl IsNot Nothing Then
                ' Distance since the last step. For example, dragstep (100,50) and b (104,48) give
                ' (4,-2).
                Dim nsize As Size = New Size(b.X - dragstep.X, b.Y - dragstep.Y)
                For Each ct As wc In extd.ctrll
                    Select Case extd.curmode
                        ' This mode makes no change during a drag.
                        Case -16386
                        Case -16389
                            ' Moves the screen rectangle and recomputes the relative position from
                            ' it.
                            ct.scrR.Location += nsize
                            ct.FromScreen(False)
                        Case -16385
                            ' Resizes the screen rectangle by the same distance and recomputes the
                            ' relative rectangle.
                            ct.scrR.Size += nsize
                            ct.FromScreen(False)
                        ' Modes at or below -16390 pick a single point: -16390 is point 0, -16391
                        ' is point 1, and so on. Only that point moves.
                        Case Is <= -16390
                            ct.scrP(-16390 - extd.curmode).Offset(CType(nsize, Point))
                            ct.PtFromScreen()
                        Case Else
                            ' Any other mode is handled by the widget itself. It gets the current
                            ' point, the press point and the step, and returns the cursor to show.
                            Cursor = ct._doDrag(b, dragPos, nsize)
                    End Select
                Next
                ' Advancing the step point keeps the next distance incremental; without it,
                ' widgets would move by the whole drag on every event.
                dragstep = b
            End If
        Else
            Dim mr As moveres
            If extd.curctrl IsNot Nothing Then
                ' The current widget is hit-tested first so it wins over overlapping widgets; the
                ' whole tree is searched only when it reports nothing.
                mr = extd.curctrl._doMove(b)
                If mr Is Nothing Then mr = widgets._doMove(b)
            Else
                mr = widgets._doMove(b)
            End If
            If mr IsNot Nothing Then
                extd.hovctrl = mr.o
                extd.hovmode = mr.nn
                Cursor = mr.c
            Else
                extd.hovctrl = Nothing
                extd.hovmode = 0
                Cursor = Cursors.Default
            End If
        End If
    End Sub


    ''' <summary>
    ''' Does nothing when no file name is set. Otherwise the whole widget tree is written as the
    ''' root of a new document and saved to grfile.
    ''' </summary>
    Public Shared Sub save()
        If grfile = String.Empty Then Exit Sub
        extd.curctrl = Nothing
        Dim dom As xmldocument2

        dom = New xmldocument2
        dom.AppendChild(widgets.toXML(dom))
        dom.Save(grfile)
    End Sub

    ''' <summary>
    ''' An empty name starts a document with an empty "vp" root. Otherwise the file is read as
    ''' UTF-8. An XML error becomes xmlEx, keeping its line and position and the message text before
    ''' the last colon, searched from two characters before the end. The document is then loaded
    ''' into the page.
    ''' </summary>
    Public Shared Sub init(ByRef fname As String)
        extd.curctrl = Nothing
        grfile = fname
        Dim d As New xmldocument2
        extd.allgraphs.Clear()
        extd.curxml = fname
        If fname > String.Empty Then
            Try
                Dim fs As New StreamReader(fname, System.Text.Encoding.UTF8)
                d.Loadstream(fs)
                fs.Close()
            Catch ex As XmlException
                Dim msg As String = ex.Message
                msg = msg.Substring(0, msg.LastIndexOf(":", msg.Length - 2))
                Throw New vpwidget.globals.xmlEx(msg, ex.LineNumber, ex.LinePosition, Nothing)
            End Try
        Else
            d.AppendChild(d.CreateElement("vp"))
        End If
        DirectCast(gr, WidgetBgnd).loadwidget(d)
    End Sub

    ''' <summary>
    ''' called from internal propeties app from minibloq.
    ''' for each part of the property call the xml version of frcfg. 
    ''' </summary>
    ''' <param name="p"></param>
    ''' <remarks></remarks>
    Private Sub prop_save(ByVal p As Properties)
        ' Each "key=value" line of the dialog is written into the config entry named p.nam, then
        ' the current widget re-reads that whole entry.
        If extd.curctrl Is Nothing Then Exit Sub
        Dim l() As String
        For Each e As String In p.cfg
            l = vpwidget.globals.split(e, "=")
            d.cfg.setEntryItem(p.nam, l(0), l(1))
        Next
        extd.curctrl._frcfg(d.cfg.getEntry(p.nam))
    End Sub

    ''' <summary>
    ''' Builds config text for the current widget and returns when there is none. It also calls
    ''' _tocfg on the widget's graph, then shows the properties dialog modally. Saves from the
    ''' dialog go through prop_save.
    ''' </summary>
    Private Sub propertiesconfig()
        If extd.curctrl Is Nothing Then Exit Sub
        Dim d As String
        Dim curc As wc = extd.curctrl
        Dim h As String = String.Empty
        If curc.mygraph Is Nothing Then Exit Sub
        ' A graph the layout doesn't name (a graph widget without a "pg") is set under the widget's name.
        Dim gname As String = If(curc.mygraph.name > String.Empty, curc.mygraph.name, curc.name)
        d = curc._tocfg(gname)
        If d Is Nothing Then Exit Sub
        curc.mygraph._tocfg(gname)
        Dim p As New PropDial(gname, d)
        AddHandler p.p.save, AddressOf Me.prop_save
        p.p.done()
        p.ShowDialog(mf)
        curc = Nothing
    End Sub


    ''' <summary>
    ''' Depth-first search that returns True as soon as the widget or any descendant has type "f".
    ''' </summary>
    Public Shared Function dofocus(ByVal w As wc) As Boolean
        If w.type = "f" Then Return True
        If Not w.gChild Is Nothing Then
            For Each x As wc In w.gChild
                If dofocus(x) Then Return True
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Clears every stored widget reference before the layout is rebuilt from config, then maps the
    ''' tree onto the screen rectangle.
    ''' </summary>
    Public Shared Sub fromcfg()
        extd.curctrl = Nothing
        extd.hovctrl = Nothing
        extd.framegraph = Nothing
        extd.frametrigger = Nothing
        widgets.layoutwithcfg()
        widgets._ToScreen(extd.scrr, True)
        Tracer("fromcfg done", 0)
    End Sub

    ''' <summary>
    ''' Creates a widget named after the element under the root, makes it the only selection, loads
    ''' it from the element, and places it at (100,100) relative before mapping it to the screen.
    ''' </summary>
    Shared Sub NewXML(ByVal x As xmlelement2) ' addel off menu 
        extd.curctrl = newvisc(widgets, x.Name)
        extd.ctrll.Clear()
        extd.ctrll.Add(extd.curctrl)
        Dim prev As New Point(100, 100)
        With extd.curctrl
            .fromXML(x, Nothing, Nothing, True)
            .relR.Location = prev
            ._ToScreen(extd.scrr, True)
            .recalc()
        End With
    End Sub
    ''' <summary>
    ''' An image without a name is first saved as a GIF under visdir's "images" folder, which is
    ''' created if missing. The file is named from the current time, such as "New Image 142305.gif",
    ''' and the relative path is kept. Then a one-part image widget at (10,10) is made with the
    ''' image's size.
    ''' </summary>
    Public Shared Sub NewImage(ByVal addI As Image, ByVal name As String) ' addel off menu 
        Try
            If addI Is Nothing Then
                Exit Sub
            End If
            If name = String.Empty Then
                Dim vf As String
                Try
                    'save image in the visuals directory
                    vf = pcmb(extd.visdir, "images")
                    If Not Directory.Exists(vf) Then
                        Directory.CreateDirectory(vf)
                    End If
                    name = pcmb("images", String.Format("New Image {0}.gif", DateTime.Now.ToString("HHmmss")))
                    addI.Save(pcmb(extd.visdir, name), Imaging.ImageFormat.Gif)
                Catch ex As Exception
                    extd.errmsg(ex, "Error trying to save image", String.Empty)
                    Exit Sub
                End Try
            End If
            extd.curctrl = newvisc(widgets, "image")
            extd.ctrll.Clear()
            With extd.curctrl
                .nparts = 1
                ReDim .partsfn(0)
                ReDim .parts(0)
                .partsfn(0) = name
                .relR = New Rectangle(10, 10, addI.Width, addI.Height)
                ._ToScreen(extd.scrr, True)
            End With
        Catch ex As Exception
            extd.errmsg(ex, "Create New Image", String.Empty)
        End Try
    End Sub
    ''' <summary>
    ''' Saves the current widget into defs.xml under its type's "vis" list, which is created if
    ''' needed. An earlier entry with the same name is replaced. The library is then reloaded.
    ''' </summary>
    Public Sub AddToDefault()
        Dim dom = bup()
        'select type list item
        Dim el As xmlelement2
        Dim nel = getTypeList(dom, True)
        For Each x As xmlelement2 In nel.ChildNodes
            If x.GetAttribute("name") = extd.curctrl.name Then
                nel.RemoveChild(x)
                ' The loop stops right after removing, since the child list it walks has just
                ' changed.
                Exit For
            End If
        Next

        el = extd.curctrl.toXML(dom)
        nel.AppendChild(el)
        dom.Save(pcmb(extd.visdir, "defs.xml"))
        vlib.initlib()

    End Sub
    ''' <summary>
    ''' Rebuilds the current widget from its saved default: the entry with the same name under its
    ''' type in defs.xml. Nothing happens when the type list or the entry is absent.
    ''' </summary>
    Public Sub setDefault()
        If extd.curctrl Is Nothing Then Exit Sub
        Dim dom = bup()
        Dim nel = getTypeList(dom, False)
        If nel Is Nothing Then Exit Sub
        For Each x As xmlelement2 In nel.ChildNodes
            If x.GetAttribute("name") = extd.curctrl.name Then
                Dim nw = newvisc(extd.curctrl.parent, x.Name)
                nw.fromXML(x, Nothing, Nothing, True)
                nw.layoutwithcfg()
                ' The new widget takes the old one's place among its parent's children.
                extd.curctrl.parent.gChild.Remove(nw)
                extd.curctrl.parent.gChild(extd.curctrl.parent.gChild.IndexOf(extd.curctrl)) = nw
                ' The old widget leaves the selection and is deleted, and its replacement becomes
                ' the current widget.
                extd.ctrll.Remove(extd.curctrl)
                extd.curctrl._del()
                extd.curctrl = nw
                extd.curctrl.recalc()
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Searches the first "vp" element for a child whose name attribute equals the current widget's
    ''' type. When none exists, a "vis" child is added if create is set; otherwise Nothing is
    ''' returned.
    ''' </summary>
    Function getTypeList(ByVal dom As xmldocument2, Optional ByVal create As Boolean = True) As xmlelement2
        Dim nel = DirectCast(dom.GetElementsByTagName("vp").Item(0), xmlelement2)
        For Each x As xmlelement2 In nel.ChildNodes
            If x.GetAttribute("name") = extd.curctrl.type Then
                Return x
            End If
        Next
        If create Then
            Dim el As xmlelement2
            el = DirectCast(dom.CreateElement("vis"), xmlelement2)
            el.SetAttribute("name", extd.curctrl.type)
            nel.AppendChild(el)
            Return el
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads defs.xml from disk on every call, so changes saved elsewhere are seen.
    ''' </summary>
    Private Function bup() As xmldocument2
        Dim dom As New xmldocument2
        dom.Loadfile(pcmb(extd.visdir, "defs.xml"))
        Return dom
    End Function

    ''' <summary>
    ''' Moves every selected widget under the widget stored in the menu item's Tag. The screen
    ''' rectangle is saved before the move and restored after it, then the relative position is
    ''' recomputed, so widgets stay where they appear.
    ''' </summary>
    Private Sub setFParent(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim tstrip As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim par As wc = CType(tstrip.Tag, wc)
        For Each w As wc In extd.ctrll
            Dim x = w
            Dim r = x.scrR
            w.parent.gChild.Remove(w)
            par.addchild(w)
            x.scrR = r
            x.FromScreen(True)
            x = Nothing
        Next
    End Sub


    ''' <summary>
    ''' Lists every container found at the first selected widget's location, except the widget
    ''' itself. The item for its current parent is checked.
    ''' </summary>
    Private Sub fillMatchMenu(ByVal mi As ToolStripMenuItem)
        mi.DropDownItems.Clear()
        Dim p = extd.ctrll(0)
        Dim nparent As New List(Of wc)
        widgets.findcontainer(nparent, p.scrR.Location)
        For Each w As wc In nparent
            If w Is p Then Continue For
            Dim nxt As New ToolStripMenuItem(String.Format("{0}:{1}", w.type, w.name))
            nxt.Tag = w
            nxt.Width = 100
            If p.parent Is w Then nxt.Checked = True
            AddHandler nxt.Click, New System.EventHandler(AddressOf setFParent)
            mi.DropDownItems.Add(nxt)
        Next
    End Sub

    Private Sub alignWidgets(ByVal sender As Object, ByVal e As System.EventArgs) Handles AlignToolStripMenuItem.Click
        'snap each selected widget to a nearby left or top edge of the ones before it
        If extd.curctrl Is Nothing Then Exit Sub
        ' xl and yl begin with the current widget's left and top. A widget within 15 pixels
        ' (strictly less) of a listed value snaps to the nearest one; otherwise its own value
        ' becomes a new target. For example, lefts 100, 108 and 140 give 100, 100 and 140.
        Dim snapto, snap, best As Integer
        Dim xl As New List(Of Integer)
        Dim yl As New List(Of Integer)
        xl.Add(extd.curctrl.scrR.X)
        yl.Add(extd.curctrl.scrR.Y)
        snap = 15
        Dim dist As Integer
        For Each ct As wc In extd.ctrll
            ' 1000 acts as "no candidate yet", so the first listed value always becomes the
            ' nearest.
            best = 1000
            For Each pos As Integer In xl
                dist = Math.Abs(pos - ct.scrR.X)
                If dist < best Then
                    best = dist
                    snapto = pos
                End If
            Next
            If best < snap Then
                ct.scrR.X = snapto
            Else
                xl.Add(ct.scrR.X)
            End If
            best = 1000
            For Each pos As Integer In yl
                dist = Math.Abs(pos - ct.scrR.Y)
                If dist < best Then
                    best = dist
                    snapto = pos
                End If
            Next
            If best < snap Then
                ct.scrR.Y = snapto
            Else
                yl.Add(ct.scrR.Y)
            End If
            ct.FromScreen(True)
        Next
    End Sub

    Private Sub AddToDefault(ByVal sender As Object, ByVal e As System.EventArgs) Handles SetAsDefaultToolStripMenuItem.Click
        AddToDefault()
    End Sub

    Private Sub setDefault(ByVal sender As Object, ByVal e As System.EventArgs) Handles RevertToDefaultToolStripMenuItem.Click
        setDefault()
        ' The list and grid take the new widget, and the page is painted again.
        globals.vlib.updateProp()
        extd.bigr = True
    End Sub

    Private Sub Delete(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        deleteWidgets()
    End Sub
    ''' <summary>
    ''' The selection is copied before it is cleared, so removing widgets doesn't affect the loop.
    ''' Widgets without a parent are skipped. Drawing is suspended during removal, then restored
    ''' with a full repaint.
    ''' </summary>
    Public Shared Sub deleteWidgets()
        setDrawFalse()
        extd.curctrl = Nothing
        Dim cl As New List(Of wc)
        cl.AddRange(extd.ctrll)
        extd.ctrll.Clear()
        For Each ct As wc In cl
            If ct.parent Is Nothing Then Continue For
            ct.parent.gChild.Remove(ct)
            ct._del()
        Next
        extd.draw = True
        extd.bigr = True

    End Sub

    ''' <summary>
    ''' Copies the current widget's font to every selected widget, including itself.
    ''' </summary>
    Private Sub fonts(ByVal sender As Object, ByVal e As System.EventArgs) Handles FontToolStripMenuItem.Click
        For Each ct As wc In extd.ctrll
            ct.fontP = extd.curctrl.fontP
        Next
    End Sub

    ''' <summary>
    ''' Copies the current widget's colours to every selected widget.
    ''' </summary>
    Private Sub Colors(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColorToolStripMenuItem.Click
        For Each ct As wc In extd.ctrll
            ct.colorP = extd.curctrl.colorP
        Next
    End Sub

    ''' <summary>
    ''' Copies the current widget's points text to every selected widget.
    ''' </summary>
    Private Sub Points(ByVal sender As Object, ByVal e As System.EventArgs) Handles PointsToolStripMenuItem.Click
        For Each ct As wc In extd.ctrll
            ct.ptsStr = extd.curctrl.ptsStr
        Next
    End Sub

    Private Sub Labels(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelsToolStripMenuItem.Click
        For Each ct As wc In extd.ctrll
            ct.labelstr = extd.curctrl.labelstr
            ' The label is parsed again after the text is copied.
            ct.parselabel(0)
        Next
    End Sub

    ''' <summary>
    ''' Copies the current widget's screen size, then recomputes each relative rectangle from it.
    ''' </summary>
    Private Sub sizes(ByVal sender As Object, ByVal e As System.EventArgs) Handles SizeToolStripMenuItem.Click
        For Each ct As wc In extd.ctrll
            ct.scrR.Size = extd.curctrl.scrR.Size
            ct.FromScreen(True)
        Next
    End Sub

    ''' <summary>
    ''' The first pass finds the largest gap between consecutive selected widgets along X and along
    ''' Y, and the axis with the larger gap is used. Each widget after the first is then placed at
    ''' the previous one's position plus that gap. For example, lefts 10, 50 and 120 give gaps 40
    ''' and 70, so they become 10, 80 and 150.
    ''' </summary>
    Private Sub spaces(ByVal sender As Object, ByVal e As System.EventArgs) Handles SpaceToolStripMenuItem.Click
        'space spacing the same width, height to screen.
        Dim xd, yd, xsp, ysp, xs, ys As Integer
        Try
            For Each ct As wc In extd.ctrll
                If Not ct Is extd.ctrll(0) Then
                    xd = Math.Abs(ct.scrR.X - xs)
                    yd = Math.Abs(ct.scrR.Y - ys)
                    If xd > xsp Then xsp = xd
                    If yd > ysp Then ysp = yd
                End If
                xs = ct.scrR.X : ys = ct.scrR.Y
            Next


            If xsp > ysp Then
                For Each ct As wc In extd.ctrll
                    If Not ct Is extd.ctrll(0) Then ct.scrR.X = xs + xsp
                    xs = ct.scrR.X
                    ct.FromScreen(True)
                Next
            Else
                For Each ct As wc In extd.ctrll
                    If Not ct Is extd.ctrll(0) Then ct.scrR.Y = xs + ysp
                    xs = ct.scrR.Y
                    ct.FromScreen(True)
                Next
            End If
        Catch ex As Exception
            extd.errmsg(ex, "adjusting spaces", String.Empty)
        End Try
    End Sub

    ''' <summary>
    ''' Arrow keys move each selected widget by one pixel; with Shift held they change its height or
    ''' width by one pixel. A full repaint follows each change.
    ''' </summary>
    Shared Sub movekey(ByVal s As Keys)
        For Each ct As wc In extd.ctrll
            If My.Computer.Keyboard.ShiftKeyDown Then
                Select Case s
                    Case Keys.Up
                        ct.scrR.Height -= 1
                    Case Keys.Down
                        ct.scrR.Height += 1
                    Case Keys.Left
                        ct.scrR.Width -= 1
                    Case Keys.Right
                        ct.scrR.Width += 1
                End Select
            Else
                Select Case s
                    Case Keys.Up
                        ct.scrR.Y -= 1
                    Case Keys.Down
                        ct.scrR.Y += 1
                    Case Keys.Left
                        ct.scrR.X -= 1
                    Case Keys.Right
                        ct.scrR.X += 1
                End Select
            End If
            ct.FromScreen(True)
            dobigr()
        Next
    End Sub

    ''' <summary>
    ''' Multiplies each relative point of the current widget by 0.2 in both axes, so (50,100)
    ''' becomes (10,20), then maps the widget back to the screen.
    ''' </summary>
    Private Sub scalepoints(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScalePointsToolStripMenuItem.Click

        With extd.curctrl
            Dim nw As Single = 0.2

            Dim nh As Single = 0.2
            For x As Integer = 0 To .npts - 1
                .relP(x).X *= nw
                .relP(x).Y *= nh
            Next
            ._ToScreen(extd.scrr, True)
        End With
    End Sub


End Class
