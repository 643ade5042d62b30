''' <summary>
''' Draws circular checkboxes with a label and toggles their state on click; all members are shared
''' and stateless. The caller owns the Boolean state, passes it to hit on a click, then redraws with
''' drawct (label to the right) or drawctb (label centred below).
''' </summary>
Public Class CheckCircle

    ''Detects if user clicked a checkbox circle
    Shared Function hit(ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal p As Point, ByRef c As Boolean) As Boolean

        ' The hit area is the w-by-w square around the circle, so clicks in its corners outside
        ' the ellipse still count.
        Dim rect As New Rectangle(x, y, w, w)
        If rect.Contains(p) = True Then
            ' Because c is ByRef, the caller's state flips only when the point lands inside the
            ' square.
            c = Not (c)
            Return True
        Else
            Return False
        End If

    End Function

    Shared Sub drawct(ByVal gfx As Graphics, ByVal c As Boolean, ByVal b As Brush, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal t As String, ByVal f As Font)

        If c = True Then
            draw(gfx, b, x, y, w)
        End If

        drawOutline(gfx, x, y, w)

        ' The label starts at the circle's right edge, raised 2 pixels.
        gfx.DrawString(t, f, Brushes.Black, x + w, y - 2)

    End Sub

    Shared Sub drawctb(ByVal gfx As Graphics, ByVal c As Boolean, ByVal b As Brush, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal t As String, ByVal f As Font)

        If c = True Then
            draw(gfx, b, x, y, w)
        End If

        drawOutline(gfx, x, y, w)

        Using sf As New StringFormat
            sf.Alignment = StringAlignment.Center

            ' Integer division centres the label under the circle, so x=10 and w=15 give a centre
            ' of 17 and a top of y+15.
            gfx.DrawString(t, f, Brushes.Black, x + w \ 2, y + w, sf)
        End Using

    End Sub

    Shared Sub draw(ByVal gfx As Graphics, ByVal b As Brush, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer)

        gfx.FillEllipse(b, x, y, w, w)
        gfx.DrawEllipse(Pens.Black, x, y, w, w)

    End Sub

    Shared Sub drawOutline(ByVal gfx As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer)

        gfx.DrawEllipse(Pens.Black, x, y, w, w)

    End Sub

End Class
