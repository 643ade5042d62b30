Imports System.Text
Imports System.Threading
Imports vpClient
Imports vplib
Imports vpwidget
Imports Xunit

' The device link behind the program's channels: records the last word written at each address.
Public Class LinkRecorder
    Inherits ComlinkC
    Public sent As New Dictionary(Of Integer, Integer)

    Public Overrides Sub Send(ByVal bp As Integer, ByVal sI As Integer, Optional ByVal doflush As Boolean = False)
        sent(bp) = sI
    End Sub
End Class

' The jobs of vpClient.Main against the program's own DDE server (vplib's ddeServerC), registered
' as Globals.init registers it outside Mono, serving channels n (11) and m (7).
Public Class ClientTests
    Implements IDisposable

    Private ReadOnly link As New LinkRecorder

    Public Sub New()
        extd = New MExtData
        d = New compilerC
        d.dat = New datac(d)
        d.cfg.process(d, {"ch:n 0", "ch:m 1"})
        d.dat.initData()
        d.dat.nowintidx = 2
        d.dat.vals(2) = 11 : d.dat.vals(3) = 7
        d.com = link
        avisel = New Dictionary(Of String, aviseC)
        clientl = New Dictionary(Of String, ddeClientC)
        changed = New Dictionary(Of String, Object)
        ddeserver = New ddeServerC(newname)
        ddeserver.Register()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ddeserver.Unregister()
    End Sub

    ' The form's client: its default service and topic.
    Private Shared Function connected() As Main
        Dim m As New Main()
        Assert.StartsWith("connected", m.connect())
        Return m
    End Function

    Private Shared Sub waitFor(ByVal done As Func(Of Boolean))
        For i As Integer = 1 To 100
            If done() Then Return
            Windows.Forms.Application.DoEvents()
            Thread.Sleep(50)
        Next
    End Sub

    <Fact>
    Public Sub ExecuteUnadviseClearsHotLinksUnknownWordIsTakenUntilDisconnected()
        Dim m As Main = connected()
        Assert.Equal("advising n", m.startAdvise("n", 1))
        Assert.Equal(1, avisel.Count)
        Assert.Equal("executed " & ac.bt(54), m.execute(ac.bt(54)))
        Assert.Empty(avisel)
        Assert.Equal("executed zzz", m.execute("zzz"))
        Assert.Equal("disconnected", m.disconnect())
        Assert.Equal("not connected", m.execute(ac.bt(54)))
    End Sub

    <Fact>
    Public Sub RequestGivesChannelValuesAndListOrNothingForOtherFormats()
        Dim m As Main = connected()
        Assert.Equal("11,7", m.decode(m.request("n_m", 1), 1))
        Assert.Equal("requested n_m", m.getlastStatus())
        Assert.Equal("11,7", m.decode(m.request("n_m", 12), 12))
        Assert.Equal("n" & ac.bt(0) & "m", m.decode(m.request(ac.bt(56), 1), 1))
        Assert.Contains("x", m.decode(m.request("x", 1), 1))
        Assert.Equal("11,2", m.decode(m.request("n_av_r_ns", 1), 1))
        Assert.Null(m.request("n", 2))
        Assert.NotEqual("requested n", m.getlastStatus())
    End Sub

    <Fact>
    Public Sub PokeWritesChannelOrSetsListSeparator()
        Dim m As Main = connected()
        Assert.Equal("poked n", m.poke("n", "5"))
        Assert.Equal(5, link.sent(d.dat.ch(0).addr))
        Dim sep As String = ac.bt(0)
        Try
            Assert.Equal("poked " & ac.bs(0), m.poke(ac.bs(0), ";"))
            Assert.Equal("n;m", m.decode(m.request(ac.bt(56), 1), 1))
        Finally
            ac.bt(0) = sep
        End Try
    End Sub

    <Fact>
    Public Sub AdviseSendsEachFormatUntilStopped()
        Dim m As Main = connected()
        Dim got As New Dictionary(Of Integer, String)
        AddHandler m.advise, Sub(b, f)
                                 SyncLock got
                                     got(f) = m.decode(b, f)
                                 End SyncLock
                             End Sub
        Assert.Equal("advising n_m", m.startAdvise("n_m", 1))
        Assert.Equal("advising n", m.startAdvise("n", 11))
        Assert.Equal("advising m", m.startAdvise("m", 12))
        Assert.NotEqual("advising m", m.startAdvise("m", 2))
        Assert.NotEqual("advising zz", m.startAdvise("zz", 1))
        waitFor(Function() got.Count = 3)
        Assert.Equal("11,7", got(1))
        Assert.Equal(d.dat.ch(0).tostr(11), got(11))
        Assert.Equal("7", got(12))
        For Each i As String In {"n_m", "n", "m"}
            Assert.Equal("stopped advising " & i, m.stopAdvise(i, 1))
        Next
        Assert.Empty(avisel)
    End Sub

    <Fact>
    Public Sub RiseAdviseSendsOnlyWhenTriggerCrossesLevel()
        Dim m As Main = connected()
        Dim got As New List(Of String)
        AddHandler m.advise, Sub(b, f)
                                 SyncLock got
                                     got.Add(m.decode(b, f))
                                 End SyncLock
                             End Sub
        Assert.Equal("advising rise_n_20_m", m.startAdvise("rise_n_20_m", 1))
        Thread.Sleep(400)
        Assert.Empty(got)
        d.dat.vals(2) = 25
        waitFor(Function() got.Count > 0)
        Thread.Sleep(300)
        Assert.Equal({"7"}, got)
    End Sub

    <Fact>
    Public Sub LoadBuildsAndLoadsTheFileAndItsValuesFollow()
        Dim dir As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "vpdde" & Guid.NewGuid.ToString("N"))).FullName
        Dim fn As String = IO.Path.Combine(dir, "main.spin")
        IO.File.WriteAllText(fn, "PUB main" & vbCrLf)
        ' The program started on the file as a user does, the board on its port.
        Using board As New PropBoard.PtyBoard, f As Windows.Forms.Form = vplib.Program.start({"vplib.exe", fn}, AppDomain.CurrentDomain.BaseDirectory)
            f.Show()
            waitFor(Function() mdbg IsNot Nothing AndAlso mEditor.mdata.fn = fn)
            d.portd = New portd("Board", board.port)
            Task.Run(AddressOf board.serve)
            Dim m As Main = connected()
            Dim load As Task(Of String) = Task.Run(Function() m.execute("load(" & fn & ")"))
            Dim count As Func(Of Double) = Function() Val(m.decode(m.request("count", 1), 1))
            waitFor(Function() load.IsCompleted AndAlso count() > 0)
            d.com.Close()
            extd.running = False
            Assert.Equal("executed load(" & fn & ")", load.Result)
            Assert.True(count() > 0)
        End Using
        IO.Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub DecodeReadsTextFormatsUpToNulAndFormat12AsIntegers()
        Dim m As New Main()
        Dim text() As Byte = Encoding.ASCII.GetBytes("1.5 2" & vbNullChar & "x")
        Assert.Equal("1.5 2", m.decode(text, 1))
        Assert.Equal("1.5 2", m.decode(text, 11))
        Assert.Equal("5,-1", m.decode({5, 0, 0, 0, 255, 255, 255, 255}, 12))
        Assert.Equal(String.Empty, m.decode(Nothing, 1))
    End Sub

    <Fact>
    Public Sub ConnectToUnknownServiceFails()
        Dim m As New Main("nobody" & Guid.NewGuid().ToString("N"), "get")
        Assert.Contains("failed", m.connect())
        Assert.Null(m.request("n", 1))
        Assert.Equal("not connected", m.getlastStatus())
    End Sub
End Class
