' Compiles Spin source with an in-process compiler, or C++ through cPropGCC, then resets a
' Propeller chip over a serial port and streams the binary image into RAM or EEPROM. compile
' leaves the path of the built image in cbinary, and loadimg, img2string, img2file and rmcompile
' all work on that file, so compile must run first. A .cpp compile also keeps a cPropGCC instance,
' which the next loadimg uses once and then drops. loadimg calls doReset before sending, and both
' report through rslt and d.lresult.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports vpwidget

Public Class PropellerC : Inherits compilerC
    Private docstr As String
    Public Shared text As String = "Propeller"
    ''' <summary>
    ''' Set only by a .cpp compile; while set, loadimg hands loading to it instead of the serial
    ''' protocol below.
    ''' </summary>
    Private GCCcompiler As cPropGCC
    ''' <summary>
    ''' Running total of every byte store32 writes; loadimg zeroes it before encoding an image.
    ''' </summary>
    Private chksum As Integer
    Public Sub New()
        whenshown = "CommandLine"
        ext = ".spin"
        livedit = ext
        id = 1
        doconfig = True
        haslivevalues = True
        canconnect = True
        initvar = "DUMMY"
    End Sub

    ''' <summary>
    ''' Returns the address of a control variable which can be set by the program
    ''' </summary>
    Public Overrides Function controlvaraddr(ByVal n As Integer) As Integer
        ' Control variables are 4-byte longs placed right after the variable area, so n=2 gives
        ' varptr + varlen + 8.
        Return cfg.varptr + cfg.varlen + n * 4
    End Function
    Public Overrides Function getrunner() As runC
        Return New propsimc
    End Function

    ''' <summary>
    ''' Load a binary compiled image on to the propeller.
    ''' First do a reset
    ''' </summary>
    Public Overrides Function loadimg(ByVal md As Integer) As Boolean
        If GCCcompiler IsNot Nothing Then
            GCCcompiler.load()
            GCCcompiler = Nothing
            Return True
        End If
        d.lresult.logm("Loading binary")
        ' Mode 1 sends the raw file through the port object's own doload and skips the encoding
        ' and reset below.
        If md = 1 Then
            Dim b2 As Byte() = File.ReadAllBytes(cbinary)
            Return d.com.doload(b2, 0)
        End If
        rslt = String.Empty
        ' b holds the file as read; bt holds its encoding, which needs 11 bytes per long.
        Dim b(33000) As Byte ' rslt img
        Dim bt(330000) As Byte 'tx img
        Dim l As Integer
        Try
            If Not File.Exists(cbinary) Then
                d.lresult.build = "Binary file could not be found" & vbCrLf & cbinary
                Return False
            End If
            Dim fs As New FileStream(cbinary, FileMode.Open, FileAccess.Read)
            l = fs.Read(b, 0, fs.Length)
            fs.Close()
        Catch ex As Exception
            Return False
        End Try
        'reset overrall buffer index and chksum for whole txfr'
        Dim txpointr As Integer
        chksum = 0
        'put in header packet type long and number of longs in packet
        store32(If(d.toEEPROM, If(extd.mode = 2, 3, 3), 1), bt, txpointr)
        store32(l / 4, bt, txpointr)
        Dim i As Int32
        For i = 0 To l - 1 Step 4
            Dim ui As UInt32 = BitConverter.ToUInt32(b, i)
            store32(ui, bt, txpointr)
        Next
        ' The trailing &HF9 is written without advancing txpointr, which is why togo adds one
        ' below.
        bt(txpointr) = &HF9 'checksum
        ' doReset clears and rewrites rslt, so the current text is saved and put back afterwards.
        Dim ss As String = rslt
        '1. Reset
        If Not doReset() Then
            Return False
        End If
        rslt = ss
        '3. send image
        d.lresult.logm("Downloading " & l & " bytes as " & txpointr)
        Dim togo, gone As Integer
        Dim sball As Integer = 500
        Dim delta, sleep, t2, t3 As Integer
        togo = txpointr + 1 'sending an extra byte bcos of HF9 sent in last packet
        Dim prog As Integer
        Dim sw As New Stopwatch
        sw.Start()
        ' EEPROM loads scale the progress denominator by 4.
        prog = If(d.toEEPROM, txpointr * 4, txpointr)
        Do
            If togo > sball Then
                ProgressD.upd("Downloading - ", -gone * 100 \ prog)
                If extd.stresult > 0 Then
                    Return False
                End If
                t2 = CInt(sw.ElapsedMilliseconds)
                com._port.write(bt, gone, sball)
                gone += sball
                togo -= sball
                t3 = CInt(sw.ElapsedMilliseconds)
                delta = t3 - t2
                ' Paces each 500-byte chunk to about 45 ms in total, sleeping 1 to 45 ms: a write
                ' taking 10 ms sleeps 35 ms, one taking 50 ms sleeps 1 ms.
                sleep = Math.Max(1, Math.Min(55, 45 - delta))
                d.lresult.logm(String.Format("Send:{0}ms sleep:{1}ms", delta, sleep))
                System.Threading.Thread.Sleep(sleep)
            Else
                ' The last chunk, under 500 bytes, includes the trailing &HF9.
                com._port.write(bt, gone, togo)
                Exit Do
            End If
        Loop
        d.lresult.logm("Sent " & txpointr & " bytes")
        '4. verify command 
        com._port.discardinbuffer()
        ' A RAM load waits for one reply; an EEPROM load waits for three in order, and a failure
        ' at Erase or Programming ends the function with the default False.
        If Not d.toEEPROM Then
            Dim result As Boolean
            result = looknfor(50, "Verify - ")
            Return result
        Else
            If looknfor(1001, "Erase - ") Then
                If looknfor(1001, "Programming - ") Then
                    Return looknfor(1001, "Verify - ")
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Polls the port b+1 times, 25 ms apart, and returns True on the first byte equal to 254 or
    ''' 255; other bytes are only logged. After each poll without a match it writes one 249 byte to
    ''' ask again. With b=50 this waits at least about 1.3 s, with b=1001 about 25 s. It returns
    ''' False early once extd.stresult is above zero.
    ''' </summary>
    Private Function looknfor(ByVal b As Integer, ByVal c As String) As Boolean
        Dim i, j, j2 As Integer
        Dim txar(1) As Byte
        txar(0) = 249
        ProgressD.upd(c, 1)
        d.lresult.logm("Waiting for response...")
        For j = 0 To b
            ProgressD.upd(Nothing, 1)
            Threading.Thread.Sleep(25)
            If extd.stresult > 0 Then
                Return False
            End If
            i = com._port.bytestoread
            If i > 0 Then
                j2 += i
                For k As Integer = 0 To i - 1
                    Dim r As Integer = com._port.readbyte()
                    If r = 254 Or r = 255 Then
                        d.lresult.logm("Received (" & r & ") after " & j & " Bytes=" & j2)
                        Return True
                    Else
                        d.lresult.logm("Received (" & r & ") after " & j & " Bytes=" & j2)
                    End If
                Next
            End If
            d.lresult.logm("Sending status request (249)...")
            Try
                com._port.write(txar, 0, 1)
            Catch ex As Exception
                d.lresult.logm("Sending status request (249)..." & ex.Message)
            End Try
            d.lresult.logm("Sent.")
        Next
        d.lresult.logm("Fail" & " Prompts=" & j & " Bytes=" & j2)
        Return False
    End Function

    ''' <summary>
    ''' Encodes a value LSB first as 11 bytes: ten bytes carry three bits each at bit positions 0, 3
    ''' and 6 over &amp;H92, then one byte carries the last two bits at 0 and 3 over &amp;HF2. For
    ''' n=5 the first byte is &amp;H92 Or 1 Or &amp;H40 = &amp;HD3, the next nine are &amp;H92 and
    ''' the last is &amp;HF2. bp moves past all 11 bytes.
    ''' </summary>
    Private Sub store32(ByVal n As UInt32, ByVal b As Byte(), ByRef bp As Integer)
        Dim i As Integer = 0
        Do
            Dim b1 As Byte = &H92 Or (n And 1) Or ((n And 2) << 2) Or ((n And 4) << 4)
            b(bp) = b1
            chksum += b1
            bp += 1
            n = n >> 3
            i += 1
        Loop While i <= 9
        Dim b2 As Byte = &HF2 Or (n And 1) Or ((n And 2) << 2)
        b(bp) = b2
        chksum += b2
        bp += 1
    End Sub

    ''' <summary>
    ''' Look for a propeller on the port.
    ''' Resets the propeller, determines its type, returns results in lresult structure
    ''' </summary>
    Public Overrides Function doReset() As Boolean
        ' A missing or closed port throws instead of returning False; callers must catch.
        If com Is Nothing Then
            Throw New Exception("No port open")
        End If
        If com._port Is Nothing Then
            Throw New Exception("Port not open")
        End If
        If Not com._port.isopen Then
            Throw New Exception("Port not open")
        End If
        rslt = String.Empty
        Dim i As Integer
        Dim t As Byte
        Dim rx0(500), tx0(509) As Byte
        d.lresult.logm("Reset propeller chip")
        ' DTR is held high for 15 ms, then low for 90 ms before the handshake starts.
        com._port.dtrenable = True
        System.Threading.Thread.Sleep(15)
        com._port.dtrenable = False
        System.Threading.Thread.Sleep(90)
        Dim dly As Byte = &H50 ' pattern for delay counter
        ' delay pattern generator
        For i = 0 To 499
            rx0(i) = dly And 1
            dly = ((dly << 1) And &HFE) Or (((dly >> 7) Xor (dly >> 5) Xor (dly >> 4) Xor (dly >> 1)) And 1)
        Next
        ' build bit-streaming transmit array
        tx0(0) = &HF9 ' send 250
        For i = 0 To 250
            ' After the leading &HF9, each bit becomes &HFE or &HFF.
            tx0(1 + i) = CByte(rx0(i) Or &HFE)
        Next
        ' Starting at tx0(251) the rest is &HF9, so the 509 bytes sent are one &HF9, 250 pattern
        ' bytes and 258 &HF9 bytes.
        For i = 250 To 508
            tx0(1 + i) = &HF9 'sent 258  
        Next
        com._port.discardinbuffer()
        If Not com._port.isopen Then
            Return False
        End If
        d.lresult.logm("Send 258 bytes ")
        com._port.write(tx0, 0, 509)
        i = 0
        ' Waits at most six 60 ms polls for all 258 reply bytes.
        Do Until com._port.bytestoread >= 258
            System.Threading.Thread.Sleep(60)
            i += 1
            If (extd.stresult > 0) Or (i > 5) Then
                Return False
            End If
        Loop
        d.lresult.logm("received 258 bytes ")
        ' tx0 is reused as the receive buffer.
        com._port.read(tx0, 0, 258)
        ' Each of the first 250 replies must match the continuing sequence rx0(250..499), encoded
        ' as &HFE or &HFF.
        For i = 0 To 249
            If CByte(rx0(i + 250) Or &HFE) <> tx0(i) Then
                Return False
            End If
        Next
        Dim t1 As Integer
        ' The last 8 replies form the version LSB first, with 255 counting as a 1 bit; if only
        ' tx0(250) is 255, t1 ends as 1.
        For i = 0 To 7
            t1 = t1 >> 1
            t = tx0(250 + i)
            If t = 255 Then
                t1 = t1 Or &H80
            End If
        Next
        rslt = rslt & d.name & " Chip version " & t1 & " found on " & d.portd.name
        d.lresult.logm(rslt)
        d.lresult.found = True
        Return True
    End Function

    Public Overrides Function getDocs() As Boolean
        rslt = docstr
        Return True
    End Function
    ''' <summary>
    ''' Returns the first existing file made by joining each directory with e, or Nothing if none
    ''' exists.
    ''' </summary>
    Private Function findexec(ByVal paths As List(Of String), ByVal e As String) As String
        Dim np As String
        For Each i As String In paths
            np = Globals.pcmb(i, e)
            If File.Exists(np) Then Return np
        Next
        Return Nothing
    End Function
    Public Overrides Function compile(ByRef didcom As Boolean) As Boolean
        ' A .binary name is taken as an already built image.
        If Me.fn.EndsWith(".binary") Then
            'User must supply a loadable binary file name
            Me.cbinary = Me.fn
            Return True
        End If
        Dim fno = IO.Path.GetFileName(fn)
        ' The cPropGCC instance stays in GCCcompiler so that loadimg loads through it.
        If fn.EndsWith(".cpp") Then ' alternative compiler
            GCCcompiler = New cPropGCC
            d.lresult.Compile = GCCcompiler.loadc(rslt, fn, d.lresult.dbgfile, Me.cbinary)

            Return d.lresult.Compile.Error = String.Empty
        End If
        'Setup lib dirs etc
        If extd.mode <> 2 Then
            With extd.ldir
                .Clear()
                .Add(Globals.pcmb(extd.appdir, "lib") & Path.DirectorySeparatorChar)
                .Add(extd.dir & Path.DirectorySeparatorChar)
                .Add(extd.getdir(fn) & Path.DirectorySeparatorChar)
                .Add(extd.parallaxDir)
            End With
        End If
        ' A unique temp name per compile; the compiler also writes a listing next to it with a
        ' .dat suffix.
        cbinary = Path.GetTempPath & Guid.NewGuid.ToString() & ".binary"
        Dim bin2 = cbinary & ".dat"
        Try
            If File.Exists(cbinary) Then File.Delete(cbinary)
            If File.Exists(bin2) Then File.Delete(bin2)
        Catch ex As Exception

        End Try
        Dim argl As New List(Of String)
        ' A debug build compiles the copy with the debugger's code, as View Code with Debug Support shows it.
        Dim src As String = fn
        ' When instrument returns True the compile stops with False; src may be replaced by the
        ' instrumented copy.
        If wDBg AndAlso DirectCast(adb, debuglogic).instrument(True, src, fn) Then Return False
        argl.Add(src)
        argl.AddRange(split("-l |lbase", "|"))
        argl.Add(cbinary)
        For Each p As String In extd.ldir
            argl.Add("-L")
            argl.Add(p)
        Next
        Dim wd As String = Directory.GetCurrentDirectory
        ' The working directory is switched only for the compile and restored after it.
        Directory.SetCurrentDirectory(extd.ldir(0))
        Tracer("Compile", 0)
        Tracer("to " & cbinary, 0)
        Dim s As String = Homespun.Blah.comp(argl.ToArray)
        Tracer("Result " & s, 0)
        Directory.SetCurrentDirectory(wd)
        d.lresult.Compile.Error = s
        ' A non-empty result is an error text; the resource pattern's groups give file, line,
        ' column, length and message.
        If s > String.Empty Then
            Dim m As Match = Regex.Match(s.Replace(vbCr, String.Empty), My.Resources.dowp)
            If m.Success Then
                With d.lresult
                    Dim ff As String = m.Groups(1).Value
                    Dim fp As String = findexec(extd.ldir, ff)
                    If fp IsNot Nothing Then
                        Dim line, charn, nc, pos As Integer
                        Dim Lines() As String
                        line = vali(m.Groups(2).Value)
                        charn = vali(m.Groups(3).Value)
                        nc = vali(m.Groups(4).Value)
                        ' A reported length of 0 becomes a 5-character highlight.
                        nc = If(nc = 0, 5, nc)
                        Lines = IO.File.ReadAllLines(fp)
                        .Compile.Filename = fp
                        Dim txt As String = IO.File.ReadAllText(fp)
                        For i As Integer = 0 To line - 2
                            pos = txt.IndexOf(vblf, pos) + 1 ' past this line's end, lf or cr lf
                        Next
                        pos += charn
                        .Compile.ByteStart = pos
                        .Compile.ByteLength = nc
                        ' line becomes zero-based here; l1 to l3 are the lines before, at and
                        ' after it.
                        .Compile.line = line - 1
                        .Compile.Error = m.Groups(5).Value
                        ' Detail keeps every line after the first; a single-line result is kept
                        ' whole.
                        Dim ll As String() = split(s, vbCrLF)
                        If ll.Length > 1 Then
                            For l As Integer = 1 To ll.Length - 1
                                .Compile.Detail &= ll(l) & vbCrLF
                            Next
                        Else
                            .Compile.Detail = s
                        End If
                        .Compile.l1 = If(.Compile.line > 0, Lines(.Compile.line - 1), String.Empty)
                        .Compile.l2 = Lines(.Compile.line)
                        .Compile.l3 = If(.Compile.line + 1 < Lines.Length, Lines(.Compile.line + 1), String.Empty)
                    End If
                End With
            End If
        Else
            extd.spinObject = New TreeNode(fno) With {.Name = fn, .Tag = fn}
            Dim lines() As String = File.ReadAllLines(bin2)
            Dim m As Match
            Tracer("After compiling bin2 there are " & lines.Length, 0)
            ' mx is 32767, the top used for the Vars count.
            Dim mx As Integer = Integer.MaxValue And 32767
            Dim db, de, dc As Integer
            Dim j As Integer
            If lines.Length > 5 Then
                For j = 3 To 5
                    m = Regex.Match(lines(j), "^.+[0-9] at ([0-9a-f]+)[a-z: ]*<([0-9a-f]+)>")
                    Select Case j
                        Case 3
                            db = myval(m)
                        Case 4
                            dc = myval(m)
                        Case 5
                            de = myval(m)
                    End Select
                Next
                Tracer("End of Code:", 0)
                ' Sizes in longs: db=16, dc=400, de=1200 give Data 96, Code 200 and Vars
                ' (32767-1200)\4 = 7891.
                extd.compileInfo = String.Format("Data:{0:d}  Code:{1:d}  Vars:{2:d} {3}", (dc - db) \ 4, (de - dc) \ 4, (mx - de) \ 4, vbCrLF)
            Else
                extd.compileInfo = "Too few lines in compiled list file"
            End If
            ' j carries on from 6 after the loop above, or from 0 when the listing was too short.
            For j = j To lines.Length - 2 ' process the tree in bin2
                If lines(j).EndsWith("'>") Then
                    ' A line ending in "'>" is followed by the object's name after two leading
                    ' characters; j skips both lines.
                    Dim objname As String = lines(j + 1).Substring(2).Trim
                    j += 2
                    Dim nn As New TreeNode(objname)
                    ' The node's Name is the file found in the lib directories, or Nothing if it
                    ' is not found.
                    nn.Name = findexec(extd.ldir, objname)
                    extd.spinObject.Nodes.Add(nn)
                End If
            Next
        End If
        Tracer("Binary:" & cbinary & If(File.Exists(cbinary), " exists", " missing"), 0)
        didcom = True
        If File.Exists(bin2) Then File.Delete(bin2)
        If extd.mode = 0 Then
            mobjects.clr()
            mobjects.updt(extd.compileInfo & vbCrLF)
            mobjects.upd()
        End If
        ' A list-only request reports success even when the compile failed.
        If d.how = doS.lst Then Return True
        Return d.lresult.Compile.Error = String.Empty
    End Function

    ''' <summary>
    ''' Joins the two hex groups as (second &lt;&lt; 8) + first: "10" and "02" give &amp;H210 = 528.
    ''' A failed match or bad hex gives 0.
    ''' </summary>
    Private Function myval(ByVal m As Match) As Integer
        Try
            If m.Success Then
                Dim b As UInt32 = Convert.ToUInt32(m.Groups(1).Value, 16)
                Dim a As UInt32 = Convert.ToUInt32(m.Groups(2).Value, 16)
                Return CInt((a << 8) + b)
            End If
        Catch

        End Try
        Return 0
    End Function
    Public Overrides Function rmcompile() As Boolean
        If File.Exists(cbinary) Then
            File.Delete(cbinary)
        End If
    End Function
    ''' <summary>
    ''' Puts the whole compiled image into rslt as Base64.
    ''' </summary>
    Public Overrides Function img2string() As Boolean
        Dim fs As New FileStream(cbinary, FileMode.Open, FileAccess.Read)
        Dim b(fs.Length - 1) As Byte
        fs.Read(b, 0, fs.Length)
        fs.Close()
        rslt = Convert.ToBase64String(b)
        Return True
    End Function
    ''' <summary>
    ''' rslt must hold the destination path; the image is moved there, not copied.
    ''' </summary>
    Public Overrides Function img2file() As Boolean
        IO.File.Move(cbinary, rslt)
        Return True
    End Function
End Class
