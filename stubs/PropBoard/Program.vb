' Starts the Propeller board / PropScope card stand-in (PtyBoard.vb) where the program's port scan
' finds it: PropBoard.exe [scope] [/dev/ttyUSB<n>]; without a port it takes the first free
' /dev/ttyUSB<n>. It holds the master of a pseudo-terminal itself (socat can't tell it when the
' program opens and closes the port) and links the terminal there. Each time the program opens the
' port the board starts afresh, as a reset does; its hub memory stays. Ctrl+C removes the link.
Imports System.Runtime.InteropServices

Module Program
    Private Structure pollfd
        Public fd As Integer
        Public events As Short
        Public revents As Short
    End Structure
    Private Declare Function posix_openpt Lib "libc" (ByVal flags As Integer) As Integer
    Private Declare Function grantpt Lib "libc" (ByVal fd As Integer) As Integer
    Private Declare Function unlockpt Lib "libc" (ByVal fd As Integer) As Integer
    Private Declare Function ptsname Lib "libc" (ByVal fd As Integer) As IntPtr
    Private Declare Function tcgetattr Lib "libc" (ByVal fd As Integer, ByVal t() As Byte) As Integer
    Private Declare Sub cfmakeraw Lib "libc" (ByVal t() As Byte)
    Private Declare Function tcsetattr Lib "libc" (ByVal fd As Integer, ByVal act As Integer, ByVal t() As Byte) As Integer
    Private Declare Function tcflush Lib "libc" (ByVal fd As Integer, ByVal q As Integer) As Integer
    Private Declare Function poll Lib "libc" (ByRef p As pollfd, ByVal n As UInteger, ByVal ms As Integer) As Integer
    Private Declare Function symlink Lib "libc" (ByVal target As String, ByVal link As String) As Integer
    Private Declare Function cread Lib "libc" Alias "read" (ByVal fd As Integer, ByVal b() As Byte, ByVal n As IntPtr) As IntPtr
    Private Declare Function cwrite Lib "libc" Alias "write" (ByVal fd As Integer, ByVal b() As Byte, ByVal n As IntPtr) As IntPtr

    ''' <summary>The pty master as a stream; a read once the program has closed the port fails.</summary>
    Private Class master
        Inherits Stream
        Public fd As Integer
        Public Overrides Function Read(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer
            Dim b(count - 1) As Byte, n As Integer
            Do
                n = CInt(cread(fd, b, New IntPtr(count)))
            Loop While n < 0 AndAlso Marshal.GetLastWin32Error = 4 ' EINTR
            If n <= 0 Then Throw New IOException("port closed")
            Array.Copy(b, 0, buffer, offset, n)
            Return n
        End Function
        Public Overrides Sub Write(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer)
            Dim b() As Byte = buffer.Skip(offset).Take(count).ToArray
            While b.Length > 0
                Dim n As Integer = CInt(cwrite(fd, b, New IntPtr(b.Length)))
                If n < 0 AndAlso Marshal.GetLastWin32Error <> 4 Then Throw New IOException("port closed")
                b = b.Skip(Math.Max(n, 0)).ToArray
            End While
        End Sub
        Public Overrides Sub Flush()
        End Sub
        Public Overrides ReadOnly Property CanRead As Boolean = True
        Public Overrides ReadOnly Property CanWrite As Boolean = True
        Public Overrides ReadOnly Property CanSeek As Boolean = False
        Public Overrides ReadOnly Property Length As Long
            Get
                Throw New NotSupportedException
            End Get
        End Property
        Public Overrides Property Position As Long
            Get
                Throw New NotSupportedException
            End Get
            Set(ByVal value As Long)
                Throw New NotSupportedException
            End Set
        End Property
        Public Overrides Function Seek(ByVal offset As Long, ByVal origin As SeekOrigin) As Long
            Throw New NotSupportedException
        End Function
        Public Overrides Sub SetLength(ByVal value As Long)
            Throw New NotSupportedException
        End Sub
    End Class

    Sub Main(ByVal args() As String)
        Dim scope As Boolean = args.Contains("scope")
        Dim link As String = args.FirstOrDefault(Function(a) a.StartsWith("/"))
        If link Is Nothing Then
            ' A link left by a killed run points nowhere and is taken again.
            link = Enumerable.Range(0, 100).Select(Function(i) "/dev/ttyUSB" & i).First(Function(f) Not File.Exists(f))
        End If
        File.Delete(link)
        ' O_RDWR Or O_NOCTTY; raw, as a serial line.
        Dim fd As Integer = posix_openpt(&H102), t(255) As Byte
        grantpt(fd) : unlockpt(fd)
        tcgetattr(fd, t) : cfmakeraw(t) : tcsetattr(fd, 0, t)
        Dim slave As String = If(fd < 0, "", Marshal.PtrToStringAnsi(ptsname(fd)))
        If fd < 0 OrElse symlink(slave, link) <> 0 Then
            Console.Error.WriteLine("can't make " & link)
            Environment.Exit(1)
        End If
        ' Opened and closed once, the terminal's master hangs up until the program opens it.
        Call New FileStream(slave, FileMode.Open, FileAccess.ReadWrite).Dispose()
        AddHandler Console.CancelKeyPress, Sub(o, e)
                                               File.Delete(link)
                                               Environment.Exit(0)
                                           End Sub
        Console.WriteLine("{0} on {1} (Ctrl+C ends it)", If(scope, "PropScope card", "Propeller board"), link)
        Try
            serve(fd, scope)
        Finally
            File.Delete(link)
        End Try
    End Sub

    Private Sub serve(ByVal fd As Integer, ByVal scope As Boolean)
        Dim hub(32767) As Byte, m As New master With {.fd = fd}
        Do
            ' The master hangs up while no program has the port open.
            Dim p As New pollfd With {.fd = fd, .events = 1}
            poll(p, 1, 0)
            If (p.revents And &H10) <> 0 Then Thread.Sleep(10) : Continue Do
            tcflush(fd, 2)
            Using b As New PtyBoard(m, m) With {.hub = hub, .scope = scope}
                b.serve()
            End Using
        Loop
    End Sub
End Module
