Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization
Imports System.Windows.Forms
Imports vplib
Imports vpwidget

''' <summary>The main windows' jobs: m1's tab switch and full screen from its menu, the scope's
''' timebase and frame reordering, and EZLog's log file, live table and end.</summary>
<Collection("vplib globals")>
Public Class MainWindowTests
    Implements IDisposable

    Private ReadOnly leftAsFound As New ProgramGlobals

    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "vpmain" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(dir)
        vpwidget.globals.extd = New MExtData With {.appdir = dir, .dir = dir}
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(dir, True)
        leftAsFound.Dispose()
    End Sub

    ''' <summary>A designer control of the form, by its field name.</summary>
    Private Shared Function ctl(ByVal f As Object, ByVal name As String) As Object
        Return f.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(f)
    End Function

    <Fact>
    Public Sub MainWindowSwitchesTabAndGoesFullScreenFromItsMenu()
        Using m As New m1
            Dim tabs As TabControl = CType(ctl(m, "vpTabs"), TabControl)
            For Each t As String In {allviews, "a", "b"}
                tabs.TabPages.Add(New TabPage(t) With {.Tag = t})
            Next
            gtabs = tabs
            ' allW sends 1000 to go back to the IDE tab; 1xxx selects tab xxx.
            m.dothis(1002)
            Assert.Equal(2, tabs.SelectedIndex)
            m.dothis(1000)
            Assert.Equal(0, tabs.SelectedIndex)
            ' On the IDE tab, View > Full Screen only maximizes the window.
            CType(ctl(m, "FullScreenToolStripMenuItem"), ToolStripMenuItem).PerformClick()
            Assert.Equal(FormWindowState.Maximized, m.WindowState)
        End Using
    End Sub

    <Fact>
    Public Sub RecentFilesMenuListsTheKeptEntries()
        Dim old As String = cb.recent
        Try
            cb.recent = "a.spin||  ||b.spin"
            Using m As New m1
                Dim recent As ToolStripMenuItem = CType(ctl(m, "RecentFiles"), ToolStripMenuItem)
                recent.ShowDropDown()
                Assert.Equal({"a.spin", "b.spin"}, recent.DropDownItems.Cast(Of ToolStripItem).Select(Function(i) i.Text).ToArray())
            End Using
        Finally
            cb.recent = old
        End Try
    End Sub

    Private Shared Function scope() As propscope
        Return CType(FormatterServices.GetUninitializedObject(GetType(propscope)), propscope)
    End Function

    <Fact>
    Public Sub ScopeTimebaseSetsClocksPerSample()
        d = New compilerC
        d.cfg.framesamples = 1024
        extd.propclk = 80000000
        extd.framegraph = New graphV
        Dim ps = scope()
        Dim ts As Double = 0.001
        ps.updateFrameHz(ts)
        Assert.Equal(156, extd.framects)
        Assert.Equal(1024.0 * 156 / 80000000, extd.timeFrame, 12)
        ' Below 5 clocks a sample the count is raised to 4; 5 to 8 jump to 16.
        ts = 0.000001 : ps.updateFrameHz(ts)
        Assert.Equal(4, extd.framects)
        ts = 6 * 512 / 80000000.0 : ps.updateFrameHz(ts)
        Assert.Equal(16, extd.framects)
        ' A zero timebase becomes 0.1 s and is written back.
        ts = 0 : ps.updateFrameHz(ts)
        Assert.Equal(0.1, ts)
        ' From 160000 clocks on the count goes negative and the frame time comes from the rate.
        ts = 2 : ps.updateFrameHz(ts)
        Assert.Equal(-CInt(1.05 * 2 * 2 / 1024 * 80000000), extd.framects)
        Assert.Equal(4.0, extd.timeFrame)
        Assert.Equal(2.0, extd.framegraph.timeoffset)
    End Sub

    <Fact>
    Public Sub ScopeFrameIsReorderedIntoSlots()
        Const len As Integer = 256
        extd.qslen = len
        Dim b(len - 1) As Byte
        For i As Integer = 0 To (len - &H24 - 16) \ 4 - 1
            BitConverter.GetBytes(i).CopyTo(b, &H24 + 4 * i)
        Next
        BitConverter.GetBytes(10).CopyTo(b, 20)
        ' Stream positions 370..400 at 10 clocks a bit: the first lands in slot -1, wraps to
        ' slot 3 and is read from the next group of four, so the output starts one long on.
        For i As Integer = 0 To 3
            BitConverter.GetBytes(370 + 10 * i).CopyTo(b, len - 16 + 4 * i)
        Next
        Dim ps = scope()
        ps.getframe(0, b, 0)
        For i As Integer = 0 To 47
            Assert.Equal(i + 1, extd.qsdata(i))
        Next
    End Sub

    <Fact>
    Public Sub LogFileGetsHeaderThenTimedValues()
        d = New compilerC
        d.dat = New datac(d)
        d.cfg.process(d, {"ch:a 0", "ch:b 1"})
        d.dat.initData()
        d.dat.nowintidx = 2
        d.dat.vals(2) = 11 : d.dat.vals(3) = 7
        Dim fn As String = Path.Combine(dir, "log.csv")
        Using f As New EZLog
            GetType(EZLog).GetField("theFilepath", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, fn)
            Dim upd As MethodInfo = GetType(EZLog).GetMethod("updatelog", BindingFlags.NonPublic Or BindingFlags.Instance)
            upd.Invoke(f, {Nothing, Nothing})
            upd.Invoke(f, {Nothing, Nothing})
        End Using
        Dim l = File.ReadAllLines(fn)
        Assert.Equal(2, l.Length)
        Assert.Equal("time,a,b", l(0))
        Dim row = l(1).Split(","c)
        Assert.True(DateTime.TryParse(row(0), Nothing))
        Assert.Equal({d.dat.ch(0).inbase(True), d.dat.ch(1).inbase(True)}, row.Skip(1).ToArray())
    End Sub

    <Fact>
    Public Sub EZLogShowsItsLiveTableAndEndsOnClose()
        Dim s As vplib.My.MySettings = vplib.My.MySettings.Default
        Dim kept() As String = {s.saveFile, s.ftpUpdate, s.port}, oldd As compilerC = d
        Dim status As String = Nothing, running As Boolean = True, failed As Exception = Nothing
        Dim t As New Threading.Thread(
            Sub()
                Try
                    ' As in a new process, no device yet.
                    d = Nothing
                    Dim f As Form = Program.start({"vplib.exe", "ezlog"}, AppDomain.CurrentDomain.BaseDirectory)
                    Dim poll As New Timer With {.Interval = 300}
                    AddHandler poll.Tick, Sub()
                                              If Not f.Visible Then Return
                                              If status Is Nothing Then
                                                  ' The device's channel and a packet from it; the table's next tick shows it.
                                                  d.cfg.process(d, {"ch:volts 0"})
                                                  d.com.packetn += 1
                                                  status = String.Empty
                                                  Return
                                              End If
                                              poll.Stop()
                                              status = CType(ctl(f, "textB"), TextBox).Text
                                              ShellJobTests.whenShown(Of ezlog2)(Sub(e)
                                                                       e.Close()
                                                                   End Sub)
                                              f.Close()
                                              running = extd.running
                                          End Sub
                    poll.Start()
                    Try
                        Application.Run(f)
                    Finally
                        If Not f.IsDisposed Then f.Dispose()
                    End Try
                Catch ex As Exception
                    failed = ex
                End Try
            End Sub)
        t.SetApartmentState(Threading.ApartmentState.STA)
        t.IsBackground = True
        t.Start()
        Dim ended As Boolean = t.Join(60000)
        s.saveFile = kept(0) : s.ftpUpdate = kept(1) : s.port = kept(2) : s.Save()
        d = oldd
        Assert.True(ended, String.Join(",", Application.OpenForms.Cast(Of Form).Select(Function(x) x.GetType.Name & ":" & x.Text & ":" & x.Visible)))
        If failed IsNot Nothing Then Throw New Exception("in the program", failed)
        Assert.StartsWith("volts:", status)
        Assert.False(running)
    End Sub
End Class
