Imports System.IO.Ports
Imports System.IO
Imports System.Threading

''' <summary>
''' A serial port as the program knows it: the device name (port), the name the user gave it, its
''' speed, its Bluetooth timing ("rx,tx", empty for a wired port) and whether auto detection tries it.
''' Its settings string is "port;name;baud;bluetooth;auto".
''' </summary>
Public Class portd
    Public name As String = String.Empty
    Public port As String = String.Empty
    Public portbaud As Integer = 115200
    Public bluetooth As String = String.Empty
    Public description As String = String.Empty
    Public includeInAuto As Boolean = True
    ''' <summary>The port exists on this machine now (set by portlC.refresh).</summary>
    Public present As Boolean

    Public Sub New()
    End Sub

    Public Sub New(ByVal name As String, ByVal port As String)
        Me.name = name
        Me.port = port
    End Sub

    ''' <summary>Text of the port in the port lists.</summary>
    Public ReadOnly Property list() As String
        Get
            Dim s As String = If(name = String.Empty OrElse name = port, port, String.Format("{0} ({1})", name, port))
            If description > String.Empty Then s &= " - " & description
            Return s
        End Get
    End Property

    ''' <summary>The port's settings string.</summary>
    Public Function cfg() As String
        Return String.Join(";", New String() {port, name, portbaud.ToString, bluetooth, If(includeInAuto, "1", "0")})
    End Function

    ''' <summary>A port from its settings string; missing fields keep their defaults.</summary>
    Friend Shared Function parse(ByVal s As String) As portd
        Dim p As New portd
        Dim f() As String = If(s, String.Empty).Split(";"c)
        p.port = f(0).Trim
        p.name = If(f.Length > 1, f(1), p.port)
        If f.Length > 2 AndAlso vali(f(2)) > 0 Then p.portbaud = vali(f(2))
        If f.Length > 3 Then p.bluetooth = f(3)
        If f.Length > 4 Then p.includeInAuto = f(4) <> "0"
        Return p
    End Function

    ''' <summary>
    ''' The port a settings string names: the auto-detect port (extd.autobot) for an empty string,
    ''' "AUTO" or the autobot's own port, the known port of that device name, else a new port with the
    ''' stored settings.
    ''' </summary>
    Public Shared Function findcfg(ByVal s As String) As portd
        Dim p As portd = parse(s)
        If extd IsNot Nothing Then
            Dim a As portd = extd.autobot
            If a IsNot Nothing AndAlso (p.port = String.Empty OrElse String.Equals(p.port, "AUTO", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(p.port, a.port, StringComparison.OrdinalIgnoreCase)) Then Return a
            Dim k As portd = Nothing
            If extd.portlist IsNot Nothing AndAlso extd.portlist.d.TryGetValue(p.port, k) Then Return k
        End If
        Return p
    End Function
End Class

''' <summary>
''' The serial ports the program knows: those stored in the settings string and those present on
''' this machine. The settings string is "auto" or "manual" (the auto mode), then each port's
''' settings, separated by "|".
''' </summary>
Public Class portlC
    ''' <summary>Auto mode: a link tries every port of list, the chosen one first.</summary>
    Public isautomode As Boolean = True
    ''' <summary>Every known port by device name.</summary>
    Public d As New Dictionary(Of String, portd)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>The ports auto detection tries: present and included in auto, by device name.</summary>
    Public list As New List(Of portd)

    Public Sub New(ByVal cfg As String)
        refresh(cfg)
    End Sub

    ''' <summary>The settings string of the auto mode and every known port.</summary>
    Public ReadOnly Property text() As String
        Get
            Dim l As New List(Of String)
            l.Add(If(isautomode, "auto", "manual"))
            For Each p As portd In d.Values
                l.Add(p.cfg())
            Next
            Return String.Join("|", l.ToArray)
        End Get
    End Property

    ''' <summary>
    ''' Takes the stored settings from cfg (known ports keep their identity) and looks again which
    ''' ports are present: those the system lists, and stored ones whose device file exists (ports
    ''' the system does not list, such as Bluetooth ports on Mono).
    ''' </summary>
    Public Sub refresh(ByVal cfg As String)
        For Each s As String In If(cfg, String.Empty).Split("|"c)
            If s = String.Empty Then Continue For
            Select Case s.ToLower
                Case "auto" : isautomode = True
                Case "manual" : isautomode = False
                Case Else
                    Dim p As portd = portd.parse(s)
                    If p.port = String.Empty Then Continue For
                    Dim k As portd = Nothing
                    If d.TryGetValue(p.port, k) Then
                        k.name = p.name
                        k.portbaud = p.portbaud
                        k.bluetooth = p.bluetooth
                        k.includeInAuto = p.includeInAuto
                    Else
                        d(p.port) = p
                    End If
            End Select
        Next
        For Each p As portd In d.Values
            p.present = False
        Next
        Dim names() As String = New String() {}
        Try
            names = SerialPort.GetPortNames()
        Catch ex As Exception
            Tracer("port list: " & ex.Message, 1)
        End Try
        For Each n As String In names
            If Not d.ContainsKey(n) Then d(n) = New portd(n, n)
            d(n).present = True
        Next
        For Each p As portd In d.Values
            If Not p.present AndAlso p.port.StartsWith("/") AndAlso IO.File.Exists(p.port) Then p.present = True
        Next
        list = d.Values.Where(Function(p) p.present AndAlso p.includeInAuto).OrderBy(Function(p) p.port, StringComparer.OrdinalIgnoreCase).ToList
    End Sub
End Class
''' <summary>
''' The serial port a link talks through. A background reader takes what arrives: before OpenStream
''' it is kept for read, readbyte and bytestoread; after OpenStream it goes into the caller's buffer
''' and gotdata gets the count of bytes in the buffer and leaves in it how many it did not use (the
''' caller keeps those at the start of the buffer). goterr gets a SerialError code, or -1 when the
''' port failed. A port without modem lines that SerialPort refuses to open (a pseudo-terminal, as
''' made by socat for a device on the network, on Mono) is opened as a plain device file, read
''' once poll shows input, so that its reader ends when it is closed.
''' </summary>
Public Class portc
    Public Delegate Sub iod(ByRef n As Integer)
    Private Structure pollfd
        Public fd As Integer
        Public events As Short
        Public revents As Short
    End Structure
    Private Declare Function poll Lib "libc" (ByRef p As pollfd, ByVal n As UInteger, ByVal ms As Integer) As Integer
    Private Declare Function realpath Lib "libc" (ByVal path As String, ByVal resolved() As Byte) As IntPtr

    Private ReadOnly sp As SerialPort
    Private rd As Stream
    Private wr As Stream
    Private pump As Thread
    Private running As Boolean
    ''' <summary>Received bytes not yet read (no stream running).</summary>
    Private ReadOnly q As New Queue(Of Byte)
    Private gotdata As iod
    Private goterr As iod
    Private sbuf() As Byte
    Private fill As Integer
    ''' <summary>Why the port could not be opened.</summary>
    Public lasterror As String = String.Empty

    Public Sub New(ByVal name As String, ByVal baud As Integer)
        sp = New SerialPort(name, If(baud > 0, baud, 115200))
        sp.ReadTimeout = 50
        sp.WriteTimeout = 2000
    End Sub

    ''' <summary>Opens the port; False (with lasterror) when it can't be opened.</summary>
    Public Function open() As Boolean
        If running Then Return True
        If rd IsNot Nothing Then close()
        Try
            ' SerialPort fails on a pseudo-terminal and leaves it open (until a GC), so such a port goes to the plain files at once.
            Dim b(4095) As Byte
            If File.Exists(sp.PortName) AndAlso realpath(sp.PortName, b) <> IntPtr.Zero AndAlso Text.Encoding.ASCII.GetString(b).StartsWith("/dev/pts/") Then Throw New IOException("a pseudo-terminal")
            sp.Open()
            rd = sp.BaseStream
            wr = rd
        Catch ex As Exception
            If TypeOf ex Is IOException AndAlso File.Exists(sp.PortName) Then
                Try
                    rd = New FileStream(sp.PortName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
                    wr = New FileStream(sp.PortName, FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
                Catch ex2 As Exception
                    rd = Nothing
                End Try
            End If
            If rd Is Nothing Then
                lasterror = String.Format("Can't open {0}: {1}", sp.PortName, ex.Message)
                Return False
            End If
        End Try
        running = True
        pump = New Thread(AddressOf readloop)
        pump.IsBackground = True
        pump.Start()
        Return True
    End Function

    Public Property baudrate() As Integer
        Get
            Return sp.BaudRate
        End Get
        Set(ByVal value As Integer)
            sp.BaudRate = value
        End Set
    End Property

    Public Property dtrenable() As Boolean
        Get
            Return sp.DtrEnable
        End Get
        Set(ByVal value As Boolean)
            sp.DtrEnable = value
        End Set
    End Property

    Public ReadOnly Property portname() As String
        Get
            Return sp.PortName
        End Get
    End Property

    Public Function bytestoread() As Integer
        SyncLock q
            Return q.Count
        End SyncLock
    End Function

    Public Function isopen() As Boolean
        Return running
    End Function

    ''' <summary>Opens the port at baud (if not open yet) and hands what arrives from now on to gotdata, in buf.</summary>
    Public Sub OpenStream(ByVal gotdata As iod, ByVal goterr As iod, ByVal baud As Integer, ByVal buf() As Byte)
        If baud > 0 AndAlso sp.BaudRate <> baud Then sp.BaudRate = baud
        If Not open() Then Throw New IOException(lasterror)
        SyncLock q
            Me.goterr = goterr
            sbuf = buf
            fill = 0
            Me.gotdata = gotdata
            If q.Count > 0 Then
                Dim t() As Byte = q.ToArray
                q.Clear()
                deliver(t, t.Length)
            End If
        End SyncLock
    End Sub

    Private Sub readloop()
        Dim t(4095) As Byte
        While running
            Dim n As Integer
            Try
                Dim f As FileStream = TryCast(rd, FileStream)
                If f IsNot Nothing Then
                    Dim p As New pollfd With {.fd = f.SafeFileHandle.DangerousGetHandle.ToInt32, .events = 1}
                    If poll(p, 1, 50) <= 0 Then Continue While
                End If
                n = rd.Read(t, 0, t.Length)
            Catch ex As TimeoutException
                Continue While
            Catch ex As Exception
                n = 0
            End Try
            If n <= 0 Then
                ' The port went away (or was closed).
                If running Then
                    running = False
                    Dim e As Integer = -1
                    If goterr IsNot Nothing Then goterr(e)
                End If
                Exit While
            End If
            SyncLock q
                deliver(t, n)
            End SyncLock
        End While
    End Sub

    ''' <summary>Takes n received bytes: into the queue, or into the stream buffer and on to gotdata.</summary>
    Private Sub deliver(ByVal t() As Byte, ByVal n As Integer)
        If gotdata Is Nothing Then
            For i As Integer = 0 To n - 1
                q.Enqueue(t(i))
            Next
            Monitor.PulseAll(q)
            Return
        End If
        Dim p As Integer
        While p < n
            If fill >= sbuf.Length Then
                ' Nothing of a full buffer was used: its input is dropped.
                fill = 0
                Dim e As Integer = SerialError.RXOver
                If goterr IsNot Nothing Then goterr(e)
            End If
            Dim c As Integer = Math.Min(n - p, sbuf.Length - fill)
            Buffer.BlockCopy(t, p, sbuf, fill, c)
            fill += c
            p += c
            gotdata(fill)
            fill = Math.Max(0, Math.Min(fill, sbuf.Length))
        End While
    End Sub

    Public Sub close()
        running = False
        SyncLock q
            gotdata = Nothing
            goterr = Nothing
            q.Clear()
        End SyncLock
        If pump IsNot Nothing AndAlso pump IsNot Thread.CurrentThread Then pump.Join(200)
        Try
            If sp.IsOpen Then sp.Close()
            If rd IsNot Nothing Then rd.Close()
            If wr IsNot Nothing Then wr.Close()
        Catch ex As Exception
        End Try
        rd = Nothing
        wr = Nothing
    End Sub

    Public Sub discardinbuffer()
        SyncLock q
            q.Clear()
        End SyncLock
        If sp.IsOpen Then sp.DiscardInBuffer()
    End Sub

    ''' <summary>Writes the first n bytes of b; n is set to 0 (the buffer is free again).</summary>
    Public Sub flush(ByVal b() As Byte, ByRef n As Integer)
        If n > 0 Then write(b, 0, n)
        n = 0
    End Sub

    ''' <summary>Pushes what was written out on the wire.</summary>
    Friend Sub flushout()
        If wr IsNot Nothing Then wr.Flush()
    End Sub

    ''' <summary>Reads n bytes into b at off, waiting up to a second for them; returns how many came.</summary>
    Public Function read(ByVal b() As Byte, ByVal off As Integer, ByVal n As Integer) As Integer
        Dim until As Date = Date.Now.AddSeconds(1)
        SyncLock q
            While q.Count < n
                Dim w As TimeSpan = until - Date.Now
                If w <= TimeSpan.Zero Then Exit While
                Monitor.Wait(q, w)
            End While
            Dim c As Integer = Math.Min(n, q.Count)
            For i As Integer = 0 To c - 1
                b(off + i) = q.Dequeue()
            Next
            Return c
        End SyncLock
    End Function

    ''' <summary>The next byte, or -1 when none came within a second.</summary>
    Public Function readbyte() As Integer
        Dim b(0) As Byte
        If read(b, 0, 1) = 0 Then Return -1
        Return b(0)
    End Function

    Public Sub write(ByVal b() As Byte, ByVal off As Integer, ByVal n As Integer)
        If wr Is Nothing Then Throw New InvalidOperationException(String.Format("{0} is not open", sp.PortName))
        wr.Write(b, off, n)
        wr.Flush()
    End Sub
End Class
