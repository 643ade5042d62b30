Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization
Imports vplib
Imports vpwidget
Imports PropBoard

''' <summary>A link that keeps what is written to the device: "addr=value", "!" when synced, "cmd n".</summary>
Public Class RecordingLink
    Inherits ComlinkC
    Public sent As New List(Of String)
    Public Overrides Sub Send(ByVal bp As Integer, ByVal sI As Integer, Optional ByVal doflush As Boolean = False)
        sent.Add(bp & "=" & sI & If(doflush, "!", ""))
    End Sub
    Public Overrides Sub Sendcmd(ByVal sI As Byte, Optional ByVal doflush As Boolean = False)
        sent.Add("cmd " & sI)
    End Sub
End Class

''' <summary>The PropScope's jobs (settings, probe gains, calibration) and the robot runners.</summary>
<Collection("vplib globals")>
Public Class ScopeRunnerJobTests
    Implements IDisposable

    Private ReadOnly leftAsFound As New ProgramGlobals

    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "vplib_sr_" & Guid.NewGuid.ToString("N"))
    Private ReadOnly link As New RecordingLink

    Public Sub New()
        Directory.CreateDirectory(dir)
        ' The program's folder as it is built, with the folders it ships.
        extd = New MExtData With {.appdir = Path.GetDirectoryName(New Uri(GetType(propscope).Assembly.CodeBase).LocalPath), .dir = dir, .mode = 1}
        d = device(New PropellerC, link, "c0", "c1", "c2", "c3 addr=40", "c4", "c5", "c6", "c7", "ch1", "ch2", "c10", "c11", "c12", "vin addr=200")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(dir, True)
        leftAsFound.Dispose()
    End Sub

    ''' <summary>A device with the channels named (each in order) and values 0, 10, 20, ... on them.</summary>
    Private Shared Function device(ByVal c As compilerC, ByVal com As ComlinkC, ByVal ParamArray chs() As String) As compilerC
        c.com = com
        com.myd = c
        c.dat = New datac(c)
        c.cfg.process(c, chs.Select(Function(s, i) "ch:" & s.Split(" "c)(0) & " " & i & s.Substring(s.Split(" "c)(0).Length)).ToArray)
        c.dat.initData()
        For i As Integer = 0 To chs.Length - 1
            c.dat.vals(i) = 10 * i
        Next
        Return c
    End Function

    ''' <summary>The scope form as the program holds it (mpscope, md), without its window.</summary>
    Private Shared Function scope() As propscope
        Dim ps = CType(FormatterServices.GetUninitializedObject(GetType(propscope)), propscope)
        ps.psadc = New propscopeadc
        mpscope = ps : md = ps
        Return ps
    End Function

    ''' <summary>The scope view of the shipped scope screen laid out: its graph shows the card's two inputs.</summary>
    Private Shared Sub framegraph()
        Dim x As New xmldocument2
        x.Loadfile(Path.Combine(Path.GetDirectoryName(New Uri(GetType(propscope).Assembly.CodeBase).LocalPath), "1Scope.xvp"))
        Dim v As New dsoV
        v.fromXML(CType(x.GetElementsByTagName("dso")(0), xmlelement2), New graphV, Nothing, False)
        v._ToScreen(New Rectangle(0, 0, 400, 300))
        Assert.Same(v.mygraph, extd.framegraph)
        Assert.Equal({d.dat.ch(8), d.dat.ch(9)}, extd.framegraph.ch.Select(Function(c) c.ext).ToArray)
    End Sub

    ''' <summary>
    ''' The scope card's cfg packet: a scope frame section of len bytes, the card's EEPROM, its register
    ''' base (qsptr) and channels, its two inputs decoding the frame's samples.
    ''' </summary>
    Private Shared Function cardCfg(ByVal board As PtyBoard, ByVal len As Short) As Byte()
        Return board.cfgPacket(7 Or (2 << 8), {len}, {"eeprom:" & PtyBoard.eeprom(), "title:Scope,qsptr:1000,framesamples:1024," &
                String.Join(",", Enumerable.Range(0, 8).Select(Function(i) "ch:c" & i & " " & i)) & ",ch:ch1 8 dec=frame:0:9,ch:ch2 9 dec=frame:10:19,ch:frame 10 type=2"})
    End Function

    ''' <summary>PropScope linked to the card on board as the scope's Load leaves it, the card's cfg taken.</summary>
    Private Shared Function linked(ByVal board As PtyBoard, ByVal len As Short) As propscope
        d = Nothing
        extd.portlist = New portlC("manual|")
        extd.portlist.isautomode = False
        extd.switchdevice(PropellerC.text, "Board")
        d.portd = New portd("Board", board.port)
        d.custom = New customC.nodeC("propscope") With {.maxbaud = 2000000}
        linkG = New linkerc
        gtabs = New TabControl
        gtabs.TabPages.Add(New TabPage("Scope") With {.Tag = "Scope"})
        Dim ps = scope()
        Dim t As Task = Task.Run(Sub()
                                     board.put(cardCfg(board, len).Concat(cardCfg(board, len)).ToArray)
                                     board.take(5)
                                 End Sub)
        d.how = compilerC.doS.connectlv
        Assert.True(linkG.link())
        Assert.True(linkG.processCfg(d, False), d.lresult.config)
        Assert.True(t.Wait(5000))
        Return ps
    End Function

    ''' <summary>What the card takes up to the next command 3 (which closes the frame settings): "addr=value" a Set, "cmd n" a command.</summary>
    Private Shared Function takeFrameSettings(ByVal board As PtyBoard) As List(Of String)
        Dim sent As New List(Of String)
        Dim t As Task = Task.Run(Sub()
                                     While sent.LastOrDefault <> "cmd 3"
                                         Dim h() As Byte = board.take(4)
                                         If h(3) = 11 Then
                                             Dim v() As Byte = board.take(7)
                                             sent.Add(BitConverter.ToUInt16(v, 0) & "=" & BitConverter.ToInt32(v, 2))
                                         Else
                                             board.take(1)
                                             sent.Add("cmd " & h(3))
                                         End If
                                     End While
                                 End Sub)
        Assert.True(t.Wait(5000), String.Join(" ", sent))
        Return sent
    End Function

    ''' <summary>An EEPROM image: calibration words at the scaler offsets, name "PS1" at 0x80.</summary>
    Private Shared Function eeprom() As String
        Dim b(&H8F) As Byte
        For Each o As Integer In {48, 52, 24, 28, 72, 76}
            BitConverter.GetBytes(CShort(100)).CopyTo(b, o)
            BitConverter.GetBytes(CShort(510)).CopyTo(b, o + 12)
        Next
        For Each o As Integer In {96, 100, 104, 108}
            BitConverter.GetBytes(CShort(512)).CopyTo(b, o)
        Next
        b(&H80) = AscW("P"c) : b(&H81) = AscW("S"c) : b(&H82) = AscW("1"c)
        Return New String(b.Select(Function(x) ChrW(x)).ToArray)
    End Function

    <Fact>
    Public Sub ScopeStartsOnItsScreenAndLoadsItsFirmware()
        Dim started, restarted As Boolean
        ' Once the firmware load has run its course (its progress dialog closed).
        ShellJobTests.runStarted({"vplib.exe", "propscope"}, Function() d.how = compilerC.doS.loadcfg,
            Sub(f)
                started = extd.framegraph IsNot Nothing AndAlso mpscope Is f
                ' File > Restart loads the card afresh and builds the Scope page again.
                ShellJobTests.click(f, "RestartToolStripMenuItem")
                restarted = gr IsNot Nothing AndAlso gr.Parent IsNot Nothing
            End Sub)
        Assert.True(started)
        Assert.True(restarted)
    End Sub

    ''' <summary>The scope card stand-in, PropScope's port set to it as Set COM Port sets it (no auto-detect), while act runs on it.</summary>
    Private Shared Sub withCard(ByVal act As Action(Of PtyBoard))
        Using board As New PtyBoard With {.scope = True}
            Task.Run(AddressOf board.serve)
            Dim s = Global.vplib.My.MySettings.Default, old() As String = {s.port, s.portcfg}
            s.port = board.port : s.portcfg = "manual|" : s.Save()
            Try
                act(board)
            Finally
                s.port = old(0) : s.portcfg = old(1)
                s.Save()
            End Try
        End Using
    End Sub

    ''' <summary>The times (first column) at which column c of rows rises through 0.</summary>
    Private Shared Function rises(ByVal rows As Double()(), ByVal c As Integer) As Double()
        Return Enumerable.Range(1, rows.Length - 1).Where(Function(i) rows(i - 1)(c) < 0 AndAlso rows(i)(c) >= 0).Select(Function(i) rows(i)(0)).ToArray
    End Function

    ''' <summary>The middle time between two rises of column c of rows through 0: a frame that comes in
    ''' while the rows are read changes one of them, not this.</summary>
    Private Shared Function period(ByVal rows As Double()(), ByVal c As Integer) As Double
        Dim r() As Double = rises(rows, c)
        Return Enumerable.Range(1, r.Length - 1).Select(Function(i) r(i) - r(i - 1)).OrderBy(Function(x) x).ElementAt((r.Length - 1) \ 2)
    End Function

    <Fact>
    Public Sub ScopeDataSavedShowsTheSineAndOpensBack()
        Dim csv As String = Path.Combine(dir, "sine.csv"), rows, matRows As Double()(), shown As Integer, back As Double, shownAgain As Boolean, timeText As String = Nothing
        withCard(Sub() ShellJobTests.runStarted({"vplib.exe", "propscope"}, Function() extd.timeFrame > 0 AndAlso d.dat.nowintidx > 20 * d.dat.intspacket,
            Sub(f)
                ' A second of frames on, the trace fills the screen: ten periods of the 1 kHz sine in its 10 ms,
                ' its time a division read with its prefix and unit.
                Dim tr() As Double = extd.framegraph.ch(0).forx
                shown = Enumerable.Range(1, extd.framegraph.xl).Count(Function(i) tr(i - 1) < 0 AndAlso tr(i) >= 0)
                timeText = extd.framegraph.timeStr
                ' File > Save Data, then File > Open Data of that file, as a user names it (the dialogs open in
                ' the test's folder: Mono's default, the desktop, is missing here).
                extd.datadir = dir
                Dim viaDialog = Sub(menuItem As String, fn As String)
                                    Dim tm = DataJobTests.answerFile(fn)
                                    ShellJobTests.click(f, menuItem)
                                    tm.Stop()
                                End Sub
                viaDialog("SaveItem", csv)
                rows = File.ReadAllLines(csv).Skip(3).Select(Function(l) l.Split(","c).Select(Function(v) val(v)).ToArray).ToArray
                Array.Clear(extd.qsdata, 0, extd.qsdata.Length)
                viaDialog("OpenItem", csv)
                shownAgain = gr IsNot Nothing AndAlso gr.Parent IsNot Nothing
                ' The first input as the scope decodes it from the frame read back, against the file.
                back = Enumerable.Range(0, 1024).Max(Function(i) Math.Abs(d.dat.ch(8).div(d.dat.ch(8).decode(extd.qsdata(i))) - rows(i)(1)))
                ' That frame saved as mat (the screen's 10 ms) and opened back: each sample at its own time (us).
                Dim mat As String = Path.Combine(dir, "sine.mat")
                viaDialog("SaveItem", mat)
                Array.Clear(extd.qsdata, 0, extd.qsdata.Length)
                viaDialog("OpenItem", mat)
                matRows = Enumerable.Range(0, 1024).Select(Function(k) {k * extd.timeFrame / 1024 * 1000000.0, d.dat.ch(8).div(d.dat.ch(8).decode(extd.qsdata(k))),
                    d.dat.ch(9).div(d.dat.ch(9).decode(extd.qsdata(k)))}).TakeWhile(Function(r) r(0) < 9500).ToArray
            End Sub))
        Assert.InRange(shown, 9, 11)
        Assert.Equal("1ms", timeText)
        ' 1024 rows of samples at their times (us): the sine rises once a millisecond.
        Assert.Equal(1024, rows.Length)
        Assert.InRange(period(rows, 1), 990, 1010)
        Assert.InRange(back, 0, 0.011)
        Assert.True(shownAgain)
        Assert.InRange(period(matRows, 1), 990, 1010)
        Dim steps() As Double = rises(rows.TakeWhile(Function(r) r(0) < 9500).ToArray, 2)
        Assert.Equal(steps.Length, rises(matRows, 2).Length)
        Assert.All(steps.Zip(rises(matRows, 2), Function(a, b) b - a), Sub(x) Assert.InRange(x, -rows(1)(0), rows(1)(0)))
    End Sub

    <Fact>
    Public Sub ScopeTraceHoldsAtTheClickedTriggerLevel()
        Dim firsts As New List(Of Double)
        withCard(Sub() ShellJobTests.runStarted({"vplib.exe", "propscope"}, Function() extd.timeFrame > 0 AndAlso d.dat.nowintidx > 20 * d.dat.intspacket,
            Sub(f)
                ' A click on the scope at 0.5 V: a second on, each frame starts where the sine rises through it.
                extd.frametrigger.doDSOClick(0.5)
                For i As Integer = 1 To 20
                    Application.DoEvents() : Threading.Thread.Sleep(100)
                    If i > 10 Then firsts.Add(d.dat.ch(8).div(d.dat.ch(8).decode(extd.qsdata(0))))
                Next
            End Sub))
        Assert.All(firsts, Sub(v) Assert.InRange(v, 0.48, 0.52))
    End Sub

    <Fact>
    Public Sub BodeSweepStepsTheCardAndReadsItsFrames()
        Dim scr As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "2Bode.xvp"), readout As String = Nothing, last, echoed As Integer
        File.WriteAllText(scr, "<vp width=""800"" height=""600""><Graph name=""Bode"" left=""10"" top=""10"" width=""560"" height=""500"" view=""ch1,ch2""/>" &
            "<checkbox name=""Sweep"" selector=""bode"" left=""580"" top=""10"" width=""150"" height=""24""/></vp>")
        Try
            withCard(Sub(card) ShellJobTests.runStarted({"vplib.exe", "propscope"}, Function() extd.timeFrame > 0 AndAlso d.dat.nowintidx > 20 * d.dat.intspacket,
                Sub(f)
                    ' The Bode tab, Sweep ticked: it runs to its last step, each step's value sent to the card.
                    gtabs.SelectedTab = gtabs.TabPages.Cast(Of TabPage).First(Function(p) CStr(p.Tag) = "Bode")
                    Dim b = widgets.gChild.OfType(Of bodeV).Single, cb = CType(widgets.gChild.OfType(Of checkboxV).Single.ctrl, CheckBox)
                    cb.GetType().GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(cb, {EventArgs.Empty})
                    Dim sw = Diagnostics.Stopwatch.StartNew
                    Do
                        Application.DoEvents() : Threading.Thread.Sleep(50)
                    Loop While CBool(b.getbode(0, 0)) AndAlso sw.Elapsed.TotalSeconds < 40
                    ' The last step is the sweep's end frequency, 5 kHz.
                    last = d.dat.ch(2).mul(5000)
                    echoed = BitConverter.ToInt32(card.hub, PtyBoard.varptr + 8)
                    b.getmagtext(0, readout, 0)
                End Sub))
        Finally
            File.Delete(scr)
        End Try
        Assert.Equal(last, echoed)
        ' The gain of the card's frames (its second input's 3 V against 1, an amplitude ratio) at the sweep's first frequency.
        Assert.StartsWith("Freq=1kHz, Magnitude= 9.542 dB", readout)
    End Sub

    <Fact>
    Public Sub ScopeLogNamesTheInputsAndHoldsTheirSamples()
        Dim log As String = Path.Combine(dir, "log.csv")
        ' Until the log has ended (its loop passes once a second).
        withCard(Sub() ShellJobTests.runStarted({"vplib.exe", "propscope", "-lo", log, "-ti8"}, Function() Date.Now > startupopt.endsec.AddSeconds(1.5), Sub(f) Return))
        startupopt = New startupc
        Dim l() As String = File.ReadAllLines(log)
        Assert.Equal("time,ch1,ch2", l(1))
        ' The first block: the sine of the first input, rising once a millisecond.
        Dim rows As Double()() = l.Skip(3).Take(1024).Select(Function(x) x.Split(","c).Select(Function(v) val(v)).ToArray).ToArray
        Assert.InRange(period(rows, 1), 990, 1010)
    End Sub

    <Fact>
    Public Sub ScopeLoadsItsFirmwareAndLinks()
        Using board As New PtyBoard
            d = Nothing
            extd.portlist = New portlC("manual|")
            extd.portlist.isautomode = False
            extd.switchdevice(PropellerC.text, "Board")
            d.portd = New portd("Board", board.port)
            ' As the scope's Load leaves the device.
            d.custom = New customC.nodeC("propscope") With {.maxbaud = 2000000}
            gtabs = New TabControl
            gtabs.TabPages.Add(New TabPage("Scope") With {.Tag = "Scope"})
            linkG = New linkerc
            Dim ps = scope()
            ' The firmware the program ships, where the scope's window finds it.
            ps.fn = Path.Combine(extd.appdir, "socket", "setup")
            Dim cmd As UInteger, img() As Byte = Nothing
            Dim t As New Threading.Thread(
                Sub()
                    board.answerReset(1)
                    img = board.takeImage(cmd)
                    Dim c() As Byte = board.cfgPacket(8, "title:Scope", "varlen:8,ch:a 0")
                    board.put(c.Concat(c).ToArray)
                End Sub)
            t.Start()
            md = Nothing
            Assert.Equal(1, ps.loadfw())
            t.Join(5000)
            Assert.Equal(1UI, cmd)
            Assert.NotEmpty(img)
            ' The linker took the scope's cfg as the one in use.
            Assert.Equal("Scope", d.cfg.title)
            Assert.Same(d.com.cfg, extd.cfgcurrent)
            d.com.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ScopeFrameFromTheLinkIsReordered()
        Using board As New PtyBoard
            ' The cfg names one section, a scope frame (type 2) of 256 bytes.
            Const len As Integer = 256
            Dim ps = linked(board, len)
            ' The card's register base and EEPROM came with its cfg.
            Assert.Equal(1000, extd.qsptr)
            Assert.Equal(CByte(AscW("P"c)), ps.cfg(&H80))
            framegraph()
            ' The frame: a header with its counter at 32 and 10 clocks a bit at 20, the four streams'
            ' longs (both inputs reading i), their positions last (as in ScopeFrameIsReorderedIntoSlots).
            Dim f(len - 1) As Byte
            For i As Integer = 0 To (len - &H24 - 16) \ 4 - 1
                BitConverter.GetBytes(i Or (i << 10)).CopyTo(f, &H24 + 4 * i)
            Next
            BitConverter.GetBytes(10).CopyTo(f, 20)
            BitConverter.GetBytes(1).CopyTo(f, 32)
            For i As Integer = 0 To 3
                BitConverter.GetBytes(370 + 10 * i).CopyTo(f, len - 16 + 4 * i)
            Next
            board.put(board.wirePacket(f, 0))
            Dim sw = Diagnostics.Stopwatch.StartNew
            While extd.qsdata(0) <> (1 Or (1 << 10)) AndAlso sw.ElapsedMilliseconds < 3000
                Threading.Thread.Sleep(20)
            End While
            Assert.Equal(len, extd.qslen)
            Assert.Equal({1, 2, 3, 4}, extd.qsdata.Take(4).Select(Function(v) v And &H3FF).ToArray)
            ' The screen's second trace shows the frame as that input decodes the samples.
            extd.framegraph.fillFromFrame(extd.framegraph.ch(1))
            Assert.Equal(d.dat.ch(9).div(2), extd.framegraph.ch(1).forx(1))
            d.com.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ScopeTriggerLevelGoesToTheCardsRegisters()
        Using board As New PtyBoard
            Dim ps = linked(board, 1464)
            framegraph()
            ' As the card's cfg leaves the screen: the probe settings reach the card (two frame settings).
            ps.initverts()
            extd.framegraph.timeScreen = 0.002
            ' A click on the scope at 1 V: a rising level trigger on the first input, its level (612: the
            ' card's EEPROM puts 0 V at 512, 100 a volt), the delay and the sample clock go to the registers
            ' around the base the card announced.
            extd.frametrigger.doDSOClick(1.0)
            takeFrameSettings(board) : takeFrameSettings(board)
            Assert.Equal({"1012=612", "1016=" & (5 + (&H3FF << 8)), "1000=0", "996=" & (1000 + 160000), "1020=312", "cmd 3"},
                         takeFrameSettings(board).ToArray)
            ' The trigger is on: its status no longer reads free-run.
            Assert.True(extd.frametriggered)
            d.com.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ScopeWindowTooWideMovesItsCentre()
        Dim ps = scope()
        d.dat.ch(3).editValue = 1
        ' The shipped screen's Y width control, bound to the function the scope's screen offers.
        Dim x As New xmldocument2
        x.Loadfile(Path.Combine(extd.appdir, "1Scope.xvp"))
        Dim w As New textboxV
        w.fromXML(x.GetElementsByTagName("textbox").Cast(Of xmlelement2).First(Function(e) e.GetAttribute("selector") = "setv4"), Nothing, Nothing, False)
        Using New WidgetBgnd
            w.layoutwithcfg()
        End Using
        ' Width 4 about 1 fits neither -1.5..1.5 nor 0..4.7; about 2 it fits the second.
        Assert.True(w.setFunc(w.varp, "4"))
        Assert.Equal("40=2!", link.sent(0))
        Assert.Equal(4.0, d.dat.ch(4).editValue)
    End Sub

    <Fact>
    Public Sub ScopeScreenWindowAndModeRedrawTheTraceAndGoToTheCard()
        Using board As New PtyBoard
            Dim ps = linked(board, 1464)
            framegraph()
            Dim x As New xmldocument2
            x.Loadfile(Path.Combine(extd.appdir, "1Scope.xvp"))
            Dim typed = Sub(sel As String, v As String)
                            Dim w As New textboxV
                            w.fromXML(x.GetElementsByTagName("textbox").Cast(Of xmlelement2).First(Function(e) e.GetAttribute("selector") = sel), Nothing, Nothing, False)
                            Using New WidgetBgnd
                                w.layoutwithcfg()
                            End Using
                            Assert.True(w.setFunc(w.varp, v))
                            ' The frame settings go to the card.
                            takeFrameSettings(board)
                        End Sub
            ' A Y width of 2 V about 1 V: the second trace shows 0 to 2 V over its ten divisions.
            typed("setv4", "2")
            typed("setv3", "1")
            Assert.Equal(0.2, extd.framegraph.ch(1).cntPdiv, 9)
            Assert.Equal(1.0, extd.framegraph.ch(1).cntmid)
            ' Mode 1 takes the second input off the screen.
            typed("setv7", "1")
            Assert.Equal(acdcMode.acdc, CType(d.dat.ch(9).acdcMode, acdcMode))
            d.com.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ProbeGainScalesTheVerticalSetting()
        Dim ps = scope()
        framegraph()
        extd.doeeprom(eeprom())
        Dim old = {Global.vplib.My.MySettings.Default.pgain1, Global.vplib.My.MySettings.Default.pgain2, Global.vplib.My.MySettings.Default.pvert1, Global.vplib.My.MySettings.Default.ptime}
        Try
            Global.vplib.My.MySettings.Default.pvert1 = "1" : Global.vplib.My.MySettings.Default.ptime = 0.01
            ps.changegain(2, 3)
            ps.initverts()
            ' 1 V a division through a x2 probe is 0.5 at the input, shown as 1 again.
            Assert.Equal(2.0, d.dat.ch(8).pgain)
            Assert.Equal(1.0, extd.data("voltsPerDiv0"))
            Assert.Equal(16, ps.psadc.curscalercfg(0))
            Assert.Equal(0.01, extd.framegraph.timescale)
        Finally
            Global.vplib.My.MySettings.Default.pgain1 = old(0) : Global.vplib.My.MySettings.Default.pgain2 = old(1) : Global.vplib.My.MySettings.Default.pvert1 = old(2) : Global.vplib.My.MySettings.Default.ptime = old(3)
            Global.vplib.My.MySettings.Default.Save()
        End Try
    End Sub

    <Fact>
    Public Sub CardCalibrationMapsTheReadings()
        Dim ps = scope()
        extd.doeeprom(eeprom())
        Assert.True(extd.hasdac)
        Assert.Equal(CByte(AscW("P"c)), ps.cfg(&H80))
        ' A card with no name has no DAC.
        extd.doeeprom(New String(ChrW(0), &H90))
        Assert.False(extd.hasdac)
        extd.doeeprom(eeprom())
        ' Readings 100 and 510 are 4.1 apart and 512 reads 0: 0.01 a count.
        ps.psadc.hwadjust(40)
        Assert.Equal(-5.12, d.dat.ch(8).vmin, 9)
        Assert.Equal(5.11, d.dat.ch(8).vmax, 9)
    End Sub

    <Fact>
    Public Sub PropellerRobotCommandsGoThroughVin()
        Dim r As New propsimc
        GetType(propsimc).GetField("cp", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(r, d)
        r.servo(1, 90)
        r.sound(440, 100)
        Assert.Equal({"204=1", "208=90", "212=0", "200=2!", "204=440", "208=100", "212=0", "200=8!"}, link.sent.ToArray)
        Assert.Equal(30, r.getval(3, 0, 0))
        Assert.Equal(30, r.getval(10, 0, 0))
    End Sub

    <Fact>
    Public Sub ArduinoBoardCommandsGoThroughVprobots()
        Dim sim = device(New arduinoC, link, "c0", "vprobots addr=300")
        Dim r As New ardsimc
        GetType(ardsimc).GetField("sim", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(r, sim)
        r.setmotor(50, -50)
        Assert.Equal({"304=50", "308=-50", "312=0", "300=9!"}, link.sent.ToArray)
    End Sub

    <Fact>
    Public Sub NxtSensorsKeepTheirPortsPastAnUnsetOne()
        Globals.setETC("Nxtsensors", "Ultra Not Set Sound")
        Try
            Dim r As New nxtSimC
            r.resetsensors()
            Assert.Equal({"Ultra@0", "Sound@2"}, r.sensors.Select(Function(s) s.name & "@" & s.pt).ToArray)
        Finally
            Globals.clearEtc("nxtsensors")
        End Try
    End Sub

    <Fact>
    Public Sub NxtRunnerDrivesTheBrickItFinds()
        Using brick As New PtyBoard
            extd.portlist = New portlC("manual|")
            extd.portlist.isautomode = False
            d.portd = New portd("nxt", brick.port)
            nxt = New NKH.MindSqualls.BlockAdapter
            ' The brick answers each telegram: its name, its firmware, then the tone.
            Dim got As New List(Of Byte())
            ' On its own thread: the brick link's reads need the thread pool.
            Dim t As New Threading.Thread(
                Sub()
                    For Each reply As Byte() In {New Byte() {&H9B, 0, 78, 88, 84, 0}, New Byte() {&H88, 0, 0, 1, 28, 1}, New Byte() {3, 0}}
                        Dim h() As Byte = brick.take(2)
                        got.Add(brick.take(h(0)))
                        brick.put(New Byte() {CByte(reply.Length + 1), 0, 2}.Concat(reply).ToArray)
                    Next
                End Sub)
            t.Start()
            Dim r As New nxtSimC
            r.connect("", Nothing)
            r.sound(440, 100)
            t.Join(5000)
            Assert.True(r.isconnected)
            Assert.Equal(New Byte() {0, 3, &HB8, 1, 100, 0}, got(2))
            r.close()
        End Using
        ' With no brick, a command says so.
        Assert.Equal("No Nxt found", Assert.ThrowsAny(Of Exception)(Sub() Call New nxtSimC().servo(1, 90)).Message)
    End Sub

    <Fact>
    Public Sub BrickStateIsPainted()
        Dim r As New propsimc
        d.hw = runC.phw.demo
        GetType(propsimc).GetField("cp", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(r, d)
        Using b As New Bitmap(400, 300), g = Graphics.FromImage(b)
            r.paint(g, SystemFonts.DefaultFont)
            ' Channel 1 holds 10: the first row's second bar is grey (100-10)*255\100.
            Assert.Equal(Color.FromArgb(229, 229, 229).ToArgb, b.GetPixel(185 + 15, 5).ToArgb)
        End Using
    End Sub
End Class
