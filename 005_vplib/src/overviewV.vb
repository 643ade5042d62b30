' Draws one row for each channel listed in the overview list of the "extra" object, under a header
' row of labels. The columns between scrP(1) and scrP(2) show graph membership and those between
' scrP(2) and scrP(3) show editor membership. Min, max and average go at scrP(3) to scrP(5), and
' the base text at scrP(6). _doMove encodes the hovered row and column as one number, and _doclick
' decodes that same encoding from extd.hovmode to open the channel editor or toggle the channel in
' the graph or editor. numcol is saved to XML and passed to the graph toggle.
Imports vpwidget
Public Class OverviewV : Inherits wc
    Private fh As Integer
    Private numcol As Integer
    ''' <summary>
    ''' Set in the constructor only when extd.obj has the "extra" key; its overview list holds
    ''' indices into dat.ch, one per displayed row in order.
    ''' </summary>
    Private ov As extra

    Sub New()
        MyBase.New("Overview", "Not Always on", "Binary Graph Display", False, False)
        If extd.obj.ContainsKey("extra") Then
            ov = extd.obj("extra")
        End If
    End Sub
    Overrides Sub _toXML(ByVal obj As xmlelement2)
        MyBase._toXML(obj)
        ' numcol is written only when positive; _fromXML reads it back through pvali for use in
        ' mygraph.toggle.
        If numcol > 0 Then
            obj.SetAttribute("numcol", numcol)
        End If
    End Sub

    Overrides Sub _fromXML(ByVal elem As xmlelement2)
        MyBase._fromXML(elem)
        numcol = pvali(elem.GetAttribute("numcol"))
    End Sub
    Overrides Function _updateRect(ByVal clip As Rectangle, Optional ByVal recurse As Boolean = True) As Boolean
        fh = fontP.Height
        ' One row per listed channel plus the header, so 5 channels at fh 16 gives a height of 96.
        scrR.Height = fh * (ov.overview.Count + 1)
    End Function
    Overrides Function _doMove(ByVal p As Point) As moveres
        Dim result As moveres = MyBase._doMove(p)
        If (result IsNot Nothing) Then Return result
        If Not scrR.Contains(p) Then Return Nothing

        ' The header row is skipped, e.g. with scrR.Y 100, fh 20 and p.Y 165 this gives 45, which
        ' is row 2; anything above 120 becomes -1.
        Dim y As Integer = p.Y - scrR.Y - fh
        y = If(y < 0, -1, y \ fh)
        If (y < 0 Or y >= ov.overview.Count) Then Return Nothing

        ' The row becomes its dat.ch index, plus 100 in the graph column or 200 in the editor
        ' column, e.g. channel 7 gives 7, 107 or 207; the strict comparisons leave points exactly
        ' on a boundary with the plain index. This encoding relies on channel indices staying
        ' below 100.
        y = ov.overview(y)
        If (p.X > scrP(1).X And p.X < scrP(2).X) Then
            y += 100
        ElseIf (p.X > scrP(2).X And p.X < scrP(3).X) Then
            y += 200
        End If
        Return New moveres(Cursors.Hand, Me, y)
    End Function
    Overrides Sub _doclick(ByVal p As Point)
        ' These ranges mirror the codes _doMove builds: the bare index opens the channel editor,
        ' and the offset codes are reduced back to the dat.ch index before toggling.
        Select Case extd.hovmode
            Case 0 To 99 'channels
                If Globals.chm Is Nothing Then Globals.chm = New ChEdit()
                Globals.chm.chn = extd.hovmode
                If Not Globals.chm.Visible Then Globals.chm.Show(Globals.mf)
                Globals.chm.Focus()
            Case 100 To 199
                Dim c As Integer = extd.hovmode - 100
                mygraph.toggle(c, numcol)
            Case 200 To 299
                Dim c As Integer = extd.hovmode - 200
                CType(extd.editor, editorV).toggle(c)

        End Select
    End Sub
    Overrides Sub _Paintimg(ByVal tgfx As Graphics)
        If (extd.bigr AndAlso extd.editing) Then
            If extd.ctrll.Contains(Me) Then
                Return
            End If
        End If
        Dim x, j As Integer
        Dim r As Integer = fh - 2
        Dim sf As StringFormat
        Dim y As Integer = scrR.Y

        For j = 0 To nlabels
            tgfx.DrawString(labels(j), fontP, Brushes.Black, scrP(j).X, y)
        Next
        y += fh

        sf = New StringFormat
        sf.Trimming = StringTrimming.EllipsisCharacter

        '-- Draw Check Circles
        With mygraph
            For j = 0 To .numch - 1
                x = vpwidget.globals.d.dat.ch.IndexOf(.ch(j).ext)
                If x = -1 Then Continue For
                x = ov.overview.IndexOf(x)
                If x = -1 Then Continue For
                ' A channel is drawn only if it is both in dat.ch and in the overview list; its
                ' row follows from its position in the list. The x expression centers an fh-wide
                ' mark between two column lines, e.g. 100 and 160 with fh 20 gives 120.
                Dim start As Integer = x * fh + y
                Using cb As New SolidBrush(mcolors(j))
                    CheckCircle.draw(tgfx, cb, _
                        (scrP(1).X + scrP(2).X - fh) \ 2, start + 1, _
                        r)
                End Using
            Next
        End With

        With CType(extd.editor, editorV)
            For j = 0 To .numch - 1
                x = vpwidget.globals.d.dat.ch.IndexOf(.ch(j).ext)
                If x = -1 Then Continue For
                x = ov.overview.IndexOf(x)
                If x = -1 Then Continue For
                Dim start As Integer = x * fh + y
                CheckCircle.draw(tgfx, Brushes.Black, _
                    (scrP(2).X + scrP(3).X - fh) \ 2, start + 1, _
                    r)
            Next
        End With
        Try
            j = 0
            Dim ch As extch
            ' Outlines, separators and names are drawn for every listed row, whereas the fills
            ' above appear only for members; any exception ends the row loop silently.
            For Each x In ov.overview
                Dim start As Integer = j * fh + y
                CheckCircle.drawOutline(tgfx, (scrP(1).X + scrP(2).X - fh) \ 2, start + 1, r)
                CheckCircle.drawOutline(tgfx, (scrP(2).X + scrP(3).X - fh) \ 2, start + 1, r)

                tgfx.DrawLine(Pens.Gray, scrR.X, start, scrR.Right, start)
                ch = vpwidget.globals.d.dat.ch(x)
                Dim rect As New Rectangle(scrR.X, start, scrP(1).X - scrR.X, fh)

                tgfx.DrawString( _
                    ch.name, fontP, Brushes.Black, rect, sf)


                ' Statistics come from the graph's own channel of the same name, so they appear
                ' only for channels in the graph and never for type 2.
                x = mygraph.lookupint(ch.name)
                If x > -1 AndAlso ch.type <> 2 Then
                    tgfx.DrawString( _
                        extd.sciString(mygraph.ch(x).min, strings.strings.nolbl, 3), _
                        fontP, _
                        Brushes.Black, _
                        scrP(3).X, start)
                    tgfx.DrawString( _
                        extd.sciString(mygraph.ch(x).max, strings.strings.nolbl, 3), _
                        fontP, _
                        Brushes.Black, _
                        scrP(4).X, start)
                    tgfx.DrawString( _
                       extd.sciString(mygraph.ch(x).avg, strings.strings.nolbl, 3), _
                       fontP, _
                       Brushes.Black, _
                       scrP(5).X, start)
                End If
                ch = Nothing
                j += 1

            Next
        Catch ex As Exception

        End Try
        sf.Dispose()
        'draw column boundries
        For j = 1 To nlabels
            x = scrP(j).X
            tgfx.DrawLine(Pens.Gray, x, scrR.Y, x, scrR.Bottom)
        Next
    End Sub
    Overrides Sub _PaintImgF(ByVal tgfx As Graphics)
        Dim j, y As Integer
        Dim sf As New StringFormat
        y = scrR.Y + fh
        'draw varuable baseinfo
        sf.Alignment = StringAlignment.Far
        j = 0
        Try
            For Each x In ov.overview
                Dim start As Integer = j * fh + y
                Dim b As String = vpwidget.globals.d.dat.ch(x).inbase(True)
                tgfx.DrawString(b, fontP, Brushes.Black, scrP(6).X, start)
                j += 1
            Next
        Catch ex As Exception

        End Try
        sf.Dispose()
        If extd.hovctrl Is Me Then
            ' hovmode Mod 100 strips the column offset, so 207 highlights the row of channel 7; if
            ' that channel is not listed, IndexOf gives -1 and the band lands on the header row.
            y = ov.overview.IndexOf(extd.hovmode Mod 100) * fh + y
            Dim b As Brush = New SolidBrush(Color.FromArgb(100, 0, 0, 255))
            tgfx.FillRectangle(b, scrR.X, y, scrR.Width, fh)
            b.Dispose()
        End If

    End Sub
End Class
