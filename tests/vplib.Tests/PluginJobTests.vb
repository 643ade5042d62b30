Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports ICSharpCode.SharpZipLib.Zip
Imports vplib
Imports vpwidget

''' <summary>The plug-in jobs: an archive installed into the program's folder, listed in the
''' plug-in manager and the PlugIn menu, and removed again.</summary>
<Collection("vplib globals")>
Public Class PluginJobTests
    Implements IDisposable

    Private ReadOnly leftAsFound As New ProgramGlobals

    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "vpplug" & Guid.NewGuid.ToString("N"))
    Private ReadOnly plugins As String = Path.Combine(dir, "plugins") & Path.DirectorySeparatorChar

    Public Sub New()
        Directory.CreateDirectory(plugins)
        ' Mono opens help files with this program: here one that shows nothing.
        Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", "true")
        vpwidget.globals.extd = New MExtData With {.appdir = dir, .dir = dir, .visdir = dir, .plugindir = plugins, .mode = 1, .running = False}
        vpwidget.globals.d = New compilerC
        File.WriteAllText(Path.Combine(dir, "maindefs.def"), "<maindefs><libwidgets/></maindefs>")
        gtabs = New TabControl
        greenL = New Bitmap(8, 8)
        vlib = New Widget_Library
        linkG = New linkerc
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mf = Nothing
        mfvp = Nothing
        Directory.Delete(dir, True)
        leftAsFound.Dispose()
    End Sub

    ''' <summary>A plug-in archive (password "v+p") holding the named entries, each with its name as text.</summary>
    Private Function archive(ParamArray ByVal names() As String) As String
        Dim fn As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString("N") & ".vpnxt")
        Using z As New ZipOutputStream(File.Create(fn))
            z.Password = "v+p"
            For Each n In names
                z.PutNextEntry(New ZipEntry(n))
                Dim b = Text.Encoding.ASCII.GetBytes(n)
                z.Write(b, 0, b.Length)
            Next
        End Using
        Return fn
    End Function

    <Fact>
    Public Sub ArchiveIsUnpackedIntoTheProgramFolderAndKeptAsAPlugin()
        Dim fn = archive("plugins/meter.cdf", "plugins/meter/meter.txt")
        vplib.Plugins.addNewComp(fn)
        Assert.Equal("plugins/meter/meter.txt", File.ReadAllText(Path.Combine(plugins, "meter", "meter.txt")))
        Assert.Equal(File.ReadAllBytes(fn), File.ReadAllBytes(Path.Combine(plugins, "meter.vplug")))
        File.Delete(fn)
    End Sub

    <Fact>
    Public Sub ArchiveWithoutADefinitionOrReachingOutsideIsRefused()
        Dim fn = archive("plugins/meter.txt")
        Assert.Contains(".cdf", Assert.Throws(Of vpex)(Sub() vplib.Plugins.addNewComp(fn)).Message)
        fn = archive("../outside.txt", "plugins/meter.cdf")
        Assert.IsType(Of IOException)(Assert.Throws(Of vpex)(Sub() vplib.Plugins.addNewComp(fn)).InnerException)
        Assert.False(File.Exists(Path.Combine(Path.GetTempPath(), "outside.txt")))
        Assert.False(File.Exists(Path.Combine(plugins, "meter.cdf")))
    End Sub

    <Fact>
    Public Sub ManagerListsInstalledPluginsAndDeleteRemovesTheirFiles()
        vplib.Plugins.addNewComp(archive("plugins/meter.cdf", "plugins/meter/meter.txt"))
        Using m As New m1
            mf = m
            Using f As New vplib.Plugins
                f.Show()
                Dim pl = CType(f.GetType.GetProperty("pL", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), ListBox)
                Assert.Equal({"meter"}, pl.Items.Cast(Of Object).Select(Function(o) o.ToString).ToArray)
                Dim closeMsg As New Timer With {.Interval = 50}
                AddHandler closeMsg.Tick, Sub()
                                              For Each l In Application.OpenForms.OfType(Of LMsg).ToArray
                                                  l.Close()
                                              Next
                                          End Sub
                closeMsg.Start()
                f.GetType.GetMethod("delPlugin", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {Nothing, EventArgs.Empty})
                closeMsg.Stop()
                Assert.Empty(pl.Items)
            End Using
        End Using
        Assert.False(File.Exists(Path.Combine(plugins, "meter", "meter.txt")))
        Assert.False(File.Exists(Path.Combine(plugins, "meter.vplug")))
    End Sub

    <Fact>
    Public Sub PlugInMenuGetsAnEntryPerInstalledPlugin()
        vplib.Plugins.addNewComp(archive("plugins/meter.cdf"))
        Using m As New m1
            mf = m
            mfvp = m
            Dim mi = CType(m.GetType.GetProperty("pluginsMenuItem", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(m), ToolStripMenuItem)
            Dim n = mi.DropDownItems.Count
            vplib.Plugins.addmenu()
            Assert.Equal("meter", mi.DropDownItems(mi.DropDownItems.Count - 1).Text)
            vplib.Plugins.addmenu()
            Assert.Equal(Math.Max(n, 3) + 1, mi.DropDownItems.Count)
        End Using
    End Sub
End Class
