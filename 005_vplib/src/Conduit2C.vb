' Decodes the byte stream from the connected device and builds the commands sent back to it. The
' port calls pdatan with the byte count in the shared buffer b, and iomode picks the handler: a
' start-code and config handshake (readfrom, then readconfig), packet decoding (readstream,
' doresults, findstart), a 32-block memory dump, or a single reply byte. readconfig sets
' myd.cfg.wirePacketLen and the section layout that findstart and doresults later use to frame and
' split each packet. Outgoing frames are appended to bout at bpos with a 0, 0, &HAA sync prefix
' and go out when flushed.
Imports vpwidget
Imports System.Threading
Imports System.Text

Partial Public Class Conduit2C
    Inherits vpwidget.ComlinkC
    ''' <summary>
    ''' Last scope frame number seen; a different number in a later packet marks a new frame.
    ''' </summary>
    Dim packnum As Integer
    Dim lostFrames As Integer
    Dim spare As Integer
    Dim frameWait As Integer
    Dim syncWait As Integer
    ''' <summary>
    ''' True once the &amp;H5A &amp;HA5 start code has been found in iomode 1, so later reads skip
    ''' the start search and go straight to the config search.
    ''' </summary>
    Dim printp As Boolean
    Dim startCount As Integer
    ''' <summary>
    ''' Write position in bout where the next outgoing frame is appended.
    ''' </summary>
    Dim bpos As Integer
    ''' <summary>
    ''' Bytes from pos to the end of the config header, as parsed by readconfig.
    ''' </summary>
    Dim headerLen As Integer
    Dim skipCount As Integer
    Dim waitnext As Boolean = True
    Dim lastPaused As Integer
    ''' <summary>
    ''' Last reply byte taken in iomode 6; doload polls it for 42.
    ''' </summary>
    Dim replyCode As Integer
    Protected Delegate Function doFunc(ByVal pStart As Integer, ByVal pend As Integer) As Boolean

    Public Overrides Function tostr() As String
        Return "Parallel"
    End Function
    ''' <summary>
    ''' Parses the config header: a 32-bit word whose low byte is the state and whose higher bits
    ''' hold 3-bit section types, a packet id, propclk, six length-prefixed strings and eight 4-byte
    ''' section entries. Exceptions are swallowed and still return True.
    ''' </summary>
    Private Function readconfig(ByVal pos As Integer, ByVal cnt As Integer) As Boolean
        Dim cfgl As New List(Of String)
        Dim e, f As Integer
        Dim initres As Integer
        Dim g As Integer
        Dim slen, k, n As Integer
        Dim pp As String
        Dim y As Integer
        Dim l As Integer
        Dim m As Integer
        Dim hw As Integer
        Dim s As String
        Try
            hw = BitConverter.ToInt32(b, n)
            conduitstate = hw And &HFF
            ' Or 1 folds each odd/even pair, so states 6 and 7 pass as 7 and 8 and 9 pass as 9;
            ' state 5 gives 5 and is rejected.
            If (conduitstate Or &H1) <> &H7 AndAlso (conduitstate Or &H1) <> &H9 Then
                d.lresult.config = "bad start code"
                Return False
            End If
            e = (hw >> 8) And &HFF
            f = (hw >> 16) And &HFF
            extd.tv.len = 0
            myd.cfg.varlen = 0
            extd.qslen = 0
            extd.fzlen = 0
            g = BitConverter.ToInt32(b, n + 4)
            extd.propclk = BitConverter.ToInt32(b, n + 8)
            pp = String.Format("PktId {0} Start code {1} propclk {2} first {4} {3}", g, conduitstate, extd.propclk, pos, cnt)
            ' Logs the first eleven bytes after pos for tracing.
            For y = 0 To 10
                pp &= " " & b(pos + y).ToString
            Next
            trace(pp)
            n += 12
            pp = vbCr & String.Format("\n    {0:X} {1:X}", hw, l)
            ' Six strings, each an Int16 length then that many code page 1252 bytes; a length
            ' outside 0..1000 stops parsing with False.
            For k = 0 To 5
                slen = BitConverter.ToInt16(b, n)
                If slen < 0 Or slen > 1000 Then
                    Return False
                End If
                s = Encoding.GetEncoding(1252).GetString(b, n + 2, slen)
                ' In mode 1 the first string is kept whole; every other string is split on commas
                ' into separate cfg items.
                If extd.mode = 1 AndAlso cfgl.Count = 0 Then
                    cfgl.Add(s)
                Else
                    For Each r As String In split(s, ",")
                        cfgl.Add(r)
                    Next
                End If
                pp &= s
                n = n + slen + 2
            Next
            m = 0
            ' Only the first four entries are decoded, but n still advances 4 bytes for all eight.
            For k = 0 To 7
                If k < 4 Then
                    Dim o, q As Integer
                    Dim da As Integer
                    ' Section k's type sits in bits 8+3k to 10+3k of hw; for hw = &H0A07, k = 0
                    ' gives (&H0A) And 7 = 2 and k = 1 gives 1.
                    q = ((hw >> ((k * 3) + 8)) And &H7)
                    o = BitConverter.ToInt16(b, n)
                    da = BitConverter.ToInt16(b, n + 2)
                    ' The values init returns are summed into m, which becomes wirePacketLen, the
                    ' decoded packet length findstart frames with.
                    m += myd.dat.array(k).init(da, o, q, initres)
                    ' The variables section gives the variables' length, zeroed above.
                    If q = 1 Then myd.cfg.varlen = o
                    pp &= vbCr & String.Format("\n type {0} boff {1} len {2}", k, da, o, q)
                    If q = 0 Then
                        extd.tv.extra = g
                    End If
                    ' A scope frame section's register base, the hub address the scope settings are
                    ' written around, is the cfg's qsptr item.
                    If q = 2 Then
                        For Each c As String In cfgl
                            If c.Trim.StartsWith("qsptr:") Then extd.qsptr = vali(c.Trim.Substring(6))
                        Next
                    End If
                End If
                n = n + 4
            Next
            ' n counts from 0 while pos is where the caller found the code, so this is the header
            ' size relative to that position.
            headerLen = n - pos
            myd.cfg.wirePacketLen = m
            cfg = cfgl.ToArray
        Catch ex As Exception
        End Try
        Return True
    End Function

#Region "ReadFrom"
    ''' <summary>
    ''' iomode 1 handler: finds the &amp;H5A &amp;HA5 start code, drops the bytes before it, then
    ''' looks for the config packet once more than 20 bytes are held. pk is the byte count in b on
    ''' entry and the count kept on exit.
    ''' </summary>
    Private Sub readfrom(ByRef pk As Integer)
        Dim j, k As Integer
        Dim pt As String
        Try
            d.lresult.logm("input " & pk & " unread bytes")
            bytesRcv += pk
            If Not printp Then
                Dim i As String
                ' A start code needs two bytes, so fewer are left unread.
                If pk < 2 Then Exit Sub
                Tracer("Reading startcode " & pk, 0)
                Dim psb As New StringBuilder, phex As New StringBuilder
                ' Stops at pk - 2 so b(k + 1) stays inside the data.
                For k = 0 To pk - 2
                    If b(k) >= asc("0"c) And b(k) <= asc("z"c) Then
                        psb.Append(chr(b(k)))
                    End If
                    phex.Append(b(k).ToString & " ")
                    If b(k) = &H5A AndAlso b(k + 1) = &HA5 Then
                        Tracer("Found start at " & k, 0)
                        printp = True
                        Exit For
                    End If
                Next
                pt = psb.ToString
                i = phex.ToString
                ' No code found: the loop leaves k = pk - 1, and that last byte is kept as the
                ' only byte in case it is the first half of a code split across reads.
                If Not printp Then
                    'no packet start on this 
                    b(0) = b(k) : pk = 1
                    Exit Sub
                End If
                startCount += 1
                ' Moves the bytes after the code to the front; with pk = 10 and the code at k = 3,
                ' five bytes remain and pk becomes 5.
                For j = 0 To pk - 2 - k
                    b(j) = b(k + 2 + j)
                Next
                pk = pk - (k + 2)
            End If
            If pk > 20 Then
                ' Strips a second start code directly at the front.
                If b(0) = &H5A And b(1) = &HA5 Then
                    For j = 0 To pk - 2
                        b(j) = b(j + 2)
                    Next
                    pk -= 2
                End If
                For k = 0 To pk - 1
                    ' Only searched while cfg is still Nothing, so once a config is loaded this
                    ' always ends at the skip count.
                    If b(k) = &H5A AndAlso b(k + 1) = &HA5 AndAlso cfg Is Nothing Then
                        Tracer("Found config at " & k & " of " & pk, 0)
                        readconfig(k, pk)
                        ' Clearing printp makes the next read search for a start code again.
                        printp = False
                        syncWait = 10
                        Exit Sub
                    End If
                Next
                Tracer("Skipping out of sync data " & k, 0)
                skipCount += 1
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Frames one packet from p up to e. True means no whole packet fits before e; False leaves p
    ''' on the &amp;H1A of a packet marker &amp;H5B &amp;H1A. retry returns the count of separator
    ''' bytes, one per 1024 data bytes, that the caller skips after decoding.
    ''' </summary>
    Private Function findstart(ByRef p As Integer, ByVal e As Integer, ByRef retry As Integer) As Boolean
        retry = myd.cfg.wirePacketLen \ 1024
        ' Wire length; wirePacketLen 2500 gives retry 2 and t 2502.
        Dim t As Integer = myd.cfg.wirePacketLen + retry
        Dim u As Integer = t + 3
        While True
            ' The check runs before each marker test, so p ends where scanning stopped and the
            ' caller keeps the bytes from there.
            If p + u >= e Then Return True
            If Not (b(p) = &H5B AndAlso b(p + 1) = &H1A) Then
                p += 1
                Continue While
            End If
            p += 1
            If myd.cfg.wirePacketLen < 1024 Then
                ' A short packet is accepted only if the byte after it starts a marker, terminal
                ' byte or dump code.
                If canstart(p + myd.cfg.wirePacketLen + 1, e) Then
                    Return False
                End If
                For i As Integer = p - 1 To p + myd.cfg.wirePacketLen - 8
                    ' Two markers seven bytes apart hold a 4-byte read reply between them; its
                    ' value goes to newV for Read, and p jumps past the value so scanning resumes
                    ' at the second marker.
                    If b(i) = &H5B AndAlso b(i + 1) = &H1A AndAlso b(i + 7) = &H5B AndAlso b(i + 8) = &H1A Then
                        newV = BitConverter.ToInt32(b, i + 2)
                        hasV = True
                        p = i + 6
                        Exit For
                    End If
                Next
            Else
                ' Long packets have a &H1A after every 1024 data bytes; each block is shifted down
                ' one byte to remove it. For 2500 bytes the first pass moves 1024 bytes and the
                ' second moves 452, leaving 2500 contiguous bytes after p.
                Dim f As Integer = p + 1026
                Dim g As Integer = p + 1025

                While b(f - 1) = &H1A
                    Dim blen As Integer = (p + t) - f
                    If blen > 1024 Then
                        Buffer.BlockCopy(b, f, b, g, 1024)
                        f += 1025
                        g += 1024
                        Continue While
                    End If
                    If blen > 0 Then
                        Buffer.BlockCopy(b, f, b, g, blen + 1)
                        f += blen
                        Return False
                    Else
                        Return False
                    End If
                End While
            End If
        End While
    End Function
    ''' <summary>
    ''' True when j is inside the data and b(j) is &amp;HAC, &amp;HA5 or &amp;H5B.
    ''' </summary>
    Private Function canstart(ByVal j As Integer, ByVal pend As Integer) As Boolean
        If j > pend Then Return False
        Select Case b(j)
            Case &HAC, &HA5, &H5B
                Return True
            Case Else
                Return False
        End Select
    End Function
    ''' <summary>
    ''' Decodes whole packets from pstart until findstart finds none, and returns the position up to
    ''' which bytes are consumed.
    ''' </summary>
    Private Function doresults(ByVal pstart As Integer, ByVal pend As Integer) As Integer
        Dim newretry As Integer = 0
        Dim i As Integer
        Dim pfirst As Integer
        Dim pdone As Integer = pstart
        Try

BeginDo:    pdone = pstart : If findstart(pstart, pend, newretry) Then Return pstart
            pfirst = pstart : pstart += 1
            updateidx()
            decodeN += 1


            ' Walks the eight sections in order; each handler advances pstart past its section so
            ' the next one starts at the right byte.
            For i = 0 To 7
                Dim e As ExtData.extArray
                e = myd.dat.array(i)
                If e.len = 0 Then Continue For 'no data here
                Select Case e.type
                    Case 0, 3
                        copy(pstart, e.data, 0, e.len)
                        pstart += e.len
                    Case 1
                        readvars(pstart)
                    Case 2
                        If extd.mode = 1 Then readto(pstart, i) Else readfrom(pstart, i)
                    Case 4
                        readtofile(pstart)
                    Case Else
                        copy(pstart, e.data, 0, e.len)
                        ' For other section types the section's first four bytes are also stored
                        ' in the current row of vals, after the variable area, at the section's
                        ' boffset slot.
                        copy(pstart, myd.dat.vals, (myd.dat.nowintidx * 4) + myd.cfg.varlen + (e.boffset * 4), 4)
                        pstart += e.len
                End Select
            Next i
            ' Skips the bytes left behind by findstart's separator removal so pstart lands on the
            ' byte after the wire packet.
            pstart += newretry
            ' A trailing &HA5 carries one terminal character, kept in a 5000-entry ring.
            If b(pstart) = &HA5 Then
                Dim tch As Byte
                tch = b(pstart + 1)
                Console.Write(chr(tch))
                extd.terminalIn(extd.termIdx) = tch
                extd.termIdx = (extd.termIdx + 1) Mod 5000

                pstart += 2
            ElseIf b(pstart) = &HAC Then
                mempos = 0 : Me.memp = 0
                iomode = 5
                Return pstart + 2
            End If
            decodeMax = Math.Max(decodeMax, pstart - pfirst)
            GoTo BeginDo 'and start again
        Catch ex As Exception
        End Try
        ' After an exception, the end of the last whole packet is returned, so only finished
        ' packets count as consumed.
        Return pdone
    End Function
    ''' <summary>
    ''' Reads a 20-byte stack and a 32-bit value, then advances 24 bytes even after an exception.
    ''' </summary>
    Private Sub readtofile(ByRef pstart As Integer)
        Try
            Buffer.BlockCopy(b, pstart, extd.stack, 0, 20)
            Dim mxv As Integer = BitConverter.ToInt32(b, pstart + 20)
            extd.here = mxv
            Dim nit As Integer
            ' Finds the first zero entry from index 1; r is the entry before it, or stack(19) when
            ' none is zero.
            For nit = 1 To 19
                If extd.stack(nit) = 0 Then Exit For
            Next
            Dim r As Integer = extd.stack(nit - 1)
            If extd.spinrun Then myd.cfg.functprofile(r) = (myd.cfg.functprofile(r) Or Math.Max(r - 1, 0)) + 256
        Catch ex As Exception
            Tracer(ex.Message, 0)
        End Try
        pstart += 20 + 4
        Return
    End Sub

    ''' <summary>
    ''' Scope section in mode 1: frame number at offset 32, current value at offset 40. With qslen 0
    ''' pstart does not move.
    ''' </summary>
    Private Sub readto(ByRef pstart As Integer, ByVal idx As Integer)
        Dim current, newtp As Integer
        Const qstp As Integer = 32
        newtp = qstp + 4
        current = newtp + 4
        If extd.qslen > 0 Then
            Dim tp As Integer = BitConverter.ToInt32(b, pstart + qstp)
            If tp <> packnum Then
                packnum = tp
                frameWait = 0 : lostFrames = 0
                ' Pending delay counts skip new frames before one is captured.
                If Globals.mpscope.delay > 0 Then
                    Globals.mpscope.delay -= 1
                ElseIf Not extd.singleshot Then
                    ' In run mode 2 the first captured frame sets singleshot, which stops later
                    ' captures.
                    If extd.framegraph.tr.runMode = 2 Then extd.singleshot = True
                    Globals.mpscope.getframe(pstart, b, tp)
                    ' The byte just after the section is passed to hwadjust.
                    Dim ch As Integer = b(pstart + extd.qslen)
                    Globals.mpscope.psadc.hwadjust(ch)
                    extd.triggot = Environment.TickCount
                End If
            Else
                If frameWait > 10 Then lostFrames += 1 : frameWait = 0
            End If

            copy((pstart + current), myd.dat.vals, (myd.dat.nowintidx * 4) + myd.cfg.varlen + (myd.dat.array(idx).boffset * 4), 4)
            pstart += extd.qslen
        End If
    End Sub

    ''' <summary>
    ''' Scope section outside mode 1: frame number at offset 36, frame data from offset 44 for qslen
    ''' - 40 bytes, and current value at offset 40 for a new frame or offset 32 otherwise.
    ''' </summary>
    Private Sub readfrom(ByRef pstart As Integer, ByVal idx As Integer)
        Dim current, newtp, pmagic As Integer
        Const qstp As Integer = 36
        Const pmtp As Integer = 40
        Const setp As Integer = 40
        newtp = qstp
        pmagic = pmtp
        current = setp
        If extd.qslen > 0 Then
            Dim tp As Integer = BitConverter.ToInt32(b, pstart + newtp)
            If tp <> packnum Then
                packnum = tp
                ' triggot counts frames here, while in mode 1 it holds a tick count.
                extd.triggot += 1
                frameWait = 0 : lostFrames = 0
                copy(pstart + pmagic + 4, extd.qsdata, 0, extd.qslen - setp)
                copy(pstart + current, myd.dat.vals, (myd.dat.nowintidx * 4) + myd.cfg.varlen + (myd.dat.array(idx).boffset * 4), 4)
                If extd.frametriggered AndAlso extd.framegraph IsNot Nothing AndAlso extd.framegraph.tr.runMode = 2 Then
                    extd.disconnectProp()
                End If
            Else
                copy(pstart + 32, myd.dat.vals, (myd.dat.nowintidx * 4) + myd.cfg.varlen + (myd.dat.array(idx).boffset * 4), 4)
            End If
        Else
            If frameWait > 10 Then lostFrames += 1 : frameWait = 0
        End If
        ' Advances by qslen even when it is zero.
        pstart += extd.qslen
    End Sub

    ''' <summary>
    ''' iomode 2 handler: decodes the c bytes in b, moves unconsumed bytes to the front and leaves
    ''' their count in c. With c = 5000 and 4800 consumed, 200 bytes move to index 0.
    ''' </summary>
    Private Sub readstream(ByRef c As Integer)
        Dim pstart As Integer = 0
        Try
            ' While paused, data is dropped, except for one decode when the paused value changes.
            If extd.paused = 0 OrElse extd.paused <> lastPaused Then
                lastPaused = extd.paused
                Dim dest As Integer = Math.Min(doresults(pstart, c), c)
                packetMax = Math.Max(packetMax, c)
                packetn += 1
                Array.ConstrainedCopy(b, dest, b, pstart, c - dest)
                bytesRcv += dest
                c -= dest
            Else
                c = 0 'eliminate
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Port callback; i is the byte count in b and is set to what stays buffered.
    ''' </summary>
    Private Sub pdatan(ByRef i As Integer)
        Try
            Select Case iomode
                Case 6
                    ' In iomode 6 the last byte received is the reply code, and the buffer is
                    ' emptied.
                    replyCode = b(i - 1)
                    Tracer("got reply at " & i & " " & replyCode, 0)
                    i = 0
                Case 0 'ignore
                    i = 0 : Tracer("default case", 0)
                Case 1
                    'read start cde to check startp
                    readfrom(i)
                Case 2
                    readstream(i)
                Case 5
                    Tracer("iomode default", 0)
                    ' Takes 1024-byte blocks into allmem and skips the byte after each; 32 blocks
                    ' fill 32 KB, then decoding resumes in iomode 2.
                    For blk As Integer = mempos To 31
                        If i - memp > 1024 Then
                            Buffer.BlockCopy(b, memp, extd.allmem, mempos * 1024, 1024)
                            memp += 1025 : mempos += 1
                        End If
                    Next
                    If mempos = 32 Then
                        iomode = 2 : extd.newmem = True
                    End If
                Case 4
                    Tracer("memget iomode", 0)
                Case Else
                    Throw New Exception("Unknown Ascii code from Propeller " & Me.iomode)
            End Select
        Catch ex As Exception
            extd.errTrace(ex)
        End Try
        Return
    End Sub
    ''' <summary>
    ''' Terminal frame: sync, 10, 1, 0, the character and a 20 trailer, 8 bytes in all.
    ''' </summary>
    Public Overrides Sub Sendterm(ByVal sI As Byte, Optional ByVal doflush As Boolean = False)
        bout(bpos) = 0 : bout(bpos + 1) = 0 : bout(bpos + 2) = &HAA 'sync
        bout(bpos + 3) = 10
        bout(bpos + 4) = 1
        bout(bpos + 5) = 0
        bout(bpos + 6) = sI
        bout(bpos + 7) = 20
        bpos += 8
        If doflush Then
            myd.com._port.flush(bout, bpos)
        End If
        extd.terminalinput.Add(sI)
    End Sub
    ''' <summary>
    ''' Command frame of 5 bytes: sync, the command byte and a &amp;H14 trailer.
    ''' </summary>
    Public Overrides Sub Sendcmd(ByVal sI As Byte, Optional ByVal doflush As Boolean = False)
        bout(bpos) = 0 : bout(bpos + 1) = 0 : bout(bpos + 2) = &HAA 'sync
        bout(bpos + 3) = sI
        bout(bpos + 4) = &H14
        Me.bpos += 5
        If doflush Then
            _port.flush(bout, bpos)
        End If
    End Sub
    Private Sub Sendch(ByVal c As Byte)
        bout(bpos) = c : bpos += 1
    End Sub
    ''' <summary>
    ''' Sends a length request, waits for reply 42, then sends 35, 165, 90, a 16-bit length and the
    ''' data, and waits for 42 again. Each wait polls every 20 ms, up to 50 and 200 times, and ends
    ''' early if stresult is set.
    ''' </summary>
    Public Overrides Function doload(ByVal bi() As Byte, ByVal dest As Integer) As Boolean
        Dim i, cnt, n As Integer
        Tracer("sending lengthwrite", 0)
        ' Replies are read in iomode 6, where pdatan stores the last byte in replyCode.
        iomode = 6
        Dim tick, tries, j As Integer
        tries = 10
        tick = 50 : j = 200
        'get current pointer
        Tracer("getlen", 0)
        replyCode = 0
        Sendcmd(1, True)
        cnt = 0
        Do
            System.Threading.Thread.Sleep(20)
            cnt += 1
        Loop While Not (replyCode = 42) And extd.stresult = 0 And cnt < tick
        If cnt = tick Then Tracer("not got len", 1) : myd.lresult.load = "didnt get len" : Return False
        Tracer("Got len response " & cnt, 0)
        n = bi.Length
        Sendch(35)
        Sendch(165)
        Sendch(90)
        ' The length field holds 16 bits; for 65536 bytes or more CByte(n >> 8) throws an
        ' OverflowException.
        Sendch(CByte(n And &HFF))
        Sendch(CByte(n >> 8))
        For i = 0 To n - 1
            Sendch(bi(i))
        Next
        myd.com._port.flush(bout, bpos)
        replyCode = 0
        cnt = 0
        Do While Not (replyCode = 42) And extd.stresult = 0 And cnt < j
            System.Threading.Thread.Sleep(20)
            cnt += 1
        Loop
        If cnt = j Then myd.lresult.load = "didnt get rval" : Return False
        Tracer("Got val " & cnt, 0)
        ' Stops decoding replies, then sends the closing 35, 33.
        iomode = 0
        Sendch(35)
        Sendch(33)
        myd.com._port.flush(bout, bpos)
        Tracer("Got end " & replyCode, 0)
        Return True
    End Function
    ''' <summary>
    ''' Read request of 6 bytes carrying only the low 16 bits of addr. findstart sets hasV when the
    ''' reply arrives; each of three sends waits 3 × 10 ms.
    ''' </summary>
    Public Overrides Function Read(ByVal addr As Integer, ByRef res As Integer) As Boolean
        Dim sp(4) As Byte
        sp = BitConverter.GetBytes(addr)
        For j As Integer = 0 To 2
            bout(bpos) = 0 : bout(bpos + 1) = 0 : bout(bpos + 2) = &HAA 'sync
            bout(bpos + 3) = 12 'Read
            bout(bpos + 4) = sp(0)
            bout(bpos + 5) = sp(1)
            bpos += 6
            hasV = False : newV = -1
            myd.com._port.flush(bout, bpos)
            For i As Integer = 0 To 2
                If hasV Then
                    trace(String.Format("read {0} ( {1} {2} {3} )", newV, addr, j, i))
                    res = newV
                    Return True
                End If
                System.Threading.Thread.Sleep(10)
            Next
        Next
        trace("read fail" & addr)
        Return False
    End Function
    ''' <summary>
    ''' Set frame of 11 bytes: sync, 11, the low 16 bits of bp, the four bytes of sI in
    ''' BitConverter's byte order, then 20.
    ''' </summary>
    Public Overrides Sub Send(ByVal bp As Integer, ByVal sI As Integer, Optional ByVal doflush As Boolean = False)
        Dim sp(4) As Byte, bpa(4) As Byte
        sp = BitConverter.GetBytes(sI)
        bpa = BitConverter.GetBytes(bp)
        bout(bpos) = 0 : bout(bpos + 1) = 0 : bout(bpos + 2) = &HAA 'sync
        bout(bpos + 3) = 11 'Set 
        bout(bpos + 4) = bpa(0)
        bout(bpos + 5) = bpa(1)
        bout(bpos + 6) = sp(0)
        bout(bpos + 7) = sp(1)
        bout(bpos + 8) = sp(2)
        bout(bpos + 9) = sp(3)
        bout(bpos + 10) = 20
        bpos += 11
        If doflush Then
            myd.com._port.flush(bout, bpos)
        End If
    End Sub
    ''' <summary>
    ''' Clears the first 10001 bytes of b and opens the stream with pdatan for data and doerr for
    ''' errors.
    ''' </summary>
    Public Overrides Sub InitStream()

        ' Initialize some variables.
        If myd.custom Is Nothing Then
            myd.custom = New customC.nodeC("P2")
            myd.custom.maxbaud = 2000000
        End If
        extd.ts = False
        printp = False
        For i As Integer = 0 To 10000
            b(i) = 0
        Next

        ' Baud is the lower of the node's maximum and the port setting; a 3,000,000 port runs at
        ' 2,000,000 with the default node.
        myd.com._port.OpenStream(New vpwidget.portc.iod(AddressOf pdatan), New vpwidget.portc.iod(AddressOf doerr), Math.Min(myd.custom.maxbaud, myd.portd.portbaud), b)

    End Sub

    Public Overrides Sub Close()
        myd.connected = False
        Try
            If (extd.mode = 1 AndAlso myd.dat.ch.Count > 0) Then
                ' In mode 1 writes 0 to the areplycode variable, at varptr plus four bytes per
                ' boffset.
                extd.send(myd.cfg.varptr + (myd.dat.lookup("areplycode", True).boffset << 2), 0, True)

            End If
            If Not _port Is Nothing Then
                _port.close()
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
