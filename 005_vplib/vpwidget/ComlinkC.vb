''' <summary>
''' Base of the device links (serial protocols). A link belongs to one device (myd), talks through
''' one serial port (_port), receives into b and stages output in bout. The subclasses decode their
''' protocol in the portc.iod callback they pass to OpenStream and leave the device cfg lines in cfg.
''' </summary>
Public Class ComlinkC
    Public myd As compilerC
    Public _port As portc
    Public memp As Integer
    ''' <summary>Receive buffer, filled by the port's background reader.</summary>
    Public b(65535) As Byte
    ''' <summary>Transmit buffer.</summary>
    Public bout(65535) As Byte
    ''' <summary>Cfg lines received from the device; Nothing until the device has sent them.</summary>
    Public cfg() As String
    Public iomode As Integer
    Public conduitstate As Integer
    Public hasV As Boolean
    Public newV As Integer
    Public mempos As Integer
    Public decodeMax As Integer
    Public decodeN As Integer
    Public packetMax As Integer
    Public packetn As Integer
    Public bytesRcv As Integer
    Public topen As Boolean
    Public overrun As Integer

    ''' <summary>The device reports its program position (e.g. the line it halted on).</summary>
    Public Sub doupdhere(ByVal v As Integer)
        extd.here = v
    End Sub

    ''' <summary>
    ''' Starts the receive stream in cfg mode (iomode 1) and waits for a fresh device cfg; the device
    ''' counts as connected when it came. lresult.connectid tells the linker the outcome: -1 none, 1
    ''' a cfg other than the one in use (extd.cfgcurrent), 0 the same one.
    ''' </summary>
    Public Function connect() As Boolean
        iomode = 1
        cfg = Nothing
        myd.lresult.connectid = -1
        InitStream()
        If Not havecfg() Then Return False
        Dim cur() As String = If(extd Is Nothing, Nothing, extd.cfgcurrent)
        Dim same As Boolean = If(cfg Is Nothing OrElse cur Is Nothing, cfg Is cur, cfg.SequenceEqual(cur))
        myd.lresult.connectid = If(same, 0, 1)
        myd.connected = True
        If myd.portd IsNot Nothing Then myd.connectstr = myd.portd.name
        Return True
    End Function

    ''' <summary>Pushes what was written to the port out on the wire.</summary>
    Public Sub Flush()
        If _port IsNot Nothing AndAlso _port.isopen Then _port.flushout()
    End Sub

    ''' <summary>Stops decoding: incoming data is ignored until the stream mode is set again.</summary>
    Public Sub pause()
        iomode = 0
    End Sub

    ''' <summary>
    ''' Error callback of the port (portc.iod): n is the System.IO.Ports.SerialError code, or -1 when
    ''' the port failed. Lost input (overrun, buffer overflow) is counted in overrun.
    ''' </summary>
    Public Sub doerr(ByRef n As Integer)
        Select Case n
            Case IO.Ports.SerialError.Overrun, IO.Ports.SerialError.RXOver
                overrun += 1
            Case -1
                If myd IsNot Nothing Then myd.connected = False
        End Select
        Tracer("port error " & n, 1)
    End Sub

    ''' <summary>
    ''' Moves the write index of the sample ring on by one packet; at the end of the ring it starts
    ''' again at 0 and the ring counts as wrapped.
    ''' </summary>
    Public Sub updateidx()
        With myd.dat
            Dim size As Integer = If(.maxInts > 0, .maxInts, If(.vals Is Nothing, 0, .vals.Length))
            .nowintidx += .intspacket
            If .nowintidx + .intspacket > size Then
                .nowintidx = 0
                .wrapped = True
            End If
        End With
    End Sub

    ''' <summary>Resets the link's receive state and counters (a new cfg was taken).</summary>
    Public Sub initdata()
        hasV = False
        newV = 0
        mempos = 0
        memp = 0
        decodeMax = 0
        decodeN = 0
        packetMax = 0
        packetn = 0
        bytesRcv = 0
        overrun = 0
    End Sub

    ''' <summary>Copies len bytes of the receive buffer from src to dst at byte offset off.</summary>
    Public Sub copy(ByVal src As Integer, ByVal dst As Array, ByVal off As Integer, ByVal len As Integer)
        Buffer.BlockCopy(b, src, dst, off, len)
    End Sub

    Public Overridable Sub Close()
        If _port IsNot Nothing Then _port.close()
        If myd IsNot Nothing Then myd.connected = False
    End Sub

    Public Overridable Function doload(ByVal bi() As Byte, ByVal dest As Integer) As Boolean
        Return False
    End Function

    ''' <summary>Waits up to two seconds for the device cfg; a failure reported meanwhile (extd.stresult) ends the wait.</summary>
    Public Overridable Function havecfg() As Boolean
        For i As Integer = 0 To 40
            If cfg IsNot Nothing Then Return True
            If extd IsNot Nothing AndAlso extd.stresult > 0 Then Return False
            Threading.Thread.Sleep(50)
        Next
        Return cfg IsNot Nothing
    End Function

    Public Overridable Sub InitStream()
    End Sub

    ''' <summary>
    ''' Opens the serial port of pt at its baud rate. A port that can't be opened gives False and its
    ''' reason goes to the device's load log.
    ''' </summary>
    Public Overridable Function open(ByVal pt As portd) As Boolean
        If _port IsNot Nothing Then _port.close()
        _port = New portc(pt.port, pt.portbaud)
        If _port.open() Then Return True
        If myd IsNot Nothing Then myd.lresult.logm(_port.lasterror)
        Return False
    End Function

    Public Overridable Function Read(ByVal addr As Integer, ByRef res As Integer) As Boolean
        Return False
    End Function

    Public Overridable Sub Send(ByVal bp As Integer, ByVal sI As Integer, Optional ByVal doflush As Boolean = False)
    End Sub

    Public Overridable Sub Sendcmd(ByVal sI As Byte, Optional ByVal doflush As Boolean = False)
    End Sub

    Public Overridable Sub Sendterm(ByVal sI As Byte, Optional ByVal doflush As Boolean = False)
    End Sub

    Public Overridable Function tostr() As String
        Return [GetType]().Name
    End Function
End Class
