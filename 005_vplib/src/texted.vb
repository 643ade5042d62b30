' Terminal-style text view that turns a character stream with control codes into lines of colored
' runs, then scrolls and draws them with a caret. doupd pulls new text from the shared terminal
' buffer and add parses it, collecting plain characters in ln and flushing them with printout into
' the linec at cx/cy; multi-character codes carry their state across characters in tm. Typed and
' pasted characters go through tt_KeyPress2, which inserts them locally in color 1 and forwards
' each code to the terminal. drawg paints only the rows from visierugL to visierugR, and foc(cx,
' cy) reads that range to decide whether to scroll. A background thread started by startctrl
' toggles the caret blink every 500 ms.
Imports System.Threading
Imports vpwidget

Partial Public Class texted
  Inherits UserControl

  ''' <summary>
  ''' One text row: str holds the characters and seg/segm form a run-length color map, where seg
  ''' holds consecutive run lengths and segm holds each run's brush index. An empty seg means the
  ''' whole line is drawn in black.
  ''' </summary>
  Class linec
    Public str As String = String.Empty
    Public seg As New List(Of Integer)
    Public segm As New List(Of Integer)
    ''' <summary>
    ''' Indexed by segm values: 0 black, 1 red, 2 blue, 3 green.
    ''' </summary>
    Dim brush() As Brush = {Brushes.Black, Brushes.Red, Brushes.Blue, Brushes.Green}
    Sub New()
    End Sub
    Sub New(ByVal s As String)
      str = s
    End Sub

    Sub segclear()
      seg.Clear()
      segm.Clear()
    End Sub
    ''' <summary>
    ''' Truncates to x characters and trims the runs: the first run whose cumulative end reaches x
    ''' is cut to end at x, and all later runs are dropped. For example, seg {3,4} with x=5 becomes
    ''' {3,2}.
    ''' </summary>
    Sub clearend(ByVal x As Integer)
      str = str.Substring(0, x)
      Dim c As Integer
      For i = 0 To seg.Count - 1
        If c + seg(i) >= x Then
          seg(i) = x - c
          ' segm is trimmed first because the range length comes from seg.Count, which would
          ' shrink if seg were trimmed first.
          segm.RemoveRange(i + 1, seg.Count - 1 - i)
          seg.RemoveRange(i + 1, seg.Count - 1 - i)
          Exit Sub
        End If
        c += seg(i)
      Next
    End Sub
    ''' <summary>
    ''' Pads the line with spaces up to column x so the caret can sit past the end of the text; the
    ''' padding is added to the last run so the runs still cover str. The line is never shortened.
    ''' </summary>
    Sub gox(ByVal x As Integer)
      If seg.Count > 0 AndAlso x > str.Length Then
        seg(seg.Count - 1) += (x - str.Length)
      End If
      If x > str.Length Then str += New String(" ", x - str.Length)
    End Sub
    ''' <summary>
    ''' Inserts s at column x in color md, advances x and empties s by reference, so the caller's
    ''' pending buffer is consumed. A line with no runs first gets one run in color md (clamped to
    ''' 0–3) covering its existing text.
    ''' </summary>
    Sub ins(ByRef x As Integer, ByRef s As String, ByVal md As Integer)
      If s = String.Empty Then Exit Sub
      If seg.Count = 0 Then
        If md < 0 Or md > 3 Then md = 0

        seg.Add(str.Length)
        segm.Add(md)
      End If
      Dim c As Integer
      For i = 0 To seg.Count - 1
        Dim ll = c
        c += seg(i)
        ' When the run containing x has another color, it is split at x into a left part, a new
        ' empty run in color md, and a right remainder in the old color. The remainder is omitted
        ' when x is at the end of the last run. Example: seg {5}/segm {0}, inserting "ab" in color
        ' 1 at x=2 gives seg {2,0,3}, then {2,2,3} with segm {0,1,0}, and x=4.
        If x <= c Then
          If segm(i) <> md Then
            If c - x <> 0 OrElse i <> seg.Count - 1 Then
              segm.Insert(i + 1, segm(i))
              seg.Insert(i + 1, c - x)
            End If
            segm.Insert(i + 1, md)
            seg.Insert(i + 1, 0)
            seg(i) -= (c - x)
            i += 1
            ll = x
          End If
          ' A backspace (code 8) deletes the character before x only when x lies past the start of
          ' a color-1 run. After a split the new run is empty, so nothing is deleted in that case.
          If asc(s(0)) = 8 Then
            If x > ll AndAlso segm(i) = 1 Then
              seg(i) -= 1
              str = str.Substring(0, x - 1) + str.Substring(x)
              x -= 1
            End If
          Else
            seg(i) += s.Length
            str = str.Insert(x, s)
            x += s.Length
          End If

          s = String.Empty
          Exit Sub
        End If
      Next
    End Sub
    ''' <summary>
    ''' Removes the character before column x and drops all runs, so the line then draws black; x
    ''' must be at least 1.
    ''' </summary>
    Sub rm(ByVal x As Integer)
      segclear()
      str = str.Substring(0, x - 1) + str.Substring(x)
    End Sub
    ''' <summary>
    ''' Each run is drawn at an x offset advanced by its length times cwid, which assumes
    ''' fixed-width characters. Drawing stops at the first run that would go past the end of str,
    ''' and the inner Try makes a failing run skip only itself.
    ''' </summary>
    Sub draw(ByVal g As Graphics, ByVal f As Font, ByVal x As Integer, ByVal y As Integer, ByVal cwid As Single)
      Try
        If seg.Count = 0 Then
          g.DrawString(str, f, Brushes.Black, x, y)
          Exit Sub
        End If
        Dim c As Integer


        Dim sl = str.Length
        For i = 0 To seg.Count - 1
          Try
            If c + seg(i) > sl Then Exit For
            Dim st = str.Substring(c, seg(i))
            c += seg(i)
            g.DrawString(st, f, brush(segm(i)), x, y)
            x += st.Length * cwid
          Catch ex As Exception
          End Try
        Next
      Catch ex As Exception
      End Try
    End Sub
  End Class
  Dim bft As Font
  Dim te As Thread
  Dim blinkrun As Boolean
  Dim blink As Boolean
  ''' <summary>
  ''' One linec per row, indexed by cy; clear leaves at least one line so lines(cy) exists at row 0.
  ''' </summary>
  Public lines As List(Of linec)
  Public cx As Integer
  Public cy As Integer
  ''' <summary>
  ''' fy is the vertical scroll offset in pixels, measured from the top of row 0.
  ''' </summary>
  Public fy As Integer
  ''' <summary>
  ''' Parser state for add: 0 normal, 1 awaits a column code, 2 awaits a row code, 3 and 4 await a
  ''' column and then a row, 5 follows a backslash, 6 awaits a color code.
  ''' </summary>
  Public tm As Integer
  ''' <summary>
  ''' lsx holds the column between states 3 and 4; lex is compared with the shared termIdx to detect
  ''' new terminal output.
  ''' </summary>
  Dim lsx As Integer
  Dim lex As Integer
  ''' <summary>
  ''' lret is the color index applied by printout; ll is the previous character code, used to merge
  ''' CR LF pairs.
  ''' </summary>
  Dim lret As Integer
  Dim ln As String
  Dim ll As Integer
  ''' <summary>
  ''' Set when geometry or content changes and cleared by drawg; doupd returns it.
  ''' </summary>
  Public upd As Boolean
  Dim WithEvents vs1 As VScrollBar
  Dim brlock As Boolean
  Public cwid As Single
  Dim linehgt As Integer
  ''' <summary>
  ''' First and last row indexes of the range computed by the latest drawg.
  ''' </summary>
  Dim visierugL As Integer
  Dim visierugR As Integer
  Dim caretrect As Rectangle
  Sub inv()
    Me.Invalidate(caretrect)
  End Sub
  Sub endctrl()
    te.Abort()
  End Sub
  ''' <summary>
  ''' Setting vs1.Value throws if fy is outside the scrollbar's range, and that case is ignored.
  ''' </summary>
  Sub startctrl()
    te = New Thread(AddressOf runtex)
    te.Start()
    Try
      vs1.Value = fy
    Catch
    End Try
  End Sub
  ''' <summary>
  ''' Every 500 ms this toggles blink and asks the UI thread, through BeginInvoke on Globals.mf, to
  ''' repaint the caret area. If r() set blinkrun since the last tick, that tick is skipped, so the
  ''' caret stays steady right after input. Any exception ends the loop.
  ''' </summary>
  Sub runtex()
    Try
      While True
        Thread.Sleep(500)
        If blinkrun Then
          blinkrun = False
        Else

          blink = Not blink
          Globals.mf.BeginInvoke(New System.Windows.Forms.MethodInvoker(AddressOf inv))
        End If
      End While
    Catch ex As Exception

    End Try
  End Sub
  ''' <summary>
  ''' Resets to one empty line and zeroes the caret, scroll, parser, color and read state. When b is
  ''' true, the shared terminal index is also reset. Returns Me so calls can be chained.
  ''' </summary>
  Function clear(ByVal b As Boolean) As texted
    lines.Clear()

    lines.Add(New linec)

    cx = 0
    cy = 0
    fy = 0
    ln = String.Empty
    tm = 0
    ll = 0
    If b Then vpwidget.globals.extd.termIdx = 0
    lex = 0
    lsx = 0
    lret = 0
    upd = True
    Return Me
  End Function
  Sub copy()
    Dim ls As New List(Of String)
    For Each l In lines
      ls.Add(l.str)
    Next
    ' Reached only when lines is empty; one empty string is then copied.
    If ls.Count = 0 Then ls.Add(String.Empty)
    vpwidget.globals.extd.setclipboardtxt(joinc(ls, vbCrLf))
  End Sub
  ''' <summary>
  ''' Each clipboard character goes through tt_KeyPress2, so it is inserted locally and also sent to
  ''' the terminal.
  ''' </summary>
  Sub paste()
    Dim s = Clipboard.GetText()
    For i = 0 To s.Length - 1
      Dim c = s(i)
      tt_KeyPress2(c)
    Next
  End Sub
  Private Sub tt_KeyPress1(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
    tt_KeyPress2(e.KeyChar)
  End Sub

  ''' <summary>
  ''' The character is inserted unchanged in color 1 at the caret, while LF is forwarded to the
  ''' terminal as CR (13). A code above 255 overflows the Byte conversion; the Catch then skips the
  ''' insert and the send.
  ''' </summary>
  Function tt_KeyPress2(ByVal c As Char) As Boolean
    Try
      Dim i As Byte = asc(c)
      If i = 10 Then i = 13
      Dim s = CStr(c)
      foc(cx, cy)
      lines(cy).ins(cx, s, 1)
      vpwidget.globals.extd.sendterm(i, True)
      Me.Refresh()
    Catch ex As Exception

    End Try
    Return True
  End Function

  ''' <summary>
  ''' Flushes pending text at the caret in color lret; ins empties st and moves cx past it.
  ''' </summary>
  Private Sub printout(ByRef st As String)
    foc(cx, cy)
    lines(cy).ins(cx, st, lret)
  End Sub

  ''' <summary>
  ''' Flushes st, then resolves relative codes on each axis: -1 keeps the current value, -2
  ''' subtracts one and -3 adds one. For example, control code 3 calls goxy(ln, -2, -1) to move one
  ''' column left.
  ''' </summary>
  Function goxy(ByRef st As String, ByVal x As Integer, ByVal y As Integer) As texted
    printout(st)


    If x = -1 Then
      x = cx
    ElseIf x = -2 Then
      x = cx - 1
    ElseIf x = -3 Then
      x = cx + 1
    End If
    If y = -1 Then
      y = cy
    ElseIf y = -2 Then
      y = cy - 1
    ElseIf y = -3 Then
      y = cy + 1
    End If
    Return goxy(x, y)
  End Function
  ''' <summary>
  ''' Clamps both coordinates to zero or more, appends empty lines until row yn exists and pads that
  ''' row to column xn. With 2 lines and yn=4, the loop runs for i=2..4 and adds three lines.
  ''' </summary>
  Function goxy(ByVal xn As Integer, ByVal yn As Integer) As texted

    If yn < 0 Then yn = 0
    If xn < 0 Then xn = 0

    For i = lines.Count To yn
      lines.Add(New linec)
    Next

    cy = yn
    lines(cy).gox(xn)

    cx = xn
    Return Me
  End Function
  ''' <summary>
  ''' Inserts a fresh line after the caret row instead of moving to an existing one, so the
  ''' following lines shift down.
  ''' </summary>
  Private Sub newline()
    printout(ln)

    lines.Insert(cy + 1, New linec)
    cx = 0
    cy = cy + 1

  End Sub
  ''' <summary>
  ''' Positions and colors arrive as raw character codes that are used as numbers. Plain characters
  ''' collect in ln until a control code or the end of input flushes them.
  ''' </summary>
  Function add(ByVal s As String) As texted
    Try

      For Each c As Char In s
        Try
          Select Case tm
            Case 1
              tm = 0
              goxy(ln, asc(c), -1)
            Case 2
              tm = 0
              goxy(ln, -1, asc(c))
            Case 3
              tm = 4
              lsx = asc(c)

            Case 4
              tm = 0
              goxy(ln, lsx, asc(c))

            Case 5
              If CStr(c) = "N" Then
                newline()
              ElseIf CStr(c) = "E" Then
                clear(True)
              Else
                ' An unrecognized escape keeps both the backslash and the character as text.
                ln += "\"c
                ln += CStr(c)
              End If
              tm = 0

            Case 6
              printout(ln)
              ' Code minus one, clamped to 0–3: code 2 gives red, and codes 0 or 1 give black.
              lret = Math.Min(Math.Max(0, (asc(c) - 1)), 3)
              tm = 0

            Case 0
              Select Case asc(c)
                Case asc("\"c)

                  tm = 5

                Case 17
                  tm = 6
                Case 16
                  clear(True)
                Case 11
                  printout(ln)
                  lines(cy).clearend(cx)
                Case 12
                  printout(ln)
                  ' Deletes every row below the caret.
                  If lines.Count - 1 > cy Then lines.RemoveRange(cy + 1, lines.Count - cy - 1)
                Case 1
                  printout(ln)
                  cx = 0
                  cy = 0
                  fy = 0


                Case 2
                  tm = 3
                Case 14
                  tm = 1
                Case 15
                  tm = 2
                Case 13
                  ' A CR directly after an LF, or an LF directly after a CR, adds no second line.
                  ' c is zeroed so ll becomes 0, and CR LF CR LF therefore gives two new lines.
                  If ll <> 10 Then newline() Else c = ChrW(0)
                Case 10
                  If ll <> 13 Then newline() Else c = ChrW(0)

                Case 3
                  goxy(ln, -2, -1)
                Case 4
                  goxy(ln, -3, -1)
                Case 5
                  goxy(ln, -1, -2)
                Case 6
                  goxy(ln, -1, -3)
                Case 9
                  ln += "    "

                Case 8
                  printout(ln)
                  ' Inside a line this removes the character before the caret. At column 0 the row
                  ' is joined onto the previous one, the caret moves to the old end of that row,
                  ' and the joined row loses its colors.
                  If cx > 0 Then
                    lines(cy).rm(cx)
                    cx -= 1
                  ElseIf cy > 0 Then

                    cx = lines(cy - 1).str.Length
                    lines(cy - 1).str += lines(cy).str
                    lines.RemoveAt(cy)

                    cy -= 1

                    lines(cy).segclear()
                  End If
                Case 7
                  System.Media.SystemSounds.Beep.Play()
                Case Else
                  ln += c
              End Select
          End Select

        Catch ex As Exception

        End Try
        ' ll is a field, so a CR LF pair split across two add calls is still merged.
        ll = asc(c)
      Next
      ' Final flush, so text without a trailing control code still appears.
      printout(ln)
    Catch ex As Exception

    End Try
    Return Me
  End Function
  ''' <summary>
  ''' Moves and resizes to r, sets upd if anything changed, and updates the scrollbar; it always
  ''' returns False.
  ''' </summary>
  Function rect(ByVal r As Rectangle) As Boolean
    If Not Equals(r.Size, Me.Size) Then
      Me.Size = r.Size
      upd = True
    End If
    If Me.Top <> r.Top OrElse Me.Left <> r.Left Then
      Me.Location = r.Location
      upd = True
    End If
    foc()
    Return False
  End Function

  ''' <summary>
  ''' When the shared termIdx differs from lex, text from getterminal(lex) is parsed. A parented
  ''' control is invalidated; otherwise upd is set for whoever draws it. Returns upd.
  ''' </summary>
  Function doupd() As Boolean

    If vpwidget.globals.extd.termIdx <> lex Then
      add(vpwidget.globals.extd.getterminal(lex))
      If Me.Parent Is Nothing Then
        upd = True
      Else
        Me.Invalidate()
      End If
    End If
    Return upd
  End Function

  Private Sub vs1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles vs1.ValueChanged
    If brlock Then Exit Sub
    fy = vs1.Value
    Me.Refresh()
  End Sub

  ''' <summary>
  ''' Shows the scrollbar when the content height exceeds the control height, with Maximum set to
  ''' the overflow in pixels. For example, 30 lines of 14 px in a 300 px control give h = 420 - 300
  ''' + 2 = 122.
  ''' </summary>
  Private Sub foc()
    Dim n = lines.Count
    Dim h = n * linehgt - Me.Height + 2
    If h > 0 Then
      vs1.Visible = True
      If vs1.Maximum <> h Then
        vs1.Maximum = h
        vs1.LargeChange = 1
        vs1.SmallChange = linehgt
      End If
    Else
      vs1.Visible = False
      vs1.Value = 0
    End If
  End Sub

  ''' <summary>
  ''' Repaints after input and skips the next blink tick.
  ''' </summary>
  Sub r()
    blinkrun = True
    Me.Refresh()
  End Sub

  ''' <summary>
  ''' If the row lies inside the last drawn range, fy is left unchanged; otherwise fy scrolls so
  ''' that row cy becomes the bottom visible row. With cy=40, linehgt 14 and Height 300, fy = 574 -
  ''' 298 = 276.
  ''' </summary>
  Sub foc(ByVal cx As Integer, ByVal cy As Integer)
    If cy >= visierugL And cy < visierugR Then Exit Sub
    fy = Math.Max(0, (cy + 1) * linehgt - Me.Height + 2)
  End Sub

  ''' <summary>
  ''' Without a parent, drawing is offset by the control's own Top/Left on the given Graphics; with
  ''' a parent, it starts at the origin. The first drawn row is fy \ linehgt, and y starts fy Mod
  ''' linehgt pixels higher, so with fy=30 and linehgt 14, row 2 starts 2 px above oy.
  ''' </summary>
  Sub drawg(ByVal g As Graphics)
    Try
      Dim ox As Integer
      Dim oy As Integer
      If Me.Parent IsNot Nothing Then
        oy = 0
        ox = 0
      Else
        oy = Me.Top
        ox = Me.Left
      End If
      upd = False
      Dim y = oy - fy Mod linehgt
      visierugL = fy \ linehgt
      visierugR = (fy + Me.Height) \ linehgt
      For i = visierugL To Math.Min(lines.Count - 1, visierugR)
        lines(i).draw(g, bft, ox, y, cwid)
        y += linehgt
      Next
      caretrect.X = ox + CInt(cx * cwid)
      ' The caret is placed at the bottom edge of its row, at (cy+1)*linehgt minus the scroll
      ' offset.
      caretrect.Y = (cy + 1) * linehgt - fy + oy
      blink = True
      If Me.Parent IsNot Nothing Then
        g.FillRectangle(If(blink, Brushes.Gray, Brushes.White), caretrect)
        foc()
      End If
    Catch ex As Exception

    End Try
  End Sub

  Sub draw(ByVal tgfx As Graphics)
    drawg(tgfx)
  End Sub

  Private Sub tt_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
    drawg(e.Graphics)
  End Sub

  Sub deactivate()
    ' Stops the blink thread if it is running.
    If te IsNot Nothing AndAlso te.IsAlive Then te.Abort()
  End Sub

  ''' <summary>
  ''' Docks the scrollbar on the right, adds it to the control and resets the contents; returns Me.
  ''' </summary>
  Function init() As texted
    vs1.Dock = DockStyle.Right
    Me.Controls.Add(vs1)
    clear(False)
    Return Me
  End Function
End Class
