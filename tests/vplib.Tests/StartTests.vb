Imports System.Diagnostics
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports ICSharpCode.SharpZipLib.Zip
Imports vplib
Imports vpwidget
Imports PropBoard

''' <summary>The program's start: its command line, and a start of m1 with a file named on it.</summary>
<Collection("vplib globals")>
Public Class StartTests
    Implements IDisposable

    Private ReadOnly leftAsFound As New ProgramGlobals

    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "vplib_Start_" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(dir)
        startupopt = New startupc
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        startupopt = New startupc
        Directory.Delete(dir, True)
        leftAsFound.Dispose()
    End Sub

    <Fact>
    Public Sub CommandLineOptions()
        Dim t0 As Date = Date.Now
        fileio.parseCommandLine({"vplib.exe", "-lo", "Log.csv", "-ra100", "-ti60", "My Prog.spin"})
        ' Names are taken as full paths: compiling changes the current folder.
        Assert.Equal(Path.GetFullPath("Log.csv"), startupopt.logf)
        Assert.Equal(100, startupopt.rate)
        Assert.InRange(startupopt.endsec, t0.AddSeconds(59), Date.Now.AddSeconds(61))
        Assert.Equal(Path.GetFullPath("My Prog.spin"), startupopt.fn)
        Assert.True(startupopt.edit)
        Assert.False(startupopt.run)
        ' -fi takes the next word, in its own case, as the file to run.
        fileio.parseCommandLine({"vplib.exe", "-FI", "Run.spin"})
        Assert.True(startupopt.run)
        Assert.Equal(Path.GetFullPath("Run.spin"), startupopt.fn)
    End Sub

    <Fact>
    Public Sub PluginOnTheCommandLineIsInstalledNotEdited()
        vpwidget.globals.extd = New MExtData With {.appdir = dir, .mode = 2}
        ' The plug-in's help opens in the help viewer; here one that does nothing.
        Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", "true")
        Dim pack As String = Path.Combine(dir, "Demo.vpnxt")
        Using z As New ZipOutputStream(File.Create(pack))
            z.PutNextEntry(New ZipEntry("Demo.cdf"))
            z.Write({65, 66}, 0, 2)
        End Using
        fileio.parseCommandLine({"vplib.exe", pack})
        Assert.True(File.Exists(Path.Combine(dir, "Demo.cdf")))
        Assert.True(File.Exists(Path.Combine(dir, "Demo.vplug")))
        Assert.False(startupopt.edit)
    End Sub

    ''' <summary>Starts the program as a user does, with its own user folder home; its output goes
    ''' to said when given.</summary>
    Private Shared Function program(ByVal home As String, ByVal args As String, Optional ByVal said As Text.StringBuilder = Nothing) As Process
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "vplib.exe")
        Dim mono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
        Dim psi As New ProcessStartInfo(If(mono, "mono", exe), If(mono, """" & exe & """ ", "") & args)
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.RedirectStandardError = True
        psi.EnvironmentVariables("HOME") = home
        psi.WorkingDirectory = Path.GetDirectoryName(home)
        psi.EnvironmentVariables.Remove("XDG_DATA_HOME")
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Dim p As Process = Process.Start(psi)
        AddHandler p.OutputDataReceived, Sub(o, e)
                                             If said IsNot Nothing Then SyncLock said : said.AppendLine(e.Data) : End SyncLock
                                         End Sub
        p.BeginOutputReadLine()
        p.BeginErrorReadLine()
        Return p
    End Function

    <Fact>
    Public Sub LogOptionSavesTheShownDataUntilTheTimeOption()
        Dim log As String = Path.Combine(dir, "x.csv")
        Dim rows As Func(Of Integer) = Function() If(File.Exists(log), File.ReadAllLines(log).Count(Function(l) Date.TryParse(l.Split(","c)(0), Nothing)), 0)
        Dim ends As Date = Date.Now.AddSeconds(10), first, last As Integer
        Using p As Process = program(Path.Combine(dir, "home"), "-lo """ & log & """ -ti10")
            Try
                While rows() = 0 AndAlso Not p.HasExited AndAlso Date.Now < ends
                    Thread.Sleep(200)
                End While
                first = rows()
                Thread.Sleep(Math.Max(0, CInt((ends - Date.Now).TotalMilliseconds)) + 3000)
                last = rows()
                Thread.Sleep(2000)
                Assert.False(p.HasExited)
            Finally
                If Not p.HasExited Then p.Kill()
            End Try
        End Using
        ' A row a second while the time runs, then none.
        Assert.InRange(first, 1, 2)
        Assert.InRange(last, first + 1, 11)
        Assert.Equal(last, rows())
    End Sub

    ''' <summary>
    ''' `-lo log -fi prog.spin` with the board on the chosen port: the shipped screen's Values widget lists
    ''' the running program's channels; a click in a channel's graph column shows it in the scope, where
    ''' its samples go on changing with no other click, and the log saves its values; a value typed in its value column reaches the board.
    ''' </summary>
    <Fact>
    Public Sub ValuesOfTheRunningProgramAreShownLoggedAndSet()
        Dim log As String = Path.Combine(dir, "x.csv"), fn As String = Path.Combine(dir, "a.spin")
        File.WriteAllText(fn, "PUB main" & vbCrLf)
        Dim s = vplib.My.MySettings.Default, old = {s.portcfg, s.port}, stage As Integer, failed As Exception = Nothing, seen As Double() = Nothing, moved As Boolean
        Using board As New PtyBoard
            s.portcfg = "manual|" & New portd("Board", board.port).cfg() : s.port = New portd("Board", board.port).cfg()
            Task.Run(AddressOf board.serve)
            Dim t As New Thread(
                Sub()
                    d = Nothing
                    Dim f As Form = vplib.Program.start({"vplib.exe", "-lo", log, "-fi", fn}, AppDomain.CurrentDomain.BaseDirectory)
                    Dim poll As New Windows.Forms.Timer With {.Interval = 200}
                    AddHandler poll.Tick, Sub()
                        Try
                            Dim w = widgets?.gChild.OfType(Of viewvalV).FirstOrDefault
                            If w Is Nothing OrElse d?.dat Is Nothing OrElse d.dat.lookupInt("wave") < 0 Then Return
                            ' A click on the screen in row r of the table, between points c and c + 1.
                            Dim click = Sub(r As Integer, c As Integer)
                                            For Each m In {"OnMouseMove", "OnMouseDown", "OnMouseUp"}
                                                gr.GetType().GetMethod(m, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(gr, {New MouseEventArgs(MouseButtons.Left, 1, (w.scrP(c).X + w.scrP(c + 1).X) \ 2, w.scrR.Y + (r + 1) * w.fontP.Height + 2, 0)})
                                            Next
                                        End Sub
                            If stage = 0 Then click(d.dat.lookupInt("wave"), 1) : stage = 1
                            If stage = 1 Then
                                Dim now = CType(extd.allgraphs(0).ch(0).forx.Clone, Double())
                                If seen Is Nothing Then seen = now Else moved = moved OrElse Not now.SequenceEqual(seen)
                            End If
                            If stage = 1 AndAlso moved AndAlso File.ReadAllLines(log).Last.Split(","c).Length = 2 Then
                                click(d.dat.lookupInt("speed"), 2)
                                Dim tb = CType(GetType(viewvalV).GetField("inptb", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(w), TextBox)
                                tb.Text = "300"
                                tb.GetType().GetMethod("OnLeave", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tb, {EventArgs.Empty})
                                stage = 2
                            End If
                            If stage = 2 AndAlso BitConverter.ToInt32(board.hub, PtyBoard.varptr + 8) = 300 Then stage = 3
                        Catch ex As Exception
                            failed = ex
                        End Try
                        If stage = 3 OrElse failed IsNot Nothing Then poll.Stop() : f.Dispose() : Application.ExitThread()
                    End Sub
                    poll.Start()
                    Application.Run(f)
                End Sub)
            t.SetApartmentState(ApartmentState.STA)
            t.Start()
            Dim ended As Boolean = t.Join(60000)
            extd.running = False
            ' As the window's closing does, the -lo log's loop is ended (it would go on writing the next test's log).
            If stream.StreamThread IsNot Nothing Then stream.StreamThread.Abort() : stream.StreamThread.Join()
            s.portcfg = old(0) : s.port = old(1) : s.Save()
            If failed IsNot Nothing Then Throw New Exception("in the program", failed)
            Assert.True(ended, "stage " & stage)
        End Using
        Assert.Equal(3, stage)
    End Sub

    <Fact>
    Public Sub FileOptionOpensTheFileAndRunsIt()
        Dim fn As String = Path.Combine(dir, "a.spin"), said As New Text.StringBuilder
        File.WriteAllText(fn, "PUB main" & vbCrLf)
        Using p As Process = program(Path.Combine(dir, "home"), "-fi """ & fn & """", said)
            Try
                Dim until As Date = Date.Now.AddSeconds(60)
                ' With no board at hand the run gets as far as loading the compiled program.
                While Not said.ToString.Contains("Loading binary") AndAlso Not p.HasExited AndAlso Date.Now < until
                    Thread.Sleep(200)
                End While
            Finally
                If Not p.HasExited Then p.Kill()
            End Try
        End Using
        Assert.Contains("Loading binary", said.ToString)
    End Sub

    <Fact>
    Public Sub StartOpensTheCommandLineFileInTheEditor()
        ' The program as a user starts it, with its own (new) user folder: once the file is open in
        ' the editor it is the first of the recent files in the saved settings, by its full name when named
        ' from its folder.
        Dim fn As String = Path.Combine(dir, "Hello.spin"), home As String = Path.Combine(dir, "home")
        File.WriteAllText(fn, "PUB main" & vbCrLf)
        Dim recent As String = String.Empty
        Using p As Process = program(home, "Hello.spin")
            Try
                Dim until As Date = Date.Now.AddSeconds(60)
                While Not recent.Contains(fn) AndAlso Not p.HasExited AndAlso Date.Now < until
                    Thread.Sleep(200)
                    For Each cfg In If(Directory.Exists(home), Directory.GetFiles(home, "user.config", SearchOption.AllDirectories), {})
                        Try
                            recent = File.ReadAllText(cfg)
                        Catch ex As IOException
                        End Try
                    Next
                End While
            Finally
                If Not p.HasExited Then p.Kill()
            End Try
        End Using
        Assert.Contains("<value>" & fn, recent)
    End Sub
End Class
