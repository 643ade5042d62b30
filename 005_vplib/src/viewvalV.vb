''' <summary>
''' Shows one row per channel id in the extra entry's overview list, under a header row of labels.
''' Each row has a name, a circle that is filled when the channel is plotted on mygraph, and the
''' channel's current value. _updateRect caches the row height hh, which painting, hit-testing and
''' clicking all use to map pixels to rows. _doMove packs the hovered row and column into one code,
''' and _doclick decodes that code from hovmode to either toggle the channel on the graph or open an
''' inline edit box. Leaving the box writes the typed text to the channel.
''' </summary>
Public Class viewvalV
    Inherits vpwidget.wc
    Private inpCh As vpwidget.extch
    Private inptb As TextBox
    Private exd As extra

    Public Sub New()
        MyBase.New("viewvalV", "Values", "Values", False, True)
        ' exd stays Nothing unless the shared dictionary holds the extra entry.
        If CType(vpwidget.globals.extd.obj, Dictionary(Of String, Object)).ContainsKey(extra.typeObj) Then exd = CType(CType(vpwidget.globals.extd.obj, Dictionary(Of String, Object))(extra.typeObj), extra)
    End Sub
    Private hh As Integer

    Public Overrides Function _updateRect(ByVal clip As Rectangle, Optional ByVal recurse As Boolean = True) As Boolean
        ' Row height for every row, including the header row, so it must be set before painting or
        ' hit-testing uses it.
        hh = fontP.Height
    End Function
    Public Overrides Sub _Paint(ByVal tgfx As Graphics)
        tgfx.FillRectangle(Brushes.White, scrR)
        ' With no labels, only the white background is drawn.
        If nlabels = 0 Then Exit Sub
        Dim cid, i, xx, yy As Integer
        xx = scrR.X
        yy = scrR.Y

        Try
            For i = 0 To nlabels
                tgfx.DrawString(labels(i), fontP, Brushes.Black, scrP(i).X, yy)
            Next i
            ' After the loop, i equals nlabels + 1, so the underline under the header runs from
            ' the left edge to scrP(nlabels + 1).X.
            tgfx.DrawLine(Pens.Black, xx, yy + hh, scrP(i).X, yy + hh)
            ' Channel names start one row below the header, and the rows follow the order of
            ' exd.overview.
            For Each cid In exd.overview
                Dim ch As vpwidget.extch = vpwidget.globals.d.dat.ch(cid)
                yy += hh
                tgfx.DrawString(ch.name, fontP, br, xx, yy, align)
            Next
        Catch ex As Exception
            'probably means we tried to plot before data finished loading
        End Try
    End Sub
    Public Overrides Function _doMove(ByVal p As Point) As vpwidget.moveres
        Dim r As vpwidget.moveres = MyBase._doMove(p)
        If r IsNot Nothing Then Return r
        If Not scrR.Contains(p) Then Return Nothing
        ' Offset measured from the top of the first data row, so a point in the header row gives a
        ' negative value and is rejected below.
        Dim hoff As Integer = p.Y - scrR.Y - hh
        If exd Is Nothing Then Return Nothing
        ' For example, with hh = 16, scrR.Y = 0 and p.Y = 40, hoff is 24, which becomes row 1
        ' here.
        If hoff < 0 Or hoff >= exd.overview.Count * hh Then Return Nothing
        hoff = hoff \ hh
        ' Name-column hits keep the bare row index. The circle column adds 100 and the value
        ' column adds 200, so row 1 in the value column gives 201.
        If p.X > scrP(1).X And p.X < scrP(2).X Then
            hoff += 100
        ElseIf p.X > scrP(2).X And p.X < scrP(3).X Then
            hoff += 200
        End If
        Return New vpwidget.moveres(Cursors.Hand, Me, hoff)
    End Function
    Public Overrides Sub _doclick(ByVal p As System.Drawing.Point)
        Dim i As Integer
        Select Case vpwidget.globals.extd.hovmode
            ' Codes below 100 are name-column hits and do nothing on click.
            Case 100 To 199
                i = exd.overview(vpwidget.globals.extd.hovmode - 100)
                mygraph.toggle(i, 0)
            Case 200 To 299
                Dim v As Double
                i = exd.overview(vpwidget.globals.extd.hovmode - 200)
                ' If the channel value cannot be read, no edit box is opened.
                Try
                    v = vpwidget.globals.d.dat.ch(i).getdbl
                Catch ex As Exception
                    Exit Sub
                End Try
                ' The box is created once and reused, and the Leave handler commits its text.
                If inptb Is Nothing Then
                    inptb = New TextBox
                    inptb.BorderStyle = BorderStyle.FixedSingle
                    inptb.Parent = CType(Globals.gr, Control)
                    AddHandler inptb.Leave, AddressOf inp_Leave
                End If
                Dim j As Integer = vpwidget.globals.extd.hovmode - 200
                i = exd.overview(j)
                inpCh = vpwidget.globals.d.dat.ch(i)
                inptb.Text = inpCh.tostr(v)
                inptb.Font = fontP
                inptb.Left = scrP(2).X
                ' Places the box over the clicked row, one header row below the top of scrR, in
                ' the value column.
                inptb.Top = j * hh + scrR.Y + hh
                inptb.Visible = True
                inptb.Focus()
        End Select
    End Sub
    Private Sub inp_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Sends the raw text to the channel remembered at click time.
        vpwidget.globals.extd.sendStrToCh(inpCh, inptb.Text)
        inptb.Visible = False
    End Sub
    Public Overrides Sub _PaintF(ByVal tgfx As System.Drawing.Graphics)
        Dim bub As Integer = hh - 2
        Dim yoff As Integer = scrR.Y + hh
        Try
            With mygraph
                For i As Integer = 0 To .numch - 1
                    ' Maps each plotted channel to its index in the global channel list, and then
                    ' to its row in the overview. Channels not shown in this widget are skipped.
                    Dim n As Integer = vpwidget.globals.d.dat.ch.IndexOf(.ch(i).ext)
                    If n <> -1 Then
                        n = exd.overview.IndexOf(n)
                        If n <> -1 Then
                            Dim y0 As Integer = n * hh + yoff
                            ' The fill colour is the one for the channel's slot i in mygraph, so
                            ' the circle matches that trace's colour.
                            Using b As New SolidBrush(vpwidget.globals.mcolors(i))
                                CheckCircle.draw(tgfx, b, (scrP(1).X + scrP(2).X - hh) \ 2, y0 + 1, bub)
                            End Using
                        End If
                    End If
                Next
            End With
            For Each n As Integer In exd.overview
                Dim ch As vpwidget.extch = vpwidget.globals.d.dat.ch(n)
                ' Values are redrawn on every call, using each channel's own formatting.
                tgfx.DrawString(ch.tostr(vpwidget.globals.d.dat.ch(n).getdbl), fontP, br, scrP(2).X, yoff, align)
                CheckCircle.drawOutline(tgfx, (scrP(1).X + scrP(2).X - hh) \ 2, yoff + 1, bub)
                yoff += fontP.Height
            Next
        Catch ex As Exception
        End Try
    End Sub
    Public Overrides Sub _del()
        ' The edit box belongs to the graph control rather than to this widget, so it is disposed
        ' here explicitly.
        If inptb IsNot Nothing Then inptb.Dispose()
        MyBase._del()
    End Sub
End Class
