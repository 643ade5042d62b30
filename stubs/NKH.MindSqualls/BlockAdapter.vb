' Stands in for BlockAdapter of the NKH.MindSqualls LEGO NXT library (an outside .NET assembly that
' cannot be had here): the brick link vplib's nxtC, nxtcomc and nxtSimC use through Globals.nxt.
' It speaks the NXT direct and system commands (LEGO's published Bluetooth telegrams, each with a
' two-byte length in front) over the serial port the brick is paired on, with only the members
' vplib calls; a port with no brick on it answers Nothing to identify. A port that SerialPort
' refuses to open for want of modem lines (a pseudo-terminal on Mono) is opened as a device file.
Imports System.IO
Imports System.IO.Ports
Imports System.Text

Public Class BlockAdapter

    ''' <summary>One drive request: a tone, a motor run or a servo move by tacholimit degrees.</summary>
    Public Structure doS
        Public setmotor As Boolean
        Public servo As Boolean
        Public tone As Boolean
        Public power As Integer
        Public tacholimit As Integer
        Public freq As Integer
        Public duration As Integer
    End Structure

    Private port As SerialPort
    Private lnk As Stream
    Private lnkw As Stream
    Private opened As String
    Private ReadOnly lk As New Object

    ''' <summary>The brick's name and the port, or Nothing when no brick answers on the port.</summary>
    Public Function identify(ByVal portname As String) As String
        SyncLock lk
            Try
                If lnk Is Nothing OrElse opened <> portname Then
                    closeport()
                    port = New SerialPort(portname, 115200) With {.ReadTimeout = 1000, .WriteTimeout = 1000}
                    Try
                        port.Open()
                        lnk = port.BaseStream
                        lnkw = lnk
                    Catch ex As IOException When File.Exists(portname)
                        port = Nothing
                        lnk = New FileStream(portname, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
                        lnkw = New FileStream(portname, FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
                    End Try
                    opened = portname
                End If
                Dim r() As Byte = ask(&H1, &H9B)
                Return cstring(r, 3, 15) & " on " & portname
            Catch ex As Exception
                closeport()
                Return Nothing
            End Try
        End SyncLock
    End Function

    ''' <summary>Writes file to the brick as name (replacing one there); toRam starts it at once.</summary>
    Public Function upload(ByVal file As String, ByVal name As String, ByVal toRam As Boolean) As String
        Dim data() As Byte = IO.File.ReadAllBytes(file)
        SyncLock lk
            Try
                ask(&H1, &H85, fname(name))
            Catch ex As NxtException
            End Try
            Dim op As New List(Of Byte)(fname(name))
            op.AddRange(BitConverter.GetBytes(CUInt(data.Length)))
            Dim h As Byte = ask(&H1, &H81, op.ToArray)(3)
            Dim sent As Integer
            Do While sent < data.Length
                Dim n As Integer = Math.Min(59, data.Length - sent)
                Dim w(n) As Byte
                w(0) = h
                Array.Copy(data, sent, w, 1, n)
                ask(&H1, &H83, w)
                sent += n
            Loop
            ask(&H1, &H84, {h})
            If Not toRam Then Return String.Format("Uploaded {0} ({1} bytes)", name, data.Length)
            ask(&H0, &H0, fname(name))
            Return String.Format("Uploaded {0} ({1} bytes) and started it", name, data.Length)
        End SyncLock
    End Function

    Public Function [stop]() As String
        SyncLock lk
            Try
                ask(&H0, &H1)
                Return "Program stopped"
            Catch ex As NxtException
                Return ex.Message
            End Try
        End SyncLock
    End Function

    ''' <summary>True while a program runs on the brick.</summary>
    Public ReadOnly Property running As Boolean
        Get
            SyncLock lk
                Try
                    ask(&H0, &H11)
                    Return True
                Catch ex As NxtException
                    Return False
                End Try
            End SyncLock
        End Get
    End Property

    ''' <summary>The next message the brick's program wrote to its first outbox (mailbox 10), or empty.</summary>
    Public Function rx() As String
        SyncLock lk
            Try
                Dim r() As Byte = ask(&H0, &H13, {10, 0, 1})
                Return cstring(r, 5, r(4))
            Catch ex As NxtException
                Return String.Empty
            End Try
        End SyncLock
    End Function

    ''' <summary>Battery voltage in millivolts.</summary>
    Public ReadOnly Property batt As Integer
        Get
            SyncLock lk
                Return BitConverter.ToUInt16(ask(&H0, &HB), 3)
            End SyncLock
        End Get
    End Property

    Public Function closeC() As String
        SyncLock lk
            closeport()
        End SyncLock
        Return "Nxt connection closed"
    End Function

    Public ReadOnly Property isconnected As Boolean
        Get
            Return lnk IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Reads input port pt (0-3). tp is the sensor kind (0 ultrasonic, 1 sound, 2 touch, 3 motor
    ''' rotation of output op-1, 4 touch counter, 5 light, 8 touch); op picks the mode.
    ''' </summary>
    Public Function read(ByVal pt As Integer, ByVal tp As Integer, ByVal op As Integer) As Integer
        SyncLock lk
            Select Case tp
                Case 3
                    Return BitConverter.ToInt32(ask(&H0, &H6, {CByte(Math.Max(0, op - 1) Mod 3)}), 21)
                Case 0
                    ' Ultrasonic: 9V low-speed input, I2C read of register &H42 at address &H02.
                    ask(&H0, &H5, {CByte(pt), &HB, 0})
                    ask(&H0, &HF, {CByte(pt), 2, 1, 2, &H42})
                    For i As Integer = 0 To 20
                        Try
                            If ask(&H0, &HE, {CByte(pt)})(3) > 0 Then Exit For
                        Catch ex As NxtException
                        End Try
                        Threading.Thread.Sleep(10)
                    Next
                    Return ask(&H0, &H10, {CByte(pt)})(4)
            End Select
            Dim kind, mode As Byte
            Select Case tp
                Case 1 : kind = &H7 : mode = &H80
                Case 2, 8 : kind = &H1 : mode = &H20
                Case 4 : kind = &H1 : mode = If(op = 0, &H40, If(op = 1, &H60, 0))
                Case 5 : kind = If(op = 1 OrElse op = 2, &H6, &H5) : mode = If(op = 3, &H80, 0)
                Case Else
                    Throw New NxtException("Sensor type " & tp & " is not supported")
            End Select
            ask(&H0, &H5, {CByte(pt), kind, mode})
            Dim r() As Byte = ask(&H0, &H7, {CByte(pt)})
            Return If(mode = 0, BitConverter.ToUInt16(r, 8), BitConverter.ToInt16(r, 12))
        End SyncLock
    End Function

    ''' <summary>
    ''' A tone plays freq Hz for duration ms; a "servo" move turns output A by tacholimit degrees;
    ''' a "motor" run drives every output at power (power 0 brakes).
    ''' </summary>
    Public Function drive(ByVal ds As doS, ByVal kind As String) As String
        SyncLock lk
            If ds.tone Then
                ask(&H0, &H3, {CByte(ds.freq And 255), CByte((ds.freq >> 8) And 255), CByte(ds.duration And 255), CByte((ds.duration >> 8) And 255)})
                Return String.Format("Tone {0} Hz for {1} ms", ds.freq, ds.duration)
            End If
            Dim p As Integer = Math.Max(-100, Math.Min(100, ds.power))
            Dim outp As Byte = If(kind = "servo", CByte(0), CByte(&HFF))
            Dim s As New List(Of Byte) From {outp, CByte(p And 255), If(p = 0, CByte(2), CByte(7)), If(p = 0, CByte(0), CByte(1)), 0, If(p = 0, CByte(0), CByte(&H20))}
            s.AddRange(BitConverter.GetBytes(CUInt(Math.Max(0, ds.tacholimit))))
            ask(&H0, &H4, s.ToArray)
            Return String.Format("{0} power {1} limit {2}", kind, p, ds.tacholimit)
        End SyncLock
    End Function

    ''' <summary>Firmware and protocol versions of the brick found by identify.</summary>
    Public Function initC() As String
        SyncLock lk
            Dim r() As Byte = ask(&H1, &H88)
            Return String.Format("Nxt firmware {0}.{1:00}, protocol {2}.{3}", r(6), r(5), r(4), r(3))
        End SyncLock
    End Function

    Private Class NxtException
        Inherits Exception
        Public Sub New(ByVal m As String)
            MyBase.New(m)
        End Sub
    End Class

    ''' <summary>Sends one telegram and returns the reply (type, command, status, data); a non-zero status throws.</summary>
    Private Function ask(ByVal type As Byte, ByVal cmd As Byte, Optional ByVal data() As Byte = Nothing) As Byte()
        If lnk Is Nothing Then Throw New InvalidOperationException("No Nxt connected")
        If data Is Nothing Then data = New Byte() {}
        Dim t(data.Length + 3) As Byte
        t(0) = CByte((data.Length + 2) And 255)
        t(1) = CByte((data.Length + 2) >> 8)
        t(2) = type
        t(3) = cmd
        Array.Copy(data, 0, t, 4, data.Length)
        If port IsNot Nothing Then port.DiscardInBuffer()
        lnkw.Write(t, 0, t.Length)
        lnkw.Flush()
        Dim h() As Byte = readn(2)
        Dim n As Integer = h(0) Or (CInt(h(1)) << 8)
        Dim r() As Byte = readn(n)
        If n < 3 OrElse r(0) <> 2 OrElse r(1) <> cmd Then Throw New NxtException("Unexpected reply from the Nxt")
        If r(2) <> 0 Then Throw New NxtException(String.Format("Nxt error &H{0:X2}", r(2)))
        Return r
    End Function

    ''' <summary>n bytes of the reply; a brick that has not sent them within a second is not there.</summary>
    Private Function readn(ByVal n As Integer) As Byte()
        Dim r(n - 1) As Byte
        Dim got As Integer
        Do While got < n
            Dim t As Threading.Tasks.Task(Of Integer) = lnk.ReadAsync(r, got, n - got)
            If Not t.Wait(1000) OrElse t.Result = 0 Then Throw New TimeoutException("No answer from the Nxt")
            got += t.Result
        Loop
        Return r
    End Function

    Private Shared Function fname(ByVal name As String) As Byte()
        Dim b(19) As Byte
        Dim a() As Byte = Encoding.ASCII.GetBytes(name)
        Array.Copy(a, b, Math.Min(19, a.Length))
        Return b
    End Function

    Private Shared Function cstring(ByVal r() As Byte, ByVal at As Integer, ByVal max As Integer) As String
        Dim n As Integer = 0
        Do While n < max AndAlso at + n < r.Length AndAlso r(at + n) <> 0
            n += 1
        Loop
        Return Encoding.ASCII.GetString(r, at, n)
    End Function

    Private Sub closeport()
        Try
            If lnk IsNot Nothing Then lnk.Close()
            If lnkw IsNot Nothing Then lnkw.Close()
            If port IsNot Nothing AndAlso port.IsOpen Then port.Close()
        Catch ex As Exception
        End Try
        port = Nothing
        lnk = Nothing
        lnkw = Nothing
        opened = Nothing
    End Sub
End Class
