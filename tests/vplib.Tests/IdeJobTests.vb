Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports vplib
Imports vpwidget
Imports PropBoard

''' <summary>
''' The IDE tab's jobs through allW and Editor with the program's layout file: new tab, open (a gcc
''' project too), template, the code wizard, save as, backups, close and close all, print preview, reload of a file
''' changed on disk, the Files and Objects panels, a compile error shown at its place, the pane
''' layout and its saved sizes. Dialogs are answered from a timer, as a user would.
''' </summary>
<Collection("vplib globals")>
Public Class IdeJobTests
    Implements IDisposable

    Private ReadOnly leftAsFound As New ProgramGlobals
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "vpide" & Guid.NewGuid.ToString("N"))
    Private ReadOnly f As New Form With {.Size = New Size(800, 600)}
    Private ReadOnly s As vplib.My.MySettings = vplib.My.MySettings.Default
    Private ReadOnly kept() As String = {s.otherfirmware, s.firmdir, s.recent, s.windowsizes}
    Private w As allW

    Public Sub New()
        Directory.CreateDirectory(dir)
        vpwidget.globals.extd = New MExtData With {.appdir = dir, .dir = dir, .userdir = dir, .running = False,
            .plugindir = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "plugins")}
        ' The device the program starts with.
        vpwidget.globals.d = Nothing
        extd.switchdevice(PropellerC.text, "Prop")
        linkG = New linkerc
        mf = f
    End Sub

    ''' <summary>The IDE tab as the program builds it, in a shown window.</summary>
    Private Sub ide()
        w = New allW With {.Dock = DockStyle.Fill}
        f.Controls.Add(w)
        f.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        f.Dispose()
        s.otherfirmware = kept(0) : s.firmdir = kept(1) : s.recent = kept(2) : s.windowsizes = kept(3)
        ae.cb.moveOld = False
        leftAsFound.Dispose()
        Directory.Delete(dir, True)
    End Sub

    Private Function file(ByVal name As String, ByVal text As String) As String
        Dim fn = Path.Combine(dir, name)
        IO.File.WriteAllText(fn, text)
        Return fn
    End Function

    ''' <summary>A designer control (or WithEvents field) of o, by its name.</summary>
    Private Shared Function ctl(ByVal o As Object, ByVal name As String) As Object
        Return o.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(o)
    End Function

    Private Shared Sub raise(ByVal o As Object, ByVal e As String, ByVal args As EventArgs)
        o.GetType.GetMethod("On" & e, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(o, {args})
    End Sub

    ''' <summary>Runs act on each window of the type named that comes up, until stop.</summary>
    Private Shared Function whenShown(ByVal typeName As String, ByVal act As Action(Of Form)) As Timer
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                For Each fo In Application.OpenForms.Cast(Of Form).Where(Function(x) x.GetType.Name = typeName AndAlso x.Visible).ToArray
                                    act(fo)
                                Next
                            End Sub
        tm.Start()
        Return tm
    End Function

    ''' <summary>Answers the next file dialog with fn, as a user typing the name and pressing Open or Save.</summary>
    Private Shared Sub answerFileDialog(ByVal fn As String)
        Dim tm As Timer = Nothing
        tm = whenShown("DialogForm", Sub(dlg)
                                         tm.Stop()
                                         Dim fd = dlg.GetType.GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dlg)
                                         Dim fld = Function(n As String) GetType(FileDialog).GetField(n, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(fd)
                                         CType(fld("fileNameComboBox"), ComboBox).Text = fn
                                         CType(fld("openSaveButton"), Button).PerformClick()
                                     End Sub)
    End Sub

    ''' <summary>Answers every message box with r until the returned timer stops.</summary>
    Private Shared Function answerMessages(ByVal r As DialogResult) As Timer
        Return whenShown("MessageBoxForm", Sub(m) m.DialogResult = r)
    End Function

    ''' <summary>Runs act and gives the text of the message the program shows for it, answered as a user would.</summary>
    Private Shared Function shownText(ByVal act As Action) As String
        Dim text As String = Nothing
        Dim tms() As Timer = {whenShown("LMsg", Sub(m)
                                                     text = CType(ctl(m, "TextBox1"), TextBox).Text
                                                     m.Close()
                                                 End Sub),
                              whenShown("MessageBoxForm", Sub(m)
                                                              text = CStr(m.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(m))
                                                              m.Close()
                                                          End Sub)}
        act()
        Dim sw = Diagnostics.Stopwatch.StartNew
        While text Is Nothing AndAlso sw.ElapsedMilliseconds < 5000
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Array.ForEach(tms, Sub(t) t.Stop())
        Return text
    End Function

    Private Sub type(ByVal text As String)
        mEditor.np.ActiveTextAreaControl.Caret.Offset = 0
        mEditor.np.ActiveTextAreaControl.TextArea.SelectedText = text
    End Sub

    Private ReadOnly Property tabTexts As String()
        Get
            Return w.tabs.TabPages.Cast(Of TabPage).Select(Function(t) t.Text).ToArray
        End Get
    End Property

    <Fact>
    Public Sub NewTabIsUntitledAndAFileTabPicksTheDeviceByExtension()
        ide()
        d = Nothing
        extd.switchdevice(PropellerC.text, "Prop")
        w.doMenu(req._filenew)
        Assert.Matches("^Noname\d+$", w.tabs.SelectedTab.Text)
        Assert.True(mEditor.mdata.noname)
        Assert.True(mEditor.mdata.unchanged)
        w.selectFile(file("motor.c", "task main() {}"), String.Empty)
        Assert.IsType(Of robotcC)(d)
        w.selectFile(file("main.spin", "PUB main"), String.Empty)
        Assert.IsType(Of PropellerC)(d)
        Assert.Equal(3, w.tabs.TabCount)
        ' A PICAXE program is compiled by its own compiler, which says where it is missing.
        w.selectFile(file("blink.bas", "high 1"), String.Empty)
        Assert.IsType(Of picaxeC)(d)
        Assert.StartsWith("There is no version of best basic for", shownText(Sub() w.dothis(19)))
    End Sub

    <Fact>
    Public Sub RunMenuIdentifiesTheBoardAndLoadsRamAndEeprom()
        ide()
        extd.appdir = AppDomain.CurrentDomain.BaseDirectory
        extd.portlist = New portlC("manual|")
        Using board As New PtyBoard, m As New m1
            w.selectFile(file("main.spin", "PUB main" & vbCrLf), String.Empty)
            d.portd = New portd("Board", board.port)
            Dim item = Function(n As String) CType(ctl(m, n), ToolStripMenuItem)
            Dim t As Task = Task.Run(Sub() board.answerReset(1))
            Assert.Equal("Propeller Chip version 1 found on Board", shownText(Sub() item("IdentifyT").PerformClick()))
            Dim cmd As UInteger
            t = Task.Run(Sub()
                             board.answerReset(1)
                             board.takeImage(cmd)
                         End Sub)
            item("LoadRam").PerformClick()
            t.Wait()
            Assert.Equal(1UI, cmd)
            t = Task.Run(Sub()
                             board.answerReset(1)
                             board.takeImage(cmd)
                             board.answerStatus()
                             board.answerStatus()
                         End Sub)
            item("LoadEEPROM").PerformClick()
            t.Wait()
            Assert.Equal(3UI, cmd)
        End Using
    End Sub

    <Fact>
    Public Sub CompileShowsABuildErrorAtItsLine()
        ide()
        extd.appdir = AppDomain.CurrentDomain.BaseDirectory
        w.selectFile(file("bad.spin", "CON" & vbCrLf & "  x = nope + 1" & vbCrLf & "PUB main" & vbCrLf), String.Empty)
        Assert.Equal("Undefined symbol nope", shownText(Sub() w.dothis(19)))
        Assert.Equal(1, mEditor.np.ActiveTextAreaControl.Caret.Line)
        ' Mended, it compiles to its image next to the source.
        mEditor.np.Text = "PUB main" & vbCrLf
        w.dothis(19)
        Assert.True(IO.File.Exists(Path.Combine(dir, "bad.binary")))
    End Sub

    <Fact>
    Public Sub OpenAddsTheFileToRecentAndAGccProjectOpensItsMainSource()
        ide()
        ' The list of extensions Open takes is a hidden text; it reads empty and restricts nothing.
        Dim notes = file("notes.txt", "text")
        mEditor.open(notes)
        Assert.Equal(notes, mEditor.mdata.fn)
        Assert.Equal(notes, s.recent.Split({"||"}, StringSplitOptions.None)(0))
        Dim main = file("main.c", "int main() {}")
        w.selectFile(file("robot.side", "main.c" & vbLf & ">memtype=lmm" & vbLf), String.Empty)
        Assert.Equal(main, mEditor.mdata.fn)
        Assert.Equal("int main() {}", mEditor.np.Text)
        Assert.Equal(Path.Combine(dir, "robot.side"), mEditor.mdata.prj)
    End Sub

    <Fact>
    Public Sub CloseAllClosesEveryTabAndACancelStopsIt()
        ide()
        For Each n In {"a.spin", "b.spin", "c.spin"}
            w.selectFile(file(n, "PUB " & n(0)), String.Empty)
        Next
        CType(w.tabs.ContextMenu.MenuItems.Cast(Of MenuItem).First(Function(m) m.Text = "Close All"), MenuItem).PerformClick()
        Assert.Matches("^Noname\d+$", Assert.Single(tabTexts))
        ' An edited tab asks first; Cancel keeps it and cancels closing the program.
        w.selectFile(Path.Combine(dir, "a.spin"), String.Empty)
        type("x")
        Dim tm = answerMessages(DialogResult.Cancel)
        Assert.Equal(1, w.dothis(0))
        tm.Stop()
        Assert.Contains("a.spin*", tabTexts)
        tm = answerMessages(DialogResult.No)
        Assert.Equal(0, w.dothis(0))
        tm.Stop()
        Assert.Equal("PUB a", IO.File.ReadAllText(Path.Combine(dir, "a.spin")))
        ' Yes with a save that fails (the file's path is now a folder) keeps the tab and cancels closing the program.
        Dim fa = Path.Combine(dir, "a.spin")
        w.selectFile(fa, String.Empty)
        type("x")
        IO.File.Delete(fa)
        Directory.CreateDirectory(fa)
        tm = answerMessages(DialogResult.Yes)
        Dim shut = whenShown("LMsg", Sub(m) m.Close())
        Assert.Equal(1, w.dothis(0))
        shut.Stop()
        tm.Stop()
        Assert.Contains("a.spin*", tabTexts)
    End Sub

    <Fact>
    Public Sub LayoutBuildsThePanesAndKeepsTheSavedSplit()
        s.windowsizes = "l=30"
        ide()
        Assert.IsType(Of callP)(mcall)
        Assert.IsType(Of terminalP)(mtermp)
        Assert.InRange(w.splitroot.panel1.Width * 100 \ w.splitroot.Width, 29, 30)
        w.layouts("l") = 40
        w.dothis(0)
        Assert.Equal("l=40", s.windowsizes)
    End Sub

    ''' <summary>Starts the program with the file fn as a user does (first runs on its thread before the
    ''' window loads) and runs act on its window once the file is open in the editor.</summary>
    Friend Shared Sub runProgram(ByVal fn As String, ByVal act As Action(Of Form), Optional ByVal first As Action = Nothing)
        mdbg = Nothing : d = Nothing
        ShellJobTests.runStarted({"vplib.exe", fn}, Function() mdbg IsNot Nothing AndAlso mdbg.tabs.TabCount > 0 AndAlso CType(mdbg.tabs.SelectedTab.Tag, tabdata).fn = fn, act, first)
    End Sub

    <Fact>
    Public Sub AFileChangedOnDiskIsOfferedForReloadWhenTheWindowIsActivated()
        Dim fn = file("main.spin", "PUB main")
        Dim shown As String = Nothing
        runProgram(fn, Sub(m)
                           IO.File.WriteAllText(fn, "PUB changed")
                           IO.File.SetLastWriteTime(fn, Date.Now.AddMinutes(1))
                           Dim tm = answerMessages(DialogResult.Yes)
                           raise(m, "Activated", EventArgs.Empty)
                           tm.Stop()
                           shown = mEditor.np.Text
                       End Sub)
        Assert.Equal("PUB changed", shown)
    End Sub

    <Fact>
    Public Sub WizardWritesANewSourceFromItsFields()
        Dim made As String = Nothing
        runProgram(file("main.spin", "PUB main"),
                   Sub(m)
                       Dim tm As Timer = Nothing
                       tm = whenShown("newwiz", Sub(wz)
                                                    tm.Stop()
                                                    wz.Controls.Find("file", True)(0).Text = "Motor"
                                                    CType(wz.Controls.Find("lang", True)(0), ComboBox).SelectedItem = "py"
                                                    CType(wz.Controls.Find("OK_Button", True)(0), Button).PerformClick()
                                                End Sub)
                       CType(ctl(m, "WizardToolStripMenuItem"), ToolStripItem).PerformClick()
                       made = mEditor.np.Text
                   End Sub)
        Assert.Contains("# Motor: a Blocking class run at 50hz, with the attributes a:int,x:mstring", made)
        Assert.Contains("    first_attribute = ""a:int""" & vbCrLf & "    last_attribute = ""x:mstring""", made)
    End Sub

    ''' <summary>Compile lists main's objects and clicking one opens it; a build error in the second object
    ''' (LF line ends) shows its message and marks its line in that object's source.</summary>
    <Fact>
    Public Sub CompileShowsTheNewBuildsObjects()
        Dim child = file("child.spin", "PUB go")
        Dim main = file("main.spin", "OBJ" & vbLf & "  c : ""child""" & vbLf & "PUB main" & vbLf & "  c.go" & vbLf)
        Dim objects() As String = Nothing, opened As New List(Of String), shown As String = Nothing, at As Integer
        runProgram(main,
                   Sub(m)
                       Dim tm = answerMessages(DialogResult.OK)
                       CType(ctl(m, "CompileToolStripMenuItem"), ToolStripItem).PerformClick()
                       tm.Stop()
                       Dim tree = CType(ctl(mobjects, "TreeView2"), TreeView)
                       objects = tree.Nodes.Cast(Of TreeNode).SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)).Select(Function(n) n.Text).ToArray
                       IO.File.WriteAllText(child, "CON" & vbLf & vbLf & "  x = nope + 1" & vbLf & "PUB go" & vbLf)
                       For Each n In {tree.Nodes(0).Nodes(0), tree.Nodes(0)}
                           raise(tree, "NodeMouseClick", New TreeNodeMouseClickEventArgs(n, MouseButtons.Left, 1, 0, 0))
                           opened.Add(mEditor.mdata.fn)
                       Next
                       shown = shownText(Sub() CType(ctl(m, "CompileToolStripMenuItem"), ToolStripItem).PerformClick())
                       opened.Add(mEditor.mdata.fn)
                       at = mEditor.np.ActiveTextAreaControl.Caret.Offset
                   End Sub)
        Assert.Equal({"child.spin"}, objects)
        Assert.Equal({child, main, child}, opened)
        Assert.Equal("Undefined symbol nope", shown)
        Assert.Equal(IO.File.ReadAllText(child).IndexOf("nope"), at)
    End Sub

    ''' <summary>Debug > Start Debugging (no board here) builds the debug copy of main (LF line ends), which lists
    ''' main's own object too; a build error in that object (CR LF) shows its message at its line in its source.</summary>
    <Fact>
    Public Sub DebugBuildListsTheObjectsAndShowsAnErrorInOne()
        Dim child = file("child.spin", "PUB go")
        Dim objects() As String = Nothing, shown As String = Nothing, opened As String = Nothing, at As Integer
        runProgram(file("main.spin", "OBJ" & vbLf & "  c : ""child""" & vbLf & "PUB main" & vbLf & "  c.go" & vbLf),
                   Sub(m)
                       Dim debug = CType(ctl(m, "StartDebugM"), ToolStripItem)
                       shownText(AddressOf debug.PerformClick)
                       Dim tree = CType(ctl(mobjects, "TreeView2"), TreeView)
                       objects = tree.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray
                       IO.File.WriteAllText(child, "CON" & vbCrLf & vbCrLf & "  x = nope + 1" & vbCrLf & "PUB go" & vbCrLf)
                       shown = shownText(AddressOf debug.PerformClick)
                       opened = mEditor.mdata.fn
                       at = mEditor.np.ActiveTextAreaControl.Caret.Offset
                   End Sub)
        Assert.Equal({"FullDuplexSerial.spin", "child.spin"}, objects)
        Assert.Equal("Undefined symbol nope", shown)
        Assert.Equal(child, opened)
        Assert.Equal(IO.File.ReadAllText(child).IndexOf("nope"), at)
    End Sub
End Class
