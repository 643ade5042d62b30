' Drives an on-board debugger and prepares source text for it: debugger commands become words
' written to the board at extd.dbptr, and the source is scanned for sections, functions and pause
' rows. pubcomments does the main pass. step1 blanks comments and finds each row's first colon,
' step2 handles section headers and records functions, and parseSection collects pause rows and
' VARNAME entries. A second stage then inserts headers, variable pushes, pause code and returns,
' tracking moved rows through shiftRows and each function's amt. Edits land in the lines list,
' which instrument writes to a .__vpe.cfg file, or straight into the editor document when
' integratecfg reruns the pass. The pauses list links both halves: getclosest snaps breakpoints to
' pause rows, and getfuncNum maps the halt row to the function whose bit forms the step masks.
Imports vpwidget, VPEdit.TextEditor.Document, System.Text.RegularExpressions


Public Class debuglogic
    Inherits Debugger2

    ''' <summary>
    ''' Section kind the scan is in, held in catr. firstvar marks rows of the first VAR section, the
    ''' only place parseSection reads VARNAME. catr starts at 0, so rows before any header are
    ''' handled as obj.
    ''' </summary>
    Enum sect
        obj
        var
        pub
        dat
        con
        firstvar
    End Enum


    ''' <summary>
    ''' Lexer state for step1. str is reset to free at the start of each row, while the singl ({ })
    ''' and doubl ({{ }}) comment states carry over to the next row through the caller's variable.
    ''' </summary>
    Enum comt
        free
        str
        singl
        doubl
    End Enum

    ''' <summary>
    ''' Pause rows found in PUB/PRI bodies, in row order. pubcomments walks them with one index
    ''' across all functions.
    ''' </summary>
    Private pauses As New List(Of pauseC)
    ''' <summary>
    ''' Names and byte lengths from VARNAME, kept in step: a name with [n] gets n*4 bytes and any
    ''' other name gets 4.
    ''' </summary>
    Private varNames As New List(Of String)
    Private varLens As New List(Of Integer)
    ''' <summary>
    ''' Working copy of the source, one row per entry, with CRLF reduced to LF before splitting.
    ''' </summary>
    Private lines As New List(Of String)
    Private debugFunc, debugCall, objName, fullName As String
    ''' <summary>
    ''' Rows holding a "debugFunc :" label. In rerun mode they are removed bottom-up.
    ''' </summary>
    Private labelRows As New List(Of Integer)

    ''' <summary>
    ''' indents(i) holds 2*i spaces, so getcomma(3) gives six spaces.
    ''' </summary>
    Private indents() As String

    ''' <summary>
    ''' Row just after the first OBJ header, or -1 until one is seen. varRow and conRow work the
    ''' same way for VAR and CON.
    ''' </summary>
    Private objRow As Integer
    Private varRow As Integer
    Private conRow As Integer
    Private lastCmd As Integer

    ''' <summary>
    ''' Set only through EndWhile and cleared by pc, so a loop that keeps continuing issues one run
    ''' command rather than one per call.
    ''' </summary>
    Private running As Boolean

    ''' <summary>
    ''' Together with lastLine, lets AtBreakpoint ignore the same halt row for up to 25 polls.
    ''' </summary>
    Private repeatCount As Integer
    Private lastLine As Integer

    ''' <summary>
    ''' Functions in header order. The index is the function number, the bit 1 &lt;&lt; index in
    ''' step masks, and the value stored in pauseC.func.
    ''' </summary>
    Private funcs As New List(Of pubs)

    ''' <summary>
    ''' Set only during a rerun of pubcomments. While it is set, insertLine and removeLine edit the
    ''' editor document instead of lines.
    ''' </summary>
    Private doc As IDocument

    ''' <summary>
    ''' One pause row. row is its index in lines at scan time, and row2 is that row less one for
    ''' each header split above it. ind is the indent width. colon is the column just past a
    ''' statement-ending colon, or 0 when the row is not split. ret marks a row that gets return
    ''' code instead of pause code, and func is filled in by pubcomments.
    ''' </summary>
    Public Class pauseC
        Public row As Integer
        Public row2 As Integer
        Public func As Integer
        Public ind As Integer
        Public colon As Integer
        Public ret As Boolean

        Public Sub New(ByVal _row As Integer, ByVal _ind As Integer, ByVal _ret As Boolean, ByVal _t As String, ByVal _r2 As Integer)
            row = _row
            ind = _ind
            ret = _ret
            row2 = _r2
        End Sub
    End Class

    ''' <summary>
    ''' One PUB or PRI function. st is the row after its header, en is its length in rows up to the
    ''' next header or the end of the text, and amt is the number of rows inserted above it by
    ''' earlier edits, so it currently starts at st + amt.
    ''' </summary>
    Public Class pubs

        Public name As String
        Public st, en, amt As Integer

        Public Sub New(ByVal _n As String, ByVal _st As Integer)
            name = _n
            st = _st
        End Sub
    End Class


    ''' <summary>
    ''' Fills indents(1) to indents(179) by appending two spaces each time. indents(0) and
    ''' indents(180) stay unset.
    ''' </summary>
    Public Sub New()
        ReDim indents(180)
        For i As Integer = 1 To 179
            indents(i) = indents(i - 1) & "  "
        Next
    End Sub

    Overrides Function DoSingleUndo() As Boolean

    End Function

    Overrides Function DoUpdateVar(ByVal name As String, ByVal val As String, ByRef wl As vpwidget.DebuggerVars) As Boolean
        ' Writes the new value to the channel found by lookup with True, then refreshes the whole
        ' variable list through GetVars.
        extd.sendStrToCh(d.dat.lookup(name, True), val)
        Return GetVars(wl)
    End Function

    Overrides Function GetVar(ByVal name As String, ByRef val As String) As Boolean
        ' On a miss, val is left as it was and False is returned.
        Dim ch As extch = d.dat.lookup(name, False)
        If ch IsNot Nothing Then
            val = ch.inbase(False)
            Return True
        End If
        Return False
    End Function

    Overrides Function EndWhile(ByVal cont As Boolean) As Boolean
        ' cont False pauses the board and returns True. Otherwise a run is issued only when not
        ' already running, and the function returns False.
        If Not cont Then
            DoPause()
            running = False
            Return True
        End If
        If Not running Then
            DoRun()
            running = True
        End If
    End Function


    Overrides Function GetVars(ByRef wl As vpwidget.DebuggerVars) As Boolean
        Dim s As vpwidget.DebuggerVar
        ' Rebuilds the list from scratch, one entry per channel in d.dat.ch, with the address
        ' shown as "@" followed by the number, such as "@1024".
        wl.ll.Clear()

        For Each c As extch In d.dat.ch
            s.val = c.div(c.getdbl)
            s.value = c.inbase(False)
            s.name = c.name
            s.address = String.Format("@{0}", c.addr)
            s.hub = c.addr
            s.length = c.blength
            wl.ll.Add(s)
        Next

        Return True
    End Function


    Overrides Sub SyncBreakPoints(ByVal srcIndex As Integer, ByVal lineNume As List(Of Integer))
        ' When several rows come in, the first is dropped. The row then at index 0 is snapped to a
        ' pause row while the board is connected with debug support. Because the list is edited in
        ' place, the caller sees the snapped row.
        If lineNume.Count > 1 Then lineNume.RemoveAt(0)
        If lineNume.Count > 0 Then
            Dim p = lineNume(0)
            If extd.hasDebug And d.connected Then
                p = getclosest(p)
            End If
            lineNume(0) = p
        End If
        ' pc with intup False writes only the breakpoint word at extd.dbptr + 4.
        If extd.spinrun Then pc(0, True, False)
    End Sub

    Overrides Function AtBreakpoint(ByRef line As Integer, ByRef l As List(Of String), ByRef wl As vpwidget.DebuggerVars) As Boolean
        Dim p = extd.here
        ' A zero from extd.here means there is no halt to report.
        If p = 0 Then Return False
        ' A row is reported once and then skipped for 25 calls, so a halt at row 40 that keeps
        ' being polled is reported on the 1st and 27th calls.
        If (p = lastLine And repeatCount < 25) Then
            repeatCount += 1
            Return False
        End If
        line = p
        repeatCount = 0
        lastLine = line
        Dim s As Integer
        ' Stack slots hold a function number plus one, with 0 meaning empty. A nonzero slot 19 is
        ' listed first, followed by "...", then slots 18 down to 0. A zero slot 0 is still listed
        ' as function 0.
        Dim f As Integer = extd.stack(19) - 1
        l.Clear()
        If f > -1 Then
            l.Add(funcname(f))
            l.Add("...")
        End If
        For s = 18 To 0 Step -1
            f = extd.stack(s)
            If s = 0 And f = 0 Then f = 1
            If f Then
                f -= 1
                l.Add(funcname(f))
            End If
        Next
        GetVars(wl)
        Return True
    End Function


    Overrides Function DoStop() As Boolean
        extd.disconnectProp()
        Return True
    End Function


    Overrides Function DoPause() As Boolean
        ' Command word 3 pauses the board, and 0 (in DoRun) runs it.
        Return pc(3, True, True)
    End Function

    Overrides Function DoRun() As Boolean
        Return pc(0, True, True)
    End Function

    Overrides Function DoSingleStep() As Boolean
        ' Command words are bit masks over function numbers, the same bits addPauseCode writes
        ' into each pause row. A single step uses the current function's bit, for example 4 for
        ' function 2.
        Return pc(1 << getfuncNum(), True, True)
    End Function

    Overrides Function DoStepInto() As Boolean
        ' Not 0 is -1, which sets every bit.
        Return pc(Not 0, True, True)
    End Function

    Overrides Function DoStepOut() As Boolean
        ' Sets every bit except the current function's.
        Return pc(Not (1 << getfuncNum()), True, True)
    End Function

    Function DoInit(ByVal p As String, ByVal f As String, ByVal lineNume As List(Of Integer)) As Boolean
        ' Syncs breakpoints, then writes only the breakpoint word, because intup is False.
        SyncBreakPoints(0, lineNume)
        Return pc(0, False, True)
    End Function

    ''' <summary>
    ''' With intup False, only the breakpoint word is written. With intup True and doit False, it
    ''' only records lastCmd and enables the pause button. With doit True the words go out in order,
    ''' and only the last send of each sequence passes True. The function returns True in every
    ''' case, including when a send throws.
    ''' </summary>
    Private Function pc(ByVal newval As Integer, ByVal doit As Boolean, ByVal intup As Boolean) As Boolean
        Try
            vpwidget.globals.trace("pauscomm" & newval)
            running = False
            Dim bkptx As Integer
            ' The breakpoint word is the first editor breakpoint row, or 0 when there is none.
            If mEditor.mdata.bkpt.Count = 0 Then
                bkptx = 0
            Else
                bkptx = mEditor.mdata.bkpt(0)
            End If
            If Not intup Then
                extd.send(extd.dbptr + 4, bkptx, True)
                Return True
            End If
            If doit Then
                ' The halt left stays in extd.here until the board's next packet, so its repeat
                ' count starts again rather than report it as a new halt.
                repeatCount = 0
                ' When resuming from the breakpoint line itself, the breakpoint word (not yet sent
                ' if the breakpoint was set while halted) and the command word are followed by
                ' command 4, which runs on from that line without halting there at once.
                If bkptx > 0 And bkptx = lastLine Then
                    lastCmd = newval
                    extd.send(extd.dbptr + 4, bkptx, False)
                    bkptx = 0
                    extd.send(extd.dbptr + 8, newval, True)
                    extd.sendcmd(4, True)
                Else
                    ' Normal order: command word at +8, breakpoint word at +4, then 0 at
                    ' extd.dbptr itself.
                    vpwidget.globals.trace("writing bkpt " & bkptx)
                    extd.send(extd.dbptr + 8, newval, False)
                    extd.send(extd.dbptr + 4, bkptx, False)
                    extd.send(extd.dbptr, 0, True)
                End If
            End If

            lastCmd = newval
            mdbg.pauseb.Enabled = True
        Catch ex As Exception

        End Try
        Return True
    End Function

    Private Function getcomma(ByVal s As Integer) As String
        ' Returns 2*s spaces, with the index capped at 179.
        Return indents(Math.Min(s, 179))
    End Function

    Function funcname(ByVal n As Integer) As String
        If (n >= 0 And n < funcs.Count) Then
            Return funcs(n).name
        End If
        ' Out-of-range numbers come back as "?" and the number, such as "?7".
        Return "?" & n
    End Function

    Function getfuncNum() As Integer
        ' The first pause whose row2 equals the halt row gives the function number. With no match,
        ' function 0 is used.
        For Each pa In pauses
            If pa.row2 = lastLine Then Return pa.func
        Next
        Return 0
    End Function

    Sub integratecfg()
        Try
            ' Reloads the editor text and reruns the scan with rerun True, so inserted rows go
            ' straight into the editor document. Failures are passed to extd.errmsg.
            lines.Clear()
            lines.AddRange(vpwidget.globals.split(mEditor.code.Replace(vpwidget.globals.vbCrLF, vpwidget.globals.vblf), vpwidget.globals.vblf))
            pubcomments(False, True)
            Globals.firstView()
        Catch ex As Exception
            extd.errmsg(ex, "getting cfg", String.Empty)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds pauses without debug code and returns the first pause row at or after r. Past the
    ''' last pause it returns the last one. With no pauses it returns r, and if instrumenting fails
    ''' it returns 0.
    ''' </summary>
    Function getclosest(ByVal r As Integer) As Integer
        Dim fn As String = String.Empty
        ' instrument returns True on failure. With adddebug False it still rewrites the .__vpe.cfg
        ' file while refilling pauses.
        If instrument(False, fn, String.Empty) Then Return 0
        Dim r2 As Integer = r
        For Each p In pauses
            r2 = p.row2
            If r2 >= r Then
                Exit For
            End If
        Next
        Return r2
    End Function


    ''' <summary>
    ''' Rebuilds lines from the editor when ofn is empty, or from file ofn otherwise. It runs the
    ''' pass with edits kept in lines, then writes the result with CRLF endings to the name
    ''' addprefix builds, which is returned in fn. Returns False on success and True after reporting
    ''' an error.
    ''' </summary>
    Function instrument( _
        ByVal adddebug As Boolean _
        , ByRef fn As String _
        , ByVal ofn As String) As Boolean
        Try
            lines.Clear()
            If ofn = String.Empty Then
                lines.AddRange(vpwidget.globals.split(mEditor.code.Replace(vpwidget.globals.vbCrLF, vpwidget.globals.vblf), vpwidget.globals.vblf))
            Else
                lines.AddRange(IO.File.ReadAllLines(ofn))
            End If

            pubcomments(adddebug, False)
            fn = Globals.addprefix(ofn, ".__vpe.cfg", "")
            Dim sw As New IO.StreamWriter(IO.File.Open(fn, IO.FileMode.Create, IO.FileAccess.Write))
            sw.Write(vpwidget.globals.joinc(lines, vpwidget.globals.vbCrLF))
            sw.Close()
            Return False
        Catch ex As Exception
            extd.errmsg(ex, "getting cfg", String.Empty)
            Return True
        End Try

    End Function

    ''' <summary>
    ''' Called as step1(line, state, colon). It blanks comment text in place and stops at a ' in
    ''' code, dropping the rest of the row. com gets the first colon outside strings and comments,
    ''' or -1. The caller appends one sentinel character: limit skips it, while the i + 1 lookahead
    ''' for {{ and }} stays in range. Example: "x{{c}}y" becomes "x", five spaces, "y", keeping its
    ''' columns.
    ''' </summary>
    Private Sub step1(ByRef line As String, ByRef j As Integer, ByRef com As Integer)
        Dim bc1 As New Text.StringBuilder
        If j = comt.str Then j = comt.free
        Dim limit = line.Length - 2
        bc1.Length = 0
        com = -1
        For i = 0 To limit
            Dim c = line.Chars(i)
            If c = ":"c Then
                ' Only the first colon is recorded.
                If j = comt.free And com = -1 Then com = i
            ElseIf c = "'"c Then
                If j = comt.free Then Exit For
            ElseIf c = """"c Then
                Select Case j
                    Case comt.free
                        j = comt.str

                    Case comt.str
                        j = comt.free
                End Select
            ElseIf c = "{"c Then
                If j = comt.free Then
                    If line(i + 1) = "{"c Then
                        i += 1
                        j = comt.doubl
                        bc1.Append("  ")
                        Continue For
                    Else
                        j = comt.singl
                        bc1.Append("  ")
                        Continue For
                    End If
                End If
            ElseIf c = "}"c Then
                If j = comt.doubl And line.Chars(i + 1) = "}"c Then
                    i += 1
                    j = comt.free
                    bc1.Append("  ")
                    Continue For
                ElseIf j = comt.singl Then
                    j = comt.free
                    bc1.Append("  ")
                    Continue For
                End If
            End If
            ' Inside a comment every character becomes a space.
            Select Case j
                Case comt.free, comt.str
                    bc1.Append(line.Chars(i))
                Case Else
                    bc1.Append(" "c)
            End Select
        Next
        line = bc1.ToString
    End Sub


    ''' <summary>
    ''' m.Groups(2) must hold the section keyword and m.Groups(3) the rest of the header. The
    ''' header that ends a function closes its length en. The first obj, var and con headers record
    ''' the row after them. The first var header switches to firstvar, so VARNAME is read only
    ''' there.
    ''' </summary>
    Private Sub step2(ByVal m As Match, ByVal i2 As Integer, ByRef catr As Integer, ByRef pubr As pubs, ByRef dopb As Boolean, ByRef splt As Integer)
        Dim q As Match
        Dim pal As String
        Dim word = m.Groups(2).Value.ToLower
        ' Any header closes the open function, whose length is the number of rows from its start
        ' to this header.
        If catr = sect.pub Then pubr.en = i2 - pubr.st
        If word = "obj" Then
            catr = sect.obj
            If objRow = -1 Then objRow = i2 + 1
        ElseIf word = "var" Then
            catr = sect.var
            If varRow = -1 Then
                varRow = i2 + 1
                catr = sect.firstvar
            End If
        ElseIf word = "con" Then
            catr = sect.con
            If conRow = -1 Then conRow = i2 + 1
        ElseIf word = "dat" Then
            catr = sect.dat
        ElseIf word = "pri" Or word = "pub" Then
            catr = sect.pub
            ' The name is the first run of letters, digits and underscores, so "PUB start(a) | x"
            ' gives "start".
            q = Regex.Match(m.Groups(3).Value, "([a-zA-Z0-9_]+)")
            pubr = New pubs(If(q.Success, q.Groups(1).Value, _
                            m.Groups(3).Value), i2 + 1)
            funcs.Add(pubr)
            ' firstinpub becomes True, so parseSection takes no pause at the function's first row
            ' that would otherwise become one.
            dopb = True
            Return
        Else
            Return
        End If
        ' A header with text after its keyword is split: the keyword goes to row i2 with its
        ' indent and the rest to row i2 + 1, so "CON x = 1" becomes "CON" and " x = 1". In
        ' document mode, lines gets the same two rows. The new row is scanned next, and splt drops
        ' by one so later row2 values still count rows of the unsplit text.
        If m.Groups(3).Length > 1 Then
            pal = m.Groups(2).Value
            insertLine(i2 + 1, pal)
            removeLine(i2)
            lines(i2) = m.Groups(1).Value & pal
            Dim pa = m.Groups(3).Value
            insertLine(i2 + 1, pa)
            If doc IsNot Nothing Then lines.Insert(i2 + 1, pa)
            splt -= 1
        End If
    End Sub

    ''' <summary>
    ''' Reads one row of the current section. s is the comment-stripped row, ma its indent and text
    ''' match, colpos its first code colon, m its row and splt the split offset.
    ''' </summary>
    Function parseSection(ByVal ma As Match, ByVal sec As Integer, ByVal s As String, ByRef firstinpub As Boolean, ByVal colpos As Integer, ByVal m As Integer,
        ByVal splt As Integer) As Boolean
        Select Case sec
            Case sect.con
                ' objName and fullName serve later only as markers: when one is empty, pubcomments
                ' inserts its own OBJ or float line.
                ma = Regex.Match(s, "OBJNAME += +(_[-_0-9a-zA-Z]+.+)", RegexOptions.IgnoreCase)
                If ma.Success Then
                    objName = ma.Groups(1).Value
                End If
                ma = Regex.Match(s, "OBJNAME *\( *(_[-_0-9a-zA-Z]+) *\)", RegexOptions.IgnoreCase)
                If ma.Success Then
                    objName = ma.Groups(1).Value
                End If

                ma = Regex.Match(s, "FULLNAME *\( *(_[-_0-9a-zA-Z]+) *\)", RegexOptions.IgnoreCase)
                If ma.Success Then
                    fullName = ma.Groups(1).Value
                End If
            Case sect.firstvar
                ' VARNAME(a, b[3]) adds a with 4 bytes and b with 12. A size that evaluates to 0
                ' or less adds nothing.
                Dim ma1 = Regex.Match(s, "VARNAME *\((.*)\)", RegexOptions.IgnoreCase)
                If ma1.Success Then
                    For Each a In ma1.Groups(1).Value.Split(","c)
                        Dim l = a.Trim
                        Dim mas = Regex.Match(l, "([_a-zA-Z0-9]+) *\[([_a-zA-Z0-9 ]+) *\]")
                        Dim c1 As Integer
                        If mas.Success Then
                            c1 = vali(mas.Groups(2).Value) * 4
                            l = mas.Groups(1).Value
                        Else
                            c1 = 4
                        End If
                        If c1 > 0 Then
                            varNames.Add(l)
                            varLens.Add(c1)
                        Else
                            sec = sect.var
                        End If
                    Next
                Else
                    ma1 = Regex.Match(s, "FIRSTVAR\((.+)\)", RegexOptions.IgnoreCase)
                    If ma1.Success Then
                        sec = sect.var
                    End If

                End If
            Case sect.obj
                ' DEFFUNC(name) sets the debug function whose call, label and ++ rows are not
                ' taken as pauses.
                ma = Regex.Match(s, "DEFFUNC *\( *([a-zA-Z_0-9 ,]+) *\)", RegexOptions.IgnoreCase)
                If ma.Success Then
                    debugFunc = ma.Groups(1).Value
                End If
            Case sect.pub
                Dim e As Match

                Dim f = ma.Groups(2).Value.ToLower
                e = Regex.Match(f, "(repeat) +((while)|(until)) *\(*(.+)\)*")

                If e.Success Then
                    Dim n = e.Groups(1).Value
                    If n = "while" Then
                        pauses.Add(New pauseC(m, ma.Groups(1).Length, True, s, m + splt))
                        Return True
                    ElseIf n = "if" Then
                        Return True
                    ElseIf n = "then" Or n = "else" Or n = "elseif" Then
                        Return True
                    End If
                End If
                ' Blank rows never become pauses.
                If ma.Groups(2).Length > 0 Then
                    If debugFunc > String.Empty Then
                        Dim ma2 = Regex.Match(s, "(" & debugFunc & ") *\(", RegexOptions.IgnoreCase)
                        If ma2.Success Then
                            debugCall = ma2.Groups(1).Value
                            Return False
                        End If
                        ma2 = Regex.Match(s, "(" & debugFunc & ") *:", RegexOptions.IgnoreCase)
                        If ma2.Success Then
                            labelRows.Add(m)
                            Return False
                        End If
                        ma2 = Regex.Match(s, "(" & debugFunc & ") *\+\+", RegexOptions.IgnoreCase)
                        If ma2.Success Then
                            Return False
                        End If
                    End If
                    ' Pause at row m with the indent width. row2 is m plus splt.
                    Dim pf As New pauseC(m, ma.Groups(1).Length, False, s, m + splt)

                    ' A colon not followed by "=" ends a statement. Unless the text before it is a
                    ' case label, colon is set one past it so pubcomments later splits the row
                    ' there; "x: y" gives colon 2. A row with nothing after the colon gets no
                    ' pause.
                    If colpos > -1 Then
                        If colpos + 2 > s.Length OrElse s(colpos + 1) <> "="c Then
                            Dim left As String = s.Substring(0, colpos).ToLower
                            e = Regex.Match(left, "(case) +.+")
                            If Not e.Success Then
                                pf.colon = colpos + 1
                            End If
                            s = s.Substring(colpos + 1).Trim
                            If s = String.Empty Then
                                Return False
                            End If
                        End If
                    End If
                    ' The first eligible row of each function is skipped.
                    If firstinpub Then
                        firstinpub = False
                    Else
                        pauses.Add(pf)
                    End If
                End If

        End Select
        Return False
    End Function

    ''' <summary>
    ''' Runs in two stages: a scan that fills funcs, pauses and the recorded rows, then the
    ''' insertions.
    ''' </summary>
    Private Sub pubcomments(ByVal adddebug As Boolean, ByVal rerun As Boolean)
        Dim p2 As Integer
        Dim ma As Match
        Dim firstinpub As Boolean
        Dim catr As Integer
        Dim splt As Integer
        Dim i, j, k As Integer
        Dim pubr As New pubs("o", 0)
        ' In rerun mode, edits go to the editor document.
        doc = If(rerun, mEditor.np.Document, Nothing)
        funcs.Clear()
        pauses.Clear()
        varNames.Clear()
        varLens.Clear()
        objName = String.Empty
        fullName = String.Empty
        debugCall = String.Empty
        debugFunc = String.Empty
        Dim cst As String = String.Empty
        labelRows.Clear()
        objRow = -1
        varRow = -1
        conRow = -1
        ' com carries step1's comment state from row to row, and p2 receives each row's colon
        ' column.
        Dim com As Integer
        ' lines.Count is read on every pass, so rows added by header splits are scanned too.
        While i < lines.Count
            Try
                ' & 0 appends the character "0" as step1's sentinel.
                Dim line As String = lines(i) & 0
                step1(line, com, p2)
                ' A section header: its indent, keyword (any case, as Spin writes PUB) and the rest,
                ' the groups step2 reads.
                ma = Regex.Match(line, "^( *)(var|pub|con|dat|obj|pri)\b(.*)", RegexOptions.IgnoreCase)

                If ma.Success Then
                    step2(ma, i, catr, pubr, firstinpub, splt)
                Else
                    ' A row inside a section goes to parseSection with its indent and its text.
                    parseSection(Regex.Match(line, "^( *)(.*)"), catr, line, firstinpub, p2, i, splt)
                End If
            Catch ex As Exception
                Throw New vpwidget.globals.vpex("parsing line <" & lines(i) & ">|" & ex.Message, "pubcomments")
            End Try
            i += 1
        End While
        ' The last open function runs to the end of the text.
        If catr = sect.pub Then pubr.en = i - pubr.st

        Try
            cst = "initial"
            If rerun Then
                ' Removing bottom-up keeps the recorded indexes of the remaining labels valid.
                For k = labelRows.Count - 1 To 0 Step -1
                    removeLine(labelRows(k))
                    shiftRows(-1, labelRows(k))
                Next
            End If

            cst = "add"
            ' With no functions found, an entry function is appended at the end, starting just
            ' past the text.
            If funcs.Count = 0 Then
                lines.Add("PUB _entry_main_()")
                funcs.Add(New pubs("_entry_main_", lines.Count))
            End If
            cst = "vars"
            ' From here on, each block inserts a header or line only when the scan lacked its
            ' counterpart. Each insertion is followed by shiftRows, which moves recorded rows and
            ' function starts below it down by one. Blocks that insert at the same row stack, with
            ' the later one landing above.
            If conRow = -1 Then
                insertLine(0, "VAR")
                shiftRows(1, 0)
                conRow = 1
            End If
            cst = "obj"
            If objName = String.Empty Then
                insertLine(conRow, "OBJ fc : ""FullDuplexSerial""")
                shiftRows(1, conRow)
            End If

            If fullName = String.Empty Then
                insertLine(conRow, "float")
                shiftRows(1, conRow)
            End If
            cst = "dat"
            If varRow = -1 And (debugCall = String.Empty Or adddebug) Then
                insertLine(0, "DAT")
                shiftRows(1, 0)
                varRow = 1
            End If
            ' Without a debug call, dbg_PC becomes the first pushed variable, which also gives
            ' addVarPush at least one entry.
            If debugCall = String.Empty Then
                insertLine(varRow, "ddg            byte ""debmsg=%d""")
                varNames.Insert(0, "dbg_PC")
                varLens.Insert(0, 4)
                shiftRows(1, varRow)
            End If
            If adddebug Then
                cst = "debuginit"
                insertLine(varRow, "ver           byte")
                shiftRows(1, varRow)
            End If
            cst = "const"
            If objRow = -1 Then
                insertLine(0, "CON")
                shiftRows(1, 0)
                objRow = 1
            End If
            cst = "call f"
            ' Without DEFFUNC, debugFunc defaults to dbg_addvarinit.
            If debugFunc = String.Empty Then
                insertLine(objRow, "_entry_main_")
                debugFunc = "dbg_addvarinit"
                shiftRows(1, objRow)
            End If

            cst = "comments"
            ' For function k, l1 = 1 << k is its step bit. amt counts rows inserted above it by
            ' earlier functions and add counts those inserted inside it so far, so an original row
            ' r now sits at r + amt + add.
            For k = 0 To funcs.Count - 1
                Dim l1 = 1 << k
                Dim pub = funcs(k)
                Dim add = 0
                If adddebug Then
                    add += addFuncHeader(k, pub.st + pub.amt, pub.name)
                End If
                If k = 0 Then
                    If adddebug Then
                        add += addBreakInit(pub.st + pub.amt + add, debugFunc)
                    End If
                    If rerun Then
                        ' The main.top text from extd.getcfgtext is split on CRLF, blank entries
                        ' are skipped, and each remaining line is inserted in order.
                        Dim c() As String = vpwidget.globals.split(extd.getcfgtext("main.top"), vpwidget.globals.vbCrLF)
                        For Each n In c
                            If n > String.Empty Then
                                insertLine(pub.st + pub.amt + add, n)
                                add += 1
                            End If
                        Next
                    End If
                    If debugCall = String.Empty Then
                        add += addVarPush(pub.st + pub.amt + add, debugFunc, varNames, varLens, rerun)
                    End If
                End If
                Dim e = pub.st + pub.en
                ' Without adddebug, pauses are left unassigned and no pause or return code goes
                ' in.
                If Not adddebug Then Continue For
                ' j is not reset between functions. Because pauses are in row order, each function
                ' takes those before its end row e, and the next function resumes there. The
                ' pa.func set here is what getfuncNum reads.
                While j < pauses.Count
                    Dim pa = pauses(j)
                    If pa.row >= e Then Exit While
                    pa.func = k
                    j += 1
                    Dim l = pa.row + pub.amt + add
                    ' Example: "a: b" with colon 2 becomes four spaces plus " b", with "a:"
                    ' inserted above it, and ind becomes 3. Pause code then goes at l + 1, between
                    ' the two parts.
                    If pa.colon > 0 Then
                        Dim s2 = lines(l)
                        Dim s3 = s2.Substring(pa.colon)
                        lines(l) = getcomma(pa.colon) & s3
                        pa.ind = 0
                        While pa.ind < s3.Length AndAlso s3(pa.ind) = " "c
                            pa.ind += 1
                        End While
                        pa.ind += pa.colon
                        insertLine(l, s2.Substring(0, pa.colon))
                        add += 1
                    ElseIf pa.ret Then
                        add += addReturn(l, pub.name, getcomma(pa.ind))
                        Continue While
                    End If
                    ' j has already been advanced, so it passes the 1-based pause number.
                    add += addPauseCode(pa.row + pub.amt + add, getcomma(pa.ind), l1, j, pa.row2)
                End While
                ' Every function except the first gets return code after its last row.
                If k > 0 Then
                    add += addReturn(pub.st + pub.amt + pub.en + add, pub.name, String.Empty)
                End If

                ' Rows added inside function k move all later functions down.
                For i = k + 1 To funcs.Count - 1
                    Dim pu2 = funcs(i)
                    pu2.amt += add
                Next
            Next
        Catch ex As Exception
            Throw New vpwidget.globals.vpex("on " & cst & " section | " & ex.Message, "pubcomments")
        End Try
    End Sub

    Private Sub insertLine(ByVal r As Integer, ByVal j As String)
        ' In document mode, the row plus CRLF goes in at the start of document line r, and lines
        ' is not touched.
        If doc Is Nothing Then
            lines.Insert(r, j)
        Else
            With doc.GetLineSegment(r)
                doc.Insert(.Offset, j & vpwidget.globals.vbCrLF)
            End With

        End If
    End Sub

    Private Sub removeLine(ByVal r As Integer)
        If doc Is Nothing Then
            lines.RemoveAt(r)
        Else
            With doc.GetLineSegment(r)
                ' Length + 2 removes the CRLF ending along with the row.
                doc.Remove(.Offset, .Length + 2)
            End With
        End If

    End Sub


    Private Function addFuncHeader(ByVal inf As Integer, ByVal r As Integer, ByVal name As String) As Integer
        ' Function 0 gets "PUB name(){", where the doubled braces write one literal brace. Other
        ' functions get a debug(k+1,"name") row. One row is added either way.
        If inf = 0 Then
            insertLine(r, String.Format("PUB {1}(){{", 0, name))
        Else
            insertLine(r, String.Format("debug({0},""{1}"")", inf + 1, name))
        End If
        Return 1
    End Function

    Private Function addVarPush(ByVal inf As Integer, ByVal name As String, ByVal param As List(Of String), ByVal lens As List(Of Integer), ByVal onlyp2 As Boolean) As Integer
        ' Each row goes in at row inf, so the rows end up reversed. With names dbg_PC, a, b,
        ' lengths 4, 4, 12 and debug function f, the result is ST_Push16("f",pa1.a_PC,a,b
        ' long(12)), then ST_Push16("f",dbg_PC), then ST_Push16("f",dbg_PC,b,12). With onlyp2 the
        ' first of these is left out. param is the caller's list, so the renames stay in varNames.
        Dim add As Integer = 3
        Dim l1 = param.Count - 1
        insertLine(inf, String.Format("ST_Push16(""{0}"",{1},{2})", name, param(0), param(l1) & If(lens(l1) = 4, String.Empty, "," & lens(l1))))
        insertLine(inf, String.Format("ST_Push16(""{0}"",{1})", name, "dbg_PC"))
        If onlyp2 Then Return add
        For i1 = 0 To l1
            If lens(i1) <> 4 Then param(i1) = String.Format("{0} long({1})", param(i1), lens(i1))
            If param(i1) = "dbg_PC" Then
                param(i1) = "pa1.a_PC"
            End If
        Next
        insertLine(inf, String.Format("ST_Push16(""{0}"",{1})", name, vpwidget.globals.joinc(param, ",")))
        Return add
    End Function

    Private Function addBreakInit(ByVal inf As Integer, ByVal codeaddr As String) As Integer
        Dim l As Integer

        ' Both rows go in at inf, so "pa1.testcode" lands above the breakpoint row when there is
        ' one. Returns the number of rows added.
        If mEditor.mdata.bkpt.Count > 0 Then
            insertLine(inf, String.Format("pa1.bkpt = {0}", mEditor.mdata.bkpt(0)))
            l += 1
        End If
        insertLine(inf, String.Format("pa1.testcode = {0}", codeaddr))
        l += 1
        Return l
    End Function

    Private Function addPauseCode(ByVal inf As Integer, ByVal name As String, ByVal l1 As Integer, ByVal l As Integer, ByVal r2 As Integer) As Integer
        ' Writes four rows at inf through inf + 3 in order, using the indent name, function bit
        ' l1, pause number l and unsplit row r2. {{ and }} write literal braces.
        insertLine(inf + 0, String.Format("pa1.dbg_PC={0},{1},{2},1{{ST_Push16(""{0}"", dbg_PC)}}", name, l1, l))
        insertLine(inf + 1, String.Format("pa1.bkpt = 0,{0},debug,""{1}""", name, r2))
        insertLine(inf + 2, String.Format("pa1.method = 0,{0},debug,""{1}""", name, r2))
        insertLine(inf + 3, String.Format("pa1.just1 = 0,{0},debug,""{1}""", name, r2))
        Return 4
    End Function


    Private Function addReturn(ByVal inf As Integer, ByVal name As String, ByVal num As String) As Integer
        ' Both rows go in at inf, so the DAT label row lands above "return".
        insertLine(inf, String.Format("return {0}", num))
        insertLine(inf, String.Format("private DAT _{1}_::{0}", num, name))
        Return 2
    End Function


    Private Sub shiftRows(ByVal fromline As Integer, ByVal f As Integer)
        ' Shifts by fromline every recorded row greater than f, and every function whose current
        ' start st + amt is greater than f; a row equal to f stays put. With f = 3 and fromline 1,
        ' a conRow of 7 becomes 8 and a conRow of 3 stays 3.
        If objRow > f Then objRow += fromline
        If varRow > f Then varRow += fromline
        If conRow > f Then conRow += fromline

        For i As Integer = 0 To funcs.Count - 1
            If funcs(i).st + funcs(i).amt > f Then
                funcs(i).amt += fromline
            End If
        Next


    End Sub

    Overrides Function Connected() As Boolean
        Return vpwidget.globals.d.connected
    End Function


End Class
