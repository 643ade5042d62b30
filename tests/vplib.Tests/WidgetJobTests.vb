Imports System.IO
Imports System.Windows.Forms
Imports vplib
Imports vpwidget

''' <summary>The widgets a user places on a screen: each registered type placed from its element,
''' laid out and drawn; the input widgets sending to their channel.</summary>
<Collection("vplib globals")>
Public Class WidgetJobTests
    Implements IDisposable

    Private ReadOnly leftAsFound As New ProgramGlobals

    ''' <summary>A link that keeps every word written as (address, value).</summary>
    Private Class RecordingLink
        Inherits ComlinkC
        Public sent As New List(Of Tuple(Of Integer, Integer))
        Public Overrides Sub Send(ByVal bp As Integer, ByVal sI As Integer, Optional ByVal doflush As Boolean = False)
            sent.Add(Tuple.Create(bp, sI))
        End Sub
    End Class

    Private ReadOnly link As New RecordingLink
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "vpwidg" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(dir, "plugins"))
        vpwidget.globals.extd = New MExtData With {.appdir = dir, .dir = dir, .visdir = dir, .plugindir = Path.Combine(dir, "plugins"), .mode = 1, .running = False}
        vpwidget.globals.d = New compilerC With {.com = link}
        d.dat = New datac(d)
        d.cfg.process(d, {"ch:speed 0", "ch:PropLin 1"})
        d.dat.initData()
        changed = New Dictionary(Of String, Object)
        extd.obj(extra.typeObj) = New extra
        gr = New WidgetBgnd
        ' Clicks ask the screen's thread to redraw, so the screen needs its window.
        Dim h = gr.Handle
        gettypes()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        gr.Dispose()
        gr = Nothing
        Directory.Delete(dir, True)
        leftAsFound.Dispose()
    End Sub

    ''' <summary>
    ''' Every type registered under a key that can name an element (hidden keys read empty), from
    ''' a bare element bound to a channel, after a graph element; the page selector needs its pages
    ''' and is placed with them below.
    ''' </summary>
    <Fact>
    Public Sub EveryWidgetTypeIsPlacedLaidOutAndDrawn()
        Dim failed As New List(Of String)
        For Each k In widgetl.Keys.Where(Function(x) x > String.Empty AndAlso x <> "page" AndAlso Xml.XmlConvert.EncodeLocalName(x) = x).ToArray
            Try
                Dim doc As New xmldocument2
                doc.LoadXml(String.Format("<vp width=""400"" height=""300""><pg/><{0} name=""w"" left=""10"" top=""10"" width=""200"" height=""100"" selector=""speed"" labels=""Off:0,On:1"" pts=""0,0 50,0 100,0 150,0"" part0=""a.gif"" part1=""b.gif""/></vp>", k))
                Dim root As wc = New imageV With {.type = "vp"}
                root.fromXML(CType(doc.DocumentElement, xmlelement2), Nothing, Nothing, True)
                root.layoutwithcfg()
                root._ToScreen(New Rectangle(0, 0, 800, 600), True)
                Using b As New Bitmap(800, 600), g = Graphics.FromImage(b)
                    root._Paintimg(g)
                    root._PaintImgF(g)
                End Using
                root._del()
            Catch ex As Exception
                failed.Add(k & ": " & ex.GetType.Name & " " & ex.Message & " " & ex.StackTrace.Split(ControlChars.Lf).FirstOrDefault(Function(l) l.Contains("vplib.")))
            End Try
        Next
        Assert.Equal(String.Empty, String.Join(vbLf, failed))
    End Sub
    ''' <summary>A screen of one widget laid out on 400x300.</summary>
    Private Function place(ByVal xml As String) As wc
        Dim doc As New xmldocument2
        doc.LoadXml("<vp width=""400"" height=""300"">" & xml & "</vp>")
        Dim root As wc = New imageV With {.type = "vp"}
        root.fromXML(CType(doc.DocumentElement, xmlelement2), Nothing, Nothing, True)
        root.layoutwithcfg()
        root._ToScreen(New Rectangle(0, 0, 400, 300), True)
        Return root.gChild(0)
    End Function

    <Fact>
    Public Sub ScopePicksTheTraceDrawnUnderThePointer()
        Dim s = CType(place("<dso left=""0"" top=""0"" width=""400"" height=""300"" view=""speed,PropLin""/>"), dsoV)
        Dim g = s.mygraph
        Using b As New Bitmap(400, 300), gf = Graphics.FromImage(b)
            s._Paintimg(gf)
        End Using
        ' Both traces flat at 0, but for 1 at the second one's sample 100 and the first one's sample 50.
        For Each c In g.ch
            c.forx = New Double(g.leftx + g.xl + 1) {}
        Next
        g.ch(1).forx(100) = 1
        g.ch(0).forx(50) = 1
        Dim p As New Point(s.grid.X + 100, CInt(s.vscroffset(1) - s.vscrscale(1)))
        Assert.Equal(1, s._doMove(p).nn)
    End Sub

    <Fact>
    Public Sub PageSelectorAndSwitchSendTheirChoiceToTheChannel()
        Dim addr = d.dat.lookup("speed", False).addr
        Dim t = place("<page selector=""speed"" labels=""A,B"" left=""0"" top=""0"" width=""200"" height=""100"" pts=""0,0 40,20 40,0 80,20""><tabPage/><tabPage/></page>")
        Using b As New Bitmap(400, 300), g = Graphics.FromImage(b)
            t._Paintimg(g)
            t._PaintImgF(g)
        End Using
        Assert.Equal(2, t._doMove(New Point(50, 10)).nn)
        t._doclick(New Point(50, 10))
        Assert.Equal(Tuple.Create(addr, 1), link.sent.Last)
        Dim sw = place("<switch2 selector=""speed"" left=""0"" top=""0"" width=""20"" height=""20"" part0=""off.gif"" part1=""on.gif""/>")
        sw._doclick(New Point(5, 5))
        Assert.Equal(1, sw.value)
        sw._doclick(New Point(5, 5))
        Assert.Equal(Tuple.Create(addr, 0), link.sent.Last)
        ' A dial whose max end (left) lies at a smaller angle than its min end (right), sweeping
        ' through the bottom: a click inside the sweep moves the needle.
        Dim dial As New dialsV With {.scrP = {New Point(200, 90), New Point(0, 90), New Point(100, 100), New Point(100, 100)}}
        dial.calcConst()
        extd.updatel.Clear()
        dial.movearrow(New Point(100, 150))
        Assert.True(extd.updatel.Contains(dial))
    End Sub
    <Fact>
    Public Sub WidgetLibraryInThePluginFolderAddsItsTypes()
        File.Copy(GetType(boxV).Assembly.Location, Path.Combine(extd.plugindir, "vpmore.dll"))
        Try
            doDlls()
            Dim t = widgetl("Box")
            Assert.Equal("boxV", t.Name)
            Assert.NotSame(GetType(boxV), t)
            Assert.IsAssignableFrom(Of wc)(newvisc(Nothing, "Box"))
        Finally
            gettypes()
        End Try
    End Sub

    <Fact>
    Public Sub SpectrumAreaIsTheCurveAndItsTwoBaseCorners()
        Dim s As New spectrumV
        s._frcfg(New Dictionary(Of String, String))
        Assert.Equal(503, s.pts.Length)
    End Sub

    <Fact>
    Public Sub TerminalKeepsBlankLinesReceivedTextAndTheColoursOfItsRows()
        Using t As New texted(Nothing)
            t.init()
            ' A blank line in CRLF text.
            t.add("a" & vbCrLf & vbCrLf & "b")
            Assert.Equal({"a", "", "b"}, t.lines.Select(Function(l) l.str).ToArray)
            ' Backspace typed with the caret in received text deletes none of it.
            t.clear(False)
            t.add("abc")
            t.tt_KeyPress2(ChrW(8))
            Assert.Equal("abc", t.lines(0).str)
            ' Two colour runs, the cursor to column 5, clear to the end of the row: both runs stay drawn.
            t.clear(False)
            t.add(ChrW(17) & ChrW(1) & "abc" & ChrW(17) & ChrW(2) & "defgh" & ChrW(14) & ChrW(5) & ChrW(11))
            Assert.Equal({3, 2}, t.lines(0).seg.ToArray)
            Assert.Equal({0, 1}, t.lines(0).segm.ToArray)
            ' A backspace from the device drops the row's colours; the text after it is one run.
            t.clear(False)
            t.add(ChrW(17) & ChrW(3) & "ab" & ChrW(17) & ChrW(4) & "cd" & ChrW(8) & "x")
            Assert.Equal({3}, t.lines(0).segm.ToArray)
        End Using
    End Sub
End Class
