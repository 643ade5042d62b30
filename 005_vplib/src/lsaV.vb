' Draws a logic-analyzer view of the selected channel. Each bit becomes a square-wave trace built
' from the sample columns where that bit changes, stacked in lanes and colored by bit group.
' _doGrid lays out the plot rectangle and the trigger status. drawGraph then traces the bits, the
' trigger marker and an optional cursor readout. Dragging in mode 1 scrolls the graph, and a click
' toggles shd, which pins the cursor line where it was last hovered.
Imports System.Xml, System.Drawing, System.Windows.Forms, System.Drawing.Drawing2D, System.Reflection
Imports vpwidget.globals

Public Class lsaV
    Inherits vpwidget.baseGraphV
    ''' <summary>
    ''' lpts is rebuilt for each bit before it is drawn; mp is the cursor point the readout uses,
    ''' and it is held while shd is set.
    ''' </summary>
    Public lpts() As Point, mp As Point
    Dim shd As Boolean

    Sub New()
        MyBase.New(comstr.LogicScope, comstr.logicana, comstr.analyzer, True, True)
    End Sub

    Public Overrides Function _doMove(ByVal p As Point) As vpwidget.moveres
        Dim mr As vpwidget.moveres

        mr = MyBase._doMove(p)
        If (mr IsNot Nothing) Then Return mr
        ' Returning Nothing outside scrR lets the move fall through; inside scrR the view claims
        ' it with the default cursor.
        If Not scrR.Contains(p) Then Return Nothing
        Return New vpwidget.moveres(Cursors.Default, Me, 1)
    End Function

    Public Overrides Sub _doclick(ByVal p As Point)
        ' While shd is true, drawGraph stops copying the hover position into mp, so the readout
        ' stays where it was.
        shd = Not shd
    End Sub

    Public Overrides Function _doDrag(ByVal cp As Point, ByVal curP As Point, ByVal difs As Size) As Cursor
        ' In mode 1 a drag scrolls by its horizontal offset and redraws; other modes keep the base
        ' behaviour.
        If extd.curmode = 1 Then
            mygraph.moveScroll(difs.Width)
            mygraph.regraph()
            Return Cursors.Hand
        Else
            Return MyBase._doDrag(cp, curP, difs)
        End If
    End Function

    ''' <summary>
    ''' Places point b at column c with Y = g + (2e - d) * f; for d=1, e=1, f=10 and g=100 that
    ''' gives 110.
    ''' </summary>
    Private Sub lpt(ByVal b As Integer, ByVal c As Integer, ByVal d As Integer, ByVal e As Integer, ByVal f As Double, ByVal g As Integer)
        lpts(b).X = c
        lpts(b).Y = CInt(g + (2 * e - d) * f)
    End Sub

    ''' <summary>
    ''' Edge columns per bit. It starts with room for 33 bits and 703 edges each and grows when the view needs more.
    ''' </summary>
    Dim ldat(32, 702) As Integer

    Public Overrides Sub drawGraph(ByVal gfx As Graphics)

        Dim i, k As Integer
        Dim cx As Integer

        ' Any exception inside the drawing is caught and ignored, so a failed pass ends without
        ' reaching the caller.
        Try
            Dim b() As Integer, w, e, w2, gc As Integer, w1, cb As Integer, tx As Double, ty As Double, p As Pen
            If (mygraph.numch < 1) Then Exit Sub

            ReDim b(0 To mygraph.selch.bits.numbits)
            With (mygraph)
                ' ldat grows without Preserve, which works because the edge columns are refilled
                ' below on every draw.
                If .selch.bits.numbits > ldat.GetLength(0) OrElse .rightx - .leftx + 1 > ldat.GetLength(1) Then
                    ReDim ldat(Math.Max(ldat.GetUpperBound(0), .selch.bits.numbits), Math.Max(ldat.GetUpperBound(1), .rightx - .leftx + 1))
                End If
                For i = .leftx To .rightx
                    w = mygraph.selch.forx(i)
                    ' w1 starts at 0, so bits already set in the first column count as an edge at
                    ' leftx.
                    e = w Xor w1
                    w1 = w
                    For k = 0 To .selch.bits.numbits - 1
                        If (e And .selch.bits.bitmask(k)) > 0 Then ldat(k, b(k)) = i : b(k) += 1
                    Next
                Next
                ' Splits the height into 2*numbits+1 slices, so each bit gets a lane of height tx
                ' with a gap of tx; 8 bits in 170 px gives tx=10.
                tx = grid.Height / (.selch.bits.numbits * 2 + 1)
                ty = grid.Y + tx
                For k = 0 To .selch.bits.numbits - 1
                    ' w2 is the Y offset inside the lane: 0 for the upper level and tx for the
                    ' lower. When this condition holds, the trace starts high and its first edge
                    ' is skipped. The array then needs two points per remaining edge plus start
                    ' and end, which is b*2 points instead of b*2+2.
                    If b(k) > 0 And ldat(k, 0) = .leftx * 2 Then
                        w2 = 0 : cb = 1
                        ReDim lpts(b(k) * 2 - 1)
                    Else
                        w2 = CInt(tx) : cb = 0
                        ReDim lpts(b(k) * 2 + 1)
                    End If
                    lpts(0).X = .leftx + grid.X : lpts(0).Y = CInt(ty + w2)

                    cx = 1
                    For e = cb To (b(k) - 1)

                        lpts(cx).X = grid.X + ldat(k, e)
                        lpts(cx).Y = CInt(ty + w2)
                        lpts(cx + 1).X = lpts(cx).X
                        ' Flips between 0 and tx, so with tx=10 the offset goes from 10 to 0 and
                        ' back, drawing the vertical step of each edge.
                        w2 = CInt(tx - w2)
                        lpts(cx + 1).Y = CInt(ty + w2)
                        cx += 2
                    Next
                    lpts(cx).X = grid.X + .rightx
                    lpts(cx).Y = CInt(ty + w2)


                    Using lp As New System.Drawing.Pen(mcolors(gc Mod 21), -1)
                        gfx.DrawLines(lp, lpts)
                    End Using
                    ' gc moves to the next color once k reaches the group boundary, so bits in one
                    ' group share a color.
                    If k + 1 = .selch.bits.bitgroupsep(gc) Then gc += 1
                    ty += (tx * 2)
                Next
            End With
            drawtrigger(gfx)
            If extd.hovctrl Is Me Or shd Then
                ' Only a live hover updates mp; a click-pinned readout keeps the old point.
                If extd.hovctrl Is Me And Not shd Then mp = extd.curpos
                If mygraph.snap AndAlso grid.Contains(mp) Then
                    Dim dt As String, pix As Integer
                    pix = mp.X - grid.X
                    p = New Pen(Color.Black) : p.DashStyle = Drawing2D.DashStyle.Dash
                    With (mygraph.selch)
                        ' The readout shows the time at the cursor, the channel name and the
                        ' sample value at its pixel column.
                        dt = String.Format(comstr.biasstring, extd.sciString(xtoSec(mp.X), comstr.unitSymbols, extd.getunit(mygraph.timeDiv)), .ext.name, CInt(.forx(pix)))
                    End With
                    gfx.FillRectangle(Brushes.White, grid.Left + 50, grid.Top, gfx.MeasureString(dt, fontP).Width, fontP.Height)
                    gfx.DrawString(dt, fontP, br, grid.Left + 50, grid.Top)

                    gfx.DrawLine(p, mp.X, grid.Y, mp.X, grid.Bottom)
                    p.Dispose()
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

    Sub drawtrigger(ByVal gfx As Graphics)
        If mygraph.tr.runMode > 0 Then
            With (mygraph.tr)
                Const w As Integer = 1
                Dim tp As Pen, m As Integer, arm As Integer, pix As Integer, po As Integer, trp As Integer
                If extd.showtrig Then
                    Dim d = grid.Width * 2
                    pix = CInt(mygraph.gettrigtimeoffsetpix(0, 1))


                    ' pix packs two 16-bit fractions of 32768, with m in the high half and arm in
                    ' the low half. With a grid width of 1000, m=16384 and arm=16384 give 1000 -
                    ' 500 + 10. The line therefore lands 510 px right of grid.Left before inrange
                    ' bounds it by the grid edges.
                    m = pix >> 16
                    arm = pix And 65535
                    po = (arm * (d - grid.Width)) >> 15
                    trp = inrange(CInt((m * d >> 15) + grid.Left - po + grid.Width \ 100), grid.Left, grid.Right)
                    tp = New System.Drawing.Pen(Color.Blue, w)
                    gfx.DrawLine(tp, trp, grid.Top, trp, grid.Bottom)
                    tp.Dispose()
                End If
            End With
        End If
    End Sub

    Public Overrides Sub _doGrid(ByVal gfx As Graphics)
        Dim bo As Integer, k As String, ya() As String
        bo = fontP.Height
        ' The plot keeps two font heights free on the left and at the bottom for axis text, plus 3
        ' px on the right.
        grid.X = scrR.X + bo * 2
        grid.Y = scrR.Y
        grid.Width = scrR.Width - bo * 2 - 3
        grid.Height = scrR.Height - bo * 2

        drawTimeX(gfx)


        If extd.trigstatus > 0 Then
            Dim v As Rectangle
            v.X = CInt(grid.Left + grid.Width * 0.7)
            v.Y = scrR.Bottom - fontP.Height
            ya = New String() {comstr.failed, comstr.ready, comstr.triggered, comstr.waiting, comstr.stopped}
            ' trigstatus selects one of the five labels. This branch shows indexes 1 to 4, and
            ' index 2 gets a red box with white text.
            k = ya(CInt(extd.trigstatus))
            If extd.trigstatus = 2 Then
                v.Size = gfx.MeasureString(k, fontP).ToSize
                gfx.FillRectangle(Brushes.Red, v)
                gfx.DrawString(k, fontP, Brushes.White, v.Location)
            Else
                gfx.DrawString(k, fontP, br, v.Location)
            End If
        End If
    End Sub
End Class
