Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports vplib
Imports vpwidget
Imports PropBoard

''' <summary>The source debugger's jobs through debuglogic on a link that records what is written
''' to the device: run, pause and the steps, the call stack at a halt, watch values and their edit.</summary>
<Collection("vplib globals")>
Public Class DebuggerJobTests
    Implements IDisposable

    Private ReadOnly leftAsFound As New ProgramGlobals

    ''' <summary>A link that keeps every word written as (address, value).</summary>
    Private Class RecordingLink
        Inherits ComlinkC
        Public sent As New List(Of Tuple(Of Integer, Integer))
        Public cmds As New List(Of Byte)
        Public Overrides Sub Send(ByVal bp As Integer, ByVal sI As Integer, Optional ByVal doflush As Boolean = False)
            sent.Add(Tuple.Create(bp, sI))
        End Sub
        Public Overrides Sub Sendcmd(ByVal sI As Byte, Optional ByVal doflush As Boolean = False)
            cmds.Add(sI)
        End Sub
    End Class

    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "vpdbg" & Guid.NewGuid.ToString("N"))
    Private ReadOnly link As New RecordingLink
    Private ReadOnly dl As New debuglogic

    Public Sub New()
        Directory.CreateDirectory(dir)
        vpwidget.globals.extd = New MExtData With {.appdir = dir, .dir = dir, .userdir = dir, .running = False}
        vpwidget.globals.d = New compilerC With {.com = link, .ext = ".spin"}
        d.dat = New datac(d)
        changed = New Dictionary(Of String, Object)
        open()
    End Sub

    ''' <summary>A source with two functions in the editor (apart, so the program's module starts after extd is set).</summary>
    Private Sub open()
        mEditor.init(New TabPage, Path.Combine(dir, "main.spin"), True, "PUB main" & vbCrLf & "  a := 1" & vbCrLf & "PRI helper" & vbCrLf & "  b := 2" & vbCrLf)
        mEditor.mdata.bkpt.Clear()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(dir, True)
        leftAsFound.Dispose()
    End Sub

    ''' <summary>The command word (at the debug block's dbptr + 8) of the last command written.</summary>
    Private Function lastCommand() As Integer
        Return link.sent.Last(Function(t) t.Item1 = extd.dbptr + 8).Item2
    End Function

    <Fact>
    Public Sub RunPauseAndStepsWriteTheirCommandWords()
        mEditor.mdata.bkpt.Add(7)
        dl.DoRun()
        Assert.Equal({Tuple.Create(extd.dbptr + 8, 0), Tuple.Create(extd.dbptr + 4, 7), Tuple.Create(extd.dbptr, 0)}, link.sent)
        dl.DoPause()
        Assert.Equal(3, lastCommand())
        dl.DoStepInto()
        Assert.Equal(-1, lastCommand())
        ' Halted outside every known pause: function 0 is stepped over and out of.
        dl.DoSingleStep()
        Assert.Equal(1, lastCommand())
        dl.DoStepOut()
        Assert.Equal(Not 1, lastCommand())
    End Sub

    <Fact>
    Public Sub ResumingFromTheBreakpointLineSendsTheContinueCommand()
        extd.here = 3
        Assert.True(dl.AtBreakpoint(0, New List(Of String), wl))
        ' The breakpoint is set on the line while halted there (as after a Pause), so not yet sent.
        mEditor.mdata.bkpt.Add(3)
        ' Polls while it stays halted run up its repeat count.
        For n = 1 To 25
            Assert.False(dl.AtBreakpoint(0, New List(Of String), wl))
        Next
        link.sent.Clear()
        dl.DoRun()
        Assert.Equal({Tuple.Create(extd.dbptr + 4, 3), Tuple.Create(extd.dbptr + 8, 0)}, link.sent)
        Assert.Equal({CByte(4)}, link.cmds)
        ' Before the board's next packet, the halt just left is not taken for a new one.
        Assert.False(dl.AtBreakpoint(0, New List(Of String), wl))
    End Sub

    <Fact>
    Public Sub HaltGivesTheLineAndTheCallStackByFunctionName()
        dl.integratecfg()
        extd.here = 4
        extd.stack(0) = 1
        extd.stack(1) = 2
        Dim line As Integer, l As New List(Of String)
        Assert.True(dl.AtBreakpoint(line, l, wl))
        Assert.Equal(4, line)
        Assert.Equal({"helper", "main"}, l)
        ' The same halt is not reported again on the next polls.
        Assert.False(dl.AtBreakpoint(line, l, wl))
        extd.here = 0
        Assert.False(dl.AtBreakpoint(line, l, wl))
    End Sub

    <Fact>
    Public Sub WatchListsTheVariablesAndAnEditIsSentToTheDevice()
        d.cfg.process(d, {"ch:speed 0"})
        d.dat.initData()
        Dim c = d.dat.lookup("speed", False)
        Assert.True(dl.GetVars(wl))
        Assert.Equal("speed", Assert.Single(wl.ll).name)
        dl.DoUpdateVar("speed", "12", wl)
        Assert.Contains(Tuple.Create(c.addr, 12), link.sent)
    End Sub
    ''' <summary>Runs the UI thread's queue until c holds (at most 3 s).</summary>
    Private Shared Sub waitFor(ByVal c As Func(Of Boolean))
        Dim sw = Diagnostics.Stopwatch.StartNew
        While Not c() AndAlso sw.ElapsedMilliseconds < 3000
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    <Fact>
    Public Sub DebugBuildOfASourceWithNoFunctionGetsAnEntryFunction()
        Dim src As String = Path.Combine(dir, "nofunc.spin"), built As String = Nothing
        File.WriteAllText(src, String.Join(vbLf, "CON", "  n = 1", "DAT", "x byte 1", ""))
        Assert.False(dl.instrument(True, built, src))
        Dim l As List(Of String) = File.ReadAllLines(built).ToList
        ' The entry function's debug header follows its own header line.
        Assert.Equal("PUB _entry_main_(){", l(l.IndexOf("PUB _entry_main_()") + 1))
    End Sub

    ''' <summary>
    ''' Start Debugging on the board, on a source whose functions come before its other sections: the
    ''' debug build is loaded and linked, the debug panes open and the defaults are sent; it halts on the
    ''' breakpoint set before on a blank row, at the next statement, and the profiler draws the counts; Pause shows the halted line, call stack,
    ''' values and pins; Step moves the line; a watched value set goes to the board; the profile names
    ''' each function the board reports; a breakpoint set on a comment row while it runs halts it at the next statement; Stop closes the panes; a second session shows no halt until the board halts again.
    ''' </summary>
    <Fact>
    Public Sub StartDebuggingRunsTheDebugBuildOnTheBoard()
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
        Using board As New PtyBoard, f As New Form With {.Size = New Drawing.Size(800, 600)}
            extd = New MExtData With {.appdir = bin, .dir = dir, .userdir = dir, .running = False,
                .plugindir = Path.Combine(bin, "plugins"), .portlist = New portlC("manual|")}
            extd.portlist.isautomode = False
            d = Nothing
            extd.switchdevice(PropellerC.text, "Board")
            d.portd = New portd("Board", board.port)
            linkG = New linkerc
            gtabs = New TabControl
            gtabs.TabPages.Add(New TabPage("main") With {.Tag = "main"})
            mf = f
            Dim w As New allW With {.Dock = DockStyle.Fill}
            f.Controls.Add(w)
            f.Show()
            Dim fn = Path.Combine(dir, "main.spin")
            File.WriteAllText(fn, String.Join(vbLf, "PUB main", "  repeat", "    ' count up", "    count++", "", "    helper", "PRI helper", "  count := count", "CON", "  n = 1", "VAR", "  long count", "OBJ", "  ser : ""FullDuplexSerial""", ""))
            w.selectFile(fn, String.Empty)
            Assert.False(mcall.Visible)
            Task.Run(AddressOf board.serve)
            mEditor.addIndicator(Editor.indicator.bkpt, 4)
            ' A build error's message is closed, so the test fails instead of waiting for a user.
            Dim shut = ShellJobTests.whenShown(Of LMsg)(Sub(m) m.Close())
            Try
                w.debugb.PerformClick()
                Assert.True(mcall.Visible AndAlso mwatch.Visible AndAlso mpins.Visible)
                waitFor(Function() BitConverter.ToInt32(board.hub, PtyBoard.varptr + 8) = 250)
                Assert.Equal(250, BitConverter.ToInt32(board.hub, PtyBoard.varptr + 8))
                waitFor(Function() w.hascurind)
                Assert.Equal(5, w.curPC)
                Dim bm As New Drawing.Bitmap(mprof.Width, mprof.Height)
                mprof.DrawToBitmap(bm, mprof.ClientRectangle)
                Assert.Equal(Drawing.Color.Green.ToArgb, bm.GetPixel(mprof.Width * 3 \ 4 + 1, 1).ToArgb)
                w.pauseb.PerformClick()
                waitFor(Function() w.hascurind AndAlso CType(mpins, pinsP).state = 1 << (15 + w.curPC))
                Dim at As Integer = w.curPC
                Assert.InRange(at, 1, 8)
                Assert.Equal({"main"}, stackt)
                Assert.Equal(1 << (15 + at), CType(mpins, pinsP).state)
                Dim v As Double
                Assert.True(wl.getval("count", v))
                w.stepintob.PerformClick()
                waitFor(Function() w.hascurind AndAlso w.curPC <> at)
                Assert.Equal(at Mod 8 + 1, w.curPC)
                adb.DoUpdateVar("speed", "12", wl)
                waitFor(Function() BitConverter.ToInt32(board.hub, PtyBoard.varptr + 8) = 12)
                Assert.Equal(12, BitConverter.ToInt32(board.hub, PtyBoard.varptr + 8))
                mEditor.addIndicator(Editor.indicator.bkpt, 5)
                w.playb.PerformClick()
                ' Two packets as the board sends them, with helper called from main on the call stack.
                Dim inHelper = board.wirePacket(board.hub.Skip(PtyBoard.varptr).Take(16).Concat({CByte(1), CByte(2)}).Concat(New Byte(21) {}).ToArray, -1)
                board.put(inHelper) : board.put(inHelper)
                waitFor(Function() d.cfg.functprofile(2) >> 8 = 2)
                Assert.Equal({"helper", "main"}, d.cfg.functprofile.Where(Function(c) c >> 8 > 0).Select(Function(c) CType(adb, debuglogic).funcname(c And 255)).OrderBy(Function(n) n))
                mEditor.addIndicator(Editor.indicator.bkpt, 2)
                waitFor(Function() w.hascurind AndAlso w.curPC = 3)
                Assert.Equal(3, w.curPC)
                w.stopb.PerformClick()
                Assert.False(mcall.Visible)
                ' A second session, on another source after one that halted, runs with no halt line until the board halts again.
                File.Copy(fn, Path.Combine(dir, "again.spin"), True)
                w.selectFile(Path.Combine(dir, "again.spin"), String.Empty)
                w.debugb.PerformClick()
                waitFor(Function() w.hascurind)
                Assert.False(w.hascurind)
                mEditor.addIndicator(Editor.indicator.bkpt, 3)
                waitFor(Function() w.hascurind)
                Assert.Equal(3, w.curPC)
            Finally
                shut.Stop()
                d.com.Close()
            End Try
        End Using
        mf = Nothing
        mdbg = Nothing
    End Sub

    <Fact>
    Public Sub WatchDrawsItsRowsOnThePaintAfterTheListGrows()
        wl.ll.Clear()
        wl.ll.Add(New DebuggerVar With {.name = "speed", .address = "0", .value = "12", .hub = -1})
        Using p As New Panel With {.Size = New Drawing.Size(300, 200)}, w As New watchP
            p.Controls.Add(w)
            Using bm As New Drawing.Bitmap(150, 150), g = Drawing.Graphics.FromImage(bm)
                w.GetType().GetMethod("OnPaint", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(w, {New PaintEventArgs(g, New Drawing.Rectangle(0, 0, 150, 150))})
                ' The name is drawn in black on the first row.
                Assert.True(Enumerable.Range(0, 70).Any(Function(x) Enumerable.Range(0, w.Font.Height).Any(Function(y) bm.GetPixel(x, y).A = 255 AndAlso bm.GetPixel(x, y).GetBrightness < 0.5)))
            End Using
        End Using
    End Sub

    ''' <summary>A debugger that counts the edits sent.</summary>
    Private Class CountingDebugger
        Inherits Debugger2
        Public sent As Integer
        Public Overrides Function DoUpdateVar(ByVal name As String, ByVal val As String, ByRef wl As DebuggerVars) As Boolean
            sent += 1
            Return True
        End Function
    End Class

    <Fact>
    Public Sub WatchEditIsSentOnceOnEnter()
        wl.ll.Clear()
        wl.ll.Add(New DebuggerVar With {.name = "speed", .address = "0", .value = "12", .hub = -1})
        Dim dbg As New CountingDebugger
        adb = dbg
        Using f As New Form, other As New TextBox With {.Dock = DockStyle.Top}, p As New Panel With {.Dock = DockStyle.Fill}, w As New watchP
            p.Controls.Add(w) : f.Controls.Add(p) : f.Controls.Add(other)
            f.Show() : Application.DoEvents()
            ' A click in the value column of the first row opens its editor; Enter sends what is typed.
            w.GetType().GetMethod("OnMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(w, {New MouseEventArgs(MouseButtons.Left, 1, 130, 2, 0)})
            Dim tb = CType(GetType(watchP).GetProperty("tb", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(w, Nothing), TextBox)
            tb.Text = "7"
            tb.GetType().GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tb, {New KeyEventArgs(Keys.Enter)})
            Assert.Equal(1, dbg.sent)
            ' Moving on to another control sends nothing more.
            other.Focus() : Application.DoEvents()
            Assert.Equal(1, dbg.sent)
        End Using
    End Sub
End Class
