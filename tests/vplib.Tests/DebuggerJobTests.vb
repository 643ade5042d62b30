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
        vpwidget.globals.extd = New MExtData With {.appdir = dir, .dir = dir, .userdir = dir, .running = False, .dbptr = 100}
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

    ''' <summary>The command word (at dbptr + 8) of the last command written.</summary>
    Private Function lastCommand() As Integer
        Return link.sent.Last(Function(t) t.Item1 = 108).Item2
    End Function

    <Fact>
    Public Sub RunPauseAndStepsWriteTheirCommandWords()
        mEditor.mdata.bkpt.Add(7)
        dl.DoRun()
        Assert.Equal({Tuple.Create(108, 0), Tuple.Create(104, 7), Tuple.Create(100, 0)}, link.sent)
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
        Assert.Equal({Tuple.Create(108, 0)}, link.sent)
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
    <Fact>
    Public Sub IdeButtonsDriveTheDebuggerOfTheOpenSpinFile()
        Dim layout = Path.Combine(dir, "plugins", req._extdui)
        Directory.CreateDirectory(layout)
        File.WriteAllText(Path.Combine(layout, req._embeddxml), "<allwindow><split split=""50""><tabs/><call title=""Call""/></split></allwindow>")
        extd.plugindir = Path.Combine(dir, "plugins")
        extd.hasDebug = True
        linkG = New linkerc
        Using f As New Form
            mf = f
            Dim w As New allW
            f.Controls.Add(w)
            Dim h = w.Handle
            Dim fn = Path.Combine(dir, "main.spin")
            File.WriteAllText(fn, "PUB main" & vbCrLf & "  a := 1" & vbCrLf)
            w.selectFile(fn, String.Empty)
            Assert.IsType(Of debuglogic)(adb)
            d.connected = True
            w.playb.PerformClick()
            Assert.True(extd.spinrun)
            Assert.Equal(0, lastCommand())
            w.pauseb.PerformClick()
            Assert.Equal(3, lastCommand())
            w.stopb.PerformClick()
            Assert.False(extd.spinrun)
        End Using
        mf = Nothing
        mdbg = Nothing
    End Sub
End Class
