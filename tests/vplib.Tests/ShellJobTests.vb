Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports vplib
Imports vpwidget

''' <summary>The application shell's jobs: registration, the trial nag, exit, the Edit menu's
''' clipboard routing, connection info, preferences, About, the web pages, error and message
''' reporting and the main-form callbacks.</summary>
<Collection("vplib globals")>
Public Class ShellJobTests
    Implements IDisposable

    Private ReadOnly leftAsFound As New ProgramGlobals
    Private ReadOnly oldd As compilerC = d
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "vpshell" & Guid.NewGuid.ToString("N"))
    Private ReadOnly s As vplib.My.MySettings = vplib.My.MySettings.Default
    Private ReadOnly main As String = Path.Combine(dir, "Main.spin")

    Public Sub New()
        Directory.CreateDirectory(dir)
        vpwidget.globals.extd = New MExtData With {.appdir = dir, .dir = dir, .visdir = AppDomain.CurrentDomain.BaseDirectory}
        linkG = New linkerc
        Globals.clearEtc("firstuse")
        s.emailReg = String.Empty
        s.codeReg = String.Empty
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Globals.clearEtc("firstuse")
        s.emailReg = String.Empty
        s.codeReg = String.Empty
        Directory.Delete(dir, True)
        d = oldd
        leftAsFound.Dispose()
    End Sub

    Private Shared Function ctl(ByVal f As Object, ByVal name As String) As Object
        Return f.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(f)
    End Function

    Friend Shared Sub click(ByVal f As Object, ByVal name As String)
        Dim c = ctl(f, name)
        If TypeOf c Is ToolStripItem Then CType(c, ToolStripItem).PerformClick() Else CType(c, Button).PerformClick()
    End Sub

    ''' <summary>Runs act on the first open form of type T while a modal loop shows it.</summary>
    Friend Shared Function whenShown(Of T As Form)(ByVal act As Action(Of T)) As Windows.Forms.Timer
        Dim tm As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                Dim f = Application.OpenForms.OfType(Of T).FirstOrDefault
                                If f Is Nothing OrElse Not f.Visible Then Return
                                tm.Stop()
                                act(f)
                            End Sub
        tm.Start()
        Return tm
    End Function

    ''' <summary>
    ''' Starts the program as the program starts it (command line args), runs until ready holds with no
    ''' dialog up, then runs act on its window's thread and closes it. A start that never gets there has its
    ''' thread's windows closed, so no dialog waits for a user. first runs on that thread before the window loads.
    ''' </summary>
    Friend Shared Sub runStarted(ByVal args() As String, ByVal ready As Func(Of Boolean), ByVal act As Action(Of Form), Optional ByVal first As Action = Nothing)
        Dim failed As Exception = Nothing, f As Form = Nothing
        Dim t As New Thread(
            Sub()
                Try
                    f = Program.start(args, AppDomain.CurrentDomain.BaseDirectory)
                    If first IsNot Nothing Then first()
                    Dim poll As New Windows.Forms.Timer With {.Interval = 100}
                    AddHandler poll.Tick,
                        Sub()
                            If Application.OpenForms.Count > 1 OrElse Not ready() Then Return
                            poll.Stop()
                            Try
                                act(f)
                            Catch ex As Exception
                                failed = ex
                            Finally
                                f.Dispose()
                                Application.ExitThread()
                            End Try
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
        Dim ended As Boolean = t.Join(60000)
        Dim shown As String = String.Join(", ", Application.OpenForms.Cast(Of Form).Select(Function(x) x.GetType.Name))
        If Not ended Then
            For Each o As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.IsHandleCreated).ToArray
                o.BeginInvoke(Sub() Application.ExitThread())
            Next
            t.Join(10000)
        End If
        ' As the window's closing does, the redraw loop is ended before the next start sets running again.
        extd.running = False
        If redrawThread IsNot Nothing Then redrawThread.Join(10000)
        Assert.True(ended, "windows up: " & shown & vbLf & Globals.getTrace())
        If failed IsNot Nothing Then Throw New Exception("in the program", failed)
    End Sub

    ''' <summary>A page of extd.weburl: a script that notes its start in the file "opened".</summary>
    Private Function page(ByVal name As String) As String
        extd.weburl = Path.Combine(dir, "{0}page")
        Dim fn = Path.Combine(dir, name & "page")
        File.WriteAllText(fn, "#!/bin/sh" & vbLf & "echo " & name & " > '" & Path.Combine(dir, "opened") & "'" & vbLf)
        Process.Start("chmod", "+x '" & fn & "'").WaitForExit()
        Return Path.Combine(dir, "opened")
    End Function

    Private Shared Function waitFile(ByVal fn As String) As String
        For i = 1 To 100
            If File.Exists(fn) AndAlso New FileInfo(fn).Length > 0 Then Return File.ReadAllText(fn).Trim
            Thread.Sleep(50)
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub RegisterDialogKeepsWhatIsTypedAndACodeThatDoesNotVerifyRegistersNothing()
        Dim stays As Boolean, kept As String = Nothing, registered As Boolean = True
        Using m As New m1
            md = m : mf = m
            whenShown(Of Reg)(Sub(r)
                                  CType(ctl(r, "emailT"), TextBox).Text = " user@example.com "
                                  CType(ctl(r, "codeT"), TextBox).Text = "AAAA"
                                  click(r, "regB")
                                  stays = r.Visible
                                  kept = s.emailReg & "/" & s.codeReg
                                  registered = Register.amIregistered(Nothing)
                                  ' Clearing the registration empties what was kept.
                                  click(r, "regrs")
                                  click(r, "Cancel_Button")
                              End Sub)
            click(m, "RegisterProductToolStripMenuItem")
            Assert.True(stays)
        End Using
        Assert.Equal("user@example.com/AAAA", kept)
        Assert.False(registered)
        Assert.Equal(String.Empty, s.emailReg & s.codeReg)
    End Sub

    <Fact>
    Public Sub TrialNagShowsTheDaysLeftAndBuyOpensThePurchasePage()
        Dim opened = page(htm_host)
        Using n As New Ng
            Assert.Equal(CStr(Register.trialDays), CStr(ctl(n, "Label4").Text))
            n.Show()
            click(n, "Button1")
            Assert.False(n.Visible)
        End Using
        Assert.Equal(htm_host, waitFile(opened))
    End Sub

    <Fact>
    Public Sub CheckForUpdatesOpensTheWebSite()
        Dim opened = page(String.Empty)
        Using m As New m1
            click(m, "CheckForUpdatesToolStripMenuItem")
        End Using
        Assert.Equal(String.Empty, waitFile(opened))
    End Sub

    <Fact>
    Public Sub AboutShowsVersionLicenceTextAndLogo()
        extd.mode = EMode.Pro
        Using a As New About
            a.Show()
            Assert.Contains(GetType(m1).Assembly.GetName.Version.Major & "." & GetType(m1).Assembly.GetName.Version.Minor, CStr(ctl(a, "LabelProductName").Text))
            Assert.Equal(Register.rgstrgetAbout(), CStr(ctl(a, "LabelVersion").Text))
            Assert.NotNull(CType(ctl(a, "LogoPictureBox"), PictureBox).Image)
        End Using
    End Sub
    ''' <summary>Starts the program with the source file main as a user does (first runs on its thread
    ''' before the window loads), runs act on the window once the file is open in the editor and ends
    ''' the message loop if act has not closed the window; False when the file never opened.</summary>
    Private Function runMain(ByVal act As Action(Of Form), Optional ByVal first As Action = Nothing) As Boolean
        File.WriteAllText(main, "PUB main" & vbCrLf)
        Dim ran As Boolean
        IdeJobTests.runProgram(main, Sub(f)
                                         ran = True
                                         If act IsNot Nothing Then act(f)
                                     End Sub, first)
        Return ran
    End Function

    <Fact>
    Public Sub StartWithTheTrialOverAsksForARegistrationAndEndsWithoutOne()
        Globals.setETC("firstuse", Date.UtcNow.AddDays(-(Register.trialDays + 1)).ToString("o"))
        Dim asked As Boolean
        Assert.False(runMain(Nothing, Sub() whenShown(Of Reg)(Sub(r)
                                                                  asked = True
                                                                  click(r, "Cancel_Button")
                                                              End Sub)))
        Assert.True(asked)
    End Sub

    <Fact>
    Public Sub ExitSavesTheOpenFileAndNagsTheTrialUser()
        s.spinFname = String.Empty
        Dim days As String = Nothing, closed As Boolean
        Assert.True(runMain(Sub(f)
                             whenShown(Of Ng)(Sub(n)
                                                  days = n.Controls.Find("Label4", True)(0).Text
                                                  n.Close()
                                              End Sub)
                             click(f, "ExitToolStripMenuItem")
                             closed = f.IsDisposed
                         End Sub))
        Assert.True(closed)
        Assert.Equal(main, s.spinFname)
        Assert.Equal(CStr(Register.daysleft()), days)
    End Sub

    <Fact>
    Public Sub EditMenuCutsAndPastesInTheEditor()
        ' With nothing focused (a window not shown yet) the Edit menu's commands go nowhere.
        Using m As New m1
            click(m, "CopyToolStripMenuItem1")
            click(m, "PasteToolStripMenuItem")
        End Using
        Dim after As String = Nothing
        Assert.True(runMain(Sub(f)
                    f.ActiveControl = mEditor.np
                    mEditor.np.ActiveTextAreaControl.SelectionManager.SetSelection(New VPEdit.TextEditor.Document.TextLocation(0, 0), New VPEdit.TextEditor.Document.TextLocation(3, 0))
                    click(f, "CutToolStripMenuItem")
                    after = mEditor.np.Text
                    click(f, "PasteToolStripMenuItem")
                    click(f, "PasteToolStripMenuItem")
                    after &= "|" & mEditor.np.Text
                End Sub))
        Assert.Equal(" main" & vbCrLf & "|PUBPUB main" & vbCrLf, after)
    End Sub

    <Fact>
    Public Sub HelpWithoutItsFileReportsItAndTheWindowStaysUp()
        Dim body As String = Nothing, up As Boolean
        Assert.True(runMain(Sub(f)
                                whenShown(Of ErrMsg)(Sub(e)
                                                         body = CType(GetType(ErrMsg).GetField("body", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(e), RichTextBox).Text
                                                         CType(e.AcceptButton, Button).PerformClick()
                                                     End Sub)
                                click(f, "HelpToolStripMenuItem1")
                                up = Not f.IsDisposed
                            End Sub))
        Assert.True(up)
        Assert.Contains("Help", body)
    End Sub

    <Fact>
    Public Sub DroppedArchiveIsInstalledOnlyAndADroppedSourceOpens()
        Dim pack As String = Path.Combine(dir, "Drop.vpnxt"), src As String = Path.Combine(dir, "Other.spin")
        Dim cdf As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "vpshelldrop."), fns As String() = Nothing
        Using z As New ICSharpCode.SharpZipLib.Zip.ZipOutputStream(File.Create(pack))
            z.PutNextEntry(New ICSharpCode.SharpZipLib.Zip.ZipEntry("vpshelldrop.cdf"))
        End Using
        File.WriteAllText(src, "PUB main" & vbCrLf)
        Try
            Assert.True(runMain(Sub(f)
                                    f.GetType.GetMethod("OnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {New DragEventArgs(New DataObject(DataFormats.FileDrop, {pack, src}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)})
                                    fns = mdbg.tabs.TabPages.Cast(Of TabPage).Select(Function(t) CType(t.Tag, tabdata).fn).ToArray
                                End Sub))
            Assert.True(File.Exists(cdf & "vplug"))
        Finally
            File.Delete(cdf & "cdf") : File.Delete(cdf & "vplug")
        End Try
        Assert.Equal({main, src}, fns)
    End Sub

    <Fact>
    Public Sub RestartKeepsOneIdeTabThatTheMenusDrive()
        Dim ides As TabPage() = Nothing, driven As Boolean
        Assert.True(runMain(Sub(f)
                                ' As after a plug-in is installed.
                                restartclean()
                                ides = gtabs.TabPages.Cast(Of TabPage).Where(Function(t) CStr(t.Tag) = allviews).ToArray
                                driven = ides.Length = 1 AndAlso ides(0).Controls.Contains(mdbg)
                            End Sub))
        Assert.Single(ides)
        Assert.True(driven)
    End Sub

    <Fact>
    Public Sub ConnectionLabelShowsDeviceAndPort()
        d = New compilerC With {.name = "Propeller", .portd = New portd("Board", "/dev/ttyUSB0")}
        Dim info As String = Nothing
        Using m As New m1
            whenShown(Of ConnectionInfo)(Sub(c)
                                             info = c.Controls.OfType(Of TextBox).First.Text
                                             c.Close()
                                         End Sub)
            click(m, "CstatusL")
        End Using
        Assert.Contains("Propeller", info)
        Assert.Contains("/dev/ttyUSB0", info)
    End Sub

    <Fact>
    Public Sub MainFormCallbacksNameTheDeviceSetTheTitleAndGoToTheEditor()
        d = New compilerC With {.name = "Propeller", .portd = New portd("Board", "/dev/ttyUSB0")}
        Using m As New m1
            mf = m
            Dim tabs As TabControl = CType(ctl(m, "vpTabs"), TabControl)
            For Each t As String In {allviews, "a"}
                tabs.TabPages.Add(New TabPage(t) With {.Tag = t})
            Next
            gtabs = tabs
            Assert.NotEqual(IntPtr.Zero, m.Handle)
            Assert.Equal("Propeller, Board", m.geth())
            m.settitle("Prog.spin")
            Assert.Equal("Prog.spin", m.Text)
            tabs.SelectedIndex = 1
            m1.gotoedit()
            Assert.Equal(0, tabs.SelectedIndex)
        End Using
    End Sub

    <Fact>
    Public Sub PreferencesSaveTheFieldsDefaultResetsThemAndLayoutsClear()
        s.autoL = "10" : s.baud = 115200 : s.tabs = 4 : s.sampleI = 5
        s.otherfirmware = "/opt/fw;/opt/fw2"
        Dim folders As String() = Nothing, kept As String = Nothing, saved As Byte, baud, sample As Integer, tabsize As String = Nothing, layouts As Integer = -1
        Assert.True(runMain(Sub(m)
                    whenShown(Of PreferencesC)(Sub(f)
                                                   kept = s.otherfirmware
                                                   folders = CType(ctl(f, "folderL"), ListBox).Items.Cast(Of String).ToArray
                                                   CType(ctl(f, "tabsize"), TextBox).Text = "50"
                                                   click(f, "OK_Button")
                                               End Sub)
                    click(m, "ProgramPreferencesToolStripMenuItem")
                    saved = s.tabs
                    baud = s.baud : sample = s.sampleI
                    mdbg.layouts("editor") = 40
                    whenShown(Of PreferencesC)(Sub(f)
                                                   click(f, "Button3")
                                                   layouts = mdbg.layouts.Count
                                                   click(f, "defaultB")
                                                   tabsize = CType(ctl(f, "tabsize"), TextBox).Text
                                                   folders = folders.Concat({"-"}).Concat(CType(ctl(f, "folderL"), ListBox).Items.Cast(Of String)).ToArray
                                                   click(f, "Cancel_Button")
                                               End Sub)
                    click(m, "ProgramPreferencesToolStripMenuItem")
                End Sub))
        Assert.Equal(CByte(20), saved)
        ' What the dialog shows and OK did not change is saved as it was.
        Assert.Equal(115200, baud)
        Assert.Equal(5, sample)
        Assert.Equal(0, layouts)
        Assert.Equal(s.tabs.ToString, tabsize)
        ' The firmware folders are the setting's, one a line as the file pane keeps them; then
        ' the default's (none).
        Assert.StartsWith("/opt/fw;/opt/fw2", kept)
        Assert.Equal(kept.Split(";"c).Concat({"-", ""}), folders)
    End Sub

    <Fact>
    Public Sub PreferencesSaveWhenTheStoredAutoLoadIsNotListed()
        s.autoL = "5" : s.tabs = 4
        Assert.True(runMain(Sub(m)
                    whenShown(Of PreferencesC)(Sub(f)
                                                   CType(ctl(f, "tabsize"), TextBox).Text = "7"
                                                   click(f, "OK_Button")
                                               End Sub)
                    click(m, "ProgramPreferencesToolStripMenuItem")
                End Sub))
        Assert.Equal(CByte(7), s.tabs)
        Assert.Equal("5", s.autoL)
    End Sub

    <Fact>
    Public Sub ErrorReportShowsTheMessageAndAbortClosesTheMainWindow()
        extd.running = True
        Dim body As String = Nothing
        Using m As New Form
            mf = m : md = m
            m.Show()
            whenShown(Of ErrMsg)(Sub(e)
                                     body = CType(GetType(ErrMsg).GetField("body", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(e), RichTextBox).Text
                                     For Each b In e.Controls.OfType(Of FlowLayoutPanel).First.Controls.OfType(Of Button)()
                                         If b.DialogResult = DialogResult.Abort Then b.PerformClick()
                                     Next
                                 End Sub)
            Assert.False(extd.errmsg(New Exception("boom"), "while testing"))
            Assert.True(m.IsDisposed)
        End Using
        Assert.Contains("while testing", body)
        Assert.Contains("boom", body)
    End Sub

    <Fact>
    Public Sub UserErrorCarriesItsHelpLinkOnTheWebSite()
        extd.running = True
        extd.weburl = "http://127.0.0.1/{0}"
        Dim link As String = Nothing, text As String = Nothing
        Using m As New Form
            mf = m : md = m
            m.Show()
            whenShown(Of UserErrMsg)(Sub(e)
                                         link = e.link.Text
                                         text = e.t.Text
                                         e.Close()
                                     End Sub)
            extd.errmsg(New vpex("no such channel", "chan"), "config")
            Assert.False(m.IsDisposed)
        End Using
        Assert.Equal("no such channel", text)
        Assert.Equal("http://127.0.0.1/?type=conf&content=chan", link)
    End Sub

    <Fact>
    Public Sub MessageAndTextViewShowTheirText()
        extd.weburl = "http://127.0.0.1/{0}"
        Dim shown As String = Nothing, link As String = Nothing
        Using m As New Form
            mf = m
            m.Show()
            whenShown(Of LMsg)(Sub(l)
                                   shown = l.Text & ":" & l.TextBox1.Text
                                   link = l.LinkLabel1.Text
                                   ' Enter answers it.
                                   CType(l.AcceptButton, Button).PerformClick()
                               End Sub)
            extd.msgl("port busy", "ports", "Note")
            whenShown(Of viewText)(Sub(v)
                                       v.Button1.PerformClick()
                                       v.Close()
                                   End Sub)
            extd.viewtext("line 1" & vbCrLf & "line 2", "Listing")
        End Using
        Assert.Equal("Note:port busy", shown)
        Assert.Equal("http://127.0.0.1/?type=lsc&content=ports", link)
        Assert.Equal("line 1" & vbCrLf & "line 2", Clipboard.GetText)
    End Sub
End Class
