' Simulates a device link and supplies widgets that display its data. simulateC keeps a 100-byte
' terminal ring that Sendterm fills and strin or charin drain. It takes channel values through
' Send, and a background thread started by InitStream copies them every 10 ms into myd.dat.vals
' until Close clears the shared work flag. The two sliders map pointer positions to discrete
' indices, write them through setFunc and read them back through getFunc when painting. spectrumV
' transforms the selected channel's samples and plots them, and statsV lays out enabled
' measurement text in screen slots taken in order.
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports System.Drawing
Imports System.Threading
Imports System.Collections.Generic

Imports vpwidget

Public Class simulateC
    Inherits ComlinkC
    ''' <summary>
    ''' Ring buffer of terminal input bytes; only indices 0 to 99 are used because both positions
    ''' wrap with Mod 100. termidx is the read position and termendidx the write position, and they
    ''' are equal when nothing is pending.
    ''' </summary>
    Dim termin(100) As Byte
    Dim termidx As Integer
    Dim termendidx As Integer
    ''' <summary>
    ''' Keeps simThread and strin looping; InitStream sets it before the thread starts and Close
    ''' clears it.
    ''' </summary>
    Dim work As Boolean
    ''' <summary>
    ''' Pause value seen on the previous simThread pass, so a change in extd.paused triggers one
    ''' more copy even while paused.
    ''' </summary>
    Dim lastpaused As Integer
    Sub New()
    End Sub
    Public Delegate Function endw() As Boolean
    ''' <summary>
    ''' Collects a line from the terminal ring. Bytes already queued when the call starts are
    ''' skipped, then bytes are consumed until a carriage return (returns True with s holding the
    ''' text), or until endwc returns True or Close clears work (both return False). Byte 8 deletes
    ''' the last character, so input 'a','b',8,'c',13 yields "ac". The loop polls without sleeping
    ''' while the ring is empty.
    ''' </summary>
    Public Function strin(ByRef s As String, ByVal endwc As endw) As Boolean
        s = String.Empty
        termidx = termendidx
        While work
            If endwc() Then
                Return False
            End If
            If termidx <> termendidx Then
                Dim c As Byte = termin(termidx)
                termidx = (termidx + 1) Mod 100
                Select Case c
                    Case 8 'backspace
                        If s.Length > 0 Then
                            s = s.Substring(0, s.Length - 1)
                        End If
                    Case 13
                        Return True
                    Case Else
                        s &= chr(c)
                End Select
            End If
        End While
        Return False
    End Function
    ''' <summary>
    ''' Takes one byte from the ring and returns its value 0..255, or -1 when the read and write
    ''' positions match.
    ''' </summary>
    Public Function charin() As Integer
        If termidx = termendidx Then
            Return -1
        End If
        charin = termin(termidx)
        termidx = (termidx + 1) Mod 100
    End Function
    ''' <summary>
    ''' Returns 1 when unread terminal bytes exist, else 0, without consuming anything.
    ''' </summary>
    Public Function hasdata() As Integer
        If termidx <> termendidx Then
            Return 1
        End If
        Return 0
    End Function
    Public Overrides Function tostr() As String
        Return co(1280449855)
    End Function
    Public Overrides Function havecfg() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Queues one byte for strin and charin by writing at termendidx and advancing it modulo 100;
    ''' doflush is not used.
    ''' </summary>
    Public Overrides Sub Sendterm(ByVal sI As Byte, Optional ByVal doflush As Boolean = False)
        termin(termendidx) = sI
        termendidx = (termendidx + 1) Mod 100
    End Sub
    ''' <summary>
    ''' Stores sI on every channel whose addr equals bp and marks it newval; simThread later turns
    ''' that into strval and into the sample array. An address that matches no channel changes
    ''' nothing.
    ''' </summary>
    Public Overrides Sub Send(ByVal bp As Integer, ByVal sI As Integer, Optional ByVal doflush As Boolean = False)
        For Each c As extch In myd.dat.ch
            If c.addr = bp Then
                c.copyV = sI
                c.newval = True
            End If
        Next
    End Sub
    ''' <summary>
    ''' Stops the simulation loop and any waiting strin call after their current pass; the thread is
    ''' not joined.
    ''' </summary>
    Public Overrides Sub Close()
        work = False
    End Sub
    ''' <summary>
    ''' initdata runs before the thread exists, and work is set before Start so simThread's loop
    ''' condition is already True on its first test; setting it afterwards could let the thread exit
    ''' at once.
    ''' </summary>
    Public Overrides Sub InitStream()
        extd.ts = True
        initdata()
        Dim t As New Thread(AddressOf simThread)
        t.Priority = ThreadPriority.BelowNormal
        t.IsBackground = True
        work = True
        t.Start()
        extd.starttime = Date.Now
        myd.connected = True
    End Sub
    ''' <summary>
    ''' Writes each character's code into the shared extd.terminalIn buffer at extd.termIdx,
    ''' wrapping at 5000, not into this class's own 100-byte ring. Nothing is written for Nothing.
    ''' </summary>
    Public Sub tx(ByVal s As String)
        If s Is Nothing Then
            Exit Sub
        End If
        For Each c As Char In s
            extd.terminalIn(extd.termIdx) = CByte(asc(c))
            extd.termIdx = (extd.termIdx + 1) Mod 5000
        Next
    End Sub
    ''' <summary>
    ''' Runs on the background thread. Every 10 ms, unless paused with an unchanged pause value, it
    ''' refreshes indices, updates strval for channels flagged newval and writes one packet into
    ''' myd.dat.vals starting at nowintidx.
    ''' </summary>
    Private Sub simThread()
        Dim i As Integer
        While work
            Thread.Sleep(10)
            If extd.paused = 0 OrElse extd.paused <> lastpaused Then
                lastpaused = extd.paused
                updateidx()
                For Each ch As extch In myd.dat.ch
                    If ch.newval Then
                        ch.strval = ch.copyV.ToString
                    End If
                Next
                ' Copies copyV of channels 0 to intspacket-2; a failing conversion or missing
                ' channel leaves that slot as it was. After the loop i equals intspacket-1, so the
                ' packet's final slot gets the elapsed time: with intspacket 3, slots nowintidx
                ' and +1 get channels 0 and 1, and slot +2 gets extd.endms.
                For i = 0 To myd.dat.intspacket - 2
                    Try
                        myd.dat.vals(myd.dat.nowintidx + i) = CInt(myd.dat.ch(i).copyV)
                    Catch ex As Exception
                    End Try
                Next
                myd.dat.vals(myd.dat.nowintidx + i) = CInt(extd.endms)
            End If
        End While
    End Sub
End Class

''' <summary>
''' Vertical selector with nlabels+1 stacked positions; the chosen index is written through setFunc
''' and read back through getFunc while painting.
''' </summary>
Public Class slider2V
    Inherits wc
    Dim laststate As Integer
    Sub New()
        MyBase.New(co(1280484015), co(1280484029), co(1280483905), False, False)
    End Sub
    ''' <summary>
    ''' Splits the height into nlabels+1 equal rows and reports the row under p. Rows are twice the
    ''' widget width, so the labels drawn to its right also respond. Height 100 with nlabels 4 gives
    ''' 20-pixel rows, and a point 45 px below the top falls in row 2.
    ''' </summary>
    Public Overrides Function _doMove(ByVal p As Point) As vpwidget.moveres
        Dim res As moveres = MyBase._doMove(p)
        If Not res Is Nothing Then
            Return res
        End If
        Dim r As Rectangle
        Dim h As Integer = scrR.Height \ (nlabels + 1)
        r = New Rectangle(scrR.X, scrR.Y, scrR.Width * 2, h)
        For i As Integer = 0 To nlabels
            If r.Contains(p) Then
                Return New moveres(cursors.Hand, Me, i) 
            End If
            r.Offset(0, h)
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Takes extd.curmode as the new position when it differs from Value, storing it locally and
    ''' through setFunc before redrawing.
    ''' </summary>
    Public Overrides Sub _doclick(ByVal p As Point)
        If extd.curmode <> Value Then
            value = extd.curmode
            setFunc.Invoke(varp, extd.curmode.ToString)
            dobigr()
        End If
    End Sub
    ''' <summary>
    ''' The first row whose lower edge lies below cp.Y wins; points above the widget give 0 and
    ''' points below it give nlabels. With top 0, row height 20 and cp.Y 45, edges 20 and 40 are
    ''' passed and edge 60 selects row 2.
    ''' </summary>
    Public Overrides Function _doDrag(ByVal cp As Point, ByVal curP As Point, ByVal difs As Size) As System.Windows.Forms.Cursor
        Dim h As Integer = scrR.Height \ (nlabels + 1)
        Dim pos As Integer = scrR.Y + h
        Dim r As Integer = nlabels
        For i As Integer = 0 To nlabels
            If cp.Y < pos Then
                r = i
                Exit For
            End If
            pos += h
        Next
        If r <> Value Then
            Value = r
            setFunc.Invoke(varp, r.ToString)
            dobigr()
        End If
        Return Cursors.Hand
    End Function
    ''' <summary>
    ''' Draws one image per row: st selects image 0, 1 or 2 for the first, middle and last rows, and
    ''' st+3 is used for the selected row. With nlabels 3, rows 0..3 use st 0, 1, 1, 2. Labels go at
    ''' the right edge on the same row.
    ''' </summary>
    Public Overrides Sub _Paint(ByVal tgfx As Graphics)
        Dim st As Integer = 0
        Dim dx As Integer = scrR.X
        Dim y As Integer = scrR.Y
        Dim h As Integer = parts(0).Height
        Dim x As Integer = scrR.Right
        If nlabels = 0 Then Exit Sub
        For i As Integer = 0 To nlabels
            If i = Value Then
                tgfx.DrawImage(parts(st + 3), dx, y)
                tgfx.DrawString(labels(i), fontP, br, x, y)
            Else
                tgfx.DrawImage(parts(st), dx, y)
                tgfx.DrawString(labels(i), fontP, br, x, y)
            End If
            Select Case i
                Case 0 : st += 1
                Case nlabels - 1 : st += 1
            End Select
            y += h
        Next
        ' Value is refreshed from getFunc only after drawing and clamped to 0..nlabels, so a
        ' change made elsewhere shows on the next paint.
        Value = Math.Min(Math.Max(CInt(getFunc(vvarp, 1)), 0), nlabels)
    End Sub
End Class
''' <summary>
''' Horizontal counterpart of slider2V: positions are equal-width columns, and the whole face is a
''' single image chosen by the current index.
''' </summary>
Public Class sliderV
    Inherits wc
    Dim laststate As Integer
    Sub New()
        MyBase.New(co(1280484018), co(1280484029), co(1280483905), False, False)
    End Sub
    ''' <summary>
    ''' Each of the six part images is requested at the full widget size, matching the single-image
    ''' drawing in _Paint.
    ''' </summary>
    Public Overrides Function getSizes() As System.Drawing.Size()
        Dim s(5) As Size
        For i As Integer = 0 To 5
            s(i) = scrR.Size
        Next
        Return s
    End Function
    ''' <summary>
    ''' Columns are scrR.Width \ (nlabels+1) wide and twice the widget height, so labels drawn below
    ''' it count as hits. Width 120 with nlabels 3 gives 30-pixel columns.
    ''' </summary>
    Public Overrides Function _doMove(ByVal p As Point) As vpwidget.moveres
        Dim res As moveres = MyBase._doMove(p)
        If Not res Is Nothing Then
            Return res
        End If
        Dim w As Integer = scrR.Width \ (nlabels + 1)
        Dim r As Rectangle = New Rectangle(scrR.X, scrR.Y, w, 2 * scrR.Height)
        For i As Integer = 0 To nlabels
            If r.Contains(p) Then
                Return New moveres(cursors.Hand, Me, i)
            End If
            r.Offset(w, 0)
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Writes extd.curmode through setFunc when it differs; Value itself is updated from getFunc on
    ''' the next paint.
    ''' </summary>
    Public Overrides Sub _doclick(ByVal p As Point)
        If extd.curmode <> value Then
            setFunc.Invoke(varp, extd.curmode.ToString)
            dobigr()
        End If
    End Sub
    ''' <summary>
    ''' Picks the first column whose right edge lies beyond cp.X; points left of the widget give 0
    ''' and points right of it give nlabels.
    ''' </summary>
    Public Overrides Function _doDrag(ByVal cp As Point, ByVal curP As Point, ByVal difs As Size) As System.Windows.Forms.Cursor
        Dim w As Integer = scrR.Width \ (nlabels + 1)
        Dim pos As Integer = scrR.X + w
        Dim r As Integer = nlabels
        For i As Integer = 0 To nlabels
            If cp.X < pos Then
                r = i
                Exit For
            End If
            pos += w
        Next
        If r <> Value Then
            setFunc.Invoke(varp, r.ToString)
            dobigr()
        End If
        Return Cursors.Hand
    End Function
    ''' <summary>
    ''' Nothing is drawn with zero labels, which also keeps the later divisions by nlabels away from
    ''' zero.
    ''' </summary>
    Public Overrides Sub _Paint(ByVal tgfx As Graphics)
        If nlabels = 0 Then
            Exit Sub
        End If
        Value = Math.Min(Math.Max(CInt(getFunc(vvarp, 1)), 0), nlabels)

        ' parts is indexed by the clamped position, so there must be an image for each of
        ' 0..nlabels.
        tgfx.DrawImage(parts(value), scrR.Location)
        Dim sf As New StringFormat
        Dim w, x As Integer
        ' Far line alignment puts labels centred under the widget, stepping scrR.Width \ nlabels;
        ' otherwise they sit vertically centred at the right edge, stepping scrR.Height \ nlabels.
        If align.LineAlignment = StringAlignment.Far Then
            sf.Alignment = StringAlignment.Center
            w = scrR.Width \ nlabels
            x = scrR.Left
            For Each s As String In labels
                tgfx.DrawString(s, fontP, br, x, scrR.Bottom, sf)
                x += w
            Next
        Else
            sf.LineAlignment = StringAlignment.Center
            w = scrR.Height \ nlabels
            x = scrR.Top
            For Each s As String In labels
                tgfx.DrawString(s, fontP, br, scrR.Right, x, sf)
                x += w
            Next
        End If
        sf.Dispose()
    End Sub
End Class
''' <summary>
''' Spectrum view of the selected channel: samples are transformed in dby, converted per bin and
''' drawn as a filled curve over a linear or logarithmic frequency axis, with an optional crosshair
''' readout.
''' </summary>
Public Class spectrumV
    Inherits baseGraphV
    ''' <summary>
    ''' Sample and result buffer for the transform; 1024 entries are passed to realft and 512 bins
    ''' to Fourier.db.
    ''' </summary>
    Dim dby(1024) As Double
    ''' <summary>
    ''' When True, the crosshair stays at lasthov instead of following the pointer.
    ''' </summary>
    Dim showdb As Boolean
    Dim grid As GridS
    Dim lasthov As Point
    ''' <summary>
    ''' Horizontal span control; zero until _doGrid seeds it from the time base, then scaled by
    ''' dragging.
    ''' </summary>
    Dim t1 As Double
    Dim x0 As Double
    Dim g0 As Double
    Dim gx1 As Double
    Dim gy0 As Double
    ''' <summary>
    ''' Ratio of 1024 to the number of samples taken, used to turn a frequency into a bin index as
    ''' freq / ps * 512.
    ''' </summary>
    Dim ps As Double
    ''' <summary>
    ''' Pixels per unit of dby: the grid height spread over 10 divisions of the channel's cntPdiv.
    ''' Height 300 with cntPdiv 2 gives 15.
    ''' </summary>
    Dim cnt2ypix As Double
    Dim smoothopt As Boolean
    Sub New()
        MyBase.New(co(1280496520), co(1280507344), co(1280495363), True, True)
        addFunc(co(1280496633), co(1280496615), AddressOf getdby, AddressOf setdby)
    End Sub
    ''' <summary>
    ''' Toggles freezing the crosshair at its last hover position.
    ''' </summary>
    Public Overrides Sub _doclick(ByVal p As Point)
        showdb = Not showdb
    End Sub
    Public Overrides Function _doMove(ByVal p As Point) As moveres
        Dim res As moveres = MyBase._doMove(p)
        If Not res Is Nothing Then
            Return res
        End If
        If Not scrR.Contains(p) Then
            Return Nothing
        End If
        Return New moveres(Cursors.Default, Me, 1)
    End Function
    ''' <summary>
    ''' In mode 1, a horizontal drag of more than one pixel rescales t1 by 5% per call, up when
    ''' difs.Width is negative and down otherwise, then redraws the graph.
    ''' </summary>
    Public Overrides Function _doDrag(ByVal cp As Point, ByVal curP As Point, ByVal difs As System.Drawing.Size) As System.Windows.Forms.Cursor
        If extd.curmode = 1 And Math.Abs(cp.X - curP.X) > 1 Then
            If difs.Width < 0 Then
                t1 *= 1.05
            Else
                t1 = t1 / 1.05
            End If
            mygraph.regraph()
            Return Cursors.NoMoveHoriz
        End If
        Return Cursors.Default
    End Function
    Public Function getdby(ByVal varp As Integer, ByVal m As Integer) As Object
        Return modeRet(m, smoothopt)
    End Function
    ''' <summary>
    ''' smoothopt becomes True only when v equals the string from co(1280469873); any other text
    ''' turns it off.
    ''' </summary>
    Public Function setdby(ByVal varp As Integer, ByVal v As String) As Boolean
        smoothopt = co(1280469873) = v
    End Function
    ''' <summary>
    ''' Records the smoothing option in d.cfg under this widget's name only when it is on, so an
    ''' absent entry means off.
    ''' </summary>
    Public Overrides Function _tocfg(ByVal name As String) As String
        If smoothopt Then
            d.cfg.setEntryItem(name, co(1280496633), co(1280506522))
        End If
        Return MyBase._tocfg(name) & co(1280496576)
    End Function
    ''' <summary>
    ''' Restores smoothopt from the matching key, then sizes pts for the 501 curve points plus two
    ''' baseline corners.
    ''' </summary>
    Public Overrides Sub _frcfg(ByVal s As Dictionary(Of String, String))
        MyBase._frcfg(s)
        If s Is Nothing Then
            Exit Sub
        End If
        For Each e As KeyValuePair(Of String, String) In s
            Select Case e.Key
                Case co(1280496633) : smoothopt = e.Value = co(1280506522)
            End Select
        Next
        ReDim pts(500 + 2)
    End Sub
    ''' <summary>
    ''' Lays out the plot area with a 40-pixel left margin, 10 pixels on the right and one font
    ''' height above and below. It then draws the frequency series and the level series; gx1 is
    ''' passed to drawSeries and serves as the axis span in getmagtext, getlogpts and getlinpts.
    ''' </summary>
    Public Overrides Sub _doGrid(ByVal g As Graphics)
        ' A Double compared with Nothing tests for zero, so t1 is seeded from 1/timeDiv before its
        ' first use or whenever it is zero.
        If t1 = Nothing Then
            t1 = CInt(1 / mygraph.timeDiv)
        End If
        Dim fh As Integer = fontP.Height
        grid.bottom = scrR.Bottom - fh
        grid.top = scrR.Top + fh
        grid.left = scrR.X + 40
        grid.right = scrR.Right - 10
        grid.vtext = scrR.Bottom - fh
        grid.htext = scrR.X + 5
        grid.width = grid.right - grid.left
        grid.height = grid.bottom - grid.top
        Dim i As Integer
        If logx Then
            drawSeries(g, grid, t1 / 10, 7, 0, 2, co(1280457285), False, gx1)
            ' x0 keeps the log axis start for mapping pixels back to frequency.
            x0 = t1 / 10
        Else
            drawSeries(g, grid, 0, 10, extd.niceScale(t1 / 5, i), 0, co(1280457285), False, gx1)
        End If
        If smoothopt Then
            drawSeries(g, grid, 10, 8, -5, 0, co(1280457285), True, g0)
        Else
            ' Without smoothing, the level scale follows the selected channel: 20 times half its
            ' cntPdiv, or 20 when no channel is selected. cntPdiv 4 gives 40 with steps of -5.
            Dim rv As Double
            rv = If(mygraph Is Nothing OrElse mygraph.selch Is Nothing, 1, mygraph.selch.cntPdiv / 2)
            drawSeries(g, grid, rv * 20, 8, -rv * 20 / 8, 0, co(1280495552), True, g0)
        End If
    End Sub
    Public Overrides Function gettooltip(ByVal x As Integer, ByVal y As Integer) As String
        Return String.Empty
    End Function
    Public Overrides Sub drawGraph(ByVal gfx As Graphics)
        ' Needs at least one channel and an x extent of 100 or more; any exception during
        ' sampling, transform or drawing abandons the frame silently.
        If mygraph.numch < 1 Then Exit Sub
        With mygraph
            If .xl < 100 Then Exit Sub
            Try
                ' ps rises as fewer samples come back: 1023 samples give about 1.001 and 512 give
                ' 2.
                ps = 1024 / mygraph.getSamples(mygraph.selch.ext, dby, 1023)
                Fourier.realft(dby, 1024, 1)
                Fourier.db(dby, 512, smoothopt)

                Dim state As Brush

                Dim div As Double = mygraph.selch.cntPdiv
                cnt2ypix = grid.height / div / 10
                If logx Then
                    getlogpts()
                Else
                    getlinpts()
                End If

                ' Closes the polygon with two corners on the baseline, under the last and the
                ' first curve point, so FillPolygon shades the area beneath the curve.
                pts(501).X = pts(500).X
                pts(502).X = pts(0).X
                pts(501).Y = grid.bottom
                pts(502).Y = grid.bottom
                state = New SolidBrush(Color.FromArgb(200, 0, 0, 0))
                gfx.FillPolygon(state, pts) 

                state.Dispose()
                ' The crosshair is drawn while the pointer hovers this widget or when it is
                ' frozen; lasthov tracks the pointer only when not frozen.
                If extd.hovctrl Is Me Or showdb Then
                    If extd.hovctrl Is Me And Not showdb Then
                        lasthov = extd.curpos
                    End If
                    If mygraph.snap Then
                        If lasthov.X > grid.left And lasthov.X < grid.right Then
                            Dim p As New Pen(Color.Black)
                            p.DashStyle = Drawing2D.DashStyle.Dash
                            Dim txt As String = String.Empty
                            Dim yside As Double
                            getmagtext(lasthov.X - grid.left, txt, yside)
                            Dim y As Integer
                            ' A level outside the plot puts the horizontal line on the baseline.
                            If yside > grid.top And yside < grid.bottom Then
                                y = CInt(yside)
                            Else
                                y = grid.bottom
                            End If
                            gfx.DrawString(txt, fontP, br, grid.left + 50, grid.top - fontP.Height)
                            gfx.DrawLine(p, lasthov.X, grid.top, lasthov.X, grid.bottom)
                            gfx.DrawLine(p, grid.left, y, grid.right, y)
                            p.Dispose()
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
        End With
    End Sub
    ''' <summary>
    ''' Converts a pixel offset from the grid's left edge into a frequency and bin index, formats
    ''' the readout into s and returns the level's pixel row in pv. In linear mode, width 400, xp
    ''' 200 and gx1 1000 give freq 500, and with ps 1 the bin is 256. Bins below 1 report dby(0)/3.8
    ''' without a frequency.
    ''' </summary>
    Public Sub getmagtext(ByVal xp As Integer, ByRef s As String, ByRef pv As Double)
        Dim freq As Double
        Dim vv As Double
        Dim xside As Double
        Dim yside As Double
        If logx Then
            xside = xp
            freq = x0 * Math.Exp(xside / grid.width * Math.Log(gx1))
            vv = freq / ps * 512
        Else
            xside = xp / grid.width * 500
            freq = xside / 500 * gx1
            vv = freq / ps * 512
        End If
        ' Clamps the bin to the last entry of dby; the Double index is rounded to an Integer when
        ' used.
        If vv > dby.Length - 1 Then vv = dby.Length - 1
        If vv < 1 Then
            yside = dby(0) / 3.8
            s = String.Format(co(1280496176), String.Empty, extd.sciString(yside, co(1280495552), 3), If(smoothopt, String.Empty, co(1280456926)))
        Else
            yside = dby(vv)
            s = String.Format(co(1280496169), extd.sciString(freq, co(1280495570), 3), extd.sciString(yside, co(1280495552), 3), If(smoothopt, String.Empty, co(1280456926)))
        End If
        pv = grid.bottom - inrange((dby(CInt(vv)) - gy0) * cnt2ypix, 0, grid.height)
    End Sub
    ''' <summary>
    ''' Fills 501 points spaced evenly in pixels but geometrically in frequency, from x0 to x0*gx1.
    ''' Points beyond the transformed range, below bin 2, or with x0 zero collapse to the
    ''' bottom-left corner.
    ''' </summary>
    Public Sub getlogpts()
        ReDim pts(500 + 2)
        Dim xs As Double
        Dim fac As Double = (grid.width) / Math.Log(gx1)
        Dim i As Integer
        For i = 0 To 500
            Try
                xs = x0 * Math.Exp(i / 500 * Math.Log(gx1))
                Dim v As Double = xs / ps * 512
                If v >= dby.Length - 1 OrElse x0 = 0 OrElse v < 2 Then
                    pts(i).X = grid.left
                    pts(i).Y = grid.bottom
                    Continue For
                End If
                ' ln(xs/x0)*fac equals i/500 of the grid width, so x grows linearly with i.
                pts(i).X = grid.left + CInt((Math.Log((xs / x0)) * fac))
                pts(i).Y = grid.bottom - inrange((dby(CInt(v)) - gy0) * cnt2ypix, 0, grid.height)

            Catch ex As Exception
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Linear counterpart of getlogpts. It does not resize pts, so it relies on the 503 entries set
    ''' by _frcfg or getlogpts. Point 0 and points past the last bin sit on the baseline, so the
    ''' filled area starts at the floor.
    ''' </summary>
    Public Sub getlinpts()
        Dim xs As Double = 0
        Dim i As Integer
        For i = 0 To 500
            xs = i / 500 * gx1
            Dim v As Double = xs / ps * 512
            If v >= dby.Length - 1 Or i = 0 Then
                pts(i).Y = grid.bottom
            Else
                ' Below bin 1, the DC term is shown scaled by 1/3.8, the same as in getmagtext.
                If v < 1 Then
                    pts(i).Y = grid.bottom - inrange((dby(0) / 3.8 - gy0) * cnt2ypix, 0, grid.height)
                Else
                    pts(i).Y = grid.bottom - inrange((dby(CInt(v)) - gy0) * cnt2ypix, 0, grid.height)
                End If
            End If
            pts(i).X = (i / 500) * grid.width + grid.left
        Next
    End Sub
End Class
''' <summary>
''' Text panel showing the items enabled in active, one flag per statt value, each drawn at the next
''' screen position in scrP.
''' </summary>
Public Class statsV
    Inherits wc
    Dim active(11) As Boolean
    Sub New()
        MyBase.New(co(1280483708), co(1280483688), String.Empty, True, False)
    End Sub
    ''' <summary>
    ''' Returns channel c as a one-based label with its name and, when unit is non-empty, its unit.
    ''' </summary>
    Public Function printchprop(ByVal c As Integer) As String
        With mygraph.ch(c).ext
            If .unit > String.Empty Then
                Return String.Format(co(1280483616), c + 1, .name, .unit)
            End If
            Return String.Format(co(1280486094), c + 1, .name)
        End With

    End Function
    ''' <summary>
    ''' Walks the flags in statt order and draws each item into consecutive scrP slots, so an item's
    ''' position depends on those before it. XY_x takes 4 slots and XY_y 3. Each channel statistic
    ''' takes 7, and one skipped by Continue For takes none, shifting later items up. Names, time
    ''' base and trigger take one each even when not drawn, and mmamode takes 2 or 4. An exception
    ''' stops the list, but the base paint still runs.
    ''' </summary>
    Public Overrides Sub _Paint(ByVal tgfx As System.Drawing.Graphics)
        Try
            Dim j, im, o As Integer
            For o = 0 To active.Length - 1
                If Not active(o) Then Continue For
                Select Case o
                    Case statt.XY_x
                        For j = 0 To 3
                            drawst(tgfx, mygraph.curxs(j), scrP(im))
                            im += 1
                        Next
                    Case statt.XY_y
                        For j = 0 To 2
                            drawst(tgfx, mygraph.curys(j), scrP(im))
                            im += 1
                        Next
                    Case statt.chStat1
                        If mygraph.numch <= 0 Then Continue For
                        For j = 0 To 6
                            drawst(tgfx, mygraph.meas(j), scrP(im))
                            im += 1
                        Next
                    Case statt.chStat2
                        If mygraph.numch <= 1 Then Continue For
                        For j = 0 To 6
                            drawst(tgfx, mygraph.meas(j + 7), scrP(im))
                            im += 1
                        Next
                    ' meas 0-6 belong to the first channel and 7-13 to the second; any other
                    ' selected channel shows nothing.
                    Case statt.chstat
                        If mygraph.numch = 0 Then Continue For
                        If mygraph.selch Is mygraph.ch(0) Then
                            For j = 0 To 6
                                drawst(tgfx, mygraph.meas(j), scrP(im))
                                im += 1
                            Next
                        ElseIf mygraph.selch Is mygraph.ch(1) Then
                            For j = 0 To 6
                                drawst(tgfx, mygraph.meas(j + 7), scrP(im))
                                im += 1
                            Next
                        End If
                    Case statt.NameCh1
                        If mygraph.numch > 0 Then drawst(tgfx, printchprop(0), scrP(im), 0)
                        im += 1
                    Case statt.NameCh2
                        If mygraph.numch > 1 Then drawst(tgfx, printchprop(1), scrP(im), 1)
                        im += 1
                    Case statt.timeBase
                        drawst(tgfx, mygraph.timeStr, scrP(im))
                        im += 1
                    Case statt.trigpos
                        If mygraph.tr.isactive Then
                            drawst(tgfx, mygraph.tr.statstr, scrP(im), mygraph.tr.source)
                        End If
                        im += 1
                    Case statt.mmamode
                        drawst(tgfx, co(1280456832), scrP(im), 2)
                        im += 1
                        drawst(tgfx, co(1280483611), scrP(im), 3)
                        im += 1
                        If mygraph.numch = 0 Then Exit Select
                        drawst(tgfx, mygraph.selch.ext.name, scrP(im), mygraph.selchn)
                        im += 1
                        drawst(tgfx, mygraph.selch.ext.name, scrP(im), mygraph.selchn)
                        im += 1
                End Select
            Next
        Catch ex As Exception
        End Try
        MyBase._Paint(tgfx)
    End Sub
    ''' <summary>
    ''' Only scrP(20) and scrP(21) are clickable, each an area two font heights wide and one high;
    ''' with fewer than 22 positions there is no hit area.
    ''' </summary>
    Public Overrides Function _doMove(ByVal p As System.Drawing.Point) As vpwidget.moveres
        Dim res As moveres = MyBase._doMove(p)
        If Not res Is Nothing Then
            Return res
        End If
        If scrP.Length < 22 Then
            Return Nothing
        End If
        Dim r As New Rectangle(scrP(20), New Size(fontP.Height * 2, fontP.Height))
        With r
            If .Contains(p) Then Return New moveres(cursors.Hand, Me, 1)
        End With
        r = New Rectangle(scrP(21), New Size(fontP.Height * 2, fontP.Height))
        With r
            If .Contains(p) Then Return New moveres(cursors.Hand, Me, 1)
        End With
        Return Nothing
    End Function
    ''' <summary>
    ''' Moves the selection to the first channel that is neither the current one nor in acdcMode 2,
    ''' with i tracking its index. With channel 0 selected and channel 1 usable, channel 1 becomes
    ''' selected; if none qualifies, nothing changes.
    ''' </summary>
    Public Overrides Sub _doclick(ByVal p As System.Drawing.Point)
        If extd.hovmode = 1 Then
            Dim i As Integer
            For Each c As graphCh In mygraph.ch
                If Not c.ext.acdcMode = 2 And Not mygraph.selch Is c Then
                    mygraph.selch = c
                    mygraph.selchn = i
                    Exit For
                End If
                i += 1
            Next
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds active from the separator-split list in name, parsing each entry as a statt member
    ''' name; Enum.Parse throws for unknown names. Flags are reset first so only listed items stay
    ''' on, and this happens before the base reads the element.
    ''' </summary>
    Public Overrides Sub _fromXML(ByVal elem As xmlelement2)
        Dim i As Integer
        For i = 0 To active.Length - 1
            active(i) = False
        Next
        Dim ch As String
        Dim idx As Integer
        For Each ch In split(name, co(1280470467))
            idx = CInt(System.Enum.Parse(GetType(statt), ch))
            If idx <> -1 Then
                active(idx) = True
            Else
                Throw New Exception(co(1280483587) & ch)
            End If
        Next
        MyBase._fromXML(elem)
    End Sub
End Class
