' Draws a note as text pieces and keeps clickable boxes for the pieces that are links. dumplink
' and dumpi draw at the running cursor cx, height and record linkc boxes in links, and parsenote21
' uses dumplink to draw the dotted path in mys as a trail. draw stores where the image went so
' hover and click can shift screen points back and test them against links.
Imports System.Drawing
Imports System.Windows.Forms
Imports vpwidget
Public Class commentD
    Public pd As parselogic
    Public dx As Integer
    Public height As Integer, value As String

    Dim g As Graphics
    Private clh As Integer
    Private note As String
    Private lines As String()
    Private img As Image
    Private imgsize As Size
    Private rowh As List(Of Integer) = New List(Of Integer)

    Partial Public Class linkc
        Public r As Rectangle
        Public l As String
        Public c As Integer

        ''' <summary>
        ''' A link of text l drawn at x, y in a box w by h.
        ''' </summary>
        Public Sub New(ByVal x As Integer, ByVal y As Integer, ByVal w As Single, ByVal h As Single, ByVal l As String)
            r = New Rectangle(x, y, CInt(w), CInt(h))
            Me.l = l
        End Sub
    End Class
    ''' <summary>
    ''' Boxes are in image coordinates, with the origin at the point passed to draw.
    ''' </summary>
    Private links As List(Of linkc) = New List(Of linkc)
    Public mys As String = String.Empty

    Private bin As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)
    ''' <summary>
    ''' When above zero, dumpi wraps plain text to this width.
    ''' </summary>
    Public mw As Integer = 0
    Private cx As Integer
    ''' <summary>
    ''' Besides serving as the loop variable in New, ix steers dumpi: 1 means draw, and any other
    ''' value means measure only or, for items, record a link.
    ''' </summary>
    Private ix As Integer
    Private listn As Boolean
    Private itemn As Boolean
    ''' <summary>
    ''' notes(k) holds k repeats of one padding string; New fills indexes 0 to 400.
    ''' </summary>
    Private notes(400) As String
    Private bifontn As Brush = If(extd.mode = 3, Brushes.Black, Brushes.White)
    Private item As String
    Private posx As Integer
    Private posy As Integer
    ''' <summary>
    ''' A tenth of a sample string's measured width, in whole pixels; dumpi divides cx by it to size
    ''' the padding.
    ''' </summary>
    Dim pcnt As Integer = extd.MeasureStringspace(ag.co(1280448647), Globals.biufont).Width \ 10

    Sub New()
        notes(0) = String.Empty
        For ix = 1 To 400
            notes(ix) = notes(ix - 1) + ag.co(1280468884)
        Next
    End Sub
    ''' <summary>
    ''' With dodum set, s is drawn plain and cx stays put; otherwise s is drawn in blue, recorded as
    ''' a link valued the fixed prefix plus c, and cx moves past it.
    ''' </summary>
    Private Sub dumplink(g As Graphics, s As String, c As String, dodum As Boolean)
        Dim szp = extd.MeasureStringspace(s, Globals.biufont)
        If dodum Then
            g.DrawString(s, Globals.bfont, Brushes.Black, cx, height)
        Else
            links.Add(New linkc(cx, height, szp.Width, szp.Height, ag.co(1280448827) + c))
            g.DrawString(s, Globals.bufont, Brushes.Blue, cx, height)
            cx += szp.Width
        End If
    End Sub
    ''' <summary>
    ''' Draws a root link, then each non-empty dot segment of mys as a link to the path up to it,
    ''' joined by a fixed separator, with the final segment plain; in "a.b." the empty last segment
    ''' still counts, so "b" stays a link.
    ''' </summary>
    Private Function parsenote21(g As Graphics) As Integer
        Dim ctot As String = String.Empty
        Dim sits As String()
        Dim n As Integer = 0
        cx = 0
        height = 0
        sits = mys.Split("."c)
        dumplink(g, ag.co(1280448803), String.Empty, mys = String.Empty)
        For Each s In sits
            n += 1
            If s <> "" Then
                ctot &= If(ctot = "", s, ag.co(1280462841) + s)
                g.DrawString(ag.co(1280469754), Globals.bfont, Brushes.Black, cx, height)
                cx += 10
                dumplink(g, s, ctot, n = sits.Length)
            End If
        Next
        ' The returned height is fixed at 18 whatever mys holds.
        Return 18
    End Function
    Public Function getline(s As String) As Integer
        Dim res As Integer
        ' Drops the first character before the lookup; an empty string or an unknown key gives 0.
        If s > "" AndAlso bin.TryGetValue(s.Substring(1), res) Then
            Return res
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Returns the key after mys in the dictionary's enumeration order, or an empty string when mys
    ''' is last or absent.
    ''' </summary>
    Private Function nextnb() As String
        Dim got As Boolean
        For Each k In bin.Keys
            If got Then Return k
            If k = mys Then got = True
        Next
        Return String.Empty
    End Function
    Private Sub dumpi(k As String)
        If k = String.Empty Then Return
        If itemn Then
            Dim kszp = extd.MeasureStringspace(k, Globals.biufont)
            If ix = 1 Then
                g.DrawString(k, Globals.biufont, Brushes.Blue, cx, height)
            Else
                links.Add(New linkc(cx, height, kszp.Width, kszp.Height, item))
            End If
            cx += kszp.Width + 2
        Else
            If listn Then
                If ix = 1 Then g.DrawString(k, Globals.bbifont, bifontn, cx, height - 1)
                cx += extd.MeasureStringspace(k, Globals.bbifont).Width
            ElseIf mw > 0 Then
                Dim f As New StringFormat(StringFormatFlags.MeasureTrailingSpaces)
                ' Padding sized by cx lets text drawn into a box starting at x 0 begin near the
                ' cursor while still wrapping at mw; for example, cx 120 and pcnt 6 prepend
                ' notes(20).
                Dim szr = extd.gfxnull.MeasureString(notes(cx \ pcnt) + k, Globals.bifont, New Size(mw, 1000), f)
                If ix = 1 Then g.DrawString(notes(cx \ pcnt) + k, Globals.bifont, Brushes.Black, New Rectangle(0, height, mw, 1000))
                ' A measured height over one font line means the text wrapped, so the cursor moves
                ' to the start of the next block.
                If szr.Height - 1 > Globals.bifont.Height Then
                    cx = 0
                    height += CInt(szr.Height)
                Else
                    cx += CInt(szr.Width)
                End If
            Else
                If ix = 1 Then g.DrawString(k, Globals.bifont, bifontn, cx, height)
                cx += extd.MeasureStringspace(k, Globals.bifont).Width
            End If
        End If
    End Sub
    Public Sub draw(g As Graphics, xv As Integer, y As Integer)
        posx = xv
        posy = y
        g.DrawImage(img, xv, y)
    End Sub
    Public Function hover(x As Integer, y As Integer) As Cursor
        x -= posx
        y -= posy
        For Each c In links
            If c.r.Contains(x, y) Then Return Cursors.Hand
        Next
        Return Nothing
    End Function
    Public Function click(x As Integer, y As Integer) As commandc
        x -= posx
        y -= posy
        Dim res As New commandc
        For Each c In links
            If c.r.Contains(x, y) Then
                res.click = True
                res.value = c.l
                ' Internal links carry the prefix added by dumplink; dropping one character leaves
                ' the path that becomes mys.
                If c.l.StartsWith(ag.co(1280448827)) Then
                    mys = c.l.Substring(1)
                    Return res
                End If
                extd.openDos(c.l)
                Return res
            End If
        Next
        Return res
    End Function

    Structure commandc
        Public value As String
        Public click As Boolean
    End Structure
    Delegate Sub parselogic(g As Graphics, ByRef cx As Integer, ByRef curh As Integer, height As Integer, n As Integer, ByRef lc As Integer, ll As List(Of String))

    ''' <summary>
    ''' Remembers x positions in buckets of ten pixels and flips a stored value's sign each time it
    ''' is used.
    ''' </summary>
    Class rowdivc
        Private bin As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)
        ''' <summary>
        ''' Negative entries are removed and positive ones are negated, so an entry goes at the
        ''' following upd unless getc flips it back first.
        ''' </summary>
        Sub upd()
            Dim v As Integer
            Dim l As List(Of Integer) = New List(Of Integer)
            l.AddRange(bin.Keys)
            For Each c In l
                v = bin(c)
                Select Case v
                    Case < 0 : bin.Remove(c)
                    Case Else : bin(c) = -v
                End Select
            Next
        End Sub
        Public Function getc(cx As Integer) As Integer
            Dim v As Integer
            ' Checks bucket cx\10 and the one below it; for example, getc(23) finds nothing,
            ' stores 23 under (23+5)\10 = 2 and returns 23, and then getc(21) hits bucket 2,
            ' stores -23 and returns -23.
            Dim c = cx \ 10
            If bin.TryGetValue(c, v) Then
                bin(c) = -v
                Return -v
            ElseIf bin.TryGetValue(c - 1, v) Then
                bin(c - 1) = -v
                Return -v
            Else
                bin((cx + 5) \ 10) = cx
                Return cx
            End If
        End Function
    End Class
End Class
