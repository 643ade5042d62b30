Imports System.Diagnostics
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports vpwidget
Imports vplib
Imports PropBoard

''' <summary>Build and download (identify, load RAM) and the live link to a Propeller on a serial port.</summary>
<Collection("vplib globals")>
Public Class LinkJobTests
    Implements IDisposable

    Private ReadOnly leftAsFound As New ProgramGlobals

    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "vplib_lk_" & Guid.NewGuid.ToString("N"))
    Private ReadOnly board As New PtyBoard

    Public Sub New()
        Directory.CreateDirectory(dir)
        d = Nothing
        extd = New MExtData With {.appdir = dir, .dir = dir, .mode = 1, .portlist = New portlC("manual|")}
        extd.portlist.isautomode = False
        extd.switchdevice(PropellerC.text, "Board")
        d.portd = New portd("Board", board.port)
        linkG = New linkerc
        changed = New Dictionary(Of String, Object)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        d.com.Close()
        board.Dispose()
        Directory.Delete(dir, True)
        leftAsFound.Dispose()
    End Sub

    <Fact>
    Public Sub IdentifyFindsThePropellerOnItsPort()
        Dim t As Task = Task.Run(Sub() board.answerReset(1))
        Assert.True(linkG.getversion())
        t.Wait()
        Assert.Equal("Propeller Chip version 1 found on Board", d.rslt)
        Assert.True(d.lresult.found)
    End Sub

    <Fact>
    Public Sub IdentifyAgainFindsThePropellerAtTheFirstReset()
        For i As Integer = 1 To 2
            Dim t As Task = Task.Run(Sub() board.answerReset(1))
            Assert.True(linkG.getversion())
            t.Wait()
        Next
    End Sub

    <Fact>
    Public Sub LoadRamSendsTheBinaryImage()
        Dim img() As Byte = {1, 2, 3, 4, &HF0, &HE1, &HD2, &HC3}
        d.fn = Path.Combine(dir, "p.binary")
        File.WriteAllBytes(d.fn, img)
        Dim cmd As UInteger, got() As Byte = Nothing
        Dim t As Task = Task.Run(Sub()
                                     board.answerReset(1)
                                     got = board.takeImage(cmd)
                                 End Sub)
        d.how = compilerC.doS.connect
        Assert.True(linkG.link())
        t.Wait()
        Assert.Equal(1UI, cmd)
        Assert.Equal(img, got)
    End Sub

    ''' <summary>Links to the board for live values, as connect does, and waits for the first two packets.</summary>
    Private Sub connectBoard(Optional ByVal last As Integer = 7)
        gtabs = New TabControl
        gtabs.TabPages.Add(New TabPage("main") With {.Tag = "main"})
        Dim t As Task = Task.Run(Sub()
                                     Dim c() As Byte = board.cfgPacket(8, "title:Bot", "varlen:8,ch:speed 0 addr=16,ch:dist 1,ch:name 2 addr=20 base=-1,reset:speed;;;;250")
                                     ' The board's program sends its cfg until streaming starts, with command 2
                                     ' (after the Set of the reply word a link's closing sends).
                                     Dim cmd As Task(Of Byte()) = Task.Run(Function()
                                                                               Dim h() As Byte = board.take(4)
                                                                               While h(3) = 11
                                                                                   board.take(7) : h = board.take(4)
                                                                               End While
                                                                               Return h.Concat(board.take(1)).ToArray
                                                                           End Function)
                                     Do
                                         board.put(c.Concat(c).ToArray)
                                     Loop Until cmd.Wait(300)
                                     Assert.Equal(New Byte() {0, 0, &HAA, 2, &H14}, cmd.Result)
                                     board.put(board.dataPacket("h"c, 5, 6).Concat(board.dataPacket("i"c, last, -8)).ToArray)
                                 End Sub)
        d.how = compilerC.doS.connectlv
        Assert.True(linkG.link())
        Assert.True(linkG.processCfg(d, False), d.lresult.config)
        t.Wait()
        waitFor(Function() extd.termIdx = 2)
    End Sub

    Private Shared Sub waitFor(ByVal c As Func(Of Boolean))
        Dim sw = Stopwatch.StartNew
        While Not c() AndAlso sw.ElapsedMilliseconds < 3000
            Thread.Sleep(20)
        End While
    End Sub

    <Fact>
    Public Sub ConnectTakesTheDeviceCfgAndDecodesItsData()
        connectBoard()
        Assert.Equal("Bot", d.cfg.title)
        Assert.Same(d.com.cfg, extd.cfgcurrent)
        Assert.Equal(7.0, d.dat.lookup("speed", False).getdbl())
        Assert.Equal(-8.0, d.dat.lookup("dist", False).getdbl())
        Assert.Equal("hi", Text.Encoding.ASCII.GetString(extd.terminalIn, 0, extd.termIdx))
    End Sub

    Private Declare Function readlink Lib "libc" (ByVal path As String, ByVal buf() As Byte, ByVal n As IntPtr) As IntPtr

    ''' <summary>Where the link at path points.</summary>
    Private Shared Function target(ByVal path As String) As String
        Dim b(4095) As Byte
        Return Text.Encoding.UTF8.GetString(b, 0, Math.Max(0, CInt(readlink(path, b, New IntPtr(b.Length)))))
    End Function

    <Fact>
    Public Sub SecondConnectToTheSameProgramDecodesItsValues()
        connectBoard()
        extd.disconnectProp()
        ' Disconnected, the program holds nothing of the port open (a board sees it hang up and starts afresh).
        Assert.DoesNotContain(target(board.port), Directory.GetFiles("/proc/self/fd").Select(AddressOf target))
        extd.termIdx = 0
        connectBoard(9)
        Assert.Equal(0, d.lresult.connectid)
        Assert.Equal(9.0, d.dat.lookup("speed", False).getdbl())
        Assert.Equal("hi", Text.Encoding.ASCII.GetString(extd.terminalIn, 0, extd.termIdx))
    End Sub

    <Fact>
    Public Sub ChangingAVariableSendsItToTheDevice()
        connectBoard()
        extd.sendStrToCh(d.dat.lookup("speed", False), "300")
        Assert.Equal(New Byte() {0, 0, &HAA, 11, 16, 0, &H2C, 1, 0, 0, 20}, board.take(11))
        ' Text goes as words from the channel's address on, ending in a zero word.
        extd.sendStrToCh(d.dat.lookup("name", False), "ABCD")
        Assert.Equal(New Byte() {0, 0, &HAA, 11, 20, 0, 65, 66, 67, 68, 20, 0, 0, &HAA, 11, 24, 0, 0, 0, 0, 0, 20}, board.take(22))
    End Sub

    <Fact>
    Public Sub TerminalKeySentToTheDevice()
        connectBoard()
        extd.sendterm(AscW("x"c))
        Assert.Equal(New Byte() {0, 0, &HAA, 10, 1, 0, AscW("x"c), 20}, board.take(8))
    End Sub

    <Fact>
    Public Sub PausedLinkDropsIncomingData()
        connectBoard()
        Dim speed As extch = d.dat.lookup("speed", False)
        extd.pause()
        Assert.Equal(1, extd.paused)
        ' Data that comes while paused is decoded once, to show the state paused on, then dropped.
        board.put(board.dataPacket("a"c, 11, 0))
        waitFor(Function() speed.getdbl() = 11)
        board.put(board.dataPacket("b"c, 12, 0))
        Thread.Sleep(300)
        Assert.Equal(11.0, speed.getdbl())
        extd.pause()
        Assert.Equal(0, extd.paused)
        board.put(board.dataPacket("c"c, 13, 0))
        waitFor(Function() speed.getdbl() = 13)
        Assert.Equal(13.0, speed.getdbl())
    End Sub

    <Fact>
    Public Sub MemoryDumpFillsTheHubMemory()
        connectBoard()
        extd.sendcmd(5)
        Assert.Equal(New Byte() {0, 0, &HAA, 5, &H14}, board.take(5))
        ' A packet ending in AC starts the dump: 32 blocks of 1024 bytes, each with a separator.
        Dim mem(32 * 1025 - 1) As Byte
        For i As Integer = 0 To mem.Length - 1
            mem(i) = CByte(i Mod 251)
        Next
        board.put(board.dataPacket("m"c, 1, 2).Take(10).Concat({CByte(&HAC), CByte(0)}).ToArray)
        Thread.Sleep(100)
        board.put(mem)
        waitFor(Function() extd.newmem)
        Assert.True(extd.newmem)
        Assert.Equal(mem.Skip(1025).Take(1024), extd.allmem.Skip(1024).Take(1024))
        Assert.Equal(mem.Skip(31 * 1025).Take(1024), extd.allmem.Skip(31 * 1024).Take(1024))
    End Sub

    <Fact>
    Public Sub CompiledImageExportedAsText()
        d.fn = Path.Combine(dir, "p.binary")
        File.WriteAllBytes(d.fn, {1, 2, 3, 250})
        d.how = compilerC.doS.img2string
        Assert.True(linkG.link())
        Assert.Equal("AQID+g==", d.rslt)
    End Sub

    <Fact>
    Public Sub DefaultsSentOnceAfterConnect()
        connectBoard()
        ' As the watch does on the first data: the cfg's reset entries give the defaults.
        For Each sx As String In d.cfg.get_cfglist("reset")
            Call New editCh().parse(sx)
        Next
        Dim speed As extch = d.dat.lookup("speed", False)
        extd.sendDefaults()
        Assert.Equal(New Byte() {0, 0, &HAA, 11, 16, 0, 250, 0, 0, 0, 20}, board.take(11))
        Assert.Equal(250.0, speed.editValue)
        Assert.Equal(0, speed.setVal)
        ' A negative default goes out as its two's complement and stays the edit value.
        Call New editCh().parse("speed;;;;-5")
        extd.sendDefaults()
        Assert.Equal(New Byte() {0, 0, &HAA, 11, 16, 0, &HFB, &HFF, &HFF, &HFF, 20}, board.take(11))
        Assert.Equal(-5.0, speed.editValue)
    End Sub

    <Fact>
    Public Sub PortChosenInThePortManagerIsUsedAndKept()
        Dim sets As Object = GetType(MExtData).Assembly.GetType("vplib.My.MySettings").GetProperty("Default").GetValue(Nothing)
        Dim oldcfg As String = sets.portcfg, oldport As String = sets.port
        Try
            extd.portlist = New portlC("manual|" & New portd("Bench", board.port).cfg())
            d.portd = New portd("None", "/dev/vpl_none")
            PortManager.init(Nothing, Nothing)
            Using p As New PortManager
                Dim bf As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
                GetType(PortManager).GetMethod("populatefromlist", bf).Invoke(p, Nothing)
                Dim l As ListBox = CType(GetType(PortManager).GetProperty("ListBox2", bf).GetValue(p), ListBox)
                ' The ports present on this machine are offered.
                Assert.Contains("Bench (" & board.port & ")", l.Items.Cast(Of String))
                Assert.DoesNotContain(d.portd.list, l.Items.Cast(Of String))
                l.SelectedItem = "Bench (" & board.port & ")"
                GetType(PortManager).GetMethod("OK_Button_Click", bf).Invoke(p, {Nothing, Nothing})
            End Using
            Assert.Equal(board.port, d.portd.port)
            Assert.Equal("Using Bench", PortManager.portdrop.Text)
            Assert.Equal(extd.portlist.text, sets.portcfg)
            ' The port setting, which the windows read back on their next start.
            Assert.Equal(d.portd.cfg(), sets.port)
        Finally
            sets.portcfg = oldcfg
            sets.port = oldport
            sets.Save()
        End Try
    End Sub

    <Fact>
    Public Sub LoadEepromWaitsForEraseProgramAndVerify()
        d.fn = Path.Combine(dir, "p.binary")
        File.WriteAllBytes(d.fn, {9, 8, 7, 6})
        Dim cmd As UInteger, got() As Byte = Nothing
        Dim t As Task = Task.Run(Sub()
                                     board.answerReset(1)
                                     got = board.takeImage(cmd)
                                     board.answerStatus()
                                     board.answerStatus()
                                 End Sub)
        d.how = compilerC.doS.connect
        d.toEEPROM = True
        Assert.True(linkG.link())
        t.Wait()
        Assert.Equal(3UI, cmd)
        Assert.Equal(New Byte() {9, 8, 7, 6}, got)
    End Sub

    <Fact>
    Public Sub IdentifyRejectsABoardThatDoesNotEchoTheSequence()
        Dim t As Task = Task.Run(Sub()
                                     board.take(509)
                                     board.put(Enumerable.Repeat(CByte(255), 258).ToArray)
                                 End Sub)
        Assert.False(linkG.getversion())
        t.Wait()
        Assert.Equal("", d.rslt)
        Assert.False(d.lresult.found)
    End Sub

    <Fact>
    Public Sub BluetoothPortLoadsTheImageOverTheRunningLink()
        d.portd.bluetooth = "20,64"
        d.fn = Path.Combine(dir, "p.binary")
        File.WriteAllBytes(d.fn, {5, 6, 7})
        Dim got() As Byte = Nothing
        Dim t As Task = Task.Run(Sub()
                                     ' Length request, then the image after its header and length; each is acknowledged with 42.
                                     Assert.Equal(New Byte() {0, 0, &HAA, 1, &H14}, board.take(5))
                                     board.put({42})
                                     got = board.take(8)
                                     board.put({42})
                                     Assert.Equal(New Byte() {35, 33}, board.take(2))
                                 End Sub)
        d.how = compilerC.doS.connect
        Assert.True(linkG.link())
        t.Wait()
        Assert.Equal(New Byte() {35, 165, 90, 3, 0, 5, 6, 7}, got)
    End Sub
End Class
