' Serial-link handlers plus the compiler front end for the target. bs2C opens a 38400-baud stream,
' writes 1 to ask for data, and in its receive callback splits the buffer b into lines. LF-ended
' lines carry a tab-separated configuration, accepted once the same line arrives twice; CR-ended
' lines carry comma-separated values for the shared data arrays. After CR lines it replies with 2,
' preceded by any command stored by Send, and moves unprocessed bytes to the front of b.
' bs2for12BC opens at 9600 baud and copies every byte into a 5000-byte circular terminal buffer,
' while bsC compiles files and loads images through bs_dllC.
Imports System.Runtime.InteropServices
Imports System.Threading
Imports vpwidget
Public Class bs2C
	Inherits ComlinkC

    Private indof As Integer
    Private sentstart As Boolean
    Private cfgLast As String
    Private lastps As Integer

    Overrides Function tostr() As String
        Return "MYLITTLESERVO"
    End Function
    ''' <summary>
    ''' Waits for gotstuff to accept a configuration: n \ 150 is 3, so the loop sleeps 250 ms and
    ''' checks cfg four times, about one second in all, stopping early when extd.stresult is
    ''' positive.
    ''' </summary>
    Overrides Function havecfg() As Boolean
        'config string is going to come every 50ms' 
        Dim n As Integer = 500

        ' With cfgLast cleared, the next config line only primes the comparison, and a second
        ' identical line is needed before cfg is set.
        cfgLast = String.Empty

        For i As Integer = 0 To n \ 150
            Thread.Sleep(250)
            If extd.stresult > 0 Then
                Return False
            End If

            If cfg IsNot Nothing Then
                Return True
            End If
        Next
        Tracer("11 Warning config string not received.", 0)
        Return False
    End Function

    ''' <summary>
    ''' Only stores a two-byte command: the first byte is 97 plus bp \ 4 (bp 8 gives 99) and the
    ''' second is sI; gotstuff writes them 50 ms apart after the next values line.
    ''' </summary>
    Overrides Sub Send(bp As Integer, sI As Integer, Optional doflush As Boolean = False)
        bout(0) = 97 + bp \ 4
        bout(1) = sI
        sentstart = True

    End Sub


    Overrides Sub Close()
        If _port IsNot Nothing Then
            _port.close()
        End If

        d.connected = False
    End Sub
    ''' <summary>
    ''' Discards pending input on the device's port and ignores any exception.
    ''' </summary>
    Protected Sub FlushIn()
        Try
            myd.com._port.discardinbuffer()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' gotstuff becomes the receive callback; cfg is reset so havecfg waits for a fresh
    ''' configuration, then the first request byte goes out.
    ''' </summary>
    Overrides Sub InitStream()
        extd.ts = True
        _port.OpenStream(AddressOf gotstuff, AddressOf doerr, 38400, b)


        cfg = Nothing

        gotstuff()


    End Sub

    Private Sub gotstuff()
        Dim b(1) As Byte
        b(0) = 1
        _port.write(b, 0, 1)
    End Sub
    ''' <summary>
    ''' rcpos is the number of valid bytes in b on entry, and on return it is the number of bytes
    ''' left unprocessed.
    ''' </summary>
    Private Sub gotstuff(ByRef rcpos As Integer)
        'now receive all the lines and build the session

        If Me.iomode <> 1 Then
            ' Outside iomode 1, while paused with the same pause value as the last call, the input
            ' is dropped and only byte 2 is sent.
            If extd.paused Then
                If extd.paused = lastps Then
                    Dim b(2) As Byte
                    b(0) = 2
                    _port.write(b, 0, 1)
                    rcpos = 0
                    Return
                End If
            End If
        End If
        lastps = extd.paused
        Try

            Dim i As Integer
            Dim lsh As Integer
            Dim needsend As Boolean
            For i = 0 To rcpos - 1
                ' lsh marks where the current line starts; bytes 0, 1 and 2 also restart it.
                Select Case b(i)
                    Case 0, 1, 2
                        lsh = i + 1
                    Case 10
                        ' While cfg is Nothing, every LF line resets these shared settings to
                        ' defaults.
                        If cfg Is Nothing Then
                            Dim str As String = New System.Text.UTF8Encoding().GetString(b, lsh, i - lsh)

                            With d.lresult
                                .cfgb += i - lsh
                            End With
                            myd.cfg.varptr = 0
                            extd.propclk = 1
                            myd.cfg.wirePacketLen = 8
                            conduitstate = 7
                            myd.cfg.varlen = -1
                            extd.samplehz = 1
                            extd.timeSample = 1
                            extd.qslen = 0
                            extd.tv.len = 0
                            For k As Integer = 0 To 7
                                d.dat.array(k).len = 0
                            Next

                            ' Example: a first line a TAB b only sets cfgLast; an identical second
                            ' line sets cfg to a and b, which ends havecfg's wait.
                            If str = cfgLast Then
                                cfg = split(str, ControlChars.Tab)

                            End If
                            cfgLast = str
                            extd.cfgcurrent = Nothing

                        End If
                        lsh = i + 1
                    Case 13
                        'vals start from left.....'

                        If d.dat.intspacket > 0 Then
                            Dim str As String = New System.Text.UTF8Encoding().GetString(b, lsh, i - lsh)
                            updateidx()
                            packetn += 1

                            Dim vals() As String = str.Split(","c)
                            For k As Integer = 0 To vals.Length - 1
                                myd.dat.vals(myd.dat.nowintidx + k) = vali(vals(k))
                            Next
                            myd.dat.vals(myd.dat.nowintidx + d.dat.intspacket - 1) = extd.endms

                        End If

                        lsh = i + 1
                        ' Any CR line, even when intspacket is 0, leads to the reply below.
                        needsend = True
                End Select
            Next


            With _port
                If Me.iomode = 1 Then
                    gotstuff()

                Else

                    If needsend Then
                        If sentstart Then
                            .write(bout, 0, 1)
                            Thread.Sleep(50)
                            .write(bout, 1, 1)

                            sentstart = False
                        End If

                        Dim bp(2) As Byte

                        bp(0) = 2
                        .write(bp, 0, 1)
                    End If

                End If
            End With
            If lsh > rcpos Then
                lsh = rcpos
            End If

            ' With rcpos 10 and the last terminator at index 6, lsh is 7, so the 3 trailing bytes
            ' move to positions 0 to 2 and rcpos becomes 3.
            Buffer.BlockCopy(b, lsh, b, 0, rcpos - lsh)
            rcpos = rcpos - lsh

        Catch ex As Exception
            ' On any exception the whole buffer is dropped, but the request or reply byte is still
            ' sent.
            rcpos = 0
            Try
                If Me.iomode = 1 Then
                    gotstuff()
                Else
                    Dim bp(2) As Byte
                    bp(0) = 2
                    _port.write(bp, 0, 1)
                End If
            Catch
            End Try
        End Try
    End Sub
End Class

''''''''''''''''''''''''''

Public Class bs2for12BC
	Inherits ComlinkC

    Private indof As Integer
    Private sentstart As Boolean

    Overrides Function tostr() As String
        Return "MYLITTLESERVO"
    End Function
    ''' <summary>
    ''' Needs no configuration: it clears cfgcurrent and reports ready at once.
    ''' </summary>
    Overrides Function havecfg() As Boolean

        extd.cfgcurrent = Nothing 'this could be a packet size thing...'

        Return True

    End Function

    Overrides Sub Send(bp As Integer, sI As Integer, Optional doflush As Boolean = False)
    End Sub


    Overrides Sub Close()
        If _port IsNot Nothing Then
            _port.close()
        End If
        d.connected = False
    End Sub

    Protected Sub FlushIn()
        Try
            myd.com._port.discardinbuffer()
        Catch ex As Exception

        End Try
    End Sub


    Overrides Sub InitStream()
        ' No request byte is sent, so data arrives only as the target sends it.
        _port.OpenStream(AddressOf gotstuff, AddressOf Me.doerr, 9600, b)



    End Sub


    ''' <summary>
    ''' termIdx wraps from 4999 to 0, so terminalIn keeps the newest 5000 bytes; rcpos is zeroed
    ''' because every byte is consumed.
    ''' </summary>
    Private Sub gotstuff(ByRef rcpos As Integer)

        For i As Integer = 0 To rcpos - 1
            extd.terminalIn(extd.termIdx) = b(i)
            'go back to 0 when we make it to 5000
            extd.termIdx = (extd.termIdx + 1) Mod 5000
        Next
        rcpos = 0

    End Sub
End Class


Public Class bsC
    Inherits compilerC

    Private dll As bs_dllC


    Public Shared text As String = "BASIC Stamp 2 System Guide by Parallax Inc."


    Sub New()
        ext = ".txt"
        id = 2
        canconnect = True
    End Sub
    Overrides Function getDocs() As Boolean

    End Function
    ''' <summary>
    ''' Creates the bs_dllC on first use so a reset works before any compile; rslt receives the
    ''' connect message or the handshake trace.
    ''' </summary>
    Overrides Function doReset() As Boolean
        If dll Is Nothing Then
            dll = New bs_dllC(Me)
        End If
        Return dll.reset(d.portd.port, rslt)
    End Function
    Overrides Function compile(ByRef didcom As Boolean) As Boolean
        Try

            ' Each compile replaces dll with a fresh instance, so the record that loadimg sends
            ' comes from the latest compile.
            dll = New bs_dllC(Me)
            lresult.Compile.Filename = fn
            Return dll.compile(IO.File.ReadAllText(fn))


        Catch ex As Exception
            lresult.Compile.Error = ex.Message
            compile = False
        End Try
    End Function

    Overrides Function img2string() As Boolean

    End Function
    Overrides Function img2file() As Boolean

    End Function


    ''' <summary>
    ''' Loads only after a successful reset; when reset fails, the function ends without Return and
    ''' yields False.
    ''' </summary>
    Overrides Function loadimg(mode As Integer) As Boolean
        If dll.reset(d.portd.port, rslt) Then
            Return dll.load()
        End If
    End Function

End Class
