Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports ICSharpCode.SharpZipLib.Zip
Imports vplib
Imports vpwidget

''' <summary>The program's start: its command line, and a start of m1 with a file named on it.</summary>
<Collection("vplib globals")>
Public Class StartTests
    Implements IDisposable

    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "vplib_Start_" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(dir)
        startupopt = New startupc
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(dir, True)
    End Sub

    <Fact>
    Public Sub CommandLineOptions()
        Dim t0 As Date = Date.Now
        fileio.parseCommandLine({"vplib.exe", "-lo", "Log.csv", "-ra100", "-ti60", "My Prog.spin"})
        Assert.Equal("Log.csv", startupopt.logf)
        Assert.Equal(100, startupopt.rate)
        Assert.InRange(startupopt.endsec, t0.AddSeconds(59), Date.Now.AddSeconds(61))
        Assert.Equal("My Prog.spin", startupopt.fn)
        Assert.True(startupopt.edit)
        Assert.False(startupopt.run)
        ' -fi takes the next word, in its own case, as the file to run.
        fileio.parseCommandLine({"vplib.exe", "-FI", "Run.spin"})
        Assert.True(startupopt.run)
        Assert.Equal("Run.spin", startupopt.fn)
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

    <Fact>
    Public Sub StartOpensTheCommandLineFileInTheEditor()
        Dim fn As String = Path.Combine(dir, "Hello.spin")
        File.WriteAllText(fn, "PUB main" & vbCrLf)
        Dim opened As String = Nothing, failed As Exception = Nothing
        Dim t As New Thread(
            Sub()
                Try
                    mdbg = Nothing
                    Dim f As Form = Program.start({"vplib.exe", fn}, AppDomain.CurrentDomain.BaseDirectory)
                    Dim poll As New Windows.Forms.Timer With {.Interval = 100}
                    AddHandler poll.Tick,
                        Sub()
                            If mdbg Is Nothing OrElse mdbg.tabs.TabCount = 0 Then Return
                            opened = CType(mdbg.tabs.SelectedTab.Tag, tabdata).fn
                            If opened <> fn Then Return
                            poll.Stop()
                            f.Dispose()
                            Application.ExitThread()
                        End Sub
                    poll.Start()
                    Application.Run(f)
                Catch ex As Exception
                    failed = ex
                End Try
            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.IsBackground = True
        t.Start()
        t.Join(60000)
        Assert.Null(failed)
        extd.running = False
        Assert.Equal(fn, opened)
    End Sub
End Class
