Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports vpwidget
Imports vplib

''' <summary>Saving the shown data (CSV, MATLAB) and opening it again, streaming it to a file, and the config file.</summary>
<Collection("vplib globals")>
Public Class DataJobTests
    Implements IDisposable

    Private ReadOnly leftAsFound As New ProgramGlobals

    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "vplib_dj_" & Guid.NewGuid.ToString("N"))
    Private ReadOnly oldmf As Form = mf

    Public Sub New()
        Directory.CreateDirectory(dir)
        d = Nothing
        extd = New QuietExt With {.appdir = dir, .dir = dir, .datadir = dir, .mode = 0}
        extd.switchdevice(PropellerC.text, "Data")
        d.cfg.process(d, {"title:Rig", "ch:volts 0 unit=V"})
        gtabs = New TabControl
        gtabs.TabPages.Add(New TabPage("main") With {.Tag = "main"})
        gtabs.TabPages.Add(New TabPage("scope") With {.Tag = "scope"})
        gtabs.SelectedIndex = 1
        mf = New Form
        Dim g As New graphV With {.xl = 2}
        g.ch.Add(New graphCh With {.ext = d.dat.ch(0), .forx = {1.5, 2.25, 3}})
        g.numch = 1
        extd.allgraphs.Add(g)
    End Sub

    ''' <summary>Messages fail the test instead of waiting in a dialog.</summary>
    Private Class QuietExt
        Inherits MExtData
        Public Overrides Sub msg(ByVal str As String, Optional ByVal r As String = "Error")
            Throw New Exception(str)
        End Sub
    End Class

    Public Sub Dispose() Implements IDisposable.Dispose
        mf.Dispose()
        mf = oldmf
        Directory.Delete(dir, True)
        leftAsFound.Dispose()
    End Sub

    <Fact>
    Public Sub ShownDataSavedAsCsvWithItsCfg()
        Dim f As String = Path.Combine(dir, "run.csv")
        fileio.doSave(f, 0, True)
        Assert.Equal({"title:Rig", "ch:volts 0 unit=V", "v.begin#:scope", "index,time(us)", "time,volts", "micro,V",
                      "0,1.5", "20,2.25", "40,3"}, File.ReadAllLines(f))
    End Sub

    <Fact>
    Public Sub ShownDataSavedAsMatlabSingles()
        Dim f As String = Path.Combine(dir, "run.mat")
        fileio.doSave(f, 0, True)
        Using r As New BinaryReader(File.OpenRead(f))
            ' Each variable: type 10 (single), rows, 1 column, real, name length, name, then the rows.
            Dim vars As New Dictionary(Of String, Single())
            While r.BaseStream.Position < r.BaseStream.Length
                Dim h() As Integer = Enumerable.Range(0, 5).Select(Function(i) r.ReadInt32).ToArray
                Assert.Equal({10, 1, 0}, {h(0), h(2), h(3)})
                Dim name As String = New String(r.ReadChars(h(4))).TrimEnd(ChrW(0))
                vars(name) = Enumerable.Range(0, h(1)).Select(Function(i) r.ReadSingle).ToArray
            End While
            Assert.Equal({"t0", "dt", "stopfile", "volts"}, vars.Keys.ToArray)
            Assert.Equal(0.00002F, vars("dt")(0))
            Assert.Equal(0.00004F, vars("stopfile")(0))
            Assert.Equal({1.5F, 2.25F}, vars("volts"))
        End Using
    End Sub

    ''' <summary>A control of a designer form, by its field name.</summary>
    Private Shared Function ctl(ByVal f As Object, ByVal name As String) As Object
        Return f.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(f)
    End Function

    <Fact>
    Public Sub StreamSavesTheDataEveryInterval()
        Dim f As String = Path.Combine(dir, "stream.csv")
        Dim sets As Object = GetType(MExtData).Assembly.GetType("vplib.My.MySettings").GetProperty("Default").GetValue(Nothing)
        Dim oldf As String = sets.saveFile, olda As Boolean = sets.appendFile
        sets.saveFile = f
        sets.appendFile = True
        Using s As New StreamC
            Try
                CType(ctl(s, "SaveC"), CheckBox).Checked = True
                s.start(1000, False)
                Thread.Sleep(1500)
                ' As on closing: the program stops running, then the stream thread is ended.
                extd.running = False
                s.StreamThread.Abort()
                s.StreamThread.Join()
            Finally
                sets.saveFile = oldf
                sets.appendFile = olda
            End Try
        End Using
        ' The first pass writes the header, the second appends its rows.
        Dim l() As String = File.ReadAllLines(f)
        Assert.Single(l, "index,time(us)")
        Assert.Equal(2, l.Count(Function(x) x = "20,2.25"))
    End Sub

    <Fact>
    Public Sub DownloadShowsAnArrayInHexLinesAtTheirOffsets()
        d.cfg.process(d, {"title:Rig", "ch:volts 0 unit=V", "ch:buf 1 arr=0"})
        d.dat.array(0).init(0, 20, 3, 0)
        Using f As New download
            Dim lines() As String = CType(f.Controls.Find("dataT", True)(0), TextBox).Text.Split(ControlChars.Lf)
            Assert.Equal({"000:", "010:"}, lines.Take(2).Select(Function(l) l.Substring(0, 4)))
        End Using
    End Sub

    <Fact>
    Public Sub ConfigFileSavedAndReadBack()
        Dim f As String = Path.Combine(dir, "rig.cfg")
        fileio.savecfg(f)
        d.cfg.clear(Nothing)
        d.dat.ch.Clear()
        gtabs.SelectedIndex = 0
        fileio.readcfg(f)
        Assert.Equal("Rig", d.cfg.title)
        Assert.Equal("V", Assert.Single(d.dat.ch).unit)
        ' The tab shown when saving is the start view.
        Assert.Equal(1, gtabs.SelectedIndex)
    End Sub

    <Fact>
    Public Sub ShownDataCopiedAsText()
        Assert.Equal("0" & vbTab & "1.5" & vbTab & vbCrLf & "1" & vbTab & "2.25" & vbTab & vbCrLf & "2" & vbTab & "3" & vbTab & vbCrLf,
                     fileio.getdata().Replace(Environment.NewLine, vbCrLf))
    End Sub

    <Fact>
    Public Sub GeneratorWaveformSavedAndLoadedBack()
        Dim g As New generator
        For i As Integer = 0 To 599
            g.b(i) = CByte(i Mod 256)
        Next
        Dim f As String = Path.Combine(dir, "wave.csv")
        g.save(f)
        Dim g2 As New generator
        g2.load(f)
        Assert.Equal(g.b, g2.b)
        ' All values negative: the lowest becomes 0 and the highest 255.
        f = Path.Combine(dir, "neg.csv")
        File.WriteAllLines(f, {"index" & vbTab & "channel1", "0" & vbTab & "-10", "1" & vbTab & "-7.5", "2" & vbTab & "-5"})
        g2.load(f)
        Assert.Equal({CByte(0), CByte(255)}, {g2.b(0), g2.b(599)})
        ' The save dialog's filter as Save Data ("") and the generator's Save give it: one entry each.
        For Each filt As String In {"", "*.gen" + Chr(0) + ".gen"}
            Using fd As New hfile With {.mdir = Path.Combine(dir, "none"), .filter = filt}
                fd.getfilter()
                Assert.Equal(If(filt = "", "All Files(*.*)", "*.gen"), Assert.Single(fd.filterb.Items.Cast(Of String)()))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub OneBitGroupKeepsItsBitThroughTheChannelEditor()
        Using c As New ChEdit
            c.ext = New extch With {.bits = New bitsC With {.numbits = 1, .numbitgroups = 1}}
            c.ext.bits.bitMap(0) = 3 : c.ext.bits.bitgroup(0) = "g"
            c.ext.bits.bitgroupsep(0) = 1 : c.ext.bits.bitgroupsep(1) = 1
            For Each m As String In {"getbits2", "getbitsfromgrids"}
                GetType(ChEdit).GetMethod(m, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, Nothing)
            Next
            Assert.Equal({3}, c.ext.bits.bitMap)
        End Using
    End Sub

    ''' <summary>Answers the next file dialog with the file f as a user types it and presses its button; stop it once that dialog is done.</summary>
    Friend Shared Function answerFile(ByVal f As String) As Windows.Forms.Timer
        Dim tm As New Windows.Forms.Timer With {.Interval = 100}, tries As Integer
        AddHandler tm.Tick, Sub()
                                Dim dlg = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.GetType.Name = "DialogForm" AndAlso x.Visible)
                                If dlg Is Nothing Then Return
                                tries += 1
                                ' A dialog the name did not answer is cancelled, so the test fails rather than waits.
                                If tries > 1 Then tm.Stop() : dlg.Close() : Return
                                Dim fd = dlg.GetType.GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg)
                                Dim fld = Function(n As String) GetType(FileDialog).GetField(n, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(fd)
                                CType(fld("fileNameComboBox"), ComboBox).Text = f
                                CType(fld("openSaveButton"), Button).PerformClick()
                            End Sub
        tm.Start()
        Return tm
    End Function

    <Theory>
    <InlineData("run.csv")>
    <InlineData("run.txt")>
    Public Sub SavedDataOpenedBackAsRecordedData(ByVal name As String)
        Dim f As String = Path.Combine(dir, name)
        fileio.doSave(f, 0, True)
        d.cfg.clear(Nothing)
        d.dat.ch.Clear()
        Dim values As New extra         ' the Values widget's list, as m1 registers it
        extd.obj(extra.typeObj) = values
        ' File > Open Data, the file named in its dialog as a user types it and presses Open.
        Dim tm = answerFile(f)
        Using m As New m1
            CType(ctl(m, "OpenDataToolStripMenuItem"), ToolStripMenuItem).PerformClick()
        End Using
        tm.Stop()
        Assert.Equal("V", Assert.Single(d.dat.ch).unit)
        Assert.Equal({0}, values.overview)
        ' A graph of the channel shows the rows read (in device units).
        Dim g As New graphV With {.xl = 2}
        g.ch.Add(New graphCh With {.ext = d.dat.ch(0)})
        g.regraph()
        Assert.Equal({2.0, 2.0, 3.0}, g.ch(0).forx)
        Assert.True(extd.infile)
    End Sub
End Class
