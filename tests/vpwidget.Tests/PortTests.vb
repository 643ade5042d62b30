Imports System.Diagnostics
Imports System.IO
Imports System.Threading
Imports vpwidget
Imports PropBoard

''' <summary>A link whose device sends the cfg lines given.</summary>
Public Class CfgLink
    Inherits ComlinkC
    Public sends() As String
    Public Overrides Sub InitStream()
        cfg = sends
    End Sub
End Class

<Collection("vpwidget globals")>
Public Class PortTests
    Implements IDisposable

    Public Sub New()
        extd = New WidgetTestExt
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        extd = Nothing
    End Sub

    <Fact>
    Public Sub PortSettingsStringRoundTripsThroughFindcfg()
        Dim p As New portd("Robot", "/dev/ttyUSB7") With {.portbaud = 57600, .bluetooth = "20,64", .includeInAuto = False}
        Dim q As portd = portd.findcfg(p.cfg())
        Assert.Equal(p.cfg(), q.cfg())
        Assert.Equal("Robot", q.name)
        Assert.Equal("20,64", q.bluetooth)
        Assert.False(q.includeInAuto)
        ' A bare device name keeps the defaults for the rest.
        Assert.Equal(115200, portd.findcfg("COM3").portbaud)
        ' The stored default "AUTO" is the auto-detect port; a known port is the one in the port list.
        extd.autobot = New portd("auto", "auto")
        extd.portlist = New portlC("manual|" & p.cfg())
        Assert.Same(extd.autobot, portd.findcfg("AUTO"))
        Assert.Same(extd.portlist.d(p.port), portd.findcfg(p.port & ";Robot"))
    End Sub

    <Fact>
    Public Sub ConnectReportsWhetherTheDeviceCfgIsNew()
        Dim dv As New compilerC
        Dim l As New CfgLink With {.myd = dv, .sends = {"a", "b"}}
        Assert.True(l.connect())
        Assert.Equal(1, dv.lresult.connectid)
        Assert.True(dv.connected)
        extd.cfgcurrent = New String() {"a", "b"}
        Assert.True(l.connect())
        Assert.Equal(0, dv.lresult.connectid)
        ' No cfg: a failure reported meanwhile ends the wait.
        l.sends = Nothing
        extd.stresult = 1
        Assert.False(l.connect())
        Assert.Equal(-1, dv.lresult.connectid)
    End Sub

    <Fact>
    Public Sub PortListParsesSettingsAndAutoMode()
        Using pty As New PtyPair
            Dim l As New portlC(String.Format("manual|/dev/vpw_none;Gone;9600;;1|{0};Bot;57600;;1|{1};Other;9600;;0", pty.a, pty.b))
            Assert.False(l.isautomode)
            Assert.False(l.d("/dev/vpw_none").present)
            Assert.True(l.d(pty.b).present)
            ' Only present ports included in auto detection are tried.
            Assert.Contains(l.d(pty.a), l.list)
            Assert.DoesNotContain(l.d(pty.b), l.list)
            Dim bot As portd = l.d(pty.a)
            Dim again As New portlC(l.text)
            Assert.Equal(l.text, again.text)
            l.refresh("auto|" & pty.a & ";Renamed;57600;;1")
            Assert.True(l.isautomode)
            Assert.Same(bot, l.d(pty.a))
            Assert.Equal("Renamed", bot.name)
        End Using
    End Sub

    <Fact>
    Public Sub PortReadsWhatIsWrittenAndStreamsIt()
        Using pty As New PtyPair
            Dim pc As New portc(pty.a, 9600)
            Assert.True(pc.open(), pc.lasterror)
            Using other As New FileStream(pty.b, FileMode.Open, FileAccess.ReadWrite)
                other.Write(New Byte() {1, 2, 3}, 0, 3) : other.Flush()
                Dim r(2) As Byte
                Assert.Equal(3, pc.read(r, 0, 3))
                Assert.Equal(New Byte() {1, 2, 3}, r)
                ' The stream hands the buffered count to the callback, which keeps one byte unused.
                Dim buf(15) As Byte, seen As New List(Of Integer), got As New ManualResetEvent(False)
                pc.OpenStream(Sub(ByRef n As Integer)
                                  seen.Add(n)
                                  If seen.Count >= 2 Then got.Set()
                                  n = 1
                              End Sub, Nothing, 9600, buf)
                other.Write(New Byte() {7, 8}, 0, 2) : other.Flush()
                Thread.Sleep(300)
                other.Write(New Byte() {9}, 0, 1) : other.Flush()
                Assert.True(got.WaitOne(3000))
                Assert.Equal(New Integer() {2, 2}, seen.ToArray)
                Assert.Equal(New Byte() {7, 9}, buf.Take(2).ToArray)
                pc.close()
                Assert.False(pc.isopen())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub PortThatCannotBeOpenedIsReported()
        Dim pc As New portc("/dev/vpw_no_such_port", 9600)
        Assert.False(pc.open())
        Assert.Contains("/dev/vpw_no_such_port", pc.lasterror)
    End Sub

    <Fact>
    Public Sub ProgressRunsWorkAndReportsResult()
        Dim seen As New List(Of String)
        ProgressD.run(Nothing, "t", 10000, Function()
                                               ProgressD.st.ongoodui = Sub(ByRef v As Integer) seen.Add("good " & v)
                                               ProgressD.upd("step", 50)
                                               Return True
                                           End Function, "m", Sub(ByRef v As Integer) seen.Add("done " & v))
        ProgressD.run(Nothing, "t", ProgressD.opt.block, Function() False, "m", Sub(ByRef v As Integer) seen.Add("done " & v))
        ProgressD.run(Nothing, "t", 200, Function()
                                             Thread.Sleep(5000)
                                             Return True
                                         End Function, "m", Sub(ByRef v As Integer) seen.Add("done " & v))
        Assert.Equal(New String() {"good 1", "done 1", "done 0", "done -1"}, seen.ToArray)
    End Sub
End Class
