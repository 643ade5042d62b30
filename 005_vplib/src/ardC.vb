' Talks to an Arduino board over a serial port. Outgoing values are packed into small fixed-size
' binary commands. Incoming bytes reach ardparsestream through the callback that InitStream
' registers, are split into frames by the escape byte 85, and are committed to the shared data
' buffers or the terminal ring when the next frame begins. havecfg must run after the stream is
' open, because it blocks until the first batch of bytes has been parsed. The ard field holds the
' current frame kind and is shared by the byte parser and the commit routine.
Imports System.IO.Ports
Imports System.threading
Imports vpwidget
Public Class ardC
    Inherits vpwidget.ComlinkC

    ''' <summary>
    ''' Kind of frame being collected: 0 none, 1 integer values, 2 terminal text, 3 command bytes.
    ''' </summary>
    Private ard As Integer
    Private arddidinit As Boolean
    ''' <summary>
    ''' Last debug value seen in the first integer of a frame; a change calls doupdhere and sets
    ''' extd.paused.
    ''' </summary>
    Private ardexpectedchksum As Integer
    Private ardgotdebug As Boolean
    ''' <summary>
    ''' Set by ardparsestream after each batch of bytes; havecfg polls it to learn that the stream
    ''' is live.
    ''' </summary>
    Private ardwaitdebug As Boolean

    Public Enum cmda As Byte
        txbyte = 1
        txint = 4
        starttx = 8
        pause = 9
        resum = 10
    End Enum


    Public Overrides Function tostr() As String
        Return "ARD"
    End Function


    ''' <summary>
    ''' Resets the parse state, then polls every 10 ms until a batch has been parsed. If
    ''' extd.stresult becomes nonzero while waiting, it closes the port and returns False; otherwise
    ''' the wait has no time limit.
    ''' </summary>
    Public Overrides Function havecfg() As Boolean
        d.dat.nowintidx = 0
        ardexpectedchksum = 0
        ardwaitdebug = False
        ardgotdebug = False
        Do Until ardwaitdebug
            If extd.stresult <> 0 Then
                d.com.Close()
                Return False
            End If
            Thread.Sleep(10)
        Loop

        cfg = CType(d, arduinoC).cfgs
        Return True

    End Function

    Private ardnumbytes As Integer
    ''' <summary>
    ''' Frame buffers hold at most 100 entries; the parser drops extra values instead of growing the
    ''' arrays.
    ''' </summary>
    Private ardbytes(100) As Byte
    Private ardargs As Integer
    Private ardints(100) As Integer
    Private ardintB As Integer

    Private ardcmdtype As Integer
    Private ardcmdcnt As Integer

    Private ardmst1 As Integer
    Private ardmst2 As Integer

    ''' <summary>
    ''' Paused value that was last acted on. When paused changes, one frame gets through; further
    ''' frames are dropped while it stays the same.
    ''' </summary>
    Private ardprev As Integer

    ''' <summary>
    ''' doflush is ignored; every value goes out as a 5-byte txint command.
    ''' </summary>
    Public Overrides Sub Send(ByVal bp As Integer, ByVal sI As Integer, Optional ByVal doflush As Boolean = False)
        txint(bp, sI)
    End Sub


    Public Overrides Sub Close()
        If (_port IsNot Nothing) Then _port.close()
        d.connected = False
    End Sub

    Protected Sub FlushIn()
        Try
            myd.com._port.discardinbuffer()
        Catch ex As Exception
        End Try
    End Sub

    Private arduinoexcl As Boolean

    Public Overrides Sub InitStream()
        arduinoexcl = False
        Try
            myd.lresult.logm(Replace("Checking for maxbaud={0}", "{0}", d.custom.maxbaud))
            ' The stream hands each received batch to ardparsestream through the shared buffer b.
            _port.OpenStream(AddressOf ardparsestream, AddressOf doerr, d.custom.maxbaud, b)
        Catch ex As Exception
            myd.lresult.logm(String.Format("Failed to start com={0}: {1}  (normal with older versions of Quick Robots)", d.custom.maxbaud, ex.Message))
        End Try

    End Sub

    Private Sub ardrscmdbeg()
        ardworddelimiter = False
        ard = 0
    End Sub

    ''' <summary>
    ''' Commits the frame collected so far. It only runs when the next frame marker arrives, so the
    ''' latest frame stays pending until another marker follows it.
    ''' </summary>
    Private Sub ardparsestreamwrite()
        Dim ix As Integer
        Dim i As Integer, ctidx As Integer
        Dim iend As Integer
        Try
            Select Case ard
                Case 0 'nothing
                    Exit Sub
                Case 3
                    ardcmdtype = 0
                    Exit Sub
                Case 1
                    With myd.dat
                        If d.debugg Then
                            ' In debug mode the first integer is a status value rather than a
                            ' sample, so sample copying starts at index 1.
                            If ardints(0) <> ardexpectedchksum Then
                                doupdhere(ardints(0))
                                ardexpectedchksum = ardints(0)
                                extd.paused = If(ardints(0) > 0, 1, 0)
                            End If
                            iend = 1 'if debug, then starts with time
                        End If

                        ' While paused, a frame passes only if the paused value differs from the
                        ' one recorded last time.
                        If extd.paused <> 0 AndAlso extd.paused = ardprev Then
                            Exit Sub
                        Else
                            ardprev = extd.paused
                        End If
                        ' The start slot is read from nowintidx before updateidx runs.
                        ctidx = .nowintidx + .intspacket
                        updateidx()
                        For i = iend To ardintB - 1
                            ' Values arrive as unsigned 16-bit numbers and are made signed: 65535
                            ' becomes -1, while 32767 stays 32767.
                            If ardints(i) > 32767 Then
                                .vals(ctidx) = ardints(i) - 65536
                            Else
                                .vals(ctidx) = ardints(i)
                            End If
                            ctidx += 1
                        Next
                        ' The slot after the last sample receives extd.endms.
                        .vals(ctidx) = extd.endms
                    End With
                Case 2 'text
                    If extd.paused = 0 OrElse extd.paused <> ardprev Then
                        ardprev = extd.paused
                        For ix = 0 To ardnumbytes - 1
                            extd.terminalIn(extd.termIdx) = ardbytes(ix)
                            ' The terminal buffer is a 5000-entry ring, so the oldest bytes are
                            ' overwritten once it wraps.
                            extd.termIdx = (extd.termIdx + 1) Mod 5000
                        Next
                    End If
                    ardnumbytes = 0
            End Select
        Catch ex As Exception
        End Try
    End Sub
    Private ardworddelimiter As Boolean
    Private Sub ardparsecmd(ByVal c As Integer)
        ' 85 is the escape byte; the byte after it decides whether a new frame starts or a literal
        ' value follows.
        If (c = 85) Then
            ardworddelimiter = True
            Exit Sub
        End If

        If ardworddelimiter Then
            ardworddelimiter = False
            Select Case c
                ' The pair 85, 16 stands for a literal data byte 85 in the current frame.
                Case 16
                    c = 85
                Case 15
                    ardparsestreamwrite()
                    ard = 1
                    ardintB = 0
                    ardboolB = False
                    Exit Sub
                Case 14
                    ardparsestreamwrite()
                    ard = 2
                    ardnumbytes = 0
                    Exit Sub
                Case 13
                    ardparsestreamwrite()
                    ardcmdtype = 0
                    ard = 3
                    Exit Sub
            End Select
        End If

        Select Case ard
            Case 0
                'nothing
            Case 1
                If ardboolB Then
                    If ardintB < 100 Then
                        ' Integers come low byte first: 0x34 followed by 0x12 gives 0x1234, which
                        ' is 4660.
                        ardints(ardintB) = (c << 8) + ardargs
                        ardintB += 1
                    End If
                    ardboolB = False
                Else
                    ardargs = c
                    ardboolB = True
                End If
            Case 2
                If ardnumbytes < 100 Then
                    ardbytes(ardnumbytes) = CByte(c)
                    ardnumbytes += 1
                End If
            Case 3
                ' In a command frame, byte positions 16 to 19 form two little-endian 16-bit
                ' values, ardmst1 and ardmst2; all other positions are only counted.
                Select Case ardcmdtype
                    Case 16
                        ardmst1 = c
                    Case 17
                        ardmst1 += c << 8
                    Case 18
                        ardmst2 = c
                    Case 19
                        ardmst2 += c << 8
                End Select
                ardcmdtype += 1
        End Select

    End Sub

    Private Sub ardparsestream(ByRef valcnt As Integer)
        Dim ip As Integer
        Try
            For ip = 0 To valcnt - 1
                ardparsecmd(b(ip))
            Next
            ardwaitdebug = True
            ' valcnt is ByRef; setting it to 0 tells the caller that the batch was consumed.
            valcnt = 0
        Catch ex As Exception
            myd.lresult.logm(String.Format("error com port={0}", ex.Message))
        End Try

    End Sub
    Private ardboolB As Boolean

    Public Sub txrange(ByVal txbeg As Integer, ByVal varbeg As Integer, ByVal varend As Integer)
        txint(txbeg, varbeg)
        ' The end address is sent as varend+2, after the begin address, and only then does starttx
        ' follow.
        txint(txbeg + 2, varend + 2)
        txcmd(cmda.starttx)
    End Sub

    Public Sub txcmd(ByVal a As cmda)
        Dim z(5) As Byte
        z(0) = a
        z(1) = 0
        Me._port.write(z, 0, 2)
    End Sub


    Public Sub txint(ByVal a As Integer, ByVal i As Integer)
        Dim ab(5) As Byte
        ab(0) = cmda.txint
        ' Address is split into a high byte and a low byte.
        ab(1) = CByte(a \ 256)
        ab(2) = CByte(a Mod 256)
        ' Negative values wrap to 16-bit form, so -1 is sent as bytes FF FF. Values outside
        ' -65536..65535 make CByte throw an OverflowException.
        i = If(i < 0, 65536 + i, i)
        ab(3) = CByte(i \ 256)
        ab(4) = CByte(i Mod 256)
        Me._port.write(ab, 0, 5)
    End Sub

    Public Sub txbyt(ByVal a As Integer, ByVal i As Integer)
        Dim ab(5) As Byte
        ab(0) = cmda.txbyte
        ab(1) = CByte(a \ 256)
        ab(2) = CByte(a Mod 256)
        ' Only the low 8 bits of the value are sent, and the command is 4 bytes long.
        ab(3) = CByte(i And 255)
        Me._port.write(ab, 0, 4)
    End Sub


End Class
