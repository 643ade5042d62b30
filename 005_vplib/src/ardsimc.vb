' Drives a program running on an Arduino board through an arduinoC held in sim. connect compiles a
' sketch, downloads it over the first port that opens, and hands the link to linkG.processCfg. The
' motion, color and sound methods write their arguments into the board's vprobots variable and
' send a command word last. paint draws the channel values from sim.dat, with a layout chosen by
' the hardware name. Every other member uses sim, so connect has to run first.
Imports System.IO
Imports vpwidget
Public Class ardsimc
    Inherits vpwidget.runC

    Private sim As arduinoC
    Public Sub New()
        type = 2
    End Sub
    ''' <summary>
    ''' Draws one cell at x offset 150+35*x, shaded from the channel value: 0 gives white, 100 gives
    ''' black and 50 gives gray 127. Values outside 0..100 are clamped to those ends.
    ''' </summary>
    Private Sub micdr(ByVal b As Graphics, ByVal whi As Integer, ByVal x As Integer, ByVal y As Integer, ByVal f As Font)
        Dim ht As Integer = 10
        Dim v As Integer
        Dim mode As Integer
        Dim sp As Integer = 30
        Dim xl As Integer = 150 + 35 * x
        v = sim.dat.ch(whi).getint
        mode = inrange((100 - v) * 255 \ 100, 0, 255)
        Dim sb As New SolidBrush(Color.FromArgb(255, mode, mode, mode))
        b.FillRectangle(sb, xl, y, sp, ht)
        sb.Dispose()
        b.DrawRectangle(Pens.Blue, xl, y, sp, ht + 12)
        b.DrawString(v.ToString, f, Brushes.Blue, xl + 5, y + 10)
    End Sub

    ''' <summary>
    ''' Draws a line from (sc, y) toward one of six fixed directions, scaled by v/130, with v
    ''' clamped to -1..200. For xx=2 and v=130 the end lies at offset (-20, -35), and the label sits
    ''' at the full offset.
    ''' </summary>
    Private Sub loudspr(ByVal b As Graphics, ByVal whi As Integer, ByVal xx As Integer, ByVal sc As Integer, ByVal y As Integer, ByVal f As Font)
        Dim v As Integer
        Dim ardcx() As Integer = {-50, -50, -20, 20, 50, 50}
        Dim ardcy() As Integer = {+5, -15, -35, -35, -15, +5}
        v = inrange(sim.dat.ch(whi).getint, -1, 200)
        b.DrawLine(Pens.Blue, sc, y, sc + ardcx(xx) * v \ 130, y + ardcy(xx) * v \ 130)
        b.DrawString(v.ToString, f, Brushes.Blue, sc + ardcx(xx) - 10, y + ardcy(xx) - 8)
    End Sub

    Public Sub drawmic(ByVal g As Graphics, ByVal n As Integer, ByVal f As Font, ByVal x As Integer, ByVal y As Integer)
        Dim b As Brush = New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Horizontal, Color.White, Color.Blue)
        ' The bar width is half the absolute value, capped at 200 px, so a value of 500 draws 200
        ' px.
        Dim v As Integer = Math.Abs(sim.dat.ch(n).getint)
        g.FillRectangle(b, x + 20, y, Math.Min(200, v \ 2), 20)
        b.Dispose()
        g.DrawString(v.ToString, f, Brushes.Blue, x, y)
    End Sub

    Private Sub spkr(ByVal b As Graphics, ByVal whf As Integer, ByVal f As Font, ByVal y As Integer)
        Dim v As Integer
        v = Math.Abs(sim.dat.ch(whf).getint)
        b.DrawString(v.ToString, f, Brushes.Blue, 150, y)
    End Sub


    Public Overrides Sub paint(ByVal g As System.Drawing.Graphics, ByVal f As System.Drawing.Font)
        Dim i As Integer
        Dim y As Integer = 0
        Dim xpos As Integer = 6
        Dim xspker As Integer = 150
        Try
            ' Each recognised hardware name gets its own layout; any other name draws nothing.
            If sim.hw = "Board" Then
                g.DrawString("Leds", f, Brushes.Black, xpos, y)
                For i = 0 To 2
                    micdr(g, i, i, y, f)
                Next
                y += 30
                g.DrawString("Switches", f, Brushes.Black, xpos, y)
                For i = 0 To 1
                    micdr(g, i + 3, i, y, f)
                Next
                y += 30
                g.DrawString("Ambient Light Left/Right", f, Brushes.Black, xpos, y)

                drawmic(g, 5, f, xspker, y)

                y += 20

                g.DrawString("Loudspkr", f, Brushes.Black, xpos, y)
                y += 40
                For i = 0 To 1
                    loudspr(g, i + 6, 2 + i, 230, y, f)
                Next
                g.DrawString("SpeakerVol", f, Brushes.Black, xpos, y)
                spkr(g, 12, f, y)

            ElseIf sim.hw = "BoardV3" Then

                ' Maps the six loudspeaker direction slots to channel numbers.
                Dim oo As Integer() = {9, 8, 6, 7, 10, 11}

                g.DrawString("Switches", f, Brushes.Black, xpos, y)
                For i = 0 To 4
                    micdr(g, i, i, y, f)
                Next
                y += 30
                g.DrawString("Loudspkr", f, Brushes.Black, xpos, y)
                y += 40
                For i = 0 To 5
                    loudspr(g, oo(i), i, 230, y, f)
                Next

                y += 20

                g.DrawString("Ambient Light Left/Right", f, Brushes.Black, xpos, y)

                drawmic(g, 5, f, xspker, y)

                y += 20


                g.DrawString("SpeakerVol", f, Brushes.Black, xpos, y)
                spkr(g, 12, f, y)

                y = 20
            End If

        Catch ex As Exception

        End Try
    End Sub

    Public Overrides Function getmsturn(ByVal deg As Integer, ByVal sp As Integer) As Integer

    End Function

    Public Overrides Sub sendInts(ByVal s1() As Integer)
        Dim i As Integer
        With sim
            ' Parameters go out unflushed first, and index 0 is sent last with a flush, so its
            ' write reaches the board after the others.
            For i = 1 To s1.Length - 1
                .com.send(.controlbase(i), s1(i), False)
            Next
            .com.send(.controlbase(0), s1(0), True)
        End With
    End Sub

    Public Overrides Sub servo(ByVal id As Integer, ByVal ang As Integer)
        ardwr(2, id, ang)
    End Sub


    Public Overrides Function turn(ByVal deg As Integer) As Boolean
        ' The current motorcruise value travels as the second argument.
        ardwr(10, deg, motorcruise)
        Return True
    End Function

    Public Overrides Function moveturn(ByVal mm As Integer, ByVal turn As Integer) As Boolean
        ardwr(1, mm, turn, motorcruise)
        Return True
    End Function

    Public Overrides Sub updcruise()
        ardwr(11, motorcruise, 0)
    End Sub

    Public Overrides Sub setcolor(ByVal r As Integer, ByVal g As Integer, ByVal b As Integer)
        ardwr(7, r, g, b)
    End Sub

    Public Overrides Sub setmotor(ByVal ml As Integer, ByVal mr As Integer)
        ardwr(9, ml, mr)
    End Sub

    ''' <summary>
    ''' Ports below 10 read the channel directly, and ports 10 to 19 read the channel 7 lower, so pt
    ''' 12 reads channel 5. Any other port falls through and returns 0.
    ''' </summary>
    Public Overrides Function getval(ByVal pt As Integer, ByVal tp As Integer, ByVal op As Integer) As Integer
        Select Case pt
            Case Is < 10
                Return sim.dat.ch(pt).getint
            Case Is < 20
                Return sim.dat.ch(pt - 7).getint
        End Select

    End Function

    Public Overrides Sub sound(ByVal freq As Integer, ByVal dur As Integer)
        ardwr(8, freq, dur)
    End Sub

    Public Overrides Function isconnected() As Boolean
        ' Always reports False, whatever the state of the port.
        Return False
    End Function

    Public Overrides Sub init()

    End Sub

    Public Overrides Sub connect(ByVal c As String, ByVal cvar As System.Collections.Generic.Dictionary(Of String, String))
        Dim debugee As Boolean = False
        Dim prog As String = "openoptfile"
        Try


            sim = New arduinoC
            With sim
                .com = extd.getcom(CType(sim, vpwidget.compilerC))

                .hw = d.hw
                .custom = d.custom
                prog = "makedat"
                .dat = New vpwidget.datac(CType(sim, compilerC))

                Dim port As portd = d.portd
                Dim ports As New List(Of portd)
                ' Candidate ports: autobot tries every listed port; auto mode tries them all with
                ' the chosen port first; otherwise only the chosen port is tried.
                If port Is extd.autobot Then
                    ports.AddRange(extd.portlist.list)
                ElseIf extd.portlist.isautomode Then
                    ports.AddRange(extd.portlist.list)
                    If ports.Contains(port) Then ports.Remove(port)
                    ports.Insert(0, port)
                Else
                    ports.Add(port)
                End If
                d.com.close()
                For Each port In ports
                    .portd = port
                    ' A nonzero stresult ends the search quietly, without throwing.
                    If extd.stresult > 0 Then Exit Sub
                    .com.close()
                    ' Each port is opened briefly and closed again to test it before the slower
                    ' compile step.
                    If .com.open(.portd) Then
                        .com.close()
                        .doconfig = True


                        prog = "compile"
                        Dim filen As New List(Of String)
                        Dim args As New List(Of String)
                        filen.Add("quick_sim")
                        args.Add("--board=uno")
                        args.Add("--raw")
                        If cvar.ContainsKey("variant") Then args.Add(cvar("variant"))
                        .Compile(joinc(filen, " "), args)

                        ' Copies vphw.hex from the folder of c to .fn. File.Copy without overwrite
                        ' throws if that file already exists.
                        File.Copy(pcmb(Path.GetDirectoryName(c), "vphw.hex"), .fn)

                        Dim fs As New List(Of String)
                        ' Names the ten temporary values a0 through a9.
                        For ip As Integer = 0 To 9
                            fs.Add("a" & ip)
                        Next
                        .dat.tmpV = fs.ToArray


                        .lresult.Compile.succ = False
                        If .compile(debugee) Then

                            prog = "openoptfile"
                            .com.open(.portd)
                            ' Connect is tried a second time if the first attempt fails.
                            If .com.Connect() OrElse .com.connect Then
                                linkG.processCfg(sim, False)
                                Exit Sub
                            Else
                                extd.msg("Can't open com port to download", "Download")
                                .com.close()
                            End If
                        Else
                            ' A compile failure aborts the whole search instead of moving on to
                            ' the next port.
                            Throw New pexception("CompileError:" & .lresult.Compile.msg)
                        End If
                    End If
                Next
            End With

            ' Reached when no candidate port both opened and connected.
            Throw New pexception("Arduino connect error")

        Catch ex As Exception
            Throw ex
        End Try


    End Sub


    ''' <summary>
    ''' Writes c, d and e into the words at offsets 4, 8 and 12 of vprobots, then b at offset 0 with
    ''' a flush, so the command word arrives after its arguments. It does nothing if vprobots is not
    ''' found in dat.
    ''' </summary>
    Private Sub ardwr(ByVal b As Integer, ByVal c As Integer, ByVal d As Integer, Optional ByVal e As Integer = 0)
        Dim adr As Integer
        Dim ex As extch
        With sim

            ex = .dat.lookup(ardvar, False)
            If ex Is Nothing Then Exit Sub

            adr = ex.addr
            .com.send(adr + 4, c, False)
            .com.send(adr + 8, d, False)
            .com.send(adr + 12, e, False)
            .com.send(adr, b, True)

        End With


    End Sub

    Private Const ardvar As String = "vprobots"


    Public Overrides Sub close()
        ' Before connect creates sim there is nothing to close.
        If sim Is Nothing Then Exit Sub
        With sim
            .com.Close()

        End With
    End Sub

End Class
