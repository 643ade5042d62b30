' Shows and edits a fuzzy-controller setup held in extd.fzdata. For each input variable it draws a
' five-set membership map with the channel's live value, and for each rule a 5x5 output grid
' shaded by the current memberships. _PaintF checks the packed layout, then runs fuzzify5 and
' drawMap for each variable, which fill vl and fw, and only then drawRule, which reads fw. Both
' draw routines record clickable text spots through addtb. _doMove hit-tests those spots, _doclick
' opens the shared TextBox over one, and its Leave handler _txtb writes the value back and sends
' it through extd.
Imports System 
Imports System.Drawing
Imports System.Drawing.Imaging 
Imports System.Windows.Forms
Imports vpwidget 

Public Class fuzzV
Inherits wc 
#Region " fuzzV "

''' <summary>
''' Number of fuzzy sets per variable; vl, fw's second dimension, the rule grid size and the
''' five-corner polygon all depend on it.
''' </summary>
Private Const numw As Integer = 5
''' <summary>
''' Full membership value; fuzzify5 always splits exactly this total between two adjacent sets.
''' </summary>
Private Const maxfv As Integer = 10000

''' <summary>
''' Memberships from the latest fuzzify5 call; drawMap rescales them in place to pixel heights, so
''' they are only valid until the next map is drawn.
''' </summary>
Public vl(4) As Integer
''' <summary>
''' Memberships kept per channel index (0..20), read by drawRule to shade rule cells.
''' </summary>
Public fw(20, 4) As Integer
''' <summary>
''' Hotspot tables filled by addtb during painting: text, top-left corner, kind (0 = range bound, 1
''' = rule byte) and the fzdata pointer that an edit writes to.
''' </summary>
Private tbtxt(200) As String
Private tbx(200) As Integer
Private tby(200) As Integer
Private atr(200) As Integer
Private atpt(200) As Integer
''' <summary>
''' Number of hotspots recorded in the current paint; _PaintF resets it, and _doMove uses it as the
''' "no hotspot" index.
''' </summary>
Private tcnt As Integer
Private lstbd As Integer
''' <summary>
''' Index of the hotspot being edited, or -1 when no edit is open; _txtb does nothing while it is
''' -1.
''' </summary>
Private curtb As Integer
''' <summary>
''' Shading toggle flipped by frame and framep so that neighbouring panels alternate between filled
''' and unfilled backgrounds.
''' </summary>
Private f_sv As Boolean
Private tbbr As Brush
Private tbox As TextBox
Private fnt0 As Font

public Sub New()
    MyBase.New("fuzzV", "fil", "cmd", false, false) 
End Sub

Private Function cfont() As Font
    ' Created lazily and reused, so every paint shares one Font.
    If fnt0 Is Nothing Then fnt0 = New Font("Courier New", 8)
    Return fnt0
End Function

Public Overrides Sub _fromXML(ByVal elem As xmlelement2)
    MyBase._fromXML(elem) 
    ' The single edit box is made hidden here and is only moved and shown by editBox.
    tbox = New TextBox()
    gr.Controls.Add(tbox)
    tbox.Visible = False
    curtb = -1 : lstbd = -1 : tbbr = Brushes.AntiqueWhite
End Sub
Public Overrides Sub _del()
    If tbox IsNot Nothing Then tbox.Dispose()
    MyBase._del()
End Sub
Public Overrides Sub _Paint(ByVal gfx As Graphics)
    gfx.FillRectangle(Brushes.White, scrR) 
End Sub

Public Overrides Sub _PaintF(ByVal gfx As Graphics)
Try 
    If extd.fzlen = 0 Then 
        gfx.DrawString("Fuzzy data is not initialized, click button <Fuzzy setup> to initialize...", fontP, Brushes.Red, scrR.Location)
        Exit Sub 
    End If
    Dim fn As Font = cfont()
    f_sv = True 
    Dim x As Integer = scrR.X + 5, y As Integer = scrR.Y + 23
    tcnt = 0
    If extd.fzdata.Length < 11 Then Throw New Exception("Corrupted fuzzy data, incorrect length")
    ' Word 10 packs the rule count in bits 8-15 and the variable count in bits 0-7.
    dim nr as integer = (extd.fzdata(10) >> 8) and &hff
    dim nv as integer = extd.fzdata(10) and &hff
    ' Expected byte length: 11 header ints, 4 ints per variable, 7 ints per rule and one channel
    ' index per variable. Example: nv=2, nr=1 gives 44+32+28+8 = 112.
    dim ms as integer = 44 + (nv << 4) + nr * 28 + nv * 4
    if extd.fzlen <> ms then Throw New Exception("Corrupted fuzzy data, incorrect length")
    ' fv indexes the channel list after all variable and rule blocks (11+8+7 = 26 in the example
    ' above); vf walks the variable blocks and then the rule blocks.
    Dim fv As Integer = 11 + nv * 4 + nr * 7, vf As Integer = 11 
    For i As Integer = 0 To nv - 1 
        Try 
            Dim min0 As Integer = extd.fzdata(vf), min1 As Integer = extd.fzdata(vf + 1)
            Dim nv0 As Integer = d.dat.vals(d.dat.nowintidx + extd.fzdata(fv + i))
            Dim ptr0 As Integer = extd.fzdata(fv + i)
            If ptr0 < 0 Or ptr0 > 20 Then Throw New Exception("incorrect channel index passed: " & extd.fzdata(fv + i)) 
            fuzzify5(nv0, min0, min1, ptr0) 
            ' drawMap returns the y for the next map, so the maps stack downward.
            y = drawMap(gfx, x, y, min0, min1, d.dat.ch(ptr0), fn, True, nv0, vf)
            vf += 4
        Catch e As Exception
            Throw New Exception("couldn't plot channel number " & i & " in the preview")
       End Try
    Next 
    ' Rules go in a second column; by now vf points at the first 7-int rule block.
    x = scrR.X + 330 : y = scrR.Y + 23
    f_sv = True 
    For i As Integer = 0 To nr - 1 
        Try 
            y = drawRule(gfx, fn, x, y, vf) 
            vf += 7 
        Catch
            Throw New Exception("couldn't plot rule number " & i & " in the preview")
        End Try
    Next
Catch e As Exception
    gfx.DrawString("Error in Fuzzy preview: " & e.Message, fontP, Brushes.Red, scrR.Location) 
End Try
End Sub
Private Sub _txtb(ByVal b As Object, ByVal c As EventArgs)
    If curtb = -1 Then Exit Sub
    ' atpt holds a byte offset for rule cells and an int index for range bounds, matching how
    ' drawRule and drawMap registered them.
    Dim pt0 As Integer = atpt(curtb)
    Try
        Select Case atr(curtb)
            Case 1
                Dim v0 As Integer = vali(tbox.Text)
                If v0 < 0 Or v0 >= numw Then Throw New Exception("invalid value of the fuzzy mapping ptr")
                extd.setfbyte(pt0, v0)
                ' Convert the byte offset into the index of its 32-bit word, so the whole word
                ' holding the changed byte is sent.
                pt0 = pt0 >> 2
                extd.send(extd.fzptr + (pt0 << 2), extd.fzdata(pt0), True)
            Case 0
                Dim v0 As Integer 
                v0 = getSciVal(tbox.Text) 
                If v0 < 1 Then Throw New Exception("invalid value of the range") 
                extd.fzdata(pt0) = v0
                ' Round the index down to the start of its 4-int variable block, counted from word
                ' 11. Example: pt0=16 gives 5, then 1, then 4, then 15.
                pt0 -= 11 : pt0 = pt0 >> 2 : pt0 = pt0 << 2 : pt0 += 11
                Dim v1(numw - 1) As Integer 
                For i As Integer = 0 To 3 : v1(i) = extd.fzdata(pt0 + i) : Next
                ' Keeps the upper bound above the lower one; if the edit breaks that, the upper
                ' bound becomes twice the lower.
                If v1(0) >= v1(1) Then v1(1) = v1(0) * 2 
                ' Word 2 of the block stores the width of the range; word 3 is resent unchanged.
                v1(2) = v1(1) - v1(0) 
                ' Addition binds tighter than the shift here, so the address is (i+pt0)*4, the
                ' byte address of each int.
                For i As Integer = 0 To 3 : extd.send(extd.fzptr + (i + pt0 << 2), v1(i), True) : extd.fzdata(pt0 + i) = v1(i) : Next
                d.com.Flush()
        End Select
        tbox.Visible = False
    Catch e As Exception
        tbox.Visible = False 
        ' On bad input the box is hidden and the stored data keeps its previous value.
        extd.errmsg(e, "Wrong value of fuzzy parameter specified...", String.Empty) 
    End Try
    curtb = -1
End Sub
Private Sub addtb(ByVal gfx As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal txt As String, ByVal t As Integer, ByVal ptr As Integer)
    ' Highlights one box when lstbd matches its index; lstbd starts at -1.
    If lstbd = tcnt Then gfx.FillRectangle(Brushes.AliceBlue, x, y, 20, 20)
    ' When all slots are used the arrays roughly double. Example: tcnt=201 gives an upper bound of
    ' 402.
    If tcnt > tbtxt.Length - 1 Then ReDim Preserve tbtxt(tcnt * 2) : ReDim Preserve tbx(tcnt * 2) : ReDim Preserve tby(tcnt * 2) : ReDim Preserve atr(tcnt * 2) : ReDim Preserve atpt(tcnt * 2)
    tbtxt(tcnt) = txt : tbx(tcnt) = x : tby(tcnt) = y : atr(tcnt) = t : atpt(tcnt) = ptr : tcnt += 1
End Sub
Public Overloads Overrides Function _doMove(ByVal p As Point) As moveres
    Dim mvr As moveres = MyBase._doMove(p)
    If Not mvr Is Nothing Then Return mvr 
    ' The 30x20 hit box is narrower than the 40-wide edit box that editBox opens.
    If Not scrR.Contains(p) Then Return Nothing 
    For i As Integer = 0 To tcnt - 1 
        Dim tobj As Rectangle = New Rectangle(tbx(i), tby(i), 30, 20)
        If tobj.Contains(p) Then Return New moveres(Cursors.IBeam, Me, i) 
    Next 
    ' Returning tcnt means the pointer is inside the widget but over no hotspot; _doclick treats
    ' that as a request to close the editor.
    Return New moveres(Cursors.Arrow, Me, tcnt)
End Function
Public Overrides Sub _doclick(ByVal p As Point)
    ' extd.curmode is read as the hotspot index chosen by _doMove; a negative value passes the
    ' click to the base class.
    If extd.curmode < 0 Then
        MyBase._doclick(p) 
        Exit Sub 
    End If
    If extd.curmode = tcnt Then 
        curtb = -1 : tbox.Visible = False
        Exit Sub
    End If
    editBox(tbx(extd.curmode), tby(extd.curmode), 40, 20, cfont(), tbtxt(extd.curmode), New EventHandler(AddressOf _txtb))
    curtb = extd.curmode
End Sub

Public Sub editBox(ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal fnt As Font, ByVal str As String, ByVal ptr As EventHandler)
    tbox.Visible = True 
    tbox.Location = new Point(x - 1, y - 3)
    tbox.Size = New Size(w, h)
    tbox.Font = fnt : tbox.TextAlign = HorizontalAlignment.Left : tbox.Text = str 
    ' Removing the handler before adding it keeps a single Leave subscription across repeated
    ' edits, since delegates for the same target and method compare equal.
    RemoveHandler tbox.Leave, ptr
    AddHandler tbox.Leave, ptr
    tbox.Focus() : tbox.SelectionStart = 0
End Sub
'xm0, xm1 - lower and upper bounds for the new variable
'toA - contains pointer to array, where to store precomputed values, -1 means don't store
Public Sub fuzzify5(ByVal x As Integer, ByVal xm0 As Integer, ByVal xm1 As Integer, ByVal toA As Integer)
    ' Prevents division by zero; vl and fw then keep the values from the previous call.
    If xm0 = 0 Or (xm1 - xm0) = 0 Then Exit Sub 
    Dim dt As Integer = xm1 - xm0, wh As Integer, v0 As Integer, v1 As Integer 
    ' Sets are numbered 0..4 from most negative to most positive, and wh is the lower of the two
    ' active sets. Example: xm0=100, xm1=300, x=200 gives wh=3 and 5000 each for sets 3 and 4.
    If x > 0 Then
        If x > xm1 Then
            wh = 3 : v0 = 0 : v1 = maxfv
        ElseIf x > xm0 Then
            ' CLng keeps the product with maxfv from overflowing Integer.
            wh = 3 : v0 = CInt(CLng(xm1 - x) * maxfv \ dt) : v1 = maxfv - v0
        Else
            wh = 2 : v1 = CInt(CLng(x) * maxfv \ xm0) : v0 = maxfv - v1
        End If
    Else
        If x < -xm1 Then
            wh = 0 : v0 = maxfv : v1 = 0 
        ElseIf x < -xm0 Then
            wh = 0 : v1 = CInt(CLng(x + xm1) * maxfv \ dt) : v0 = maxfv - v1
        Else
            ' x=0 also ends here, giving v0=0 and set 2 the full maxfv.
            wh = 1 : v0 = CInt(-CLng(x) * maxfv \ xm0) : v1 = maxfv - v0
        End If
    End If
    For i As Integer = 0 To numw - 1 
        vl(i) = 0
    Next
    vl(wh) = v0 : vl(wh + 1) = v1
    If toA >= 0 Then
        For i As Integer = 0 To numw - 1 
            fw(toA, i) = 0 
        Next
        fw(toA, wh) = v0
        fw(toA, wh + 1) = v1
    End If
End Sub

Public Sub frame(ByVal gfx As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer)
    ' Only every other call fills the box, which makes the panels alternate.
    If f_sv Then gfx.FillRectangle(tbbr, x, y, w, h)
    gfx.DrawRectangle(Pens.Black, x, y, w, h)
    f_sv = Not f_sv
End Sub
Public Sub framep(ByVal gfx As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer, ByVal x1 As Integer, ByVal y1 As Integer, ByVal w1 As Integer, ByVal h1 As Integer)
    If Not f_sv Then 
        ' With shading on, only the label margin (an L-shaped strip above and left of the grid) is
        ' filled; otherwise only the grid is filled.
        gfx.FillRectangle(tbbr, x, y, w, y1 - y)
        gfx.FillRectangle(tbbr, x, y1, w - w1, h1)
    Else
        gfx.FillRectangle(tbbr, x1, y1, w1, h1)
    End If
    gfx.DrawRectangle(Pens.Black, x, y, w, h)
    gfx.DrawRectangle(Pens.Black, x1, y1, w1, h1)
    f_sv = Not f_sv
End Sub

Public Function drawRule(ByVal gfx As Graphics, ByVal lf As Font, ByVal x As Integer, ByVal y As Integer, ByVal fp As Integer) As Integer
    Dim w As Integer = 35, h As Integer = 25, msk As String 
    ' fp arrives as an int index and becomes a byte offset. Bytes 0-24 hold the 5x5 output grid
    ' and bytes 25 and 26 hold the two channel numbers.
    fp = fp * 4 : Dim ch1 As Integer = extd.fbyte(fp + 25), ch2 As Integer = extd.fbyte(fp + 26)
    framep(gfx, x - 35, y, w * numw + 35, h * numw + 20, x - 1, y + 20 - 1, w * numw + 1, h * numw + 1)
    If ch1 >= d.dat.numCh Then Throw New Exception("Invalid channel number: " & ch1) 
    If ch2 >= d.dat.numCh Then Throw New Exception("Invalid channel number: " & ch2)
    gfx.DrawString(d.dat.ch(ch1).name, lf, Brushes.Black, x + w * 2, y) : gfx.DrawString("&", lf, Brushes.Black, x + w, y) : gfx.DrawString("=>", lf, Brushes.Black, x + w * 4, y) 
    gfx.DrawString(d.dat.ch(ch2).name, lf, Brushes.Black, x - 35, y + h * 3)
    gfx.DrawString("&", lf, Brushes.Black, x - 35, y + h * 1)
    gfx.DrawString("=>", lf, Brushes.Black, x - 35, y + h * 5)
    y += 20
    For j As Integer = 0 To numw - 1 
        For i As Integer = 0 To numw - 1
            ' Cell (i,j) is byte fp+j*5+i, because fp moves forward by numw at each row.
            msk = extd.fbyte(fp + i).ToString() 
            ' Coral when both memberships are above 40% of maxfv, orange when both are nonzero,
            ' yellow when only one is.
            If fw(ch1, i) > 4000 And fw(ch2, j) > 4000 Then
                gfx.FillRectangle(Brushes.Coral, x + i * w, y, w, h)
            ElseIf fw(ch1, i) > 0 And fw(ch2, j) > 0 Then
                gfx.FillRectangle(Brushes.Orange, x + i * w, y, w, h)
            ElseIf fw(ch1, i) > 0 Or fw(ch2, j) > 0 Then
                gfx.FillRectangle(Brushes.Yellow, x + i * w, y, w, h) 
            End If
            addtb(gfx, x + i * w, y, msk, 1, fp + i)
            gfx.DrawString(msk, lf, Brushes.Black, x + i * w, y)
        Next 
        fp += numw : y += h
    Next 
    ' Leaves a 20-pixel gap before the next rule.
    Return y + 20
End Function
Public Function drawMap(ByVal gfx As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal x1 As Integer, ByVal x2 As Integer, ByRef ech As extch, ByRef lf As Font, ByRef haveV As Boolean, ByRef vv As Integer, ByVal fptr As Integer) As Integer
    ' vMax is first the sum of the raw bounds and is later reused as their sum in pixels.
    Dim minval As String = extd.sciString(x1, String.Empty, 3), maxval As String = extd.sciString(x2, String.Empty, 3), o As String = String.Format("{0}   {1}", ech.name, ech.tostr(vv)), vMax As Integer = x1 + x2, sum As Integer 
    Dim ar0(9) As Point, ar1(numw - 1) As Point, ar2(3) As Point, w As Integer = 140, h As Integer = 24, pstart As Integer = x + w, pend As Integer = pstart + w 
    If vv < -x2 Then vv = -x2 
    If vv > x2 Then vv = x2
    For i As Integer = 0 To numw - 1 
        sum += vl(i)
    Next
    ' fuzzify5 normally gives a sum of maxfv; a zero sum skips scaling and avoids division by
    ' zero.
    If sum Then
        For i As Integer = 0 To numw - 1 : vl(i) = vl(i) * h \ sum : Next
    End If
    ' Maps values to pixels over a half-width of w. Example: x1=100, x2=300 gives 35 and 105
    ' pixels, and vv=200 gives 70.
    vv = vv * w \ vMax : x1 = x1 * w \ vMax : x2 = x2 * w \ vMax : vMax = x1 + x2 : Dim ly As Integer = y 
    frame(gfx, x, y, w * 2, h + 12) : y += 12 : Dim y0 As Integer = y, y1 As Integer = y0 + h : ar2(0).Y = y1 : ar2(1).Y = y1 : ar0(0).Y = y0 : ar0(1).Y = y0 : ar0(3).Y = y0 : ar0(5).Y = y0 : ar0(6).Y = y0 : ar0(2).Y = y1 : ar0(4).Y = y1 : ar0(7).Y = y1 : ar0(8).Y = y1 : ar0(9).Y = y0
    ' ar0 traces the outline of the two outer sets: from the left edge along the top, down and up
    ' through the ±x1 and ±x2 breakpoints, then around the bottom back to the start.
    ar0(0).X = x : ar0(1).X = pstart - x2 : ar0(2).X = pstart - x1 : ar0(3).X = pstart : ar0(4).X = pstart + x1 : ar0(5).X = pstart + x2 : ar0(6).X = pend : ar0(7).X = pend : ar0(8).X = x : ar0(9).X = x 
    ' ar1 zigzags between the baseline and the top to outline the triangular sets 1 and 3.
    ar1(0).Y = y1 : ar1(2).Y = y1 : ar1(4).Y = y1 : ar1(1).Y = y0 : ar1(3).Y = y0 : ar1(0).X = pstart - x2 : ar1(1).X = pstart - x1 : ar1(2).X = pstart : ar1(3).X = pstart + x1 : ar1(4).X = pstart + x2 
    ' frame has already flipped f_sv, so this fill matches the shading frame chose.
    If Not f_sv Then gfx.FillPolygon(Brushes.White, ar0) Else gfx.FillPolygon(tbbr, ar0) 
    If Not f_sv Then gfx.FillPolygon(Brushes.White, ar1) Else gfx.FillPolygon(tbbr, ar1)
    ' Each set gets an aqua trapezoid rising from the baseline to its membership height, with
    ' sides that follow that set's slopes.
    For i As Integer = 0 To numw - 1 
        ar2(2).Y = y1 - vl(i) : ar2(3).Y = ar2(2).Y
        Select Case i 
            Case 0 
                ar2(0).X = x : ar2(1).X = pstart - x1 
                ar2(2).X = pstart - x1 - vl(i) * (x2 - x1) \ h : ar2(3).X = x 
            Case 1
                ar2(0).X = pstart - x2 : ar2(1).X = pstart
                ar2(2).X = pstart - vl(i) * x1 \ h : ar2(3).X = pstart - x2 + vl(i) * (x2 - x1) \ h 
            Case 3
                ar2(0).X = pstart : ar2(1).X = pstart + x2
                ar2(2).X = pstart + x2 - vl(i) * (x2 - x1) \ h : ar2(3).X = pstart + vl(i) * x1 \ h 
            Case 4 
                ar2(0).X = pstart + x1 : ar2(1).X = pend : ar2(2).X = pend
                ar2(3).X = pstart + x1 + vl(i) * (x2 - x1) \ h 
            Case 2 
                ar2(0).X = pstart - x1 : ar2(1).X = pstart + x1
                ar2(2).X = pstart + x1 - x1 * vl(i) \ h : ar2(3).X = pstart - x1 + x1 * vl(i) \ h 
        End Select
        gfx.FillPolygon(Brushes.Aqua, ar2)
    Next
    gfx.DrawLines(Pens.Black, ar0)
    gfx.DrawLines(Pens.Black, ar1)
    If haveV Then 
        gfx.DrawString(o, lf, Brushes.Black, x, ly)
        gfx.DrawLine(Pens.Red, pstart + vv, y, pstart + vv, y1 - 1)
        ' Two range-bound hotspots point at the block's lower and upper words (fptr and fptr+1).
        addtb(gfx, pstart + x1 - 10, ly, minval, 0, fptr) : gfx.DrawString(minval, lf, Brushes.Black, pstart + x1 - 10, ly)
        addtb(gfx, pstart + x2 - 10, ly, maxval, 0, fptr + 1) : gfx.DrawString(maxval, lf, Brushes.Black, pstart + x2 - 10, ly)
    Else
        gfx.DrawString(o, lf, Brushes.Black, x, ly) 
        ' With no live value, the marker is placed from the memberships of the outer and inner
        ' side sets.
        vv = CInt(((vl(4) - vl(0)) * x2 + (vl(3) - vl(1)) * x1) / 20)
        gfx.DrawLine(Pens.Red, pstart + vv, y, pstart + vv, y1 - 1)
    End If
    ' Returns the y for the next map, 20 pixels below this one.
    Return y1 + 20
End Function

#End Region
End Class
