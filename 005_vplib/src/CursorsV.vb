Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports vpwidget

''' <summary>
''' Column layout comes from scrP: scrP(0) holds the row label, scrP(1) to scrP(2) is the
''' check-circle column, and scrP(2) to scrP(4) hold three values. Rows from label index 5 on are
''' each tied to a cursor kind through cfg.
''' </summary>
Public Class CursorsV
    Inherits wc

    Public Sub New()
        MyBase.New(1280491486, 1280491280, 1280499236, False, False)
    End Sub

    ''' <summary>
    ''' When the base leaves cfg unset, one entry is built per relP point from index 5 on, each
    ''' holding that point's X as an integer string. For example, 7 relP points give ReDim cfg(1),
    ''' so cfg gets two entries from relP(5).X and relP(6).X.
    ''' </summary>
    Public Overrides Sub _fromXML(ByVal elem As xmlelement2)
        MyBase._fromXML(elem)
        If cfg Is Nothing Then
            ReDim cfg(relP.Length - 6)
            For i As Integer = 0 To cfg.Length - 1
                cfg(i) = CInt(relP(5 + i).X).ToString
            Next
        End If
    End Sub

    Public Overrides Sub _toXML(ByVal obj As xmlelement2)
        MyBase._toXML(obj)
    End Sub

    Public Overrides Function _updateRect(ByVal clip As Rectangle, Optional ByVal recurse As Boolean = True) As Boolean
        Dim h As Integer = fontP.Height
        ' Labels 0 to 4 fill the header row and labels 5 to nlabels-1 are data rows, so the height
        ' is one header row plus nlabels-5 rows. For example, nlabels 7 gives 3 × h.
        scrR.Height = h * (nlabels - 4)
    End Function

    Public Overrides Function _doMove(ByVal p As Point) As moveres
        Dim mr As moveres = MyBase._doMove(p)
        If mr IsNot Nothing Then Return mr

        If Not scrR.Contains(p) Then Return Nothing

        Dim h As Integer = fontP.Height
        ' Only the check-circle column below the header row is a hit. The row index is (offset -
        ' h) \ h, so with h 12 and an offset of 30 it is (30 - 12) \ 12 = 1, the second data row.
        If p.X > scrP(1).X And p.X < scrP(2).X Then
            If p.Y - scrR.Y > h Then
                Return New moveres(Cursors.Hand, Me, (p.Y - scrR.Y - h) \ h)
            End If
        End If
        Return Nothing
    End Function

    Public Overrides Sub _doclick(ByVal p As Point)
        Try
            ' The cfg entry picked by extd.hovmode gives the cursor kind whose curshow flag is
            ' flipped. Any failure, such as a bad index or an unparsable entry, is caught and the
            ' click does nothing.
            Dim k As Integer = vali(cfg(extd.hovmode))
            mygraph.curshow(k) = Not mygraph.curshow(k)
        Catch ex As Exception
        End Try
    End Sub

    Public Overrides Sub _Paintimg(ByVal tgfx As System.Drawing.Graphics)
        If extd.bigr AndAlso extd.editing AndAlso extd.ctrll.Contains(Me) Then
            Return
        End If

        Dim h As Integer = fontP.Height
        Dim h1 As Integer = h - 2
        For i As Integer = 1 To 4
            tgfx.DrawString(labels(i), fontP, Brushes.Black, scrP(i).X, scrR.Y)
            Dim x As Integer = scrP(i).X
            tgfx.DrawLine(Pens.Gray, x, scrR.Y, x, scrR.Bottom)
        Next
        Dim y As Integer = scrR.Y
        ' Data row i reads its cursor kind from cfg(i - 5). Kind 0 shows the three curxs values.
        ' Kind 1 shows the curys values and appends the channel name only when a channel is
        ' selected. The outline circle is drawn on every row.
        For i As Integer = 5 To nlabels - 1
            y += h
            tgfx.DrawLine(Pens.Gray, scrR.X, y, scrR.Right, y)
            Dim k As Integer = vali(cfg(i - 5))
            Dim s As String = labels(i)
            If mygraph.curshow(k) Then
                Select Case k
                    Case 0
                        For j As Integer = 0 To 2
                            tgfx.DrawString(mygraph.curxs(j), fontP, Brushes.Black, scrP(2 + j).X, y)
                        Next
                        ' The circle is centred between scrP(1).X and scrP(2).X. For example, 40
                        ' and 60 with h 12 give (100 - 12) \ 2 = 44.
                        CheckCircle.draw(tgfx, br, (scrP(1).X + scrP(2).X - h) \ 2, y + 1, h1)
                    Case 1
                        If mygraph.selch IsNot Nothing Then
                            s &= String.Format(" ({0})", mygraph.selch.ext.name)
                            For j As Integer = 0 To 2
                                tgfx.DrawString(mygraph.curys(j), fontP, Brushes.Black, scrP(2 + j).X, y)
                            Next
                            CheckCircle.draw(tgfx, br, (scrP(1).X + scrP(2).X - h) \ 2, y + 1, h1)
                        End If
                End Select
            End If
            CheckCircle.drawOutline(tgfx, (scrP(1).X + scrP(2).X - h) \ 2, y + 1, h1)
            tgfx.DrawString(s, fontP, Brushes.Black, scrP(0).X, y)
        Next

    End Sub

End Class
