Imports System.IO.Ports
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
''' The serial port a link talks through. OpenStream reads in the background into the caller's
''' buffer: gotdata gets the count of bytes in the buffer and leaves in it how many it did not use
''' (they stay at the start of the buffer); goterr gets a SerialError code, or -1 when the port
''' failed.
''' </summary>
Public Class portc
    Public Delegate Sub iod(ByRef n As Integer)

    Private sp As SerialPort
    Private reader As Thread
    Private streaming As Boolean
    ''' <summary>Why the port could not be opened.</summary>
    Public lasterror As String = String.Empty

    Public Sub New(ByVal name As String, ByVal baud As Integer)
        sp = New SerialPort(name, If(baud > 0, baud, 115200))
        sp.ReadTimeout = 50
        sp.WriteTimeout = 2000
    End Sub

    ''' <summary>Opens the port; False (with lasterror) when it can't be opened.</summary>
    Public Function open() As Boolean
        Try
            If Not sp.IsOpen Then sp.Open()
            Return True
        Catch ex As Exception
            lasterror = String.Format("Can't open {0}: {1}", sp.PortName, ex.Message)
            Return False
        End Try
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
        Return sp.BytesToRead
    End Function

    Public Function isopen() As Boolean
        Return sp.IsOpen
    End Function

    ''' <summary>
    ''' Opens the port at baud (if not open yet) and reads in the background into buf; a stream
    ''' already running is replaced.
    ''' </summary>
    Public Sub OpenStream(ByVal gotdata As iod, ByVal goterr As iod, ByVal baud As Integer, ByVal buf() As Byte)
        stopstream()
        If baud > 0 AndAlso sp.BaudRate <> baud Then sp.BaudRate = baud
        If Not sp.IsOpen Then sp.Open()
        streaming = True
        reader = New Thread(Sub() readloop(gotdata, goterr, buf))
        reader.IsBackground = True
        reader.Start()
    End Sub

    Private Sub readloop(ByVal gotdata As iod, ByVal goterr As iod, ByVal buf() As Byte)
        Dim fill As Integer
        While streaming
            Dim n As Integer
            If fill >= buf.Length Then
                ' Nothing of a full buffer was used: the input is dropped.
                fill = 0
                Dim e As Integer = SerialError.RXOver
                If goterr IsNot Nothing Then goterr(e)
            End If
            Try
                n = sp.Read(buf, fill, buf.Length - fill)
            Catch ex As TimeoutException
                Continue While
            Catch ex As Exception
                If streaming Then
                    streaming = False
                    Dim e As Integer = -1
                    If goterr IsNot Nothing Then goterr(e)
                End If
                Exit While
            End Try
            If n <= 0 Then Continue While
            fill += n
            If gotdata IsNot Nothing Then gotdata(fill)
            fill = Math.Max(0, Math.Min(fill, buf.Length))
        End While
    End Sub

    Private Sub stopstream()
        streaming = False
        If reader IsNot Nothing AndAlso reader IsNot Thread.CurrentThread Then reader.Join(1000)
        reader = Nothing
    End Sub

    Public Sub close()
        stopstream()
        Try
            If sp.IsOpen Then sp.Close()
        Catch ex As Exception
        End Try
    End Sub

    Public Sub discardinbuffer()
        sp.DiscardInBuffer()
    End Sub

    ''' <summary>Writes the first n bytes of b and pushes them out; n is set to 0 (the buffer is free again).</summary>
    Public Sub flush(ByVal b() As Byte, ByRef n As Integer)
        If n > 0 Then sp.Write(b, 0, n)
        n = 0
        flushout()
    End Sub

    ''' <summary>Pushes what was written out on the wire.</summary>
    Friend Sub flushout()
        sp.BaseStream.Flush()
    End Sub

    ''' <summary>Reads n bytes into b at off, waiting up to a second for them; returns how many came.</summary>
    Public Function read(ByVal b() As Byte, ByVal off As Integer, ByVal n As Integer) As Integer
        Dim got As Integer
        Dim sw As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew
        While got < n AndAlso sw.ElapsedMilliseconds < 1000
            Try
                got += sp.Read(b, off + got, n - got)
            Catch ex As TimeoutException
            End Try
        End While
        Return got
    End Function

    ''' <summary>The next byte, or -1 when none came in time.</summary>
    Public Function readbyte() As Integer
        Try
            Return sp.ReadByte()
        Catch ex As TimeoutException
            Return -1
        End Try
    End Function

    Public Sub write(ByVal b() As Byte, ByVal off As Integer, ByVal n As Integer)
        sp.Write(b, off, n)
    End Sub
End Class
