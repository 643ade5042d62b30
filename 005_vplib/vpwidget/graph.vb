Imports System.Drawing
Imports System.Globalization

''' <summary>Plot-grid box with integer edges and the anchors of its axis texts (bode and spectrum views).</summary>
Public Class GridS
    Public left As Integer
    Public right As Integer
    Public top As Integer
    Public bottom As Integer
    Public width As Integer
    Public height As Integer
    ''' <summary>X of the texts of a vertical axis.</summary>
    Public htext As Integer
    ''' <summary>Y of the texts of a horizontal axis.</summary>
    Public vtext As Integer
End Class

''' <summary>
''' Graph model: the channels shown (graphCh: samples per x in forx, counts per division cntPdiv,
''' centre value cntmid), the time base (timeDiv per division over xdivs divisions), the trigger
''' and the cursors. Graph views (baseGraphV) draw it; in a layout it is the element "pg", whose
''' children and later siblings show it.
''' </summary>
Public Class graphV
    Inherits wc
    ''' <summary>Divisions across and down a graph.</summary>
    Public Const xdivs As Integer = 10
    Public Const ydivs As Integer = 10

    Public ch As New List(Of graphCh)
    Public numch As Integer
    Public tr As New trigC
    Public leftx As Integer
    Public rightx As Integer
    ''' <summary>Samples across the screen.</summary>
    Public xl As Integer = 500
    Public grmode As Integer
    Public timeDiv As Double = 0.001
    Public timeScreen As Double = 0.01
    Public timePixel As Double = 0.00002
    Public timeoffset As Double
    Public timescale As Double = 1
    Public timeStr As String = String.Empty
    Public timeoffS As String = String.Empty
    Public viewS As String = String.Empty
    Public cursS As String = String.Empty
    Public curshow As Boolean() = New Boolean(1) {}
    ''' <summary>Cursor readouts: times (4) and values (3).</summary>
    Public curxs As String() = {"", "", "", ""}
    Public curys As String() = {"", "", ""}
    ''' <summary>Measurements, seven per channel for the first two: max, min, average, peak to peak, rms, frequency, period.</summary>
    Public meas As String() = Enumerable.Repeat(String.Empty, 14).ToArray
    Public numbits As Integer
    Public selch As graphCh
    Public selchn As Integer
    Public snap As Boolean = True
    ''' <summary>Views drawing this graph (they are redrawn by regraph).</summary>
    Public viewl As New List(Of wc)

    Public Sub New()
        MyBase.New("pg", "graph", String.Empty, False, False)
    End Sub

    ''' <summary>Reads the graph settings an element carries: view, traces, time, timeoff, cursors.</summary>
    Public Sub readattrs(ByVal el As xmlelement2)
        If el.HasAttribute("view") Then viewS = el.GetAttribute("view")
        If el.HasAttribute("traces") Then tr.cfgstr = el.GetAttribute("traces")
        If el.HasAttribute("time") Then timeStr = el.GetAttribute("time")
        If el.HasAttribute("timeoff") Then timeoffS = el.GetAttribute("timeoff")
        If el.HasAttribute("cursors") Then cursS = el.GetAttribute("cursors")
        applyStrings()
    End Sub

    ''' <summary>Writes the graph settings into an element.</summary>
    Public Sub writeattrs(ByVal el As xmlelement2)
        value2XML(el, "view", viewS)
        value2XML(el, "traces", tr.cfgstr)
        value2XML(el, "time", timeStr)
        value2XML(el, "timeoff", timeoffS)
        value2XML(el, "cursors", cursS)
    End Sub

    ''' <summary>
    ''' Takes the settings texts: time per division and time offset (SI suffixes allowed), the
    ''' cursors shown ("1,0": one flag per cursor) and the channels shown (names, "," separated).
    ''' </summary>
    Public Sub applyStrings()
        If timeStr > String.Empty Then
            Dim t As Double = num(timeStr)
            If t > 0 Then timeDiv = t
        End If
        If timeoffS > String.Empty Then timeoffset = num(timeoffS)
        If cursS > String.Empty Then
            Dim cs As String() = cursS.Split(","c)
            If curshow.Length < cs.Length Then ReDim Preserve curshow(cs.Length - 1)
            For i As Integer = 0 To cs.Length - 1
                curshow(i) = vali(cs(i)) <> 0 OrElse cs(i).Trim.ToUpperInvariant = "T"
            Next
        End If
        autoinit()
    End Sub

    Private Shared Function num(ByVal s As String) As Double
        If extd IsNot Nothing Then
            Try
                Return extd.unsci(s)
            Catch ex As Exception
            End Try
        End If
        Return val(s)
    End Function

    Public Overrides Sub _fromXML(ByVal elem As xmlelement2)
        readattrs(elem)
        If extd IsNot Nothing AndAlso extd.allgraphs IsNot Nothing AndAlso Not extd.allgraphs.Contains(Me) Then extd.allgraphs.Add(Me)
    End Sub

    Public Overrides Sub _toXML(ByVal obj As xmlelement2)
        writeattrs(obj)
    End Sub

    ''' <summary>Writes the graph's time base into the device cfg under name; returns the property types.</summary>
    Public Overrides Function _tocfg(ByVal name As String) As String
        If d IsNot Nothing AndAlso d.cfg IsNot Nothing AndAlso name > String.Empty Then
            d.cfg.setEntryItem(name, "time", timeDiv.ToString(CultureInfo.InvariantCulture))
            d.cfg.setEntryItem(name, "timeoff", timeoffset.ToString(CultureInfo.InvariantCulture))
        End If
        Return "time"
    End Function

    ''' <summary>Index of the channel named name; -1 when the graph doesn't show it.</summary>
    Public Function lookupint(ByVal name As String) As Integer
        For i As Integer = 0 To ch.Count - 1
            If ch(i).ext IsNot Nothing AndAlso String.Equals(ch(i).ext.name, name, StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function

    ''' <summary>Shows device channel chn in the graph, or removes it when shown; col is its colour index.</summary>
    Public Sub toggle(ByVal chn As Integer, ByVal col As Integer)
        If d Is Nothing OrElse d.dat Is Nothing OrElse chn < 0 OrElse chn >= d.dat.ch.Count Then Return
        Dim e As extch = d.dat.ch(chn)
        Dim i As Integer = lookupint(e.name)
        If i >= 0 Then
            ch.RemoveAt(i)
            If selch IsNot Nothing AndAlso Not ch.Contains(selch) Then selch = If(ch.Count > 0, ch(0), Nothing)
        Else
            Dim g As New graphCh With {.ext = e}
            autoscale(g)
            If col >= 0 AndAlso col <= ch.Count Then ch.Insert(col, g) Else ch.Add(g)
        End If
        viewS = String.Join(",", ch.Where(Function(c) c.ext IsNot Nothing).Select(Function(c) c.ext.name).ToArray)
        autoinit()
    End Sub

    ''' <summary>
    ''' Binds the graph to the device's channels again: the channels named in viewS, each keeping
    ''' its scale when it was shown already, a new one scaled to its range (autoscale); then the
    ''' channel count and the selected channel, and the graph is recomputed.
    ''' </summary>
    Public Sub autoinit()
        If viewS > String.Empty AndAlso d IsNot Nothing AndAlso d.dat IsNot Nothing Then
            Dim nl As New List(Of graphCh)
            For Each n As String In viewS.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                Dim e As extch = d.dat.lookup(n.Trim, False)
                If e Is Nothing Then Continue For
                Dim i As Integer = lookupint(e.name)
                Dim g As graphCh
                If i >= 0 Then
                    g = ch(i)
                    g.ext = e
                Else
                    g = New graphCh With {.ext = e}
                    autoscale(g)
                End If
                nl.Add(g)
            Next
            ch = nl
        End If
        numch = ch.Count
        If selch Is Nothing OrElse Not ch.Contains(selch) Then
            selchn = If(numch > 0, Math.Min(Math.Max(selchn, 0), numch - 1), 0)
            selch = If(numch > 0, ch(selchn), Nothing)
        End If
        regraph()
    End Sub

    ''' <summary>Scale of a channel covering its range (vmin..vmax, else minv..maxv) over the divisions, centred on it.</summary>
    Public Shared Sub autoscale(ByVal g As graphCh)
        If g.ext Is Nothing Then Return
        Dim lo As Double = g.ext.vmin, hi As Double = g.ext.vmax
        If Not hi > lo Then
            lo = If(Double.IsNaN(g.ext.minv), 0, g.ext.minv)
            hi = If(Double.IsNaN(g.ext.maxv), 0, g.ext.maxv)
        End If
        If hi > lo Then
            g.cntPdiv = (hi - lo) / ydivs
            g.cntmid = CInt((hi + lo) / 2)
        End If
    End Sub

    ''' <summary>Scales trace chn by factor (2 shows twice the counts per division).</summary>
    Public Sub changeTraceScale(ByVal chn As Integer, ByVal factor As Double)
        If chn < 0 OrElse chn >= ch.Count Then Return
        ch(chn).cntPdiv *= factor
        regraph()
    End Sub

    ''' <summary>Scrolls the shown samples by dx pixels (dragging right shows earlier samples).</summary>
    Public Sub moveScroll(ByVal dx As Integer)
        Dim maxleft As Integer = 0
        For Each g As graphCh In ch
            If g.forx IsNot Nothing Then maxleft = Math.Max(maxleft, g.forx.Length - xl - 1)
        Next
        leftx = Math.Max(0, Math.Min(leftx - dx, maxleft))
        initLoop()
    End Sub

    ''' <summary>Sets rightx for a loop over the shown samples leftx..rightx.</summary>
    Public Sub initLoop()
        Dim n As Integer = Integer.MaxValue
        For Each g As graphCh In ch
            If g.forx IsNot Nothing Then n = Math.Min(n, g.forx.Length)
        Next
        If n = Integer.MaxValue Then n = leftx + xl + 1
        rightx = Math.Max(leftx, Math.Min(leftx + xl, n - 1))
    End Sub

    ''' <summary>
    ''' Recomputes the graph: the trigger's channel (by its source), the time base, each channel's samples (the latest ones from the device
    ''' sample ring, one per x) and its min, max and average over leftx..rightx; then the views.
    ''' </summary>
    Public Sub regraph()
        numch = ch.Count
        If numch > 0 Then tr.ch = ch(Math.Min(Math.Max(tr.source, 0), numch - 1))
        If xl <= 0 Then xl = 500
        timeScreen = timeDiv * xdivs
        timePixel = timeScreen / xl
        For c As Integer = 0 To ch.Count - 1
            Dim g As graphCh = ch(c)
            If g.forx Is Nothing OrElse g.forx.Length < leftx + xl + 1 Then ReDim Preserve g.forx(leftx + xl)
            If g.ext IsNot Nothing AndAlso g.ext.isframe Then
                fillFromFrame(g)
            ElseIf g.ext IsNot Nothing AndAlso g.ext.arrayC < 0 Then
                fillFromRing(g)
            End If
            Dim mn As Double = Double.MaxValue, mx As Double = Double.MinValue, sum, sq As Double, k As Integer
            For i As Integer = leftx To Math.Min(leftx + xl, g.forx.Length - 1)
                Dim v As Double = g.forx(i)
                If Double.IsNaN(v) Then Continue For
                mn = Math.Min(mn, v) : mx = Math.Max(mx, v) : sum += v : sq += v * v : k += 1
            Next
            If k = 0 Then Continue For
            g.min = mn : g.max = mx : g.avg = sum / k
            If c < 2 Then measure(g, c * 7, Math.Sqrt(sq / k), k)
        Next
        If timeStr = String.Empty OrElse num(timeStr) <> timeDiv Then timeStr = fmt(timeDiv, "s")
        initLoop()
        For Each v As wc In viewl
            Dim bg As baseGraphV = TryCast(v, baseGraphV)
            If bg IsNot Nothing Then bg.calcscales()
            If extd IsNot Nothing AndAlso extd.updatel IsNot Nothing AndAlso Not extd.updatel.Contains(v) Then extd.updatel.Add(v)
        Next
    End Sub

    ''' <summary>Texts of a channel's measurements from index o of meas; the frequency from the upward crossings of the average.</summary>
    Private Sub measure(ByVal g As graphCh, ByVal o As Integer, ByVal rms As Double, ByVal k As Integer)
        Dim u As String = If(g.ext Is Nothing OrElse g.ext.unit Is Nothing, String.Empty, g.ext.unit)
        Dim ups As Integer
        For i As Integer = leftx + 1 To Math.Min(leftx + xl, g.forx.Length - 1)
            If g.forx(i - 1) < g.avg AndAlso g.forx(i) >= g.avg Then ups += 1
        Next
        Dim f As Double = If(ups > 0 AndAlso timePixel > 0, ups / (k * timePixel), 0)
        meas(o) = "Max " & fmt(uv(g, g.max), u)
        meas(o + 1) = "Min " & fmt(uv(g, g.min), u)
        meas(o + 2) = "Avg " & fmt(uv(g, g.avg), u)
        meas(o + 3) = "P-P " & fmt(uv(g, g.max) - uv(g, g.min), u)
        meas(o + 4) = "RMS " & fmt(uv(g, rms), u)
        meas(o + 5) = "Freq " & If(f > 0, fmt(f, "Hz"), "-")
        meas(o + 6) = "Period " & If(f > 0, fmt(1 / f, "s"), "-")
    End Sub

    Private Shared Function uv(ByVal g As graphCh, ByVal v As Double) As Double
        Return If(g.ext Is Nothing, v, g.ext.div(v))
    End Function

    ''' <summary>v with SI prefix and unit.</summary>
    Private Shared Function fmt(ByVal v As Double, ByVal unit As String) As String
        If extd IsNot Nothing Then
            Try
                Return extd.sciString(v, unit)
            Catch ex As Exception
            End Try
        End If
        Return v.ToString("G4", CultureInfo.InvariantCulture) & unit
    End Function

    ''' <summary>
    ''' Fills forx with the channel's latest samples from d.dat.vals: a ring of maxInts integers in
    ''' packets of intspacket, the channel's value at its index within the packet.
    ''' </summary>
    Private Sub fillFromRing(ByVal g As graphCh)
        If d Is Nothing OrElse d.dat Is Nothing OrElse d.dat.vals Is Nothing Then Return
        With d.dat
            Dim idx As Integer = .ch.IndexOf(g.ext)
            If idx < 0 OrElse .intspacket <= 0 OrElse .maxInts <= 0 OrElse idx >= .intspacket Then Return
            Dim n As Integer = g.forx.Length
            Dim p As Integer = .nowintidx - n * .intspacket
            For i As Integer = 0 To n - 1
                Dim q As Integer = ((p + i * .intspacket) Mod .maxInts + .maxInts) Mod .maxInts
                If q + idx < .vals.Length Then g.forx(i) = .vals(q + idx)
            Next
        End With
    End Sub

    ''' <summary>
    ''' Fills forx of a frame channel with the last scope frame (extd.qsdata, a sample a word) as the
    ''' channel decodes it, in its units: the frame's framesamples samples span extd.timeFrame, the
    ''' screen's xl pixels timeScreen (with no timeFrame yet, a sample a pixel).
    ''' </summary>
    Public Sub fillFromFrame(ByVal g As graphCh)
        If extd Is Nothing OrElse d Is Nothing OrElse d.cfg Is Nothing Then Return
        Dim n As Integer = Math.Min(If(d.cfg.framesamples > 0, d.cfg.framesamples, extd.qsdata.Length), extd.qsdata.Length)
        Dim stp As Double = If(extd.timeFrame > 0, timePixel * n / extd.timeFrame, 1)
        For i As Integer = 0 To g.forx.Length - 1
            g.forx(i) = g.ext.div(g.ext.decode(extd.qsdata(CInt(Math.Min(i * stp, n - 1)))))
        Next
    End Sub

    ''' <summary>Copies the latest n samples of channel c into y (device units); returns the sample rate (per second).</summary>
    Public Function getSamples(ByVal c As extch, ByVal y As Double(), ByVal n As Integer) As Double
        Dim g As graphCh = Nothing
        For Each gc As graphCh In ch
            If gc.ext Is c Then g = gc
        Next
        If g Is Nothing Then g = New graphCh With {.ext = c}
        ReDim g.forx(n - 1)
        If c IsNot Nothing AndAlso c.arrayC >= 0 AndAlso d IsNot Nothing Then
            Dim a As ExtData.extArray = d.dat.array(c.arrayC)
            For i As Integer = 0 To n - 1
                g.forx(i) = a.data(Math.Min(i, Math.Max(0, a.len \ 4 - 1)))
            Next
        ElseIf c IsNot Nothing AndAlso c.isframe Then
            ' A scope input's samples are those of the last frame, as the input decodes them.
            For i As Integer = 0 To Math.Min(n, extd.qsdata.Length) - 1
                g.forx(i) = c.div(c.decode(extd.qsdata(i)))
            Next
        Else
            fillFromRing(g)
        End If
        Array.Copy(g.forx, y, Math.Min(n, y.Length))
        Dim ts As Double = If(extd IsNot Nothing AndAlso extd.timeSample > 0, extd.timeSample, timePixel)
        Return If(ts > 0, 1 / ts, 0)
    End Function

    ''' <summary>
    ''' Trigger position packed for the views: the high 16 bits the horizontal position (scaled by
    ''' b, plus a) as a fraction of 32768 of two screens, the low 16 bits the time offset as a
    ''' fraction of 32768 of one screen.
    ''' </summary>
    Public Function gettrigtimeoffsetpix(ByVal a As Integer, ByVal b As Integer) As Double
        Dim m As Integer = Math.Max(0, Math.Min(65535, tr.horz * b + a))
        Dim arm As Integer = 0
        If timeScreen > 0 Then arm = CInt(Math.Max(0, Math.Min(65535, timeoffset / timeScreen * 32768)))
        Return CDbl((CLng(m) << 16) Or arm)
    End Function
End Class

''' <summary>
''' Base of the graph views (scope, logic analyser, XY, spectrum, bode). The plot area is grid; a
''' trace of channel ch is drawn at screen y = vscroffset(ch) - v * vscrscale(ch), where vscrscale is
''' pixels per count (a division of grid.Height / ydivs holds cntPdiv counts) and vscroffset the y of
''' the value 0 (cntmid sits at the grid's middle).
''' </summary>
Public Class baseGraphV
    Inherits wc
    Public grid As Rectangle
    Public pts As Point() = New Point(0) {}
    Public vscroffset As Double() = New Double() {}
    Public vscrscale As Double() = New Double() {}
    Public logx As Boolean

    Public Sub New(ByVal type As String, ByVal group As String, ByVal myact As String, ByVal container As Boolean, ByVal graph As Boolean)
        MyBase.New(type, group, myact, container, graph)
    End Sub
    Public Sub New()
        Me.New("graph", "graph", String.Empty, True, True)
    End Sub

    ''' <summary>Takes the graph settings the element carries and registers the view with its graph.</summary>
    Public Overrides Sub _fromXML(ByVal elem As xmlelement2)
        If mygraph Is Nothing Then mygraph = New graphV
        mygraph.readattrs(elem)
        If Not mygraph.viewl.Contains(Me) Then mygraph.viewl.Add(Me)
        If extd IsNot Nothing AndAlso extd.allgraphs IsNot Nothing AndAlso Not extd.allgraphs.Contains(mygraph) Then extd.allgraphs.Add(mygraph)
    End Sub

    Public Overrides Sub _toXML(ByVal obj As xmlelement2)
        If mygraph IsNot Nothing AndAlso mygraph.parent Is Nothing Then mygraph.writeattrs(obj)
    End Sub

    ''' <summary>Plot area: the widget less a text height at the bottom and two at the left (for axis texts).</summary>
    Public Overrides Function _updateRect(ByVal clip As Rectangle, Optional ByVal recurse As Boolean = True) As Boolean
        Dim b As Boolean = MyBase._updateRect(clip, recurse)
        Dim h As Integer = If(fontP Is Nothing, 12, fontP.Height)
        grid = New Rectangle(scrR.X + h * 2, scrR.Y, Math.Max(1, scrR.Width - h * 2), Math.Max(1, scrR.Height - h))
        If mygraph IsNot Nothing Then
            mygraph.xl = Math.Max(1, grid.Width)
            If Not mygraph.viewl.Contains(Me) Then mygraph.viewl.Add(Me)
        End If
        calcscales()
        Return b
    End Function

    ''' <summary>Screen scale and zero line of each trace from its channel's cntPdiv and cntmid.</summary>
    Public Sub calcscales()
        If mygraph Is Nothing Then Return
        Dim n As Integer = mygraph.ch.Count
        If vscrscale.Length < n Then
            ReDim Preserve vscrscale(n - 1)
            ReDim Preserve vscroffset(n - 1)
        End If
        Dim divpix As Double = grid.Height / graphV.ydivs
        Dim mid As Double = grid.Top + grid.Height / 2
        For i As Integer = 0 To n - 1
            Dim g As graphCh = mygraph.ch(i)
            vscrscale(i) = If(g.cntPdiv = 0, 1, divpix / g.cntPdiv)
            vscroffset(i) = mid + g.cntmid * vscrscale(i)
        Next
    End Sub

    ''' <summary>Value v of trace chn -> screen y.</summary>
    Public Function valToScrY(ByVal chn As Integer, ByVal v As Double) As Double
        Return vscroffset(chn) - v * vscrscale(chn)
    End Function

    ''' <summary>Screen y -> value of trace chn.</summary>
    Public Function scrYToVal(ByVal chn As Integer, ByVal y As Integer) As Double
        Return (vscroffset(chn) - y) / vscrscale(chn)
    End Function

    ''' <summary>A vertical distance dy in pixels (down positive) as a change of value of trace chn.</summary>
    Public Function scaleScrToVal(ByVal chn As Integer, ByVal dy As Integer) As Double
        Return -dy / vscrscale(chn)
    End Function

    ''' <summary>Moves trace chn down by dy pixels (its centre value follows).</summary>
    Public Sub changeTraceOffset(ByVal chn As Integer, ByVal dy As Integer)
        If chn < 0 OrElse chn >= mygraph.ch.Count Then Return
        vscroffset(chn) += dy
        mygraph.ch(chn).cntmid = CInt(Math.Round((vscroffset(chn) - grid.Top - grid.Height / 2) / vscrscale(chn)))
    End Sub

    ''' <summary>Puts the zero line of trace chn at p.Y.</summary>
    Public Sub setTraceOffset(ByVal chn As Integer, ByVal p As Point)
        If chn < 0 OrElse chn >= mygraph.ch.Count Then Return
        changeTraceOffset(chn, CInt(p.Y - vscroffset(chn)))
    End Sub

    ''' <summary>Screen x -> seconds from the start of the shown samples, less the time offset.</summary>
    Public Function xtoSec(ByVal x As Integer) As Double
        Return (x - grid.Left + mygraph.leftx) * mygraph.timePixel - mygraph.timeoffset
    End Function

    ''' <summary>X scale (pixels per count, xo) and offset (xstep) of channel c for an XY plot: its cntmid at mid, cntPdiv counts per division of w.</summary>
    Public Sub getxfactors(ByRef xstep As Double, ByRef xo As Double, ByVal w As Integer, ByVal mid As Integer, ByVal c As graphCh)
        xo = If(c.cntPdiv = 0, 1, w / graphV.xdivs / c.cntPdiv)
        xstep = mid - c.cntmid * xo
    End Sub

    ''' <summary>Static drawing: the plot area with its grid, the traces, then the children (cursors, texts).</summary>
    Public Overrides Sub _Paint(ByVal tgfx As Graphics)
        tgfx.FillRectangle(Brushes.White, scrR)
        If mygraph IsNot Nothing Then
            calcscales()
            _doGrid(tgfx)
            drawGraph(tgfx)
        End If
        paintChildren(tgfx)
    End Sub

    ''' <summary>Draws the grid: the divisions of the plot area, time below.</summary>
    Public Overridable Sub _doGrid(ByVal g As Graphics)
        Using p As New Pen(Color.LightGray)
            For i As Integer = 0 To graphV.xdivs
                Dim x As Integer = grid.Left + i * grid.Width \ graphV.xdivs
                g.DrawLine(p, x, grid.Top, x, grid.Bottom)
            Next
            For j As Integer = 0 To graphV.ydivs
                Dim y As Integer = grid.Top + j * grid.Height \ graphV.ydivs
                g.DrawLine(p, grid.Left, y, grid.Right, y)
            Next
        End Using
        g.DrawRectangle(Pens.Gray, grid)
        drawTimeX(g)
    End Sub

    ''' <summary>Draws the traces: each channel's samples leftx.. one per pixel.</summary>
    Public Overridable Sub drawGraph(ByVal gfx As Graphics)
        For chn As Integer = 0 To Math.Min(mygraph.ch.Count, vscrscale.Length) - 1
            Dim g As graphCh = mygraph.ch(chn)
            If g.forx Is Nothing Then Continue For
            Dim n As Integer = Math.Min(grid.Width, g.forx.Length - mygraph.leftx)
            If n < 2 Then Continue For
            Dim p(n - 1) As Point
            For i As Integer = 0 To n - 1
                p(i) = New Point(grid.Left + i, CInt(inrange(valToScrY(chn, g.forx(mygraph.leftx + i)), grid.Top, grid.Bottom)))
            Next
            Using pen As New Pen(If(mcolors IsNot Nothing AndAlso chn < mcolors.Length, mcolors(chn), Color.Black))
                gfx.DrawLines(pen, p)
            End Using
        Next
    End Sub

    ''' <summary>Texts of the time axis under the grid, one per division.</summary>
    Public Sub drawTimeX(ByVal g As Graphics)
        If mygraph Is Nothing Then Return
        For i As Integer = 0 To graphV.xdivs Step 2
            Dim x As Integer = grid.Left + i * grid.Width \ graphV.xdivs
            Dim t As Double = xtoSec(x)
            Dim s As String = If(extd Is Nothing, t.ToString("G3", CultureInfo.InvariantCulture) & "s", extd.sciString(t, "s"))
            Dim w As Single = g.MeasureString(s, fontP).Width
            g.DrawString(s, fontP, br, Math.Max(scrR.Left, Math.Min(x - w / 2, scrR.Right - w)), grid.Bottom)
        Next
    End Sub

    ''' <summary>Texts of channel chn's axis under the grid (XY plots), with its name.</summary>
    Public Sub drawChX(ByVal g As Graphics, ByVal chn As Integer)
        If mygraph Is Nothing OrElse chn >= mygraph.ch.Count Then Return
        Dim c As graphCh = mygraph.ch(chn)
        Dim xstep, xo As Double
        getxfactors(xstep, xo, grid.Width, grid.Left + grid.Width \ 2, c)
        For i As Integer = 0 To graphV.xdivs Step 2
            Dim x As Integer = grid.Left + i * grid.Width \ graphV.xdivs
            g.DrawString(axistext(c, (x - xstep) / xo), fontP, br, x, grid.Bottom)
        Next
        If c.ext IsNot Nothing Then g.DrawString(c.ext.name, fontP, br, grid.Right - g.MeasureString(c.ext.name, fontP).Width, grid.Bottom - fontP.Height)
    End Sub

    ''' <summary>Texts of channel chn's axis beside the grid: side -1 left, else right; with its name.</summary>
    Public Sub drawChY(ByVal g As Graphics, ByVal chn As Integer, ByVal side As Integer)
        If mygraph Is Nothing OrElse chn >= mygraph.ch.Count OrElse chn >= vscrscale.Length Then Return
        Dim c As graphCh = mygraph.ch(chn)
        For j As Integer = 0 To graphV.ydivs Step 2
            Dim y As Integer = grid.Top + j * grid.Height \ graphV.ydivs
            Dim s As String = axistext(c, scrYToVal(chn, y))
            Dim w As Single = g.MeasureString(s, fontP).Width
            Dim x As Single = If(side < 0, grid.Left - w, grid.Right)
            g.DrawString(s, fontP, br, x, y - fontP.Height \ 2)
        Next
        If c.ext IsNot Nothing Then g.DrawString(c.ext.name, fontP, br, If(side < 0, scrR.Left, grid.Right), scrR.Top)
    End Sub

    Private Function axistext(ByVal c As graphCh, ByVal v As Double) As String
        If c.ext IsNot Nothing Then Return c.ext.div(v).ToString("G3", CultureInfo.InvariantCulture)
        Return v.ToString("G3", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Draws the axis texts and lines of a series into gr: n steps from start by off per step (off 0:
    ''' evenly up to last), with dec decimals and unit; vertical down the left side, else along the
    ''' bottom.
    ''' </summary>
    Public Sub drawSeries(ByVal g As Graphics, ByVal gr As GridS, ByVal start As Double, ByVal n As Integer, ByVal off As Double, ByVal dec As Integer, ByVal unit As String, ByVal vertical As Boolean, ByVal last As Double)
        g.DrawRectangle(Pens.Gray, gr.left, gr.top, gr.width, gr.height)
        If n <= 0 Then Return
        Dim stp As Double = If(off = 0, (last - start) / n, off)
        Dim fmt As String = "F" & Math.Max(0, dec)
        Using p As New Pen(Color.LightGray)
            For i As Integer = 0 To n
                Dim s As String = (start + i * stp).ToString(fmt, CultureInfo.InvariantCulture) & unit
                If vertical Then
                    Dim y As Integer = gr.top + i * gr.height \ n
                    g.DrawLine(p, gr.left, y, gr.right, y)
                    g.DrawString(s, fontP, br, gr.htext, y - fontP.Height \ 2)
                Else
                    Dim x As Integer = gr.left + i * gr.width \ n
                    g.DrawLine(p, x, gr.top, x, gr.bottom)
                    g.DrawString(s, fontP, br, x - g.MeasureString(s, fontP).Width / 2, gr.vtext)
                End If
            Next
        End Using
    End Sub
End Class
