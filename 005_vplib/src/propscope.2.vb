' Drives the scope's main window. It loads window and device settings, turns the current timebase
' and trigger choices into words written to the device, and unpacks each captured frame into
' extd.qsdata. doupdateframe is the central path: it calls updatefreq for the input config word
' and updateFrameHz to pick framects and timeFrame. It then writes the trigger and holdoff words
' at fixed offsets from extd.qsptr and ends with sendcmd(3, True). getframe reads each frame back,
' reordering four interleaved word streams, or copying the frame straight through dostream when
' the frame reports a negative bit width. setv and dothis are the mform entry points that change
' channel settings and request updates, and the load handler sets shared globals before starting
' PicRedraw on a background thread.
Imports vpwidget
Partial Public Class propscope
    Inherits System.Windows.Forms.Form
    Implements mform

    Public Sub showdialog2(ByVal cc As hform) Implements mform.showdialog2
        ' The caller's form is shown modally, owned by this window.
        CType(cc, Form).ShowDialog(Me)
    End Sub
    Public Sub settitle(ByVal t As String) Implements mform.settitle
        Text = t
    End Sub
    ''' <summary>
    ''' Shows the card's EEPROM, name and calibration words. cfg needs at least 0x90 bytes.
    ''' </summary>
    Private Sub test(ByVal b As Object, ByVal c As EventArgs) Handles ExternalCardInfoToolStripMenuItem.Click
        Using ir = New psInfo
            ' The starting value of i is overwritten by the first loop and never used as a length
            ' check.
            Dim i As Integer = cfg.Length
            Dim s As String = String.Empty
            ' Hex dump of bytes 0x00..0x7F, 16 per row, so eight rows. Each byte is right-aligned
            ' two-digit hex in a 3-wide field plus a space.
            For i = 0 To &H7F
                s &= String.Format("{0,3:x2} ", cfg(i))
                If (i Mod 16 = 15) Then s &= vbCrLf
            Next
            ir.eepromT.Text = s
            s = ""
            ' Bytes 0x80..0x8F hold the card name. Bytes of 31 or less are dropped, so control
            ' characters and zero padding never reach the text box.
            For i = &H80 To &H8F
                If (cfg(i) > 31) Then s &= chr(cfg(i))
            Next
            ir.cardt.Text = s
            For i = 0 To &H7F
                s &= String.Format("{0,3:x2} ", cfg(i))
                If (i Mod 16 = 15) Then s &= vbCrLf
            Next
            s = ""
            ' Reads 32-bit little-endian words at 0x14, 0x18, … 0x6C, which is (0x6C-0x14)/4+1 =
            ' 23 values. The last one reads bytes 0x6C..0x6F.
            For i = &H14 To &H6C Step 4
                Dim v As Integer = BitConverter.ToInt32(cfg, i)
                s &= String.Format("{0,10} {1}", v, vbCrLf)
            Next
            ir.calit.Text = s
            ir.ShowDialog(Me)
        End Using
    End Sub
    Public Sub initverts()
        ' val returns 0 for non-numeric text, which the clamp then raises to 0.00001.
        psadc.setvert(0, inrange(0.00001, val(My.Settings.pvert1), 10000).ToString)
        psadc.setvert(1, inrange(0.00001, val(My.Settings.pvert2), 10000).ToString)
        ' The time scale is clamped into 1e-10..10000 before it reaches the graph.
        extd.framegraph.timescale = inrange(0.0000000001, My.Settings.ptime, 10000)
    End Sub
    ''' <summary>
    ''' Returns p clamped into [f, l]. For example, inrange(0.00001, 0, 10000) gives 0.00001. If f
    ''' were above l, the result would be l.
    ''' </summary>
    Private Function inrange(ByVal f As Double, ByVal p As Double, ByVal l As Double) As Double
        Return Math.Min(Math.Max(f, p), l)
    End Function
    Public Sub changegain(ByVal p1 As Double, ByVal p2 As Double)
        My.Settings.pgain1 = p1
        My.Settings.pgain2 = p2
        ' Saved at once, so the gains survive an abnormal exit.
        My.Settings.Save()
    End Sub
    Public Sub dostream(ByVal pstart As Integer, ByVal b() As Byte, ByVal et As Integer)
        Dim p As Integer = pstart + &H24
        ' Skips the 0x24-byte frame header and copies the rest of the frame into qsdata from
        ' offset 0. b must hold at least pstart + qslen bytes.
        Buffer.BlockCopy(b, p, extd.qsdata, 0, extd.qslen - &H24)
    End Sub
    Public Sub getframe(ByVal pstart As Integer, ByVal b() As Byte, ByVal et As Integer)
        Try
            Dim ic(3), qs(3), qsptr(3), qi(3) As Integer
            Dim offset As Integer

            ' The last 16 bytes of the frame carry four 32-bit stamps, one per interleaved stream.
            Dim qsaddr As Integer = pstart + extd.qslen - 16
            qs(0) = BitConverter.ToInt32(b, qsaddr)
            qs(1) = BitConverter.ToInt32(b, qsaddr + 4)
            qs(2) = BitConverter.ToInt32(b, qsaddr + 8)
            qs(3) = BitConverter.ToInt32(b, qsaddr + 12)
            Dim maxqs As Integer = Math.Max(Math.Max(Math.Max(qs(0), qs(1)), qs(2)), qs(3))
            Dim BitW As Integer = BitConverter.ToInt32(b, pstart + 20)
            Dim q As Integer = Math.Min(Math.Abs(qs(3) - qs(2)), Math.Abs(qs(2) - qs(1)))
            stat = String.Format(vbCrLf & "QS {0} {1} {2} {3} {4} {5}", qs(0), qs(1), qs(2), qs(3), BitW, q)
            ' A negative bit width marks a frame that is copied unreordered.
            If BitW < 0 Then
                dostream(pstart, b, et)
                Exit Sub
            End If
            ' Normalises each stamp to a slot index. For example, with BitW 100 and stamps 3805,
            ' 3905, 4005, 3705: pre is 5 and adjust is 3800, giving 0, 1, 2 and -1 after the
            ' integer divide.
            Dim pre As Integer = qs(0) Mod BitW
            Dim adjust As Integer = BitW * 38
            For i As Integer = 0 To 3
                qs(i) = qs(i) - pre - adjust
                qs(i) = qs(i) \ BitW
                qsptr(i) = i
            Next
            ' A negative slot is moved up by 4 and its word pointer by one full group of 4. In the
            ' example, -1 becomes slot 3, read from word 7, which is byte pstart+0x24+28.
            For i As Integer = 0 To 3
                While qs(i) < 0
                    qs(i) = qs(i) + 4
                    qsptr(i) = qsptr(i) + 4
                End While
            Next
            ' For each slot 0..3, finds the stream that landed in it and records that stream's
            ' starting byte address. A slot that no stream matches keeps address 0.
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    If qs(j) = i Then
                        qi(i) = pstart + &H24 + 4 * qsptr(j)
                        Exit For
                    End If
                Next
            Next
            Dim offsetinc As Integer = 16
            ' Each pass copies one 4-byte word from each of the four streams in slot order. Each
            ' stream steps 16 bytes, the width of one group of four words, so qsdata ends up in
            ' time order.
            For samp As Integer = 0 To (extd.qslen - &H20) \ 4 - 10 Step 4
                Buffer.BlockCopy(b, qi(0), extd.qsdata, offset, 4)
                qi(0) += offsetinc
                offset += 4
                Buffer.BlockCopy(b, qi(1), extd.qsdata, offset, 4)
                qi(1) += offsetinc
                offset += 4
                Buffer.BlockCopy(b, qi(2), extd.qsdata, offset, 4)
                qi(2) += offsetinc
                offset += 4
                Buffer.BlockCopy(b, qi(3), extd.qsdata, offset, 4)
                qi(3) += offsetinc
                offset += 4
            Next
        Catch ex As Exception
            ' Any read past the end of b ends the copy, and the error text replaces the status
            ' string.
            stat = ex.Message
        End Try
    End Sub
    Private Sub updatefreq()
        Dim cfgword As Integer
        Try
            ' This value is shifted into the upper half-word, and its bit 31 and low byte are
            ' masked off below.
            Dim hi As Integer = CInt(extd.data("")) << 16
            ' Builds the low bits as ((a + scaler1) * 2 + b + scaler0), where a and b are 0 or 1.
            ' For example, a=1, scaler1=0, b=0 and scaler0=2 give 4. A failure here keeps whatever
            ' was summed so far.
            Try
                If d.dat.ch(7).editValue = 1 Then cfgword += 1
                cfgword += psadc.curscalercfg(1)
                cfgword *= 2
                If CDbl(extd.data("")) = 1 Then cfgword += 1
                cfgword += psadc.curscalercfg(0)
            Catch
            End Try
            Dim boff As Integer = d.dat.lookup("", False).boffset
            If d.dat.ch(7).editValue = 1 Then cfgword += 128
            ' Bit 6 is always set, and bit 7 is set when channel 7's value is 1.
            cfgword += 64 + (hi And &H7FFFFF00)
            ' boff is a word offset, so shifting it left by 2 turns it into a byte address past
            ' varptr. All errors are swallowed, and nothing is sent if the lookup fails.
            extd.send(d.cfg.varptr + (boff << 2), cfgword, True)
        Catch ex As Exception
        End Try
    End Sub
    Public Sub doupdateframe()
        Try
            Dim TS, hs, c1v, c2v, tlv As Integer
            Dim hoff, trigtype As Integer
            Dim c1val, c2val, hdelay As Integer
            Dim sincx0 As Double
            updatefreq()
            ' The device control words sit at fixed 4-byte steps around qsptr: holdoff at -4,
            ' trigger type at 0, then compare values, level, trigger mode and frame count up to
            ' +20.
            hoff = extd.qsptr - 4
            trigtype = extd.qsptr
            c1v = extd.qsptr + 4
            c2v = extd.qsptr + 8
            tlv = extd.qsptr + 12
            hs = extd.qsptr + 16
            TS = extd.qsptr + 20
            With extd.framegraph
                ' The time offset is held to at most ten divisions.
                If extd.framegraph.timeoffset > .timeDiv * 10 Then
                    .timeoffset = .timeDiv * 10
                End If
                ' Runs before any trigger word is sent, so framects and timeFrame match the
                ' current screen time.
                updateFrameHz(.timeScreen)
            End With
            Try
                If extd.frametrigger.isactive Then
                    With extd.frametrigger
                        If .ext Then
                            ' External trigger: compare 0 puts the bit in the first compare word
                            ' and compare 1 in the second. Any other compare value leaves both
                            ' words at 0.
                            Dim ts1bits As Integer = &H2000000
                            If .compare = 0 Then
                                c1val = ts1bits
                                c2val = 0
                            ElseIf .compare = 1 Then
                                c1val = 0
                                c2val = ts1bits
                            End If
                            extd.send(c1v, c1val, False)
                            extd.send(c2v, c2val, False)
                            extd.send(hs, 4, False)
                            extd.send(trigtype, ts1bits, False)
                        ElseIf .ch.ext.type = 3 Then
                            Dim shift As Integer
                            Dim triglevelmask As Integer
                            ' The channel name picks where the level sits: TCH uses an 8-bit field
                            ' at bit 16, PCH a 10-bit field at bit 10, and anything else a 10-bit
                            ' field at bit 0.
                            If .ch.ext.name = "TCH" Then
                                shift = 16
                                triglevelmask = &HFF << shift
                            ElseIf .ch.ext.name = "PCH" Then
                                shift = 10
                                triglevelmask = &H3FF << shift
                            Else
                                triglevelmask = &H3FF
                            End If
                            Dim triglevel As Integer = extch.lookup(.ch.ext.newmap, .value)
                            ' In mode 0 a level of 0 is written instead of the looked-up one.
                            extd.send(tlv, If(.mode = 0, 0, triglevel << shift), False)
                            extd.send(hs, 5 + .compare + (triglevelmask << 8), False)
                            extd.send(trigtype, 0, False)
                        Else
                            extd.send(c1v, .v1, False)
                            extd.send(c2v, .v2, False)
                            extd.send(hs, 4, False)
                            extd.send(trigtype, .mask, False)
                        End If
                        ' Maps horz to a screen-position factor: 0x8000 gives 0, 0x4000 gives 1
                        ' and 0 gives 2.
                        sincx0 = (1 - .horz / &H8000) * 2.0
                    End With
                    extd.frametriggered = True
                    With extd.framegraph
                        ' Base holdoff chosen by the screen-time band. Each limit sits just above
                        ' a 1-2-5 step, so a value such as 1e-3 falls into the 0.0011 band and
                        ' gets 0.
                        If .timeScreen < 5.1E-07 Then
                            hdelay = 3981
                        ElseIf .timeScreen < 1.1E-06 Then
                            hdelay = 3879
                        ElseIf .timeScreen < 2.1E-06 Then
                            hdelay = 3680
                        ElseIf .timeScreen < 5.1E-06 Then
                            hdelay = 3075
                        ElseIf .timeScreen < 1.1E-05 Then
                            hdelay = 2075
                        ElseIf .timeScreen < 2.1E-05 Then
                            hdelay = 80
                        ElseIf .timeScreen < 5.1E-05 Then
                            hdelay = 250
                        ElseIf .timeScreen < 0.00011 Then
                            hdelay = 500
                        ElseIf .timeScreen < 0.00021 Then
                            hdelay = 0
                        ElseIf .timeScreen < 0.00051 Then
                            hdelay = 600
                        ElseIf .timeScreen < 0.0011 Then
                            hdelay = 0
                        ElseIf .timeScreen < 0.0021 Then
                            hdelay = 1000
                        ElseIf .timeScreen < 0.0051 Then
                            hdelay = 1900
                        ElseIf .timeScreen < 0.011 Then
                            hdelay = 3000
                        ElseIf .timeScreen < 0.021 Then
                            hdelay = 7000
                        ElseIf .timeScreen < 0.051 Then
                            hdelay = 15000
                        ElseIf .timeScreen < 0.11 Then
                            hdelay = 30000
                        ElseIf .timeScreen < 0.21 Then
                            hdelay = 50000
                        ElseIf .timeScreen < 0.51 Then
                            hdelay = 100000
                        Else
                            hdelay = 0
                        End If
                        ' Adds the horizontal position in clock ticks. For example, at 2e-3 s the
                        ' base is 1000, and with a factor of 1 the holdoff becomes 1000 + 0.002 *
                        ' propclk.
                        hdelay = hdelay + CInt(sincx0 * .timeScreen * extd.propclk)
                        extd.send(hoff, hdelay, False)
                    End With
                Else
                    extd.sendcmd(0, False)
                    extd.send(hs, 0, False)
                    extd.frametriggered = False
                End If
            Catch
                ' On any trigger error the code falls back to the same untriggered state as the
                ' Else branch.
                extd.sendcmd(0, False)
                extd.send(hs, 0, False)
                extd.frametriggered = False
            End Try
            ' The frame count is written last, then command 3 starts the capture.
            extd.send(TS, extd.framects, False)
            extd.sendcmd(3, True)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' timeScreen is ByRef, so a zero screen time is replaced by 0.1 in the caller's value too.
    ''' </summary>
    Public Sub updateFrameHz(ByRef timeScreen As Double)
        Dim oldframects As Integer, sampleRate, timeframe2 As Double
        oldframects = extd.framects
        If timeScreen = 0 Then timeScreen = 0.1
        ' 512 samples per screen. The frame count is the number of clock ticks per sample.
        sampleRate = 512.0 / timeScreen
        extd.framects = extd.propclk / sampleRate
        ' Small counts are raised to the next supported step: 1..4 become 4 and 5..8 become 16,
        ' with sampleRate recomputed to match. At 160000 or more the count becomes negative, set
        ' to about 2.1 screen times of ticks per frame sample.
        Select Case extd.framects
            Case Is <= 4
                extd.framects = 4
                sampleRate = extd.propclk / 4
            Case Is <= 8
                extd.framects = 16
                sampleRate = extd.propclk / 16
            Case Is >= 160000
                extd.framects = -CInt(1.05 * timeScreen * 2 / d.cfg.framesamples * extd.propclk)
        End Select


        If extd.framects > 0 Then
            ' Leaving the negative-count mode resets the time offset to 0.
            If oldframects < 0 Then extd.framegraph.timeoffset = 0
            extd.timeFrame = CDbl(d.cfg.framesamples) * extd.framects / extd.propclk
        Else
            timeframe2 = d.cfg.framesamples / sampleRate
            ' In the negative-count mode the frame time comes from the sample rate. The offset is
            ' reset to one screen only when that time actually changes.
            If timeframe2 <> extd.timeFrame Then
                extd.timeFrame = timeframe2
                extd.framegraph.timeoffset = timeScreen
            End If
        End If
    End Sub
    ''' <summary>
    ''' Satisfies mform without acting: poke discards its arguments and request always returns an
    ''' empty string.
    ''' </summary>
    Public Sub poke(ByVal item As String, ByVal valu As String) Implements mform.poke
    End Sub
    Public Function request(ByVal item As String) As String Implements mform.request
        Return String.Empty
    End Function
    Public Overloads Function setv(ByVal varp As Integer, ByVal v As Double) As Boolean Implements mform.setv
        Try

            ' Items 3 and 4 are the X centre and the Y width. The window [x - y/2, x + y/2] must
            ' fit inside -1.5..1.5 or 0..4.7.
            If varp = 3 Or varp = 4 Then
                Dim tx As Double = d.dat.ch(3).editValue
                Dim ty As Double = d.dat.ch(4).editValue
                If varp = 3 Then tx = v Else ty = v
                If ty < 0 Then
                    extd.msg("Range for Y must be geater than 0", "setv")
                    Return False
                End If
                If tx - ty / 2 >= -1.5 And tx + ty / 2 <= 1.5 Or tx - ty / 2 >= 0.0 And tx + ty / 2 <= 4.7 Then
                Else
                    ' A rejected width is retried with the centre moved to y/2, so the window
                    ' starts at 0. For example, x=0 and y=4 gives -2..2, which fails, but x=2
                    ' gives 0..4, which fits. A rejected centre is checked again unchanged and so
                    ' still fails.
                    If varp = 4 Then
                        tx = ty / 2
                    End If
                    If tx - ty / 2 >= -1.5 And tx + ty / 2 <= 1.5 Or tx - ty / 2 >= 0.0 And tx + ty / 2 <= 4.7 Then
                        extd.sendStrToCh(d.dat.ch(3), tx.ToString)
                    Else
                        extd.msg("x Center or y width setting out of range", "setv")
                        Return False
                    End If
                End If
                If varp = 3 Then
                    d.dat.ch(3).editValue = v
                Else
                    d.dat.ch(4).editValue = v
                End If
                dothis(12)
            ElseIf varp = 7 Then
                ' Switching to 1 first sets 3 and puts channels 9 and 10 into acdc mode. The value
                ' is then overwritten by v on the next statement.
                If v = 1 AndAlso d.dat.ch(7).editValue <> 2 Then
                    d.dat.ch(7).editValue = 3
                    d.dat.ch(9).acdcMode = acdcMode.acdc
                    d.dat.ch(10).acdcMode = acdcMode.acdc

                End If
                d.dat.ch(7).editValue = v
                extd.updateFrame()
            ElseIf varp = 100 Or varp = 101 Then
                ' Items 100 and 101 map to oscset0/1 and to channels 8/9. Only v=2 selects acdc
                ' mode.
                varp -= 100
                extd.data("oscset" & varp.ToString) = v
                d.dat.ch(8 + varp).acdcMode = If(v = 2, acdcMode.acdc, acdcMode.ac)
                extd.updateFrame()
            ElseIf varp = 102 Then
                ' Item 102 also drives input 1. Any v below 2 moves channel 7 from 1.0 to 0.5.
                varp = 1
                If v < 2 And d.dat.ch(7).editValue = 1.0 Then _
                        extd.sendStrToCh(d.dat.ch(7), "0.5")
                If v = 2 Then
                    ' v=2 routes graph channel 1 to channel 10 only when oldch2 is Nothing. Every
                    ' other v routes it to channel 9.
                    If oldch2 Is Nothing Then
                        extd.framegraph.ch(1).ext = d.dat.ch(10)
                        d.dat.ch(10).acdcMode = acdcMode.ac
                    End If
                Else
                    extd.framegraph.ch(1).ext = d.dat.ch(9)
                End If
                extd.data("oscset" & varp.ToString) = v
                d.dat.ch(8 + varp).acdcMode = If(v = 3, acdcMode.acdc, acdcMode.ac)
                dothis(12)
                extd.updateFrame()
            End If
        Catch ex As Exception
        End Try
        ' Any exception is swallowed, so True is returned for errors and for unknown items alike.
        ' Only the range checks return False.
        Return True
    End Function
    Public Function dothis(ByVal x As Integer) As Integer Implements mform.dothis
        ' Cases with no Return, and unknown codes, give the Integer default of 0.
        Select Case x
            Case 10
                doupdateframe()
            Case 11
                psadc.setvert(0, My.Settings.pvert1)
            Case 12
                ' The second input shows the window X centre +/- Y width / 2 over its divisions.
                psadc.setvert(1, (d.dat.ch(4).editValue / graphV.ydivs).ToString)
                extd.framegraph.ch(1).cntmid = d.dat.ch(3).editValue
            Case 2000
                Return 0
            Case 13
                switchto(0)
                ' Switches to the first tab before loading firmware and passes loadfw's result
                ' back.
                Return loadfw()
        End Select
    End Function
    Private Sub propscope_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Shared globals are set first, because the rest of startup and other forms reach the
            ' window through them.
            mf = Me
            md = mf
            gtabs = app_tabs
            permi = 15
            If extd.mode2 = 1 Then
                propxy.Visible = False
            End If
            d.custom = New customC.nodeC("propscope")
            d.custom.maxbaud = 2000000
            d.portd = portd.findcfg(My.Settings.port)
            extd.mtitle = String.Format("{0} {1}.{2}.{3}", My.Application.Info.ProductName, My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build)
            ' The indicator bitmaps are embedded resources. A missing stream throws here, which
            ' closes the form.
            redL = System.Drawing.Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("vplib.red.bmp"))
            greenL = System.Drawing.Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("vplib.green.bmp"))
            mf.Text = extd.mtitle
        Catch ex As Exception
            extd.errmsg(ex, "Prop Scope Load", String.Empty)
            Close()
            Exit Sub
        End Try
        ' A saved width of -1 means the window was maximized. Otherwise the saved position is
        ' clamped to 0..1000 on each axis so the window stays reachable.
        If My.Settings.winsize.Width = -1 Then
            WindowState = FormWindowState.Maximized
        Else
            Size = My.Settings.winsize
            Location = New Point(vpwidget.globals.inrange(My.Settings.winloc.X, 0, 1000), vpwidget.globals.inrange(My.Settings.winloc.Y, 0, 1000))
        End If
        vlib.Visible = True
        vlib.Dock = DockStyle.Fill
        split.Panel1.Controls.Add(vlib)
        Try

            Tracer("propscope app data SysDate=" & DateTime.Now.ToString, 1)
            ' If type discovery or the clean restart fails, the load stops before the tab handler
            ' is hooked and before the redraw thread starts.
            gettypes() : restartclean()
        Catch ex As Exception
            extd.errmsg(ex, "Prop Scope Load 2", String.Empty)
            Exit Sub
        End Try
        Tabchange(Nothing, Nothing)
        ' Hooked once the tabs are in, as m1 does: the first tab added to the empty control
        ' selects itself before its tag is set. The handler stays for the form's lifetime.
        AddHandler psTabs.Selected, AddressOf Tabchange
        redrawThread = New System.Threading.Thread(AddressOf PicRedraw)
        redrawThread.Priority = Threading.ThreadPriority.BelowNormal
        ' Marked as background, so this thread does not keep the process alive after the form
        ' closes.
        redrawThread.IsBackground = True
        redrawThread.Start()
    End Sub
    Private Sub tabchng(ByRef x As Integer)
        ' Only x=1 rebuilds the widget lists: dac1 is requested when the device has a DAC, and
        ' otherwise it is added to the prevent list along with PropellerDAC.
        If x = 1 Then
            prevent.Clear()
            extd.reqwidget.Clear()
            If extd.hasdac Then
                extd.reqwidget.Add("dac1")
            Else
                prevent.Add("dac1")
                prevent.Add("PropellerDAC")
            End If
            findViews()
            ' Calls Tabchange directly when tab 0 is already selected, and otherwise calls
            ' switchto(0).
            If app_tabs.SelectedIndex = 0 Then
                Tabchange(Nothing, Nothing)
            Else
                switchto(0)
            End If
        End If
    End Sub
    Public Sub startprop(ByVal i As Object)
        switchto(0)
        ' Pending window messages are processed so the tab switch is handled before the firmware
        ' load begins.
        Application.DoEvents()
        loadfw()
    End Sub
    ''' <summary>
    ''' Takes a single Object so it matches System.Threading.TimerCallback and can be used as a
    ''' timer callback.
    ''' </summary>
    Private Sub ticknow(ByVal b As Object)
        doupdateframe()
    End Sub

End Class
