' Runs the scope window's redraw loop and its window, keyboard, drag-drop and menu handlers.
' PicRedraw loops while extd.running is set. It refreshes gr in batches of 20 frames, and after
' each batch it computes a transfer rate, may lower the baud rate after repeated overruns, runs
' d.dat.doAC and sets extd.trigstatus. Tab changes go either to an allW control hosted on the tab
' or through psadc and newview. The shared inmsg flag is raised around modal dialogs so that
' Activated and Deactivate skip their usual work. FormClosing clears extd.running and joins
' redrawThread before it saves settings.
Imports vpwidget

Partial Public Class propscope
    Inherits System.Windows.Forms.Form
    Implements vpwidget.mform

    ''' <summary>
    ''' Marshals work to the UI thread with Invoke (startprop, and Tabchange after a baud change).
    ''' An exception inside one pass calls firstView, reports the error and lets the While loop
    ''' start the next pass. Only an exception outside that inner Try ends the loop early.
    ''' </summary>
    Sub PicRedraw()
        extd.obj(ag.co(1280463090)) = New generator 'reset these device doers - recreate next ac
        extd.obj(ag.co(1280463096)) = New extra

        ' didsync stays set for the whole run, so the first trace inside the frame loop is written
        ' once per call.
        Dim z9, wait, now0 As Integer
        Dim didsync As Boolean
        Try
            Cursor = Cursors.Default
            Invoke(New Globals.doUIThread(AddressOf startprop), New Object() {5})   'sets gr etc
            While extd.running
                Try
                    ' These paint counters and the bigr flag are reset at the start of every batch
                    ' of 20 frames.
                    extd.bigr = True
                    extd.mspaint = 0
                    extd.numpaint = 0
                    For z9 = 1 To 20
                        now0 = Environment.TickCount
                        If Not gr Is Nothing And extd.draw Then
                            Try
                                If Not didsync Then
                                    Tracer(ag.co(1280454446), 0)
                                    didsync = True
                                End If
                                ' A pending dosync is held until d.dat.nowintidx is above zero, so
                                ' defaults are sent only once data has started arriving. dosync is
                                ' then cleared so the defaults go out once per request.
                                If dosync AndAlso d.dat.nowintidx > 0 Then
                                    extd.sendDefaults()
                                    dosync = False
                                    Tracer(ag.co(1280454430), 0) 'send defaults if triggers get out of sync
                                    extd.singleshot = False
                                End If
                                ' An exception from the refresh is only traced, and the frame loop
                                ' carries on with the next frame.
                                gr.Refresh()
                            Catch ex As Exception
                                Tracer(ex.Message, 0)
                            End Try
                        End If
                        ' Each frame lasts 20 to 50 ms in all. A 15 ms refresh sleeps 25 ms, and a
                        ' 35 ms refresh gives 5, which is raised to 20. The 50 cap applies only
                        ' when tim is negative. A batch of 20 frames therefore takes at least 400
                        ' ms.
                        Dim tim As Integer = Environment.TickCount - now0
                        wait = 40 - tim 'framerate 25 fps
                        wait = Math.Min(50, wait)
                        wait = Math.Max(20, wait)
                        Threading.Thread.Sleep(wait)
                    Next

                    Dim samprt As Integer 'calc transfer rate in frames per sample per channel
                    If extd.samplehz > 0 AndAlso d.dat.intspacket > 0 Then
                        ' Uses integer division throughout. A wrapped buffer counts all of
                        ' maxInts, otherwise only the ints filled so far. For example, maxInts
                        ' 100000, intspacket 100 and samplehz 10 give 1000 \ 10 = 100.
                        If d.dat.wrapped Then samprt = CInt((d.dat.maxInts \ d.dat.intspacket) \ extd.samplehz) Else samprt = CInt((d.dat.nowintidx \ d.dat.intspacket) \ extd.samplehz)
                        ' Falls back to 500000 baud only above that speed and after more than 2 s
                        ' with more than one overrun per second. For example, 10 overruns at 5 s
                        ' is 2 per second, so it drops. The input buffer is discarded, the counter
                        ' is zeroed, and Tabchange re-enters the current view on the UI thread.
                        If d.com.overrun > 1 AndAlso d.com._port.baudrate > 500000 Then
                            Dim diff1 As Double = DateTime.Now.Subtract(extd.starttime).TotalSeconds
                            If diff1 > 2 And d.com.overrun / diff1 > 1 Then
                                d.lresult.logm(ag.co(1280457124) & d.com.overrun)
                                d.com._port.baudrate = 500000 : d.com._port.discardinbuffer()
                                d.com.overrun = 0
                                Invoke(New MethodInvoker(Sub() Tabchange(Nothing, Nothing)))
                            End If
                        End If
                    End If

                    ' Runs once per batch, not once per frame.
                    d.dat.doAC()
                    ' The first matching case wins. An off trigger channel (negative framects)
                    ' beats a trigger seen within 500 ms of this batch's last frame start, which
                    ' beats connected continuous mode. State 1 is written only if it is not
                    ' already 1.
                    If extd.frametriggered Then
                        If extd.framects < 0 Then
                            extd.trigstatus = 4   'trigger channel off
                        ElseIf now0 - extd.triggot < 500 Then
                            extd.trigstatus = 3   '3 strange events or missing triggers
                        ElseIf d.connected And Not extd.singleshot Then
                            extd.trigstatus = 2
                        ElseIf extd.trigstatus <> 1 Then
                            extd.trigstatus = 1  'trigger okay
                        End If
                    Else
                        extd.trigstatus = 0 'free run
                    End If
                Catch ex As Exception
                    firstView()
                    extd.errmsg(ex, ag.co(1280454464), String.Empty)
                End Try
            End While
        Catch ex As Exception : extd.errmsg(ex, ag.co(1280454586), String.Empty) : End Try
    End Sub

    ''' <summary>
    ''' Ignores sender and e, so PicRedraw and startfresh_click call it with Nothing. A tab must be
    ''' selected, because its Text is read first. The old view is always left before the new one is
    ''' entered, and dobigr runs on both branches.
    ''' </summary>
    Friend Sub Tabchange(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TabControlEventArgs)
        Tracer(ag.co(1280454564) & tabs.SelectedTab.Text, 0)
        leaveview()
        ' Tabs with this Tag host an allW control as their first child and manage their own entry.
        If CStr(tabs.SelectedTab.Tag) = ag.co(1280454549) Then
            Try
                DirectCast(tabs.SelectedTab.Controls(0), allW).enterTab()
            Catch ex As Exception : extd.errmsg(ex, ag.co(1280454530), String.Empty) : End Try
        Else
            Dim t As TabPage = tabs.SelectedTab
            Dim nam As String = t.Tag
            psadc.changetab(nam)
            ' psadc.changetab and finishtab bracket newview. The activation is sent only when
            ' newview reports True.
            If newview(t, CType(t.Tag, String), t.Name) Then
                sendactivate(ExtData.does.actv)
            End If
            psadc.finishtab()
        End If
        dobigr()
        Tracer(ag.co(1280454640), 0)
    End Sub

    ''' <summary>
    ''' Key handling applies only once gr exists. Unhandled keys, and keys that arrive while gr is
    ''' Nothing, go to the base class. If an exception is caught, the function returns the default
    ''' False.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, _
        ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Try
            If Not gr Is Nothing Then
                Dim ctl As Control = Me.ActiveControl
                ' Descends through nested containers (types deriving from ContainerControl, not
                ' ContainerControl itself) to the control that really has focus.
                While Not ctl Is Nothing AndAlso ctl.GetType().IsSubclassOf(GetType(ContainerControl))
                    ctl = DirectCast(ctl, ContainerControl).ActiveControl
                End While
                If TypeOf (ctl) Is TextBox Then
                    Select Case keyData
                        Case Keys.Return
                            Dim t As TextBox = DirectCast(ctl, TextBox)
                            ' Returning False leaves Enter unprocessed, so a multiline box that
                            ' accepts Return still gets its new line.
                            If t.Multiline AndAlso t.AcceptsReturn Then Return False
                            With Me.FindForm 'when enter in atextbox - make it change the text values
                                .SelectNextControl(t, True, True, True, True)
                                .ActiveControl.Focus()
                            End With
                            Return True
                    End Select
                ElseIf TypeOf (ctl) Is RichTextBox Then
                Else
                    ' RichTextBox gets no special keys. Other controls pass arrows, with or
                    ' without Shift, and Delete to WidgetBgnd only while editing. Otherwise they
                    ' fall through to the base class.
                    Select Case keyData
                        Case Keys.Left, Keys.Right, Keys.Up, Keys.Down, Keys.Shift Or Keys.Left, Keys.Shift Or Keys.Right, Keys.Shift Or Keys.Up, Keys.Shift Or Keys.Down
                            Dim x As Keys = keyData
                            ' Clears the Shift bit while Shift is physically held, so movekey
                            ' receives a bare arrow key.
                            If My.Computer.Keyboard.ShiftKeyDown Then x -= Keys.Shift
                            If extd.editing Then WidgetBgnd.movekey(x) : Return True
                        Case Keys.Delete
                            If extd.editing Then WidgetBgnd.deleteWidgets() : Return True
                    End Select
                End If
            End If
            Return MyBase.ProcessCmdKey(msg, keyData)
        Catch ex As Exception : extd.errmsg(ex, ag.co(1280470890), String.Empty) : End Try
    End Function

    ''' <summary>
    ''' The order matters here. The redraw loop is stopped first, then the stream thread, then
    ''' settings are saved, and the doers are released last. Exceptions are swallowed so the form
    ''' still closes.
    ''' </summary>
    Private Sub propscope_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            extd.running = False
            redrawThread.Join(1000) : extd.disconnectProp()
            'note - if the process is running Invoke to UI thread will block. So give running code time to exit
            If Me.WindowState = FormWindowState.Maximized Then
                ' (-1, -1) is stored in place of a size to record a maximized window.
                My.Settings.winsize = New Size(-1, -1)
            Else
                My.Settings.winsize = Me.Size
            End If
            If Not stream.StreamThread Is Nothing Then stream.StreamThread.Abort() : stream.StreamThread.Join() 'end any serial streaming now
            If Not gr Is Nothing Then widgets._tocfg(String.Empty) 'grcfg gets set up ready to write
            My.Settings.cfgstr = joind(d.cfg.cfgstr, ag.co(1280457205))
            My.Settings.winloc = Me.Location
            My.Settings.pvert1 = extd.data(ag.co(1280456969)).ToString()
            My.Settings.pvert2 = extd.data(ag.co(1280457077)).ToString()
            My.Settings.ptime = extd.framegraph.timescale
            My.Settings.Save() : Tracer(ag.co(1280454608), 0)
            If Not mf Is Nothing Then
                ' A failing closeTab on one allW tab is ignored so the rest still get closed.
                For Each t As TabPage In tabs.TabPages
                    If CStr(t.Tag) = ag.co(1280454549) Then
                        Try
                            DirectCast(t.Controls(0), allW).closeTab()
                        Catch ex As Exception
                        End Try
                    End If
                Next
            End If
            ' Each registered doer receives code 0 with Nothing as its argument.
            For Each dr As ExtData.doer In extd.obj.Values
                dr.dothis(0, Nothing)
            Next
            traceit = 0
        Catch ex As Exception
        End Try
    End Sub

    Private Sub propscope_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' These flags are cleared even on the first activation, before the firsttime early return.
        extd.inactive = False : extd.indrag = Nothing : tabs.Active = True 'allow forms to take activate
        If extd.firsttime Then Return
        sendactivate(ExtData.does.activate)
        If WindowState = FormWindowState.Minimized Then WindowState = FormWindowState.Normal
        ' No statements follow, so this only resets inmsg.
        If inmsg Then inmsg = False : Return
    End Sub

    Private Sub propscope_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        ' Invoke from the form's own thread runs sendactivate synchronously. The deactivate notice
        ' therefore goes out even while inmsg is set.
        Invoke(New Globals.doUIThread(AddressOf sendactivate), New Object() {ExtData.does.deactive}) 'send to tab on form
        ' While a dialog is open (inmsg set), the form keeps its tabs and extd marked as active.
        If inmsg Then Return
        tabs.Active = False : extd.inactive = True
    End Sub

    Private Sub ToolStripStatusTime_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try : ToolStripStatusTime.Interval = 2000
        Catch ex As Exception : End Try
    End Sub

    Private Sub propscope_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        ' Only file drops are accepted, and the selected tab shows a 3D border as a drop hint
        ' until DragLeave.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
            tabs.TabPages(tabs.SelectedIndex).BorderStyle = BorderStyle.Fixed3D
        Else : e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub propscope_DragLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.DragLeave
        tabs.TabPages(tabs.SelectedIndex).BorderStyle = BorderStyle.None
    End Sub

    Private Sub propscope_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        'file is dropped in the scope window - ask to register the use of a new control
        Dim NewFile As String() = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())
        ' Each file has its own Try, so one failing file does not stop the others. Files without
        ' the expected ending are skipped.
        For Each file As String In NewFile
            Try
                If file.EndsWith(ag.co(1280454196)) Then Plugins.addNewComp(file)
            Catch ex As Exception : extd.errmsg(ex, ag.co(1280454177), String.Empty) : End Try
        Next
    End Sub

    Private Sub CopyToClipboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' extd.doevent runs before the image from makepic is captured.
            extd.doevent() : extd.saveimgtoclip(makepic)
        Catch ex As Exception
            extd.errmsg(ex, ag.co(1280457212), String.Empty)
        End Try
    End Sub

    Private Sub CopyTextToClipboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            extd.doevent() : extd.setclipboardtxt(fileio.getdata)
        Catch ex As Exception
            extd.errmsg(ex, ag.co(1280457163), String.Empty)
        End Try
    End Sub
    Private Sub helpabout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Using dlg As New About : dlg.ShowDialog(Me) : End Using
    End Sub

    Private Sub Doonline(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim urls As String = ag.co(1280453780)
        ' The version's major, minor and build fill placeholders 1 to 3, and placeholder 0 gets an
        ' empty string.
        Dim qr As String = String.Format(urls, String.Empty, My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build)
        getURL(ag.co(1280453854) & qr)
    End Sub

    Private Sub helphelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try : Help.ShowHelp(Me, ag.co(1280453489))
        Catch ex As Exception : extd.errmsg(ex, "Help", String.Empty) : End Try
    End Sub

    Private Sub exitprop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Close()
    End Sub
    Private Sub connect_connect(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' inmsg stays set while the modal dialog is up. It is cleared after disposal and again by
        ' Activated.
        Using form As New ConnectionInfo : inmsg = True : form.ShowDialog(Me) : End Using
        inmsg = False
    End Sub

    Private Sub UseFullScreen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        fullscreen()
    End Sub

    ''' <summary>
    ''' allW tabs are only maximized. Other tabs move gr onto a screen-sized FullScreen dialog while
    ''' the main form is hidden and editing is suspended.
    ''' </summary>
    Sub fullscreen()
        Dim t2 As TabPage = tabs.SelectedTab
        If CStr(t2.Tag) = ag.co(1280454549) Then
            Me.WindowState = FormWindowState.Maximized : Return
        End If
        inmsg = True : Me.Visible = False
        Dim foc As Boolean = extd.editing : extd.editing = False
        Try
            Using fs As New FullScreen
                fs.Size = My.Computer.Screen.Bounds.Size : fs.Height = fs.Height
                gr.Parent = fs
                WidgetBgnd.resizeP(fs.Size, True) : extd.bigr = True
                fs.ShowDialog(Me)
            End Using
        Catch ex As Exception : extd.errmsg(ex, ag.co(1280456713), String.Empty) : End Try
        ' This restore runs even if the full-screen dialog failed, putting gr back on the original
        ' tab and restoring the saved editing state.
        gr.Parent = t2 : WidgetBgnd.resizeP(t2.Size, True)
        vfs = Nothing
        extd.editing = foc : inmsg = False : mf.Visible = True
    End Sub

    Private Sub stream_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        inmsg = True
        stream.ShowDialog(Me)
        inmsg = False
    End Sub

    Private Sub time_LabelChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DirectCast(sender, ToolStripStatusLabel).ToolTipText = Date.Now.ToLocalTime().ToLongTimeString()
    End Sub

    Private Sub pconnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If d.connected Then extd.disconnectProp() Else extd.connectProp(False)
    End Sub

    Private Sub prefs_Prefs(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            inmsg = True
            Using form As New PreferencesC : form.ShowDialog(Me) : End Using
            firstView()
            inmsg = False
        Catch ex As Exception
            extd.errmsg(ex, ag.co(1280456807), String.Empty)
        End Try
    End Sub
    Private Sub pluginsd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Plugins.downloadnew()
    End Sub

    Private Sub pluginshe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Using form As New Plugins : form.ShowDialog(mf) : End Using
    End Sub

    Private Sub pluginsonl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim urls As String = ag.co(1280453780)
            Dim qr As String = String.Format(urls, String.Empty, My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build)
            getURL(ag.co(1280456768) & qr)
        Catch ex As Exception
            extd.errmsg(ex, ag.co(1280456884), String.Empty)
        End Try
    End Sub

    Private Sub Savebmp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        fileio.doSavedial(0)
    End Sub

    ''' <summary>
    ''' Returns False and sends nothing while editing with gr present. Otherwise it sends message
    ''' code l, with zero parameters, to the window that has keyboard focus.
    ''' </summary>
    Private Function DoEvent(ByVal l As Integer) As Boolean
        If extd.editing And Not gr Is Nothing Then Return False
        Dim hWnd As IntPtr = GetFocus()
        SendMessage(hWnd, l, IntPtr.Zero, IntPtr.Zero)
        Return True
    End Function

    Private Sub Closeticontext(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' allW tabs handle closing through their own menu command. Other tabs are disposed, and
        ' firstView then picks a view.
        If CStr(tabs.SelectedTab.Tag) = ag.co(1280454549) Then
            DirectCast(tabs.SelectedTab.Controls(0), allW).doMenu(ag.co(1280470671))
            Return
        End If
        tabs.SelectedTab.Dispose() : firstView()
    End Sub

    ''' <summary>
    ''' Runs its steps in order: flag a fresh install, resize the form, restart clean, re-enter the
    ''' selected tab, then load firmware.
    ''' </summary>
    Private Sub startfresh_click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        extd.freshinstall = True
        mf.Size = New Size(823, 742) 'original size of the starting form
        restartclean() : Tabchange(Nothing, Nothing)
        loadfw()
    End Sub

    Private Sub Menuconnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        extd.connectProp(False)
    End Sub

    Private Sub Menuloadfw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        loadfw()
    End Sub

    Private Sub Menudisconnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        extd.disconnectProp()
    End Sub

    Private Sub Menuprint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not gr Is Nothing Then WidgetBgnd.doPrint(0, String.Empty)
    End Sub

    Private Sub ManageInputsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' After the dialog, the verticals are rebuilt and widgets are pushed to the screen so
        ' input changes show at once.
        Using form As New manageprobes : form.ShowDialog(mf) : End Using
        initverts()
        widgets._ToScreen(extd.scrr, True)
    End Sub

    Private Sub CalibrationSettingsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub ckB2s_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Makes the group act like radio buttons: every item in the group is cleared, then the
        ' sender is checked. The following handlers do the same for their own groups.
        ckLE.Checked = False : ckturns.Checked = False : ckfull.Checked = False
        DirectCast(sender, ToolStripMenuItem).Checked = True
    End Sub
    Private Sub ckD2s_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ckbat.Checked = False : ckpow.Checked = False : ckxy.Checked = False
        DirectCast(sender, ToolStripMenuItem).Checked = True
    End Sub

    Private Sub ckF2s_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ckcontinue.Checked = False : cksingle.Checked = False
        DirectCast(sender, ToolStripMenuItem).Checked = True
    End Sub
    Private Sub ckG2s_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ckMT.Checked = False : ckTT.Checked = False
        DirectCast(sender, ToolStripMenuItem).Checked = True
    End Sub
    Private Sub ckH2s_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ckInternal.Checked = False : ckEnabled.Checked = False : ckOff.Checked = False
        DirectCast(sender, ToolStripMenuItem).Checked = True
    End Sub
    Private Sub ckI2s_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' ckCsr2 is the exception: it checks ckCsr and ckCsr1 instead of itself. ckFreer1 leaves
        ' all three cleared.
        ckCsr.Checked = False : ckCsr1.Checked = False : ckCsr2.Checked = False
        If sender Is ckCsr2 Then
            ckCsr.Checked = True : ckCsr1.Checked = True
        ElseIf sender Is ckFreer1 Then
        Else : DirectCast(sender, ToolStripMenuItem).Checked = True
        End If
    End Sub

    Private Sub preferences_connsettings(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Shown modeless, unlike connect_connect, so inmsg is cleared at once rather than after
        ' the dialog closes.
        Dim form As New ConnectionInfo
        form.Show(Me) : inmsg = False
    End Sub
End Class
