Imports System.IO
Imports System.Windows.Forms
Imports vplib
Imports vpwidget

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
        vpwidget.globals.d = New compilerC With {.com = link}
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
        mEditor.mdata.bkpt.Add(3)
        extd.here = 3
        Assert.True(dl.AtBreakpoint(0, New List(Of String), wl))
        link.sent.Clear()
        dl.DoRun()
        Assert.Equal({Tuple.Create(extd.dbptr + 8, 0)}, link.sent)
        Assert.Equal({CByte(4)}, link.cmds)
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

    ''' <summary>
    ''' Start Debugging on a board: the debug build is loaded and linked, the debug panes open and the
    ''' defaults are sent; a halt shows its line, call stack and values; a step goes to the debug block.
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
            File.WriteAllText(fn, "VAR" & vbCrLf & "  long speed" & vbCrLf & "PUB main" & vbCrLf & "  helper" & vbCrLf & "PRI helper" & vbCrLf & "  speed++" & vbCrLf)
            w.selectFile(fn, String.Empty)
            Assert.False(mcall.Visible)
            board.debugAt = 8
            Dim cmd As UInteger
            Dim t As Task = Task.Run(Sub()
                                         board.answerReset(1)
                                         board.takeImage(cmd)
                                         Dim c() As Byte = board.cfgPacket(8, "varptr:64,varlen:8,ch:speed 0 addr=16,ch:PropLin 1,reset:speed;;;;250")
                                         board.put(c.Concat(c).ToArray)
                                         board.take(5)
                                     End Sub)
            Try
                w.debugb.PerformClick()
                t.Wait()
                Assert.True(mcall.Visible AndAlso mwatch.Visible)
                ' Halted in helper (function 2, called from main, function 1) on line 5, speed 7, pins 4 and 5 high.
                board.put(board.dataPacket("x"c, 7, &H30, &H201, 0, 0, 0, 0, 5))
                Assert.Equal(New Byte() {0, 0, &HAA, 11, 16, 0, 250, 0, 0, 0, 20}, board.take(11))
                waitFor(Function() w.playb.Enabled AndAlso w.hascurind AndAlso CType(mpins, pinsP).state <> 0)
                Assert.Equal(5, w.curPC)
                Assert.Equal({"helper", "main"}, stackt)
                Dim v As Double
                Assert.True(wl.getval("speed", v))
                Assert.Equal(7.0, v)
                Assert.Equal(&H30, CType(mpins, pinsP).state)
                w.stepintob.PerformClick()
                Assert.Equal(New Byte() {0, 0, &HAA, 11, 104, 0, 255, 255, 255, 255, 20}, board.take(11))
                w.stopb.PerformClick()
                Assert.False(mcall.Visible)
            Finally
                d.com.Close()
            End Try
        End Using
        mf = Nothing
        mdbg = Nothing
    End Sub
End Class
