' Stand-in for a Propeller board (the chip behind a USB serial port) and for the PropScope card, played
' on the device end of a pseudo-terminal (Program.vb's own; the tests' a socat pair). As the chip it
' answers the reset handshake with its version and takes boot images (RAM, or EEPROM with erase,
' program and verify answered); as the program then running it speaks the data link vplib's Conduit2C reads: its cfg, data packets with
' terminal text, and the link's commands (Set, terminal keys, memory dump, length request). With scope
' it is the PropScope card: its cfg has the scope frame section and the card's EEPROM, and its frames
' follow the registers the program sets. The board's program is also a debug build: its cfg has the
' debug section (call stack and halt line) and it halts, steps and runs as the debugger's block
' commands it.

''' <summary>A pseudo-terminal pair made by socat: what is written to one end (a) can be read at the other (b).</summary>
Public Class PtyPair
    Implements IDisposable
    Public ReadOnly a As String = Path.Combine(Path.GetTempPath(), "vpl_pty_a_" & Guid.NewGuid.ToString("N"))
    Public ReadOnly b As String = a.Replace("_a_", "_b_")
    Private ReadOnly p As Process

    Public Sub New()
        p = Process.Start(New ProcessStartInfo("socat", String.Format("pty,raw,echo=0,link={0} pty,raw,echo=0,link={1}", a, b)) With {.UseShellExecute = False})
        Dim sw = Stopwatch.StartNew
        While Not (File.Exists(a) AndAlso File.Exists(b)) AndAlso sw.ElapsedMilliseconds < 5000
            Thread.Sleep(20)
        End While
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not p.HasExited Then p.Kill()
        p.WaitForExit()
        ' A killed socat leaves its links.
        File.Delete(a) : File.Delete(b)
    End Sub
End Class

''' <summary>
''' The board on the device end of a pty pair: the wire protocol's parts, and serve, which plays the
''' chip and its program until the program closes the port.
''' </summary>
Public Class PtyBoard
    Implements IDisposable
    Public ReadOnly pair As PtyPair
    Public ReadOnly port As String
    Public ReadOnly dev As String
    Private ReadOnly rd As Stream
    Private ReadOnly wr As Stream
    ''' <summary>The chip's hub memory: images load into it, Set writes longs into it, the variables are read from it.</summary>
    Public hub(32767) As Byte
    Public scope As Boolean
    Public version As Integer = 1
    ''' <summary>Hub address of the program's variables; the scope's registers are around qsptr.</summary>
    Public Const varptr As Integer = &H7000
    Public Const qsptr As Integer = varptr + 68
    Public Const qslen As Integer = 5784
    ''' <summary>
    ''' The debug block (word 8 of the variables, as the debug section says): the debugger writes the
    ''' command at +8 and the breakpoint line at +4, then +0. The program's statements are on lines 1
    ''' to 8 of main (function 1); halted is the line it stopped on, 0 while it runs.
    ''' </summary>
    Public Const dbptr As Integer = varptr + 32
    Private line As Integer = 1, halted As Integer
    ''' <summary>Terminal text waiting to go out, one character a data packet.</summary>
    Private ReadOnly term As New Queue(Of Byte)
    Private heard, running, streaming, dump, done As Boolean
    Private clock As Stopwatch
    ''' <summary>A byte read and given back, or -1.</summary>
    Private back As Integer = -1

    ''' <summary>A board on a new pty pair.</summary>
    Public Sub New()
        pair = New PtyPair
        port = pair.a : dev = pair.b
        rd = New FileStream(dev, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
        wr = New FileStream(dev, FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
    End Sub

    ''' <summary>A board reading and writing these streams (the device end of a port).</summary>
    Public Sub New(ByVal rd As Stream, ByVal wr As Stream)
        Me.rd = rd : Me.wr = wr
    End Sub

    Public Function take(ByVal n As Integer) As Byte()
        Dim b(n - 1) As Byte, got As Integer
        If back >= 0 AndAlso n > 0 Then b(0) = CByte(back) : got = 1 : back = -1
        While got < n
            Dim c As Integer = rd.Read(b, got, n - got)
            If c <= 0 Then Throw New EndOfStreamException
            got += c
        End While
        Return b
    End Function

    Public Sub put(ByVal b() As Byte)
        SyncLock wr
            wr.Write(b, 0, b.Length) : wr.Flush()
        End SyncLock
    End Sub

    ''' <summary>The chip's side of the reset handshake (got of its 509 bytes already read): 250 bits of the shared sequence, then its version.</summary>
    Public Sub answerReset(ByVal version As Integer, Optional ByVal got As Integer = 0)
        take(509 - got)
        Dim lfsr As Integer = &H50, bits As New List(Of Byte)
        For i As Integer = 0 To 499
            bits.Add(CByte((lfsr And 1) Or &HFE))
            lfsr = ((lfsr << 1) And &HFE) Or (((lfsr >> 7) Xor (lfsr >> 5) Xor (lfsr >> 4) Xor (lfsr >> 1)) And 1)
        Next
        Dim r As List(Of Byte) = bits.Skip(250).ToList
        For i As Integer = 0 To 7
            r.Add(If((version >> i And 1) = 1, CByte(255), CByte(254)))
        Next
        put(r.ToArray)
    End Sub

    ''' <summary>Reads one long sent 3 bits a byte, in 11 bytes.</summary>
    Public Function long3() As UInteger
        Dim b() As Byte = take(11), v As UInteger
        For k As Integer = 0 To 10
            v = v Or (CUInt((b(k) And 1) Or ((b(k) >> 2) And 2) Or ((b(k) >> 4) And 4)) << (3 * k))
        Next
        Return v
    End Function

    ''' <summary>Answers the next status request (249) as done.</summary>
    Public Sub answerStatus()
        While take(1)(0) <> 249
        End While
        put(New Byte() {254})
    End Sub

    ''' <summary>Takes a boot image (command and longs) and answers the first status request.</summary>
    Public Function takeImage(ByRef cmd As UInteger) As Byte()
        cmd = long3()
        Dim img As New List(Of Byte)
        For i As Integer = 1 To CInt(long3())
            img.AddRange(BitConverter.GetBytes(long3()))
        Next
        answerStatus()
        Return img.ToArray
    End Function

    ''' <summary>The device's cfg packet: start code, one variables section of varlen bytes, the cfg strings.</summary>
    Public Function cfgPacket(ByVal varlen As Short, ByVal ParamArray strs() As String) As Byte()
        Return cfgPacket(7 Or (1 << 8), {varlen}, strs)
    End Function

    ''' <summary>A cfg packet: start code and the sections' types in hw (3 bits each from bit 8), the clock, six strings, the sections' lengths (offset 0).</summary>
    Public Function cfgPacket(ByVal hw As Integer, ByVal lens() As Short, ByVal strs() As String, Optional ByVal offs() As Short = Nothing) As Byte()
        Dim m As New MemoryStream, w As New BinaryWriter(m)
        w.Write(New Byte() {&H5A, &HA5})
        w.Write(hw) : w.Write(1) : w.Write(80000000)
        For i As Integer = 0 To 5
            Dim t As String = If(i < strs.Length, strs(i), "")
            w.Write(CShort(t.Length)) : w.Write(Text.Encoding.GetEncoding(1252).GetBytes(t))
        Next
        For i As Integer = 0 To 7
            w.Write(If(i < lens.Length, lens(i), 0S)) : w.Write(If(offs IsNot Nothing AndAlso i < offs.Length, offs(i), 0S))
        Next
        Return m.ToArray
    End Function

    ''' <summary>One data packet: the variables, then a terminal character.</summary>
    Public Function dataPacket(ByVal term As Char, ByVal ParamArray v() As Integer) As Byte()
        Return wirePacket(v.SelectMany(AddressOf BitConverter.GetBytes).ToArray, AscW(term))
    End Function

    ''' <summary>A data packet of these bytes (a separator after each 1024), then the terminal character ch if not -1.</summary>
    Public Function wirePacket(ByVal data() As Byte, ByVal ch As Integer) As Byte()
        Dim r As New List(Of Byte)({&H5B, &H1A})
        For i As Integer = 0 To data.Length - 1 Step 1024
            r.AddRange(data.Skip(i).Take(1024))
            If i + 1024 <= data.Length Then r.Add(&H1A)
        Next
        If ch >= 0 Then r.Add(&HA5) : r.Add(CByte(ch))
        Return r.ToArray
    End Function

    ''' <summary>
    ''' Plays the board until the program closes the port. A reset handshake loads an image (status
    ''' requests after it are answered as done); after the load, or 300 ms without a word, the program
    ''' runs (talk) and takes the link's commands.
    ''' </summary>
    Public Sub serve()
        clock = Stopwatch.StartNew
        Dim t As New Thread(AddressOf talk) With {.IsBackground = True}
        t.Start()
        Try
            Dim zeros As Integer, loaded As Boolean
            Do
                Dim c As Byte = take(1)(0)
                If c = &HF9 AndAlso zeros = 0 Then
                    ' A reset handshake goes on with the bits of its sequence (FE, FF); a status request
                    ' stands alone, and is answered once what follows (the next request) shows it.
                    heard = True
                    Dim nx As Byte = take(1)(0)
                    If nx < &HFE Then
                        If loaded Then put({254})
                        back = nx
                        Continue Do
                    End If
                    running = False : streaming = False
                    answerReset(version, 2)
                    ' Until the image comes, a new handshake resets the chip again.
                    c = take(1)(0)
                    While c = &HF9
                        answerReset(version, 1)
                        c = take(1)(0)
                    End While
                    back = c
                    Dim cmd As UInteger
                    takeImage(cmd).CopyTo(hub, 0)
                    Array.Clear(hub, dbptr, 12)
                    loaded = True : running = True : halted = 0
                ElseIf c = &HAA AndAlso zeros >= 2 Then
                    command(take(1)(0))
                End If
                heard = True
                zeros = If(c = 0, zeros + 1, 0)
            Loop
        Catch ex As Exception ' the port closed, or words the board does not follow
        End Try
        done = True
    End Sub

    ''' <summary>A command of the link (after its sync 0 0 AA).</summary>
    Private Sub command(ByVal cmd As Byte)
        Select Case cmd
            Case 2 ' start the stream
                take(1) : streaming = True
            Case 5 ' memory dump
                take(1) : dump = True
            Case 10 ' terminal key: echoed
                Dim k() As Byte = take(4)
                SyncLock term
                    term.Enqueue(k(2))
                End SyncLock
            Case 11 ' Set: a long at a hub address
                Dim k() As Byte = take(7), at As Integer = (k(0) Or (CInt(k(1)) << 8)) And &H7FFC
                Array.Copy(k, 2, hub, at, 4)
                If Not scope AndAlso at = dbptr Then debugcmd()
            Case 4 ' continue from the breakpoint line with the command word
                take(1) : debugcmd()
            Case 1 ' length request, then an image over the running link
                take(1) : put({42})
                Dim h() As Byte = take(5)
                take(h(3) Or (CInt(h(4)) << 8)).CopyTo(hub, 0)
                put({42})
                take(2)
                streaming = False
        End Select
    End Sub

    ''' <summary>The debugger's command word: 0 runs, 3 pauses on the current line, a step mask runs one line and halts.</summary>
    Private Sub debugcmd()
        Select Case BitConverter.ToInt32(hub, dbptr + 8)
            Case 0 : halted = 0
            Case 3 : halted = line
            Case Else
                line = line Mod 8 + 1
                halted = line
        End Select
    End Sub

    Private Sub say(ByVal s As String)
        SyncLock term
            For Each c As Char In s
                term.Enqueue(CByte(AscW(c)))
            Next
        End SyncLock
    End Sub

    Private Function reg(ByVal o As Integer) As Integer
        Return BitConverter.ToInt32(hub, qsptr + o)
    End Function

    ''' <summary>
    ''' The running program: its cfg; once the stream starts, a data packet every 40 ms (the scope: a
    ''' frame every 50 ms) with a terminal character when there is one; a memory dump when asked.
    ''' </summary>
    Private Sub talk()
        Try
            Dim n As Integer
            While Not done
                Thread.Sleep(If(scope, 50, 40))
                If done Then Exit While
                If Not running Then
                    If heard OrElse clock.ElapsedMilliseconds < 300 Then Continue While
                    running = True
                End If
                n += 1
                ' The cfg every 200 ms until the stream starts, then every 600 ms, for a program that connects again.
                If n Mod If(streaming, 15, 5) = 1 Then put(cfg())
                If Not streaming Then Continue While
                Dim data() As Byte
                If scope Then
                    data = frame(n)
                Else
                    ' Running, the program goes on a line a packet and stops at the breakpoint line.
                    If halted = 0 Then line = line Mod 8 + 1
                    If halted = 0 AndAlso line = BitConverter.ToInt32(hub, dbptr + 4) Then halted = line
                    If halted = 0 Then
                        BitConverter.GetBytes(n).CopyTo(hub, varptr)
                        BitConverter.GetBytes(CInt(1000 * Math.Sin(n / 20))).CopyTo(hub, varptr + 4)
                        If n Mod 25 = 0 Then say("t=" & n \ 25 & vbCrLf)
                    End If
                    ' Pins 16 to 23 show the line; the debug section: call stack (main), halt line.
                    BitConverter.GetBytes(1 << (15 + line)).CopyTo(hub, varptr + 12)
                    data = hub.Skip(varptr).Take(16).Concat({CByte(1)}).Concat(New Byte(18) {}).Concat(BitConverter.GetBytes(halted)).ToArray
                End If
                If dump Then
                    dump = False
                    put(wirePacket(data, -1).Concat({CByte(&HAC), CByte(0)}).ToArray)
                    Thread.Sleep(100)
                    For i As Integer = 0 To 31
                        put(hub.Skip(i * 1024).Take(1024).Concat({CByte(&H1A)}).ToArray)
                    Next
                    Continue While
                End If
                Dim ch As Integer = -1
                SyncLock term
                    If term.Count > 0 Then ch = term.Dequeue
                End SyncLock
                put(wirePacket(data, ch))
            End While
        Catch ex As IOException
        Catch ex As ObjectDisposedException
            ' The program closed the port: serve has ended and closed the board's ends.
        End Try
    End Sub

    ''' <summary>The program's cfg: the Propeller's variables, or the PropScope card's frame section, variables and EEPROM.</summary>
    Private Function cfg() As Byte()
        If Not scope Then
            Return cfgPacket(7 Or (1 << 8) Or (4 << 11), {16S, 24S}, {"title:PropBoard", String.Format("varlen:16,varptr:{0},ch:count 0,ch:wave 1,ch:speed 2 addr={1},ch:PropLin 3,reset:speed;;;;250", varptr, varptr + 8)}, {0S, CShort((dbptr - varptr) \ 4)})
        End If
        ' The inputs (ch1, ch2) decode the frame's samples (bits 0-9 and 10-19 of a frame long).
        Dim chs As String = String.Join(",", Enumerable.Range(0, 8).Select(Function(i) String.Format("ch:{0} {1} addr={2}", If(i = 0, "cfg", "c" & i), i, varptr + 4 * i))) &
            ",ch:ch1 8 dec=frame:0:9,ch:ch2 9 dec=frame:10:19,ch:frame 10 type=2"
        Return cfgPacket(7 Or (2 << 8) Or (1 << 11), {qslen, 40S}, {"eeprom:" & eeprom(), String.Format("title:PropScope,varlen:40,varptr:{0},qsptr:{1},framesamples:1024,{2}", varptr, qsptr, chs)})
    End Function

    ''' <summary>The card's EEPROM as brickclass.doeeprom reads it: calibration readings 100 and 510 (4.1 V apart), 512 at 0 V, the card's name at 0x80.</summary>
    Public Shared Function eeprom() As String
        Dim e(143) As Byte
        e(0) = 1
        For Each o As Integer In {48, 52, 24, 28, 72, 76}
            BitConverter.GetBytes(100S).CopyTo(e, o)
            BitConverter.GetBytes(510S).CopyTo(e, o + 12)
        Next
        For Each o As Integer In {96, 100, 104, 108}
            BitConverter.GetBytes(512S).CopyTo(e, o)
        Next
        Text.Encoding.ASCII.GetBytes("PropScope SI").CopyTo(e, &H80)
        Return Text.Encoding.GetEncoding(1252).GetString(e)
    End Function

    ''' <summary>
    ''' One scope frame and the card's variables. Header: 10 clocks a bit at 20, the frame counter at
    ''' 32; then a long a sample (input 1 in bits 0-9, input 2 in bits 10-19, 512 is 0 V); last the
    ''' four stream positions, in order. Input 1 is a 1 kHz sine of 200 readings, input 2 a 500 Hz
    ''' square of 150. Samples are TS clocks apart (qsptr+20, at least 4, 80 MHz); with hs (qsptr+16)
    ''' set the frame starts where input 1 crosses the level tlv (qsptr+12, bits 0-9, 512 when 0)
    ''' rising (falling when the low byte of hs is 6), otherwise each frame at a new phase.
    ''' </summary>
    Private Function frame(ByVal n As Integer) As Byte()
        Dim f(qslen + 39) As Byte
        BitConverter.GetBytes(10).CopyTo(f, 20)
        BitConverter.GetBytes(n).CopyTo(f, 32)
        For i As Integer = 0 To 3
            BitConverter.GetBytes(380 + 10 * i).CopyTo(f, qslen - 16 + 4 * i)
        Next
        Dim dt As Double = Math.Max(4, reg(20)) / 80000000.0, t0 As Double = clock.Elapsed.TotalSeconds
        Dim lv As Double = If((reg(12) And &H3FF) = 0, 512, reg(12) And &H3FF)
        If reg(16) <> 0 AndAlso Math.Abs(lv - 512) <= 200 Then
            Dim a As Double = Math.Asin((lv - 512) / 200)
            t0 = If((reg(16) And &HFF) = 6, Math.PI - a, a) / (2 * Math.PI * 1000)
        End If
        For k As Integer = 0 To (qslen - &H24 - 16) \ 4 - 1
            Dim t As Double = t0 + k * dt
            Dim v As Integer = (512 + CInt(200 * Math.Sin(2 * Math.PI * 1000 * t))) Or ((512 + If(t * 500 Mod 1 < 0.5, 150, -150)) << 10)
            BitConverter.GetBytes(v).CopyTo(f, &H24 + 4 * k)
            If k = 0 Then BitConverter.GetBytes(v And &H3FF).CopyTo(hub, varptr + 32) : BitConverter.GetBytes(v >> 10).CopyTo(hub, varptr + 36)
        Next
        Array.Copy(hub, varptr, f, qslen, 40)
        Return f
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        rd.Dispose() : wr.Dispose()
        If pair IsNot Nothing Then pair.Dispose()
    End Sub
End Class
