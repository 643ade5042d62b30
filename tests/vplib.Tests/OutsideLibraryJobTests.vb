Imports System.IO
Imports vpwidget
Imports vplib

''' <summary>The jobs that run through the outside libraries' stand-ins: Spin, NXT and Thymio.</summary>
<Collection("vplib globals")>
Public Class OutsideLibraryJobTests
    Implements IDisposable

    Private ReadOnly leftAsFound As New ProgramGlobals

    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "vplib_ol_" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(dir, "lib"))
        vpwidget.globals.extd = New MExtData With {.appdir = dir, .dir = dir, .mode = 1, .portlist = New portlC("manual|")}
        vpwidget.globals.extd.portlist.isautomode = False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.SetCurrentDirectory(Path.GetTempPath())
        Directory.Delete(dir, True)
        leftAsFound.Dispose()
    End Sub

    Private Function spin(ByVal name As String, ByVal ParamArray lines() As String) As String
        Dim fn As String = Path.Combine(dir, name)
        File.WriteAllText(fn, String.Join(vbCrLf, lines) & vbCrLf)
        Return fn
    End Function

    <Fact>
    Public Sub SpinSourceCompilesToAnImageAndTheObjectsListing()
        spin("child.spin", "PUB start")
        Dim p As New PropellerC With {.fn = spin("top.spin", "CON", "  _clkmode = xtal1 + pll16x", "  _xinfreq = 5_000_000",
                                                  "OBJ", "  kid : ""child""", "VAR", "  long x[4]", "PUB main", "  repeat",
                                                  "DAT", "tab long 1, 2, 3")}
        vpwidget.globals.d = p
        Dim didcom As Boolean
        Assert.True(p.compile(didcom))
        Assert.True(didcom)
        Assert.True(File.Exists(p.cbinary))
        Assert.Matches("^Data:3  Code:\d+  Vars:\d+", vpwidget.globals.extd.compileInfo)
        Dim kid As TreeNode = Assert.Single(vpwidget.globals.extd.spinObject.Nodes.Cast(Of TreeNode))
        Assert.Equal("child.spin", kid.Text)
        Assert.Equal(Path.Combine(dir, "child.spin"), Path.GetFullPath(kid.Name))
        p.rmcompile()
    End Sub

    <Fact>
    Public Sub SpinErrorIsPlacedOnItsLine()
        Dim p As New PropellerC With {.fn = spin("bad.spin", "PUB main", "OBJ", "  kid : ""missing""", "PUB other")}
        vpwidget.globals.d = p
        Assert.False(p.compile(False))
        With p.lresult.Compile
            Assert.Equal("Cannot find object file missing", .Error)
            Assert.Equal(2, .line)
            Assert.Equal("  kid : ""missing""", .l2)
            Assert.Equal("OBJ", .l1)
            Assert.Equal(Path.Combine(dir, "bad.spin"), Path.GetFullPath(.Filename))
        End With
    End Sub

    <Fact>
    Public Sub NxtLoadWithNoBrickOnThePortSaysSo()
        Dim n As New nxtC With {.portd = New portd("nxt", Path.Combine(dir, "no-such-port"))}
        vpwidget.globals.d = n
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Function() n.loadimg(0))
        Assert.IsType(Of vpwidget.globals.pexception)(ex)
        Assert.Equal("No Nxt found", ex.Message)
    End Sub

    <Fact>
    Public Sub ThymioLoadReportsALinkThatCannotConnect()
        Dim a As New asebaC With {.portd = New portd("thymio", "COMnosuchport"), .fn = spin("t.aseba", "var x")}
        vpwidget.globals.d = a
        ' loadimg gives the link 1 s; its first use (loading and compiling the link) is done before.
        Call New BotInterface.BotInterfaceC().connect("ser:name=nosuchport")
        Assert.False(a.loadimg(0))
        Assert.Contains("ser:name=nosuchport", a.lresult.load)
        Assert.Equal(String.Empty, a.lresult.Compile.Error)
    End Sub
End Class
