' Draws an oscilloscope view: per-channel traces, ground and limit lines, the trigger marker,
' status labels and a cursor readout. It also turns mouse input into mode codes that drive clicks
' and drags. _doMove hit-tests the point and returns a code (trace 0-9, off-scale label
' 10+channel, trigger area 20/21, scale buttons 30+/40+, nothing 100), and the code stored in
' extd.curmode then selects the branch in _doclick, _dopostclick and _doDrag. _updateRect makes
' this graph and its trigger the global frame graph and frame trigger. drawGraph fills the rescue
' rectangles that the next hit test uses.
Imports System.Math
Imports vpwidget

Public Class dsoV
	Inherits baseGraphV
	''' <summary>
	''' Per-channel hit rectangles, indexed by channel number; a rescue rectangle with zero width
	''' never matches in _doMove.
	''' </summary>
	Public scalechD(10), scalechU(10), rescue(10) As Rectangle
	Public dragXStart As Integer
	Public dragVStart As Double
	Public dragTraceCh As Integer
	Public dragCX, dragCY As Integer
	Public dragTraceStart As Integer
	''' <summary>
	''' Flipped on every click; while set, the cursor readout stays at the last hovered position
	''' instead of following the mouse.
	''' </summary>
	Dim remain As Boolean
	Dim cursp As Point
	Private gfx As Graphics
	Sub New()
		MyBase.New(vpwidget.globals.cDsoV, vpwidget.globals.cDsoC, vpwidget.globals.cDsoG, True, True)
	End Sub
	''' <summary>
	''' Trigger mode and compare are set before the base load runs.
	''' </summary>
	Overrides Sub _fromXML(ByVal elem As xmlelement2)
		mygraph.tr.opMode = 2
		mygraph.tr.compare = 0
		MyBase._fromXML(elem)
	End Sub
	''' <summary>
	''' Outside the grid but inside the screen area, the code is 20, or 21 when the pointer is
	''' within 10 pixels of the trigger level line. A winner below 100 means something was hit and
	''' gets the hand cursor.
	''' </summary>
	Public Overrides Function _doMove(ByVal p As Point) As moveres
		Dim r = MyBase._doMove(p)
		If Not r Is Nothing Then Return r
		If Not scrR.Contains(p) Then Return Nothing
		If Not grid.Contains(p) Then
			Dim curmode = 20
			With mygraph
				If .tr.runMode > 0 Then
					Dim scy = valToScrY(.tr.source, If(vpwidget.globals.extd.mode = 1, .tr.value, .tr.ch.ext.div(.tr.value)))
					If Abs(p.Y - scy) < 10 Then curmode = 21
				End If
			End With
			Return New moveres(Cursors.Hand, Me, curmode)
		End If
		Dim chno, closest, winner As Integer
		Dim yval As Double
		' The start value is far larger than any on-screen distance, so the first visible trace
		' always becomes the candidate; a rescue label hit forces the distance to 0.
		closest = 21150
		winner = 100
		For Each c In mygraph.ch
			With c
				If scalechU(chno).Contains(p) Then winner = 30 + chno
				If scalechD(chno).Contains(p) Then winner = 40 + chno
			End With
			chno += 1
		Next
		chno = 0
		For Each c In mygraph.ch
			' Channels with acdcMode 2 are not drawn, so they are skipped here too but still use
			' up a channel index.
			If c.ext.acdcMode = 2 Then
				chno += 1
				Continue For
			End If
			With c
				yval = vscroffset(chno) - .forx(p.X - grid.X) * vscrscale(chno)
				If rescue(chno).Contains(p) Then
					winner = chno + 10
					closest = 0
				ElseIf Abs(yval - p.Y) < closest Then
					winner = chno
					closest = CInt(Abs(yval - p.Y))
				End If
			End With
			chno += 1
		Next
		If winner < 100 Then Return New moveres(Cursors.Hand, Me, winner)
		Return New moveres(Cursors.Default, Me, winner)
	End Function


	''' <summary>
	''' Codes below 10 select that channel. The scale-button codes, reduced by 10 or 20, go to
	''' changeTraceScale with factor 2 or 0.5.
	''' </summary>
	Overrides Sub _doclick(ByVal p As Point)
		remain = Not remain
		Select Case vpwidget.globals.extd.curmode
			Case Is < 0
				MyBase._doclick(p)
			Case Is < 10
				If vpwidget.globals.extd.curmode >= 0 And vpwidget.globals.extd.curmode <= mygraph.ch.Count Then
					mygraph.selch = mygraph.ch.Item(vpwidget.globals.extd.curmode)
					mygraph.selchn = vpwidget.globals.extd.curmode
					mygraph.regraph()
				End If
			Case 20, 21
			Case Is < 40
				mygraph.changeTraceScale(vpwidget.globals.extd.curmode - 10, 2)
				mygraph.grmode = 1
			Case Is < 50
				mygraph.changeTraceScale(vpwidget.globals.extd.curmode - 20, 0.5)
				mygraph.grmode = 1
		End Select
	End Sub

	''' <summary>
	''' After a click in the trigger area, the Y position becomes a value on the trigger source.
	''' Outside mode 1, that value is passed through ext.mul, the reverse of the ext.div used to
	''' place the marker. Before that, the source index is clamped to the last channel.
	''' </summary>
	Overrides Sub _dopostclick(ByVal p As Point)
		Select Case vpwidget.globals.extd.curmode
			Case 20 To 21
				Dim val = scrYToVal(mygraph.tr.source, p.Y)
				If vpwidget.globals.extd.mode <> 1 Then
					If mygraph.numch = 0 Then Exit Sub
					mygraph.tr.source = min(mygraph.tr.source, mygraph.numch - 1)
					val = mygraph.ch(mygraph.tr.source).ext.mul(val)
				End If
				mygraph.tr.doDSOClick(val)
		End Select
	End Sub

	''' <summary>
	''' Code 100 (nothing hit) pans horizontally. A trace drag moves that trace's offset vertically
	''' and also pans. Code 21 drags the trigger level.
	''' </summary>
	Overrides Function _doDrag(ByVal cp As Point, ByVal curP As Point, ByVal difs As Size) As Cursor
		Dim dif As Double
		Select Case vpwidget.globals.extd.curmode
			Case Is < 0
				Return MyBase._doDrag(cp, curP, difs)
			Case 100
				mygraph.moveScroll(difs.Width)
				mygraph.regraph()
				Return Cursors.Hand
			Case Is < 10
				changeTraceOffset(vpwidget.globals.extd.curmode, difs.Height)
				mygraph.moveScroll(difs.Width)
				mygraph.regraph()
				Return Cursors.Hand
			' A rescue label drag turns the mode into the plain channel code and puts the trace at
			' the grab point, so later drag events take the trace branch.
			Case Is < 20
				vpwidget.globals.extd.curmode -= 10
				setTraceOffset(vpwidget.globals.extd.curmode, cp)
			Case 21
				If difs.Height <> 0 Then
					' The pixel delta becomes a value delta on the trigger source channel, scaled
					' by ext.mul outside mode 1 as in _dopostclick.
					dif = scaleScrToVal(mygraph.tr.source, difs.Height)
					If vpwidget.globals.extd.mode <> 1 Then dif = mygraph.tr.ch.ext.mul(dif)
					mygraph.tr.doDSODrag(dif)
					vpwidget.globals.extd.updatel.Add(Me)
					mygraph.regraph()
				End If
				Return Cursors.NoMoveVert
		End Select
		Return Cursors.Hand
	End Function

	Public Overrides Function _updateRect(ByVal clip As Rectangle, Optional ByVal recurse As Boolean = True) As Boolean
		MyBase._updateRect(clip, recurse)
		' The scope laid out is the frame graph the scope settings and probe gains act on (fromcfg
		' clears it before the layout).
		vpwidget.globals.extd.framegraph = mygraph : vpwidget.globals.extd.frametrigger = mygraph.tr
		mygraph.regraph()
		Return False
	End Function

	''' <summary>
	''' Any exception is swallowed, so one bad channel ends the drawing for this frame without
	''' propagating; the pen and smoothing mode are still reset afterwards.
	''' </summary>
	Overrides Sub drawGraph(ByVal gfx As Graphics)
		Dim pen As New Pen(Color.CadetBlue, -1)
		Dim base As Integer
		Dim n As Integer
		Dim yv As Double
		base = grid.Left
		Try
			' The scope's traces take the last frame each time they are drawn.
			For Each c In mygraph.ch
				If c.ext.isframe Then mygraph.fillFromFrame(c)
			Next
			gfx.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
			For chn As Integer = 0 To mygraph.numch - 1
				Dim gch = mygraph.ch(chn)
				Dim ybot, ytop As Integer
				ytop = 0
				ybot = 0
				If gch.ext.acdcMode = 2 Then Continue For
				pen.Color = vpwidget.globals.mcolors(chn)
				If mygraph.xl >= 1 Then
					Dim x As Integer
					x = mygraph.xl
					' The X coordinates are rebuilt only when the point count or the first X
					' changes; otherwise only the Y values are rewritten.
					If (pts.Length - 1 <> x) Or pts(0).X <> mygraph.leftx + grid.Left Then
						ReDim pts(x)
						For n = 0 To x
							pts(n).X = mygraph.leftx + n + grid.Left
						Next
					End If
					If gch.ext.arrayC > -1 Then
						With vpwidget.globals.d.dat.array(gch.ext.arrayC)
							Dim yy As Integer = .len \ 4
							For n = 0 To x - 1
								' Indexes past the array's sample count reuse the last sample.
								' Values off the grid are pinned just outside it and counted as
								' above or below.
								Dim y As Double = vscroffset(chn) - .data(min(n, yy - 1)) * vscrscale(chn)
								If Double.IsNaN(y) Or y < grid.Top Then
									pts(n).Y = grid.Top - 2
									ytop += 1
								ElseIf y > grid.Bottom Then
									pts(n).Y = grid.Bottom + 2
									ybot += 1
								Else
									pts(n).Y = y
								End If
							Next
						End With
					Else
						For n = 0 To x - 1
							Dim y As Double = vscroffset(chn) - gch.forx(n + mygraph.leftx) * vscrscale(chn)
							If Double.IsNaN(y) Or y < grid.Top Then
								pts(n).Y = grid.Top
								ytop += 1
							ElseIf y > grid.Bottom Then
								pts(n).Y = grid.Bottom
								ybot += 1
							Else
								pts(n).Y = y
							End If
						Next
					End If
					' After the loop n equals x, so the final point copies its neighbour's Y.
					pts(n).Y = pts(n - 1).Y
					' When all but fewer than 50 points are off-screen (outside mode 2), the
					' channel name is drawn at the edge where more points went. It becomes a
					' clickable rescue label, and labels for several channels line up left to
					' right through base.
					If vpwidget.globals.extd.mode <> 2 AndAlso ytop + ybot > mygraph.xl - 50 Then
						If ybot < ytop Then
							rescue(chn).Y = grid.Top
						Else
							rescue(chn).Y = grid.Bottom - fontP.Height
						End If
						rescue(chn).X = base
						rescue(chn).Height = fontP.Height
						rescue(chn).Width = drawst(gfx, gch.ext.name, rescue(chn).Location, chn)
						base = base + rescue(chn).Width
					Else
						rescue(chn).Width = 0
					End If

					gfx.DrawLines(pen, pts)
				End If

				If vscroffset(chn) > grid.Top And vscroffset(chn) < grid.Bottom Then
					Dim y = CInt(vscroffset(chn))
					pen.DashStyle = Drawing2D.DashStyle.DashDot
					gfx.DrawLine(pen, grid.Left, y, grid.Right, y)
					pen.DashStyle = Drawing2D.DashStyle.Solid
				End If
				' Dotted lines mark vmin and vmax, drawn only when vmax is positive and the line
				' falls inside the grid.
				If gch.ext.vmax > 0 Then
					Dim y = CInt(vscroffset(chn) + gch.ext.vmin * vscrscale(chn))
					pen.DashPattern = New Single() {1, 5}
					If y > grid.Top And y < grid.Bottom Then gfx.DrawLine(pen, grid.Left, y, grid.Right, y)
					y = CInt(vscroffset(chn) + gch.ext.vmax * vscrscale(chn))
					If y > grid.Top And y < grid.Bottom Then gfx.DrawLine(pen, grid.Left, y, grid.Right, y)
					pen.DashStyle = Drawing2D.DashStyle.Solid
				End If
			Next
			drawtrigger(gfx)

			Dim tp As New Rectangle
			tp.Y = scrR.Bottom - fontP.Height
			If vpwidget.globals.extd.clipped > 0 Then
				Dim s = "CLIPPED"
				tp.X = CInt(grid.Left + grid.Width * 0.15)
				tp.Size = gfx.MeasureString(s, fontP).ToSize
				gfx.FillRectangle(Brushes.Red, tp)
				gfx.DrawString(s, fontP, Brushes.White, tp.Location)
				tp.X = tp.X + tp.Width
			End If

			If vpwidget.globals.extd.trigstatus > 0 Then
				tp.X = CInt(grid.Left + grid.Width * 0.7)
				' The status code indexes this list directly; status 2 is drawn on red.
				Dim q = {"AUTO", "TRIG'D", "TRIG?", "STOP", "PRE"}
				Dim s = q(vpwidget.globals.extd.trigstatus)
				If vpwidget.globals.extd.trigstatus = 2 Then
					tp.Size = gfx.MeasureString(s, fontP).ToSize
					gfx.FillRectangle(Brushes.Red, tp)
					gfx.DrawString(s, fontP, Brushes.White, tp.Location)
				Else
					gfx.DrawString(s, fontP, br, tp.Location)
				End If
			End If

			If vpwidget.globals.extd.hovctrl Is Me Or remain Then
				' While remain is set the stored position is kept, so a click freezes the readout.
				If (vpwidget.globals.extd.hovctrl Is Me) And (Not remain) Then cursp = vpwidget.globals.extd.curpos
				If mygraph.snap AndAlso grid.Contains(cursp) Then
					Dim curspp As New Pen(Color.Black)
					curspp.DashStyle = Drawing2D.DashStyle.Dash
					Dim t As New System.Text.StringBuilder("Time: ")
					Dim xpos As Integer
					xpos = cursp.X - grid.X
					t.Append(vpwidget.globals.extd.sciString(xtoSec(cursp.X), "s", vpwidget.globals.extd.getunit(mygraph.timeDiv)))
					' The readout covers at most the first four channels and skips a channel when
					' the cursor column is past its sample data.
					For chn = 0 To min(mygraph.numch - 1, 3)
						Dim ch = mygraph.ch(chn)
						If xpos < 0 Or xpos >= ch.forx.Length - 1 Then Continue For
						t.AppendFormat(vbLf & "{0}: {1}", ch.ext.name, If(ch.ext.isframe, ch.forx(xpos).ToString("G6", Globalization.CultureInfo.InvariantCulture), ch.ext.inbase(ch.forx(xpos), False)))
						If chn < mygraph.numch - 1 Then t.Append(", ")
					Next
					Dim cy As Integer
					If yv > grid.Top And yv < grid.Bottom Then
						cy = yv
					Else
						cy = cursp.Y
					End If
					Dim s = t.ToString
					gfx.FillRectangle(Brushes.White, grid.Left + 50, grid.Top, gfx.MeasureString(s, fontP).Width, fontP.Height)
					gfx.DrawString(s, fontP, br, grid.Left + 50, grid.Top)
					gfx.DrawLine(curspp, cursp.X, grid.Y, cursp.X, grid.Bottom)
					curspp.Dispose()
				End If
			End If
		Catch ex As Exception
		End Try
		pen.Dispose()
		gfx.SmoothingMode = Drawing2D.SmoothingMode.Default
	End Sub
	''' <summary>
	''' The marker is clamped so the whole image stays within the grid; it is skipped when the
	''' trigger's ext flag is set.
	''' </summary>
	Public Sub drawtrigger(ByVal gfx As Graphics)
		If mygraph.tr.runMode <= 0 Then Exit Sub
		With mygraph.tr
			Dim vx, vy As Integer
			Dim hy, yoff As Integer
			Dim p As Pen
			Dim a0, a1, d As Integer
			Try
				vx = scrR.X
				' If the trigger channel's name is not found in the graph, nothing is drawn.
				If (mygraph.lookupint(.ch.ext.name) = -1) Then Exit Sub
				If vpwidget.globals.extd.mode = 1 Then
					vy = CInt(valToScrY(.source, .value))
				Else
					vy = CInt(valToScrY(.source, .ch.ext.div(.value)))
				End If
				yoff = parts(0).Height \ 2
				hy = vpwidget.globals.inrange(vy - yoff, grid.Top, grid.Bottom - yoff)
				If Not .ext Then
					If .compare = 0 Then
						gfx.DrawImage(parts(0), vx, hy)
					Else
						gfx.DrawImage(parts(1), vx, hy)
					End If
				End If
				If vpwidget.globals.extd.showtrig Then
					d = grid.Width * 2
					' The returned value packs two 16-bit fixed-point fractions (32768 = 1): the
					' high part scaled over twice the grid width, minus the low part scaled over
					' one grid width. For example, width 400, left 10, high 16384, low 8192: 400 +
					' 10 - 100 = 310.
					a0 = CInt(mygraph.gettrigtimeoffsetpix(0, 1))
					a1 = a0 >> 16
					a0 = (a0 And 65535)
					a0 = (a0 * (d - grid.Width)) >> 15
					a1 = ((a1 * d) >> 15) + grid.Left
					vx = vpwidget.globals.inrange(a1 - a0, grid.Left, grid.Right)
					hy = vpwidget.globals.inrange(vy, grid.Top, grid.Bottom)
					p = New Pen(If(mygraph.tr.source = 0, System.Drawing.Color.Blue, System.Drawing.Color.Red), 1)
					gfx.DrawLine(p, vx, grid.Top, vx, grid.Bottom)
					If Not .ext Then gfx.DrawLine(p, grid.Left, hy, grid.Right, hy)
					p.Dispose()
				End If
			Catch ex As Exception
				' Any failure while drawing resets the trigger to compare 0, value 0, opMode 2 and
				' reloads it with fromVar(False).
				.compare = 0
				.value = 0
				.opMode = 2
				.fromVar(False)
			End Try
		End With
	End Sub
End Class
