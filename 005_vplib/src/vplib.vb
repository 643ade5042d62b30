' Holds two widgets: a frequency-response (Bode) plotter and a rounded, titled container box.
' bodeV's startbode launches a background worker that steps an output channel through 101
' logarithmically spaced frequencies, waits for the device and a new frame, and turns both
' captured channels into gain in dB and phase in degrees stored in magarr and phasearr; drawGraph
' reads those arrays to draw two curves and a hover readout, with curstate shared as the run and
' stop flag. boxV builds its outline paths in calcpath from scrR, align and scrScale, fills and
' labels them in dobox, and paints its children inside.
Imports System.Threading
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Math
Imports vpwidget

Public Class bodeV
    Inherits baseGraphV
    ''' <summary>
    ''' Crosshair position; follows the pointer while hovering, and stays where it was once a click
    ''' sets selectlog.
    ''' </summary>
    Dim curmoupos As Point
    ''' <summary>
    ''' pvar and si are the offset and scale getmagtext uses to turn a frequency into a y; getlogpts
    ''' sets them to 0 and 0.5.
    ''' </summary>
    Dim pvar As Double 'time variables
    Dim si As Double 'so we don't have to calculate this each time.
    ''' <summary>
    ''' Flipped by each click; while True the crosshair stays drawn at the last curmoupos even
    ''' without hover.
    ''' </summary>
    Dim selectlog As Boolean
    ''' <summary>
    ''' True while a sweep runs; read inside the worker's wait loops, so setting it False ends the
    ''' sweep at the next wait.
    ''' </summary>
    Dim curstate As Boolean
    ''' <summary>
    ''' Passed to drawSeries for the frequency axes; _frcfg resets it to -1.
    ''' </summary>
    Dim curbodeidx As Integer
    ''' <summary>
    ''' One entry per sweep step, indices 0 to 100; phase in whole degrees and gain in dB, cleared
    ''' at the start of each sweep.
    ''' </summary>
    Dim phasearr(100) As Integer
    Dim magarr(100) As Double
    ''' <summary>
    ''' Bounds of the phase (lower) and magnitude (upper) plots, written by _doGrid and read by
    ''' getlogpts.
    ''' </summary>
    Dim gridphase As New GridS
    Dim gridmag As New GridS
    ''' <summary>
    ''' Worker running dobodet; marked as a background thread, so it does not keep the process
    ''' alive.
    ''' </summary>
    Dim bodet As System.Threading.Thread

    Public Sub New()
        MyBase.New("Graph", "bodegraph", "graph", True, True)

        ' Registers "bode" so reading it reports curstate and writing it toggles a sweep.
        addFunc("bode", "bode", New doGet(AddressOf getbode), New doSet(AddressOf startbode))
    End Sub

    ''' <summary>
    ''' Each click flips selectlog, freezing or releasing the crosshair readout.
    ''' </summary>
    Public Overrides Sub _doclick(ByVal p As System.Drawing.Point)
        selectlog = Not selectlog
    End Sub

    ''' <summary>
    ''' Base handling wins; otherwise any point inside scrR claims the move with the default cursor,
    ''' and points outside return Nothing.
    ''' </summary>
    Public Overrides Function _doMove(ByVal p As System.Drawing.Point) As moveres
        Dim tmore As moveres
        tmore = MyBase._doMove(p)
        If Not tmore Is Nothing Then Return tmore
        If Not scrR.Contains(p) Then Return Nothing
        Return New moveres(Cursors.Default, Me, 1)
    End Function

    ''' <summary>
    ''' Reports whether a sweep is running, passed through modeRet with the requested m.
    ''' </summary>
    Function getbode(ByVal varp As Integer, ByVal m As Integer) As Object
        Return modeRet(m, curstate)
    End Function


    ''' <summary>
    ''' The value v is never read; each call only flips curstate. A call during a sweep sets it
    ''' False and the worker leaves at its next wait. Returns the default False.
    ''' </summary>
    Function startbode(ByVal varp As Integer, ByVal v As String) As Boolean
        ' Set before the worker starts, which stops at once while it reads False.
        curstate = Not curstate
        If curstate Then
            bodet = New Thread(New ThreadStart(AddressOf dobodet))
            bodet.Priority = ThreadPriority.BelowNormal
            bodet.IsBackground = True
            bodet.Start()
        End If
    End Function

    Public Overrides Function _tocfg(ByVal name As String) As String
        Dim d As Generic.Dictionary(Of String, String)
        d = vpwidget.globals.d.cfg.getEntry(name)
        d("fstart") = freqstart.ToString
        ' Stores the absolute end frequency, since freqend holds only the span; start 1000 and
        ' span 4000 save fend=5000.
        d("fend") = (freqend + freqstart).ToString
        Return MyBase._tocfg(name) + "freq"
    End Function

    Public Overrides Sub _frcfg(ByVal s As Generic.Dictionary(Of String, String))
        Dim kv As KeyValuePair(Of String, String)

        MyBase._frcfg(s)

        curbodeidx = -1

        ' Defaults of start 1000 and span 4000, so a Nothing dictionary leaves a 1000 to 5000
        ' sweep.
        freqstart = 1000

        freqend = 5000 - freqstart 'calculated

        If s Is Nothing Then Exit Sub

        For Each kv In s

            Select Case kv.Key

                Case "fstart"

                    freqstart = vpwidget.globals.val(kv.Value)

                Case "fend"

                    ' fend is converted with the freqstart in force when its key is reached, so
                    ' the span matches only if fstart was read first; fstart 200 then fend 2000
                    ' gives span 1800.
                    freqend = vpwidget.globals.val(kv.Value) - freqstart

            End Select

        Next

        ' Only in mode 1 is a request sent on channel 7 once the frequencies are loaded.
        If vpwidget.globals.extd.mode = 1 Then

            vpwidget.globals.extd.sendStrToCh(vpwidget.globals.d.dat.ch(7), "?w,dteconfig")

        End If

    End Sub

    ''' <summary>
    ''' For each step it sets the generator, waits for it to settle, waits for a new frame, then
    ''' measures; a failure in one step is swallowed and leaves that step at 0. Ends by clearing
    ''' curstate whether finished or stopped.
    ''' </summary>
    Private Sub dobodet()
        Dim n As Integer
        Dim ectrl As extch
        Dim curper As Integer
        For curper = 0 To 100
            magarr(curper) = 0
            phasearr(curper) = 0
        Next

        Dim curh As Double
        Dim tstval As Integer
        Dim t As Integer

        ' Channel 2 drives the generator in mode 1, channel 1 otherwise.
        n = If(vpwidget.globals.extd.mode = 1, 2, 1)

        ectrl = vpwidget.globals.d.dat.ch(n)
        For curper = 0 To 100
            ' Step frequency rounded to a whole number; step 50 with the defaults gives 2236.
            curh = CInt(perToLog(curper / 100))
            tstval = ectrl.mul(curh)

            vpwidget.globals.extd.send(ectrl.addr, tstval, True)
            ' Only mode 0 waits for the channel to read back tstval; other modes go straight on.
            While vpwidget.globals.extd.mode = 0 And ectrl.getint <> tstval
                ' Exit For leaves the outer step loop, not the While, so a stop ends the whole
                ' sweep.
                If curstate = False Then Exit For
                Thread.Sleep(20)
            End While

            ' The time scale varies inversely with frequency; 1000 gives 0.0005.
            mygraph.timescale = 0.5 / curh


            ' Requests a frame and polls until nowintidx changes, so the measurement uses data
            ' captured after the new setting.
            vpwidget.globals.extd.updateFrame()
            t = vpwidget.globals.d.dat.nowintidx
            Do While t = vpwidget.globals.d.dat.nowintidx
                If curstate = False Then Exit For
                Thread.Sleep(20)
            Loop
            Try
                dobodet(curper)
            Catch ex As Exception
            End Try
        Next
        curstate = False
    End Sub

    ''' <summary>
    ''' Reads framesamples from channels 0 and 1, gets a crossing list and peak-to-peak span for
    ''' each, then stores this step's phase and gain. Arrays are sized s+1, so index s is valid.
    ''' </summary>
    Private Sub dobodet(ByVal curper As Integer)
        Dim amp1, amp2 As Double
        Dim s As Integer = vpwidget.globals.d.cfg.framesamples
        Dim tmaxl(s) As Integer
        Dim tminl(s) As Integer
        Dim y1(s) As Double
        Dim y2(s) As Double
        Dim r As Double
        r = mygraph.getSamples(mygraph.ch(0).ext, y1, s)
        r = mygraph.getSamples(mygraph.ch(1).ext, y2, s)
        ' amp1 and amp2 are peak-to-peak spans; their ratio equals the amplitude ratio, so the
        ' gain is unchanged.
        ttime(y1, amp1, tmaxl, s)
        ttime(y2, amp2, tminl, s)
        ' Channel 0 crossings against channel 1 crossings give the phase in degrees.
        phasearr(curper) = ttime(tmaxl, tminl)
        If vpwidget.globals.extd.mode = 1 Then
            ' Gain in dB as 20*Log10 of the amplitude ratio: amp2 twice amp1 gives about 6.02 dB.
            ' In mode 1, amp2 is taken against a fixed 1.
            magarr(curper) = 20 * Log10(amp2 / 1)
        Else
            magarr(curper) = 20 * Log10(amp2 / amp1)
        End If
    End Sub

    ''' <summary>
    ''' Lists hold the count in element 0 and ascending sample indices in 1..count. samplespacing is
    ''' the mean gap between successive crossings of maxl, one period in samples. For each crossing
    ''' it walks forward in minl while the distance shrinks, keeping the nearest, and averages
    ''' offsets under half a period; period 40 and mean offset 5 give 5/40*360 = 45 degrees.
    ''' </summary>
    Private Function ttime(ByVal maxl() As Integer, ByVal minl() As Integer) As Integer
        Try
            Dim samplespacing As Double
            Dim maxloc As Integer
            Dim i, j, dx1, dx2 As Integer
            Dim count, sum As Integer
            Dim t(30), dx(30), tminl(30) As Integer

            samplespacing = (maxl(maxl(0)) - maxl(1)) / (maxl(0) - 1)
            ' maxloc carries over between crossings, so the search never moves backward; this
            ' relies on both lists being ascending.
            maxloc = 1
            For i = 1 To maxl(0) - 1
                dx1 = maxl(i) - minl(maxloc)
                ' The bound minl(0)-1 keeps the last crossing of minl out of the search, as the
                ' outer loop does for maxl.
                For j = maxloc + 1 To minl(0) - 1
                    dx2 = maxl(i) - minl(j)
                    If Abs(dx2) > Abs(dx1) Then Exit For
                    dx1 = dx2
                    maxloc = j
                Next
                ' Matches half a period or more away are skipped as belonging to another cycle.
                If Abs(dx1) < CInt(samplespacing / 2) Then
                    sum = sum + dx1
                    count = count + 1
                End If

            Next
            ' With fewer than two crossings in maxl the loop does not run and 0 is returned; an
            ' exception also ends with the default 0.
            If count = 0 Then Return 0
            ' Offsets are positive when channel 1 crosses before channel 0; storing into the
            ' Integer sum rounds the degrees.
            sum = sum / count * 360 / samplespacing
            Return sum
        Catch

        End Try
    End Function

    ''' <summary>
    ''' Walks the signal in alternating runs: a non-negative run tracking its maximum, then a
    ''' negative run tracking its minimum. Where each non-negative run ends (the first negative
    ''' sample, a falling crossing) is appended to maxl and maxl(0) gets the count; y2 returns
    ''' maximum minus minimum over the scan.
    ''' </summary>
    Private Sub ttime(ByVal y1() As Double, ByRef y2 As Double, ByVal maxl() As Integer, ByVal numsamples As Integer)
        Dim t As Integer
        Dim secondValue As Double
        ' Starting at 1000 and 0, the span assumes a minimum below 1000 and a maximum above 0.
        Dim Firstvalue As Double = 1000
        Dim indexcount As Integer
        ' The last 30 samples are left out of the scan.
        numsamples = numsamples - 30
        While t < numsamples
            For t = t To numsamples
                If y1(t) < 0 Then Exit For
                If y1(t) > secondValue Then secondValue = y1(t)
            Next
            ' A run ending at index 0 means the signal starts negative; no crossing is recorded
            ' for it.
            If t > 0 Then
                indexcount += 1
                maxl(indexcount) = t
            End If
            For t = t To numsamples
                If y1(t) > 0 Then Exit For
                If y1(t) < Firstvalue Then Firstvalue = y1(t)
            Next
        End While
        y2 = secondValue - Firstvalue
        maxl(0) = indexcount
    End Sub

    ''' <summary>
    ''' Splits scrR: magnitude in the upper half, phase in the lower half, margins in multiples of
    ''' the font height; th 12 gives a left margin of 24 and a phase bottom 18 above scrR.Bottom.
    ''' </summary>
    Public Overrides Sub _doGrid(ByVal g As Drawing.Graphics)
        Dim th As Integer = fontP.Height

        gridmag.bottom = scrR.Top + scrR.Height \ 2

        gridmag.top = scrR.Top + th

        gridmag.left = scrR.X + th * 2

        gridmag.right = scrR.Right - th

        gridmag.vtext = scrR.Bottom - th

        gridmag.htext = scrR.X

        gridmag.width = gridmag.right - gridmag.left

        gridmag.height = gridmag.bottom - gridmag.top

        ' th * 3 \ 2 groups as (th*3)\2 because * binds tighter than \.
        gridphase.bottom = scrR.Bottom - th * 3 \ 2

        gridphase.top = scrR.Top + scrR.Height \ 2 + th * 2

        gridphase.left = scrR.X + th * 2

        gridphase.right = scrR.Right - th

        gridphase.vtext = scrR.Bottom - th

        gridphase.htext = scrR.X

        gridphase.width = gridphase.right - gridphase.left

        gridphase.height = gridphase.bottom - gridphase.top


        drawSeries(g, gridphase, 180, 4, -90, 0, "dB", True, 20)

        drawSeries(g, gridphase, freqstart, curbodeidx, 0, 2, String.Empty, False, freqstart + freqend)


        drawSeries(g, gridmag, 0, 5, -5, 0, "dB", True, 20)

        drawSeries(g, gridmag, freqstart, curbodeidx, 0, 2, "dB", False, freqstart + freqend)
    End Sub

    Public Overrides Function gettooltip(ByVal x As Integer, ByVal y As Integer) As String
        Return String.Empty
    End Function
    Dim timegrid() As Point
    ''' <summary>
    ''' Needs at least one channel and xl of 100 or more. Builds both curves, then, when hovered or
    ''' frozen with the point inside grid and snap on, draws dotted crosshair lines and the
    ''' frequency, gain and phase text.
    ''' </summary>
    Public Overrides Sub drawGraph(ByVal gfx As System.Drawing.Graphics)
        Dim grp As Pen
        Dim ly As Double
        Dim tlp As Integer
        Dim tst As String
        If mygraph.numch < 1 Then Exit Sub

        With mygraph
            If .xl < 100 Then Exit Sub
            Try
                getlogpts()

                gfx.DrawLines(Pens.Black, pts)
                gfx.DrawLines(Pens.Blue, timegrid)


                If vpwidget.globals.extd.hovctrl Is Me Or selectlog Then


                    ' Hovering updates curmoupos only while not frozen; a frozen readout keeps the
                    ' click position.
                    If vpwidget.globals.extd.hovctrl Is Me And selectlog = False Then curmoupos = vpwidget.globals.extd.curpos


                    If grid.Contains(curmoupos) = True And mygraph.snap Then

                        grp = New Pen(Drawing.Color.Gray)

                        grp.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot

                        tst = String.Empty

                        getmagtext(curmoupos.X - grid.X, tst, ly)

                        ' The horizontal line falls back to grid.Bottom when ly is outside grid.
                        If ly > grid.Top And ly < grid.Bottom Then
                            tlp = ly
                        Else
                            tlp = grid.Bottom
                        End If

                        With grid
                            gfx.DrawString(tst, fontP, br, .Left + 50, .Top + .Height \ 2)
                        End With

                        gfx.DrawLine(grp, curmoupos.X, grid.Y, curmoupos.X, grid.Bottom)

                        gfx.DrawLine(grp, grid.Left, tlp, grid.Right, tlp)
                        grp.Dispose()

                    End If
                End If
            Catch ex As Exception
                ' Any drawing error is rethrown wrapped as "bodeerror".
                Throw New vpwidget.globals.vpex("bodeerror", ex, "drawGraph")
            End Try
        End With
    End Sub
    ''' <summary>
    ''' Exponential in p: p=0 gives freqstart, p=1 gives the end frequency freqstart+freqend, and
    ''' equal steps of p multiply the frequency by the same ratio. With the defaults 1000 and 4000,
    ''' p=0.5 gives 1000*Sqrt(5), about 2236.
    ''' </summary>
    Public Function perToLog(ByRef p As Double) As Double
        Return freqstart * Exp(p * Log((freqstart + freqend) / freqstart))
    End Function

    ''' <summary>
    ''' Text for offset xp inside grid: frequency from perToLog of the fraction across, gain and
    ''' phase from the array step nearest that fraction; pv gets a y from the frequency through pvar
    ''' and si.
    ''' </summary>
    Sub getmagtext(ByVal xp As Integer, ByRef s As String, ByRef pv As Double)
        Dim v As Double
        Dim fv As Double
        v = perToLog(xp / grid.Width)
        pv = grid.Bottom - vpwidget.globals.inrange(CInt((v - pvar) * si), 0, grid.Height)
        ' Converts the pixel offset to a step index 0 to 100; assigning to the Integer rounds, so
        ' 150 of width 300 gives 50.
        xp = xp / grid.Width * 100

        fv = magarr(xp)

        s = String.Format("Freq={0}, Magnitude= {1}, Phase={2} deg", _
           vpwidget.globals.extd.sciString(v, "Hz", 3), vpwidget.globals.extd.sciString(fv, "dB", 3), phasearr(xp))
    End Sub

    ''' <summary>
    ''' freqend holds the span above freqstart, not the end frequency.
    ''' </summary>
    Dim freqstart As Double
    Dim freqend As Double

    ''' <summary>
    ''' Refills pts (magnitude) and timegrid (phase) with 101 points each, using the bounds _doGrid
    ''' last set for gridmag and gridphase.
    ''' </summary>
    Sub getlogpts()
        pvar = 0

        si = 0.5

        Dim x As Double = 1.0#

        Dim scal As Double

        Dim xv As Double

        ReDim pts(100)

        ReDim timegrid(100)

        ' perToLog(t/100)/freqstart is Exp(t/100*Log((freqstart+freqend)/freqstart)), so the log
        ' cancels against scal and point t lands t percent of the width from the left edge.
        scal = gridmag.width / Log((freqstart + freqend) / freqstart) 'so that phase and magnitude are in tandem

        For t As Integer = 0 To 100
            Try
                xv = perToLog(t / 100)

                pts(t).X = gridmag.left + CInt(Log(xv / freqstart) * scal)

                ' 0 dB sits on the top edge and 25 dB down spans the full height; -12.5 dB lands
                ' half way down.
                pts(t).Y = gridmag.top - magarr(t) * gridmag.height / 25

                timegrid(t).X = pts(t).X

                ' Phase centred on the middle of the phase grid, 360 degrees per full height; +90
                ' with height 200 sits 50 pixels above centre.
                timegrid(t).Y = (gridphase.top + gridphase.bottom) \ 2 - CInt(phasearr(t) * gridphase.height / 360)

            Catch
            End Try
        Next
    End Sub
End Class

''' <summary>
''' Rounded container with a title band on one side chosen by align; it paints only when req is
''' empty or listed in extd.reqwidget.
''' </summary>
Public Class boxV
    Inherits wc
    ''' <summary>
    ''' From the align attribute: 0 fills a frame between two outlines, any other value draws a
    ''' white box with a coloured strip.
    ''' </summary>
    Dim nxa As Integer
    ''' <summary>
    ''' Title band thickness, 15 times scrScale; set by calcpath and used by dobox for text
    ''' rectangles and font sizes.
    ''' </summary>
    Dim nxc As Integer
    Dim nyc As Integer
    ''' <summary>
    ''' Created in _fromXML, which must run before calcpath or dobox.
    ''' </summary>
    Dim gp, gp2 As Drawing2D.GraphicsPath
    Dim reqs As String = String.Empty
    ''' <summary>
    ''' The widget the box belongs to ("req" in its XML; empty for none): the box is drawn only
    ''' while extd.reqwidget holds it.
    ''' </summary>
    Public ReadOnly Property req() As String
        Get
            Return reqs
        End Get
    End Property
    Public Sub New()


        MyBase.New("Box", "box", String.Empty, True, False)
    End Sub

    ''' <summary>
    ''' In edit mode the box's own handles are tried first, then children in order, first
    ''' non-Nothing wins; the body itself never claims a move.
    ''' </summary>
    Public Overrides Function _doMove(ByVal p As System.Drawing.Point) As moveres
        Dim x As moveres
        Dim tmore As wc

        If vpwidget.globals.extd.editing = True Then
            x = Me._doMoveCtrl(p)
            If Not x Is Nothing Then Return x
        End If
        If gChild Is Nothing = False Then


            For Each tmore In gChild
                x = tmore._doMove(p)
                If Not x Is Nothing Then Return x
            Next
        End If
        Return Nothing
    End Function

    Public Overrides Sub _toXML(ByVal obj As vpwidget.xmlelement2)
        value2XML(obj, "align", nxa.ToString)
        ' align is always written, req only when non-empty.
        If reqs > String.Empty Then value2XML(obj, "req", reqs)
        MyBase._toXML(obj)
    End Sub

    Public Overrides Sub _fromXML(ByVal elem As vpwidget.xmlelement2)
        nxa = vpwidget.globals.vali(elem.GetAttribute("align"))
        reqs = elem.GetAttribute("req")
        MyBase._fromXML(elem)
        gp = New Drawing2D.GraphicsPath
        gp2 = New Drawing2D.GraphicsPath
    End Sub

    ''' <summary>
    ''' Clips to scrR while drawing and restores the previous clip at the end; uses gp and gp2 as
    ''' calcpath last built them.
    ''' </summary>
    Public Sub dobox(ByVal tgfx As System.Drawing.Graphics)
        Dim r2 As RectangleF
        Dim b As Brush
        Dim sf As StringFormat
        r2 = tgfx.ClipBounds
        tgfx.SetClip(New Rectangle(scrR.X, scrR.Y, scrR.Width, scrR.Height))
        b = Brushes.AntiqueWhite
        sf = New StringFormat
        If nxa = 0 Then
            Using cb As New SolidBrush(colorP)
                tgfx.FillPath(cb, gp)
            End Using
        Else
            tgfx.FillPath(Brushes.White, gp)
            tgfx.DrawPath(Pens.Black, gp)
            Using cb As New SolidBrush(colorP)
                tgfx.FillPath(cb, gp2)
            End Using
        End If
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        ' Near and Far put vertical text in a band on the left or right; otherwise horizontal text
        ' goes along the bottom (LineAlignment Far) or top.
        Select Case align.Alignment
            Case StringAlignment.Near

                sf.FormatFlags = StringFormatFlags.DirectionVertical

                ' Font height in pixels follows the band, never below 3.
                Using f As New Font(fontr.FontFamily, Math.Max(3, nxc), fontr.Style, GraphicsUnit.Pixel)
                    tgfx.DrawString(name, f, b, New Rectangle(scrR.X, scrR.Y, nxc, scrR.Height), sf)
                End Using

            Case StringAlignment.Far

                sf.FormatFlags = StringFormatFlags.DirectionVertical

                Using f As New Font(fontr.FontFamily, Math.Max(3, nxc \ 2), fontr.Style, GraphicsUnit.Pixel)
                    tgfx.DrawString(name, f, b, New Rectangle(scrR.Right - nxc, scrR.Y, nxc, scrR.Height), sf)
                End Using

            Case Else

                Select Case align.LineAlignment

                    Case StringAlignment.Far

                        Using f As New Font(fontr.FontFamily, Math.Max(3, nyc), fontr.Style, GraphicsUnit.Pixel)
                            tgfx.DrawString(name, f, b, New Rectangle(scrR.X, scrR.Bottom - nyc, scrR.Width, nyc), sf)
                        End Using

                        tgfx.DrawRectangle(Pens.Red, New Rectangle(scrR.X, scrR.Y, nxc, scrR.Height))

                    Case Else

                        Using f As New Font(fontr.FontFamily, Math.Max(3, nyc), fontr.Style, GraphicsUnit.Pixel)
                            tgfx.DrawString(name, f, b, New Rectangle(scrR.X, scrR.Top, scrR.Width, nyc), sf)
                        End Using

                End Select

        End Select
        sf.Dispose()
        tgfx.SetClip(r2)
    End Sub
    ''' <summary>
    ''' Corners are quarter arcs in a 2*nx1 by 2*ny1 box, radius 15 scaled units. rx/ry hold the
    ''' inner left and right x, nxf/nyf the inner top and bottom y: the title side is inset by nxc
    ''' or nyc, the others by a quarter; scale 1 gives 15 and 3.
    ''' </summary>
    Public Sub calcpath()
        Dim rx, ry As Integer
        Dim nx1, nx2, ny1, ny2 As Integer
        Dim nxd, nyd As Integer
        Dim nx1m, ny1m, nx2m, ny2m As Integer

        Dim nxf, nyf As Integer

        gp.Reset()

        gp2.Reset()

        nx1 = 15 * scrScale.X
        nx2 = nx1 * 2

        ny1 = 15 * scrScale.Y

        ny2 = ny1 * 2

        nxc = 15 * scrScale.X

        nxd = nxc \ 4

        nyc = 15 * scrScale.Y

        nyd = nyc \ 4

        nx1m = scrR.X

        ny1m = scrR.Y

        ' Right and Bottom are one past the last pixel, hence the -1.
        nx2m = scrR.Right - 1

        ny2m = scrR.Bottom - 1

        Select Case align.Alignment

            Case StringAlignment.Near

                nxf = scrR.Y + nyd

                nyf = scrR.Bottom - nyd

                rx = scrR.X + nxc

                ry = scrR.Right - nxd

            Case StringAlignment.Far

                nxf = scrR.Y + nyd

                nyf = scrR.Bottom - nyd

                rx = scrR.X + nxd

                ry = scrR.Right - nxc

            Case Else

                Select Case align.LineAlignment

                    Case StringAlignment.Near

                        nxf = scrR.Y + nyc

                        nyf = scrR.Bottom - nyd

                        rx = scrR.X + nxd

                        ry = scrR.Right - nxd

                    Case StringAlignment.Far
                        nxf = scrR.Y + nyd

                        nyf = scrR.Bottom - nyc

                        rx = scrR.X + nxd

                        ry = scrR.Right - nxd

                    ' A centred LineAlignment uses the same top band as Near.
                    Case StringAlignment.Center

                        nxf = scrR.Y + nyc

                        nyf = scrR.Bottom - nyd

                        rx = scrR.X + nxd

                        ry = scrR.Right - nxd

                End Select

        End Select

        ' Both outlines join into one figure in gp; under the path's default alternate fill mode
        ' the area inside the inner outline stays unfilled, leaving a frame.
        If nxa = 0 Then

            gp.AddLine(nx1m + nx1, ny1m, nx2m - nx2, ny1m)

            gp.AddArc(nx2m - nx2, ny1m, nx2, ny2, 270, 90)

            gp.AddLine(nx2m, ny1m + ny1, nx2m, ny2m - ny2)

            gp.AddArc(nx2m - nx2, ny2m - ny2, nx2, ny2, 0, 90)

            gp.AddLine(nx2m - nx2, ny2m, nx1m + nx1, ny2m)

            gp.AddArc(nx1m, ny2m - ny2, nx2, ny2, 90, 90)

            gp.AddLine(nx1m, ny2m - ny2, nx1m, ny1m + ny1)

            gp.AddArc(nx1m, ny1m, nx2, ny2, 180, 90)

            gp.AddLine(rx + nx1, nxf, ry - nx2, nxf)

            gp.AddArc(ry - nx2, nxf, nx2, ny2, 270, 90)

            gp.AddLine(ry, nxf + ny1, ry, nyf - ny2)

            gp.AddArc(ry - nx2, nyf - ny2, nx2, ny2, 0, 90)

            gp.AddLine(ry - nx2, nyf, rx + nx1, nyf)

            gp.AddArc(rx, nyf - ny2, nx2, ny2, 90, 90)

            gp.AddLine(rx, nyf - ny2, rx, nxf + ny1)

            gp.AddArc(rx, nxf, nx2, ny2, 180, 90)

        Else

            ' Only the outer outline here; gp2 traces the title side's two corners and the edge
            ' between them.
            gp.AddLine(nx1m + nx1, ny1m, nx2m - nx2, ny1m)

            gp.AddArc(nx2m - nx2, ny1m, nx2, ny2, 270, 90)

            gp.AddLine(nx2m, ny1m + ny1, nx2m, ny2m - ny2)

            gp.AddArc(nx2m - nx2, ny2m - ny2, nx2, ny2, 0, 90)

            gp.AddLine(nx2m - nx2, ny2m, nx1m + nx1, ny2m)

            gp.AddArc(nx1m, ny2m - ny2, nx2, ny2, 90, 90)

            gp.AddLine(nx1m, ny2m - ny2, nx1m, ny1m + ny1)

            gp.AddArc(nx1m, ny1m, nx2, ny2, 180, 90)

            ' When filled, the open gp2 is closed by a straight line nx1 or ny1 in from that side,
            ' so the strip matches the title band.
            Select Case align.Alignment

                Case StringAlignment.Near

                    gp2.AddArc(nx1m, ny2m - ny2, nx2, ny2, 90, 90)

                    gp2.AddLine(nx1m, ny2m - ny2, nx1m, ny1m + ny1)

                    gp2.AddArc(nx1m, ny1m, nx2, ny2, 180, 90)

                Case StringAlignment.Far

                    gp2.AddArc(nx2m - nx2, ny1m, nx2, ny2, 270, 90)

                    gp2.AddLine(nx2m, ny1m + ny1, nx2m, ny2m - ny2)

                    gp2.AddArc(nx2m - nx2, ny2m - ny2, nx2, ny2, 0, 90)

                Case Else

                    Select Case align.LineAlignment

                        Case StringAlignment.Near

                            gp2.AddArc(nx1m, ny1m, nx2, ny2, 180, 90)

                            gp2.AddLine(nx1m + nx1, ny1m, nx2m - nx2, ny1m)

                            gp2.AddArc(nx2m - nx2, ny1m, nx2, ny2, 270, 90)

                        Case StringAlignment.Far

                            gp2.AddArc(nx2m - nx2, ny2m - ny2, nx2, ny2, 0, 90)

                            gp2.AddLine(nx2m - nx2, ny2m, nx1m + nx1, ny2m)

                            gp2.AddArc(nx1m, ny2m - ny2, nx2, ny2, 90, 90)

                        Case Else

                            gp2.AddArc(nx1m, ny1m, nx2, ny2, 180, 90)

                            gp2.AddLine(nx1m + nx1, ny1m, nx2m - nx2, ny1m)

                            gp2.AddArc(nx2m - nx2, ny1m, nx2, ny2, 270, 90)

                    End Select
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Skipped in edit mode when bigr is set and this box is in ctrll, and when req is set but
    ''' absent from reqwidget. Recomputes the paths each time and draws children after the box so
    ''' they sit on top.
    ''' </summary>
    Public Overrides Sub _Paintimg(ByVal tgfx As Drawing.Graphics)

        Dim t As wc

        If vpwidget.globals.extd.bigr AndAlso vpwidget.globals.extd.editing AndAlso vpwidget.globals.extd.ctrll.Contains(Me) Then Exit Sub

        If req() > String.Empty Then If vpwidget.globals.extd.reqwidget.Contains(req) = False Then Exit Sub

        calcpath()

        dobox(tgfx)

        If gChild Is Nothing = False Then

            For Each t In gChild

                t._Paintimg(tgfx)

            Next

        End If

    End Sub

    ''' <summary>
    ''' Uses the paths from the last calcpath. With nxa 0 children are drawn first and the frame
    ''' over them; otherwise only the children are painted.
    ''' </summary>
    Public Overrides Sub _PaintImgF(ByVal tgfx As Drawing.Graphics)
        Dim t As wc
        If req() > String.Empty Then If vpwidget.globals.extd.reqwidget.Contains(req) = False Then Exit Sub
        If nxa = 0 Then
            If gChild Is Nothing = False Then
                For Each t In gChild
                    t._PaintImgF(tgfx)
                Next
            End If
            dobox(tgfx)
        Else
            If gChild Is Nothing = False Then
                For Each t In gChild
                    t._PaintImgF(tgfx)
                Next
            End If
        End If
    End Sub
End Class
