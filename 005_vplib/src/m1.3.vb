' Main window: Load publishes the form and tab control through the shared globals (extd.mainform,
' mf, md, mfvp, gtabs), restores the window from settings, loads types, and arms a one-tick timer
' so runonce runs once the message loop is going. runonce checks registration, fills extd.obj with
' the shared background objects, starts the PicRedraw thread and applies the startup options.
' PicRedraw loops while extd.running is set, and FormClosing clears that flag only after
' PlaybackActions has agreed to close. The inmsg flag is raised around modal dialogs so Deactivate
' does not mark the app inactive while one is up.
Imports vpwidget
Imports vpe
Imports blackcat

Partial Public Class m1
    Inherits System.Windows.Forms.Form
    Implements vpwidget.mform
    Public Sub showdialog2(ByVal cc As vpwidget.hform) Implements vpwidget.mform.showdialog2
        ' The caller's object must be a Form, or the cast throws; it is shown modally with this
        ' window as owner.
        CType(cc, Form).ShowDialog(Me)
    End Sub

    Private Sub m1_Load(ByVal b As Object, ByVal c As System.EventArgs)
        Tracer("mainform load", 0)
        ' In mode 2, vp2.ico from the working folder replaces the icon if it exists, and the
        ' license panel is hidden.
        If extd.mode2 = 1 Then
            If System.IO.File.Exists("vp2.ico") Then
                Icon = New System.Drawing.Icon("vp2.ico")
            End If
            mLicInfo1.Visible = False
        End If
        Try
            extd.mainform = Me
            extd.switchdevice("VideoPlayer", "Video1")
            Tracer("mainform load2", 0)
            ' The port settings saved at close (My.Settings.port) are matched back to a port
            ' description here.
            d.portd = portd.findcfg(My.Settings.port)
            Tracer("mainform load3 " + d.portd.cfg(), 0)
            mf = Me
            md = Me
            mfvp = Me
            gtabs = mainTabs
            permi = 15
            extd.mtitle = String.Format("{0} {1}.{2}.{3}", _
                                   My.Application.Info.ProductName, My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build)
            redL = Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("red.jpg"))
            greenL = Image.FromStream(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("green.jpg"))
            ' This turns off WinForms' cross-thread check for every control; PicRedraw calls
            ' gr.Refresh from its own thread.
            CheckForIllegalCrossThreadCalls = False
            mf.Text = extd.mtitle
        Catch e As Exception
            extd.errmsg(e, "main form load", String.Empty)
            ' A failure in this first block closes the form and returns before any size, panel or
            ' timer setup runs.
            Close()
            Return
        End Try
        ' A width of -1 is the marker FormClosing writes for a maximized window.
        If My.Settings.winsize.Width = -1 Then
            WindowState = FormWindowState.Maximized
        Else
            Size = My.Settings.winsize
            ' Both coordinates are passed through inrange with 0 and 1000 before they become the
            ' location.
            Location = New Point(inrange(My.Settings.winloc.X, 0, 1000), inrange(My.Settings.winloc.Y, 0, 1000))
        End If
        vlib.Visible = True
        vlib.Dock = DockStyle.Fill
        SplitContainer1.Panel1.Controls.Add(vlib)
        Try
            Tracer("vplib load " + System.DateTime.Now.ToString(), 1)
            gettypes()
            restartclean()
        Catch e As Exception
            extd.errmsg(e, "main form load", String.Empty)
            ' Unlike the first block, this one does not close the form, but returning here means
            ' the timer is never armed, so runonce does not run.
            Return
        End Try
        ' The 1 ms timer postpones runonce until Load has returned and the form is up; runonce
        ' disables it on its first tick so it fires once.
        Dim t As New Timer()
        AddHandler t.Tick, AddressOf runonce
        t.Interval = 1
        t.Enabled = True
        CType(extd.obj("PlaybackActions"), allW).enterTab()
        Tracer("mainform load done", 0)
    End Sub

    Public Sub runonce(ByVal sender As Object, ByVal e As EventArgs)
        Tracer("mainform runonce", 0)
        CType(sender, Timer).Enabled = False
        ' The form closes if the system clock is earlier than a fixed cutoff coded here.
        If System.DateTime.Now < New System.DateTime(2012, 5, 1) Then
            Close()
        End If
        If Not Register.evalOrRegistered() Then
            ' An unregistered copy past evaluation gets the Reg dialog; if the check still fails
            ' afterwards, the form closes.
            Dim rg As New Reg(String.Empty)
            rg.ShowDialog(Me)
            If Not Register.evalOrRegistered() Then
                Close()
                Return
            End If
        End If
        AaToolStripMenuItem.Visible = False
        If extd.mode = 0 Then
            ' OpenCVBgnd exists only in mode 0; in other modes no entry is added under its key.
            extd.obj(OpenCVBgnd.typeObj) = New OpenCVBgnd(extd.allow(2))
        End If
        extd.obj(generator.typeObj) = New generator()
        extd.obj(extra.typeObj) = New extra()
        redrawThread = New Threading.Thread(AddressOf PicRedraw)
        redrawThread.Priority = System.Threading.ThreadPriority.BelowNormal
        ' As a background thread it does not keep the process alive after the window closes.
        redrawThread.IsBackground = True
        redrawThread.Start()
        Tracer("mainform load repl", 0)

        mdbg.selectFile(startupopt.fn, String.Empty)
        ' -fi: the file is run as Run > Run (RAM) does.
        If startupopt.run Then mdbg.dothis(20)

        AddHandler mainTabs.Selected, AddressOf selected
        ' -lo: the first screen is shown, and its data saved to the file every second.
        If startupopt.logf > String.Empty Then
            ' Screen 1 is chosen only when there is more than one tab.
            If gtabs.TabCount > 1 Then switchTo(1)
            stream.start(0, True)
        End If
    End Sub

    ''' <summary>
    ''' The background redraw loop runonce starts: while extd.running is set, it repaints the shown
    ''' instrument screen and its graphs about 25 times a second (frames of 40 ms, sleeping 20 to 50 ms each).
    ''' </summary>
    Sub PicRedraw()
        Dim now0, wait As Integer
        While extd.running
            now0 = Environment.TickCount
            If gr IsNot Nothing And extd.draw Then
                Try
                    ' The shown graphs take the samples that came in, on the UI thread, as a click does.
                    gr.Invoke(New MethodInvoker(Sub() extd.allgraphs.ForEach(Sub(g) g.regraph())))
                    gr.Refresh()
                Catch ex As Exception
                    Tracer(ex.Message, 0)
                End Try
            End If
            ' A frame that took 5 ms sleeps 35 ms; one that took 30 ms would give 10, which is
            ' raised to 20; a negative result from a TickCount wrap also becomes 20.
            wait = Math.Max(20, Math.Min(50, 40 - (Environment.TickCount - now0)))
            Threading.Thread.Sleep(wait)
        End While
    End Sub

    Public Function geth() As String Implements vpwidget.mform.geth
        ' Returns the name of d, a comma, and the name of its port.
        Return d.name + ", " + d.portd.name
    End Function


    Private Sub selected()
        ' This parameterless overload lets closeit post a Close through BeginInvoke, so Close runs
        ' later on the UI thread.
        Close()
    End Sub

    Private Sub closeit()
        Me.BeginInvoke(New MethodInvoker(AddressOf selected))
    End Sub

    Public Shared Sub gotoedit()
        ' The shared method relies on mf, which Load sets, and runs switchTo(0) on the UI thread.
        mf.Invoke(New doUIThread(AddressOf switchTo), 0)
    End Sub

    Public Function dothis(ByVal x As Integer) As Integer Implements vpwidget.mform.dothis
        ' 2000 returns 0 at once; otherwise x \ 1000 = 1 picks a screen, e.g. 1003 calls
        ' switchTo(3). The function gives 0 on every path, since an Integer function with no
        ' Return yields 0.
        If x = 2000 Then
            Return 0
        End If

        Dim z As Integer

        z = x \ 1000
        If z = 1 Then
            switchTo(x Mod 1000)
        End If
    End Function
    Private Sub selected(ByVal b As Object, ByVal c As EventArgs)
        Tracer("tab selected " + mainTabs.SelectedTab.Text, 0)
        leaveview()
        ' The tab tagged allviews resets the OpenCVBgnd source and calls enterTab on its first
        ' control; any other tab is recorded as lastview, and if newview refuses it the selection
        ' goes back to tab 0.
        If CStr(mainTabs.SelectedTab.Tag) = allviews Then
            With CType(extd.obj(OpenCVBgnd.typeObj), OpenCVBgnd)
                .source = String.Empty
                .samesrc = False
            End With
            Try
                CType(mainTabs.SelectedTab.Controls(0), allW).enterTab()
            Catch e As Exception
                extd.errmsg(e, "mainTabs_Selected", String.Empty)
            End Try
        Else
            Dim t As TabPage = mainTabs.SelectedTab
            extd.lastview = mainTabs.SelectedTab.Tag
            If newview(t, t.Tag, t.Name) Then
                sendactivate(vpwidget.ExtData.does.aftergoback)
            Else
                mainTabs.SelectTab(0)
            End If
        End If
        dobigr()
        Tracer("tab selected done", 0)
    End Sub

    Private Sub setmanresiz(ByVal b As Object, ByVal c As EventArgs)
        manresiz = True
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        Try
            If gr IsNot Nothing Then
                Dim cc As Control

                cc = ActiveControl
                ' The loop walks down nested container controls to the innermost focused control,
                ' so a text box inside a user control is still found.
                While (cc IsNot Nothing AndAlso cc.GetType().IsSubclassOf(GetType(ContainerControl)))
                    cc = CType(cc, ContainerControl).ActiveControl

                End While

                If TypeOf cc Is TextBox Then
                    If keyData = Keys.Enter Then
                        Dim t As TextBox = CType(cc, TextBox)

                        ' A multiline box that accepts Return keeps the Enter key; in any other
                        ' text box Enter moves focus to the next control, as Tab does.
                        If t.Multiline AndAlso t.AcceptsReturn Then
                            Return False
                        End If
                        With FindForm()
                            .SelectNextControl(t, True, True, True, True)
                            .ActiveControl.Focus()
                        End With
                        Return True
                    End If
                ElseIf TypeOf cc Is RichTextBox Then

                Else
                    Select Case keyData
                        Case Keys.Up, Keys.Down, Keys.Right, Keys.Left, Keys.Shift Or Keys.Up, Keys.Shift Or Keys.Down, Keys.Shift Or Keys.Right, Keys.Shift Or Keys.Left
                            Dim k As Keys = keyData
                            If My.Computer.Keyboard.ShiftKeyDown Then
                                ' With Shift held this removes the Shift modifier: Shift+Up is
                                ' 65536+38, minus 65552, plus 16, which leaves 38, plain Up.
                                k = k - (Keys.Shift Or Keys.ShiftKey) + Keys.ShiftKey
                            End If

                            ' Arrows and Delete are taken over only in edit mode; otherwise they
                            ' fall through to the base handler.
                            If extd.editing Then

                                WidgetBgnd.movekey(k)
                                Return True
                            End If
                        Case Keys.Delete
                            If extd.editing Then
                                WidgetBgnd.deleteWidgets()
                                Return True
                            End If
                    End Select
                End If
            End If

            Return MyBase.ProcessCmdKey(msg, keyData)
        Catch e As Exception
            extd.errmsg(e, "cmd error", String.Empty)
        End Try

        ' After an exception the error is shown and the key is reported as not handled.
        Return False
    End Function
    Private Sub m1_FormClosing(ByVal b As Object, ByVal c As FormClosingEventArgs)
        Try
            ' The project name is remembered when set; otherwise the editor's file name is.
            My.Settings.spinFname = If(mEditor.mdata.prj > String.Empty, mEditor.mdata.prj, mEditor.mdata.fn)

            ' PlaybackActions is asked first, before extd.running is cleared; a reply of 1 cancels
            ' the close with the redraw loop still going.
            If CType(extd.obj(PlaybackActions.typeObj), vpwidget.ExtData.doer).dothis(0, Nothing) = 1 Then
                c.Cancel = True
                Return
            End If
            extd.running = False
            For Each d As vpwidget.ExtData.doer In extd.obj.Values
                ' PlaybackActions is skipped here because it was already asked above.
                If d Is extd.obj(PlaybackActions.typeObj) Then Continue For
                If d.dothis(0, Nothing) = 1 Then
                    c.Cancel = True
                    Return
                End If
            Next

            ' This waits at most 1 ms for the redraw thread; being a background thread, it does
            ' not hold up shutdown.
            redrawThread.Join(1)
            If Not extd.editing Then
                If WindowState = FormWindowState.Maximized Then
                    ' A size of -1 by -1 is the maximized marker that Load checks for.
                    My.Settings.winsize = New Size(-1, -1)
                Else
                    My.Settings.winsize = Me.Size
                End If
                My.Settings.winloc = Me.Location
            End If
            If stream.StreamThread IsNot Nothing Then
                stream.StreamThread.Abort()
                stream.StreamThread.Join()
            End If


            My.Settings.port = d.portd.cfg()
            My.Settings.Save()

            Tracer("close save " + d.portd.cfg(), 0)
            extd.disconnectProp()
            Tracer("close done db", 0)

            Dim rr As String = String.Empty
            ' An unregistered copy shows the Ng dialog before the window goes.
            If Not Register.amIregistered(rr) Then
                Dim ngf As New Ng()
                ngf.ShowDialog(Me)
            End If
            traceit = 0
            Return

        Catch e As Exception
            ' Errors here are only traced; the close is not cancelled.
            Tracer("quering mainform closing " + e.Message(), 0)
        End Try


    End Sub

    Private Sub m1_Activated(ByVal b As Object, ByVal c As EventArgs)
        mainTabs.Active = True
        extd.indrag = Nothing
        extd.inactive = False
        ' The activate notice is sent with Invoke through sendactivate, as Deactivate does for the
        ' deactivate notice.
        Me.Invoke(New doUIThread(AddressOf sendactivate), vpwidget.ExtData.does.activatevp)
        If Not extd.firsttime Then
            If WindowState = FormWindowState.Minimized Then
                WindowState = FormWindowState.Normal
            End If
            If inmsg Then
                inmsg = False
            End If

        End If
    End Sub
    Private Sub m1_Deactivate(ByVal b As Object, ByVal c As EventArgs)
        Me.Invoke(New doUIThread(AddressOf sendactivate), vpwidget.ExtData.does.deactivatevp)
        ' While a modal dialog from this form is up (inmsg), the tabs and extd stay marked active.
        If Not inmsg Then
            mainTabs.Active = False
            extd.inactive = True
        End If
    End Sub
    Private Sub RefreshT_Tick(ByVal b As Object, ByVal c As EventArgs)
        Try
            ' The first tick comes at the designer interval; from then on it ticks every 3
            ' seconds, and any error is ignored.
            RefreshT.Interval = 3000
            extd.updateFrame()
        Catch

        End Try
    End Sub
    Private Sub m1_DragEnter(ByVal b As Object, ByVal c As DragEventArgs)
        ' Only file drops are accepted, as copies.
        If c.Data.GetDataPresent(DataFormats.FileDrop) Then
            c.Effect = DragDropEffects.Copy
        Else
            c.Effect = DragDropEffects.None
        End If
    End Sub
    Private Sub noop(ByVal b As Object, ByVal c As EventArgs)

    End Sub

    Private Sub m1_DragDrop(ByVal b As Object, ByVal c As DragEventArgs)
        Dim filePaths As String() = CType(c.Data.GetData(DataFormats.FileDrop), String())

        For Each filePath As String In filePaths
            ' Each file has its own Try, so one bad file does not stop the rest.
            Try
                ' PlaybackActions gets the first try at each file but an archive. Only files it does not
                ' open, and that end in the Config extension, become components.
                If Not filePath.EndsWith("." + Config.extension) AndAlso CType(extd.obj(PlaybackActions.typeObj), allW).open(filePath) Then Continue For
                If filePath.EndsWith("." + Config.extension) Then
                    Plugins.addNewComp(filePath)
                End If
            Catch e As Exception
                extd.errmsg(e, "Drag drop", String.Empty)
            End Try
        Next
    End Sub
    Private Sub closeclicked(ByVal b As Object, ByVal c As EventArgs)
        Close()
    End Sub
    Private Sub connectioninfoclicked(ByVal b As Object, ByVal c As EventArgs)
        Dim cc4 As New ConnectionInfo()
        ' inmsg stays set while the dialog is open, so the Deactivate it causes leaves the app
        ' marked active.
        inmsg = True
        cc4.ShowDialog(Me)
        inmsg = False
        cc4.Dispose()
    End Sub
    Public Sub changeeditmode(ByVal ns As Boolean)
        If gr Is Nothing Then
            extd.msg("changeeditmode", "error")
            Return
        End If
        ' The surface size is taken before the panel changes and given to bestsize afterwards.
        Dim ss As System.Drawing.Size = gr.Size
        extd.editing = ns
        If extd.editing Then
            gr.ContextMenuStrip = CType(gr, WidgetBgnd).cmenu
            ' The grid and list take the shown screen, which read left alone outside edit mode.
            vlib.updateProp()
            ' The side panel is opened 223 pixels wide in edit mode and collapsed outside it.
            SplitContainer1.SplitterDistance = 223
            SplitContainer1.Panel1Collapsed = False
        Else
            gr.ContextMenuStrip = Nothing

            SplitContainer1.SplitterDistance = 0
            SplitContainer1.Panel1Collapsed = True
        End If
        WidgetBgnd.bestsize(ss)

    End Sub
    Public Sub fullscreen()
        Dim y As System.Windows.Forms.TabPage = mainTabs.SelectedTab
        Dim wasediting As Boolean
        Try
            ' The IDE tab (tagged allviews) has no widget surface to move, so it only
            ' maximizes the window.
            If CStr(y.Tag) = allviews Then
                WindowState = FormWindowState.Maximized
                ' This Return also skips the restore block below, which is fine since nothing was
                ' moved.
                Return
            End If

            inmsg = True
            Visible = False
            wasediting = extd.editing
            ' Editing is off while full screen and is restored from wasediting afterwards.
            extd.editing = False
            vfs = New FullScreen()
            vfs.Size = My.Computer.Screen.Bounds.Size
            vfs.Height += 0

            ' The widget surface is moved into the full-screen form and resized to the screen;
            ' ShowDialog blocks until that form closes.
            gr.Parent = vfs
            WidgetBgnd.resizeP(vfs.Size, True)
            extd.bigr = True
            vfs.ShowDialog(Me)

        Catch e As Exception
            extd.msg("full screen " + e.Message, "error")
        End Try
        Try
            ' This second block runs even if the first failed, putting the surface back on its tab
            ' and showing the main window again; errors here are ignored.
            gr.Parent = y
            WidgetBgnd.resizeP(y.Size, True)
            vfs = Nothing
            extd.editing = wasediting
            inmsg = False
            mf.Visible = True

        Catch


        End Try
    End Sub

End Class
