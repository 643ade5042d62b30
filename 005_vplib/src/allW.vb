' Hosts the editor workspace: it builds a tree of split panes, debug panes and editor tabs from an
' XML layout, runs the compile, run and debug commands, and keeps the debugger state in step with
' the UI. The constructor builds the layout with createcontrols, restores split sizes saved by
' dumplayouts and starts watch on a background thread. Buttons, menus and dothis send work to
' docompileplus or to the debugger object adb. Every 60 ms the watch thread backs up edits,
' refreshes panes and checks the debugger. When the run state changes, setrun updates extd.spinrun
' and queues setrun_ui on the UI thread with BeginInvoke. Selecting a tab moves the single editor
' control onto that page, picks adb by file extension and resets debug mode, so mEditor, adb,
' curPC and hascurind are state shared by the UI and watch threads.
Imports vpwidget
Imports vpe
Imports VPEdit.TextEditor.Actions
Imports VPEdit.TextEditor
Imports VPEdit.TextEditor.Parser
Imports VPEdit.TextEditor.Document
Imports VPEdit.TextEditor.Sorting
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Xml
Imports vpbuild
Partial Public Class allW
    Inherits UserControl
    Implements ExtData.doer

#Region "New Tab"
    ''' <summary>
    ''' Counter behind noname. It only ever goes up, so each untitled tab in a session gets a new
    ''' number.
    ''' </summary>
    Dim dn As Integer
    Public layoutdrag As Boolean
#End Region
    Public splitroot As mysplit

    Friend WithEvents editTabs As TabControl

    ''' <summary>
    ''' State of a conditional run, which the watch thread checks while started is set: the variable
    ''' name, the value to compare with, the operator character ("&gt;", "&lt;" or "=") and whether
    ''' the run holds while the comparison is true (iswhile) or while it is false.
    ''' </summary>
    Class whileC
        Public name As String
        Public val As Double
        Public mode As Char
        Public started As Boolean
        Public iswhile As Boolean
    End Class
    ''' <summary>
    ''' One shared instance, written by the UI and read on each poll of watch.
    ''' </summary>
    Public whileV As whileC = New whileC

    Dim moveable As Boolean
    Dim isnewtab As Boolean
    Public animate As Boolean
    Public hascurind As Boolean
    Public hilite As Integer

    Dim isregistered As Boolean
    Friend WithEvents AaaToolStripMenuItem As ToolStripMenuItem

    Public funclab() As String = {"Call Stack", "Watch", "Pin Watch"}
#Region "debug"
    Public WithEvents debugb, runb, loadb, playb, pauseb, stopb, stepintob, stepoverb, stepoutb As ToolStripButton
    Public edittoolstrip As ToolStrip
#End Region
    Dim buildthread As Threading.Thread
    Dim dbg As Boolean
    ''' <summary>
    ''' Halt position. setrun_ui places the type 2 indicator here, and watch passes it to
    ''' adb.AtBreakpoint.
    ''' </summary>
    Public curPC As Integer
    Dim runout As String
    Dim fontdir As String
    ''' <summary>
    ''' Paths that cleanup deletes once a compile result has been handled. Deleting files does not
    ''' empty the list.
    ''' </summary>
    Dim entered As List(Of String) = New List(Of String)
    Dim isdefault As Boolean
    Dim prj As String
    Dim oldin As String
    Dim compilefile As String
    ''' <summary>
    ''' Split percentage for each pane location. A key is the root location with one "1" or "2"
    ''' added per split level. parselayout fills it, createcontrols reads it and dumplayouts saves
    ''' it.
    ''' </summary>
    Public layouts As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)
    ''' <summary>
    ''' Page that currently holds the shared editor control. edittabs_selected moves that control
    ''' from here to the newly selected page.
    ''' </summary>
    Public oldtab As TabPage

    ''' <summary>
    ''' Builds a numbered name: dn goes up before it is formatted after the prefix. The first call
    ''' with "Noname" gives "Noname1" and the next gives "Noname2".
    ''' </summary>
    Public Function noname(ByVal s As String) As String
        dn += 1
        Return String.Format("{1}{0}", dn, s)
    End Function

    ''' <summary>
    ''' Body of the background thread started in New. It loops until the thread is aborted. Every
    ''' exception other than ThreadAbortException is traced and the loop goes on, so one bad poll
    ''' never stops the monitoring.
    ''' </summary>
    Sub watch()
        Dim lastm As Integer
        While True
            Try
                Threading.Thread.Sleep(60)
                If Not mEditor.mdata.unchanged Then
                    ' Backs up an edited buffer at most once per clock minute. lastm starts at 0,
                    ' so the first edited poll backs up unless the minute is 0. An edit seen at
                    ' 10:05:30 backs up then, and the next backup can come at 10:06.
                    If Date.Now.Minute <> lastm Then
                        lastm = Date.Now.Minute
                        mEditor.backup()
                    End If
                End If

                mtermp.upd()

                ' Everything below this needs a debug build (extd.hasDebug, set in startdebug) and
                ' this workspace's dbg flag. Otherwise only the backup and the terminal refresh
                ' run.
                If Not (extd.hasDebug And dbg) Then
                    Continue While
                End If
                ' If the debugger link has dropped, the halt indicator is removed and the UI is
                ' set to not running, so the panes stop asking a dead connection.
                If Not adb.Connected Then
                    If hascurind Then
                        mEditor.rmIndicator()
                        hascurind = False
                    End If
                    setrun(False)
                    Continue While
                End If
                ' GetVars fills wl. The watch pane, the conditional-run test and AtBreakpoint
                ' further down all read it.
                adb.GetVars(wl)
                mwatch.upd()

                mpins.upd()
                If extd.newmem Then
                    mmem.upd()
                    extd.newmem = False
                End If
                ' A one-off sync: each "reset" cfg line is parsed as an editCh, the defaults are
                ' sent and dosync is cleared so this does not repeat. If it fails, the prop is
                ' disconnected and the error is reported as a config error.
                If dosync AndAlso d.dat.nowintidx > 0 Then
                    Try
                        If d.cfg.hasEntry("reset") Then
                            For Each sx In d.cfg.get_cfglist("reset")
                                Dim ec As New editCh
                                ec.parse(sx)
                            Next
                        End If
                        extd.sendDefaults()
                        dosync = False
                        extd.singleshot = False
                        If extd.qslen > 0 Then
                            extd.updateFrame()
                        End If

                    Catch ex As Exception
                        extd.disconnectProp()
                        extd.errmsg(New vpwidget.globals.vpcfgex(ex.Message), String.Empty, String.Empty)
                    End Try
                End If
                mprof.upd()
                ' Conditional run. With mode ">", val 10 and iswhile True, a variable of 12 gives
                ' gt True and conditionmet True; with iswhile False the same value gives False. If
                ' the variable is not found in wl, conditionmet stays True.
                With whileV
                    Dim conditionmet As Boolean = True
                    If .started Then
                        Dim val As Double
                        If wl.getval(.name, val) Then
                            Dim gt As Boolean
                            Select Case .mode
                                Case ">"c : gt = val > .val
                                Case "<"c : gt = val < .val
                                Case "="c : gt = val = .val
                            End Select
                            conditionmet = gt = .iswhile
                        End If
                        If adb.EndWhile(conditionmet) Then
                            .started = False
                        Else
                            setrun(True)
                            'before setrun we have to check for a break
                        End If
                    End If

                End With


                ' Animation issues one step-into on each poll while the program is halted, so the
                ' run moves forward by about one step every 60 ms. Any click on pause or step
                ' clears animate.
                If animate And Not extd.spinrun Then
                    If adb.DoStepInto() Then
                        setrun(True)
                    End If
                    'now check for a stop
                End If

                ' Checked on every poll; a hit marks the program halted, and setrun_ui then draws
                ' the indicator at curPC.
                If adb.AtBreakpoint(curPC, stackt, wl) Then
                    setrun(False)
                End If
            Catch ex As Threading.ThreadAbortException
                Exit While
            Catch ex As Exception
                Tracer("watch error " & ex.Message, 1)
            End Try
        End While
    End Sub


    ''' <summary>
    ''' Polls spinrun l+1 times (from -l up to 0), waiting 10 ms and pumping events between tries.
    ''' The default of 10 gives 11 checks, about 110 ms. Returns True as soon as the program is not
    ''' running and False on timeout.
    ''' </summary>
    Public Function waitpaused(Optional l As Integer = 10) As Boolean
        For n As Integer = -l To 0
            If Not extd.spinrun Then
                Return True
            End If
            Threading.Thread.Sleep(10)
            extd.doevent()
        Next
        Return False
    End Function

    ''' <summary>
    ''' Does nothing when the state is unchanged or there is no debug build. watch calls it from the
    ''' background thread, so button and indicator changes go through BeginInvoke, while mcall.upd
    ''' runs on the calling thread.
    ''' </summary>
    Sub setrun(ByVal isrunning As Boolean)
        If extd.spinrun = isrunning Or Not extd.hasDebug Then
            Return
        End If
        vpwidget.globals.trace(If(isrunning, frmtxt._dbc9, frmtxt._dbc8))

        extd.spinrun = isrunning
        mcall.upd()
        BeginInvoke(New MethodInvoker(AddressOf setrun_ui))
    End Sub

    ''' <summary>
    ''' Pause is enabled only while running; play and the three step buttons only while halted.
    ''' Halting adds indicator type 2 at curPC and running removes it, with hascurind tracking
    ''' whether one is shown.
    ''' </summary>
    Private Sub setrun_ui()
        pauseb.Enabled = extd.spinrun
        playb.Enabled = Not pauseb.Enabled
        stepintob.Enabled = playb.Enabled
        stepoverb.Enabled = playb.Enabled
        stepoutb.Enabled = playb.Enabled
        If extd.spinrun Then
            If hascurind Then
                mEditor.rmIndicator()
                hascurind = False
            End If
        Else
            mEditor.addIndicator(2, curPC, 0)
            hascurind = True
        End If
    End Sub


    ''' <summary>
    ''' writes out instrumented file for viewing assembly code
    ''' </summary>
    Public Sub viewInst(ByVal dbg As Boolean)
        ' When instrument returns False, the file it wrote to outfile is opened in a new untitled
        ' tab. When it returns True, nothing is opened.
        Dim outfile As String = String.Empty
        If DirectCast(adb, debuglogic).instrument(dbg, outfile, String.Empty) Then
        Else
            Dim p As New TabPage
            editTabs.TabPages.Add(p)
            init(String.Empty, p, noname("Noname"), True, File.ReadAllText(outfile))

        End If
    End Sub

    Public Function open(ByVal fn As String) As Boolean
        Return mEditor.open(fn)

    End Function


    ''' <summary>
    ''' The array order is fixed: index 0 is play, then pause, stop, step into, step over, step out,
    ''' load, run and debug at index 8, so at least nine items are needed. Assigning the WithEvents
    ''' fields hooks up the Handles clauses below.
    ''' </summary>
    Public Sub regButtons(ByVal a() As ToolStripItem)
        playb = a(0)
        pauseb = a(1)
        stopb = a(2)
        stepintob = a(3)
        stepoverb = a(4)
        stepoutb = a(5)
        loadb = a(6)
        runb = a(7)
        debugb = a(8)
    End Sub

    ''' <summary>
    ''' Walks down nested container controls to the focused leaf control. Enter in a single-line
    ''' TextBox moves focus to the next control, the way Tab does; a multiline box that accepts
    ''' Return keeps the key. If an exception is reported, the function returns False, the Boolean
    ''' default.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Try
            Dim at As Control = ActiveControl
            While Not at Is Nothing AndAlso at.[GetType]().IsSubclassOf(GetType(ContainerControl))
                at = DirectCast(at, ContainerControl).ActiveControl
            End While
            If TypeOf at Is TextBox AndAlso keyData = Keys.Enter Then
                Dim t As TextBox = DirectCast(at, TextBox)
                If t.Multiline AndAlso t.AcceptsReturn Then
                    Return False
                End If
                Dim f As Form = FindForm()
                f.SelectNextControl(t, True, True, True, True)
                f.ActiveControl.Focus()
                Return True
            End If
            Return MyBase.ProcessCmdKey(msg, keyData)
        Catch ex As Exception
            extd.errmsg(ex, "Keyboard", String.Empty)

        End Try

    End Function

    ''' <summary>
    ''' The debug and play buttons share this handler.
    ''' </summary>
    Sub doplay2(ByVal sender As Object, ByVal e As System.EventArgs) Handles debugb.Click, playb.Click
        dorun()
    End Sub

    ''' <summary>
    ''' A prop that is connected without a debug build is disconnected first. With no debugger link,
    ''' a build starts through docompileplus. Otherwise the program resumes and is marked running if
    ''' DoRun succeeds.
    ''' </summary>
    Sub dorun()
        Tracer("run debugger", 0)


        Try
            If d.connected And Not extd.hasDebug Then
                extd.disconnectProp()

            End If
            If Not adb.Connected Then
                mdbg.docompileplus(compilerC.doS.build, True, False, False)
            Else
                If adb.DoRun Then
                    setrun(True)
                End If
            End If
        Catch ex2 As vpex

            ' A vpex carries a link that msgl shows with the message.
            extd.msgl(ex2.Message, ex2.link, "Run/Debug")
        Catch ex As Exception
            extd.msg(ex.Message, "Run/Debug")
        End Try

    End Sub

    ''' <summary>
    ''' A debug build was linked: the device's debug section (type 4 in its cfg: call stack and halt
    ''' line) places its debug block, the debug panes open, the program counts as running and the
    ''' breakpoint is sent.
    ''' </summary>
    Public Sub startdebug()
        For Each a As ExtData.extArray In d.dat.array
            If a.type = 4 AndAlso a.len > 0 Then
                extd.hasDebug = True
                extd.dbptr = d.cfg.varptr + a.boffset * 4
            End If
        Next
        ' The loop above only sets hasDebug and never clears it, so an earlier True carries over.
        ' dbptr is varptr plus four bytes per boffset unit, so varptr 100 and boffset 3 give 112.
        dbg = extd.hasDebug
        If Not dbg Then Return
        ' Mode 1 opens the panes whose enable mask has bit 1 set; see chdebugmode.
        setdbgmode(1)
        ' The pins pane takes the new program's pin channel.
        mpins.newfw()
        setrun(True)
        DirectCast(adb, debuglogic).DoInit(String.Empty, String.Empty, mEditor.mdata.bkpt)
    End Sub

    ''' <summary>
    ''' Load runs dothis(22): an upload compile whose last docompileplus flag is True.
    ''' </summary>
    Public Sub doload(ByVal sender As Object, ByVal e As System.EventArgs) Handles loadb.Click
        dothis(22)
    End Sub

#Region "debug"
    Public Sub dorun(ByVal sender As Object, ByVal e As System.EventArgs) Handles runb.Click
        dothis(20)
    End Sub

    ''' <summary>
    ''' Clearing animate first stops watch from issuing further automatic steps.
    ''' </summary>
    Sub pauseB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pauseb.Click
        animate = False

        If adb.DoPause Then
            setrun(True)
        End If

    End Sub

    ''' <summary>
    ''' setrun(False), debug mode 0 and clearing highlights only run if DoStop does not throw; any
    ''' exception is dropped without a message.
    ''' </summary>
    Sub stopB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stopb.Click
        Try
            adb.DoStop()
            setrun(False)
            mdbg.setdbgmode(0)
            mEditor.rmhl(-1)

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each step button clears animate and marks the program running when the adb call succeeds.
    ''' The watch loop later finds the halt through AtBreakpoint.
    ''' </summary>
    Sub stepIntoB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stepintob.Click
        animate = False
        If adb.DoStepInto Then
            setrun(True)
        End If
    End Sub

    Sub stepOverB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stepoverb.Click
        animate = False
        If adb.DoSingleStep Then
            setrun(True)
        End If
    End Sub

    Sub stepoutB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stepoutb.Click
        animate = False
        If adb.DoStepOut Then
            setrun(True)

        End If
    End Sub

#End Region
#Region "Action"

    ''' <summary>
    ''' Expects this control to sit directly on a TabPage inside a TabControl; the DirectCasts throw
    ''' otherwise.
    ''' </summary>
    Public Function ismytab() As Boolean
        Dim t As TabPage = DirectCast(Parent, TabPage)
        Dim c As TabControl = DirectCast(t.Parent, TabControl)
        Return c.SelectedTab Is t
    End Function

    Public Sub linktofindcompilebug(ByRef res As Integer)
        Select Case res
            Case 1 'compiler knows where error occurred but we haven't found file yet
                extd.msgl("Compiler reports error in file: " & compilefile, "Compile", "Run/Debug")
            Case 2
                showbug(d.lresult.Compile)
        End Select
        cleanup()
        res = 1 'stop it processing further compile events until we do another compile
    End Sub

    ''' <summary>
    ''' Turns files-pane updates back on and deletes each listed file that still exists.
    ''' </summary>
    Sub cleanup()
        mfiles.noupd = False
        For Each f In entered
            If File.Exists(f) Then File.Delete(f)
        Next

    End Sub

#End Region

#Region "dothis"

    ''' <summary>
    ''' Command dispatcher for ExtData.doer. Only case 0 returns a value explicitly: 0 when every
    ''' tab closed, 1 when a close was cancelled. All other cases, and any swallowed exception,
    ''' return 0, the Integer default.
    ''' </summary>
    Function dothis(ByVal x As Integer, Optional ByVal y As Object = Nothing) As Integer Implements ExtData.doer.dothis
        Try

            Select Case x
                Case 0 'savexit
                    sets.windowsizes = dumplayouts()
                    Return If(closeall("*"c), 0, 1)
                Case 16 'reset
                    extd.mainform.dothis(1000)
                    docompileplus(compilerC.doS.build, True, False, False)

                ' On activation changes the selected tab is checked for edits made outside the
                ' editor.
                Case ExtData.does.activatevp, ExtData.does.deactivatevp 'check files
                    hfwselect()

                Case 14
                    showbug(y)
                Case 19 'hex
                    docompileplus(compilerC.doS.eep, False, False, False)
                Case 24
                    docompileplus(compilerC.doS.eep, False, False, True)
                Case 20 'run
                    docompileplus(compilerC.doS.build, False, False, False)
                Case 21 'build
                    docompileplus(compilerC.doS.build, False, True, False)
                Case 23 'build&upload
                    docompileplus(compilerC.doS.upload, False, True, True)
                Case 22
                    docompileplus(compilerC.doS.upload, False, False, True)
            End Select
        Catch ex As Exception


        End Try
    End Function
#End Region
#Region "Tabs"
    ''' <summary>
    ''' Returns 1 when the tab has no changes or the save worked, and 0 when the save failed.
    ''' </summary>
    Private Function saveifnec() As Integer
        Dim td As tabdata
        td = editTabs.SelectedTab.Tag
        If td.unchanged Then Return 1
        If Not mEditor.save(False) Then Return 0
        Return 1
    End Function

    ''' <summary>
    ''' Only the close and exit items set the result, from closeT. Every other item returns False,
    ''' and the editor gets focus afterwards.
    ''' </summary>
    Function doMenu(ByVal x As String) As Boolean

        Try

            Select Case x
                Case req._fileexit
                    doMenu = closeT(True)
                Case req._filecloseproject
                    doMenu = closeT(True)
                Case req._fileclosefile
                    doMenu = closeT(False)
                Case req._filenew
                    newtab(Nothing, String.Empty)
                Case req._fileopen
                    mEditor.open(String.Empty)
                Case req._filesaveas
                    mEditor.save(True)
                Case req._filesave
                    mEditor.save(False)
                Case req._fileprint
                    mEditor.print()
                Case req._filetemplate
                    mEditor.template()
            End Select

            mEditor.Focus()
        Catch ex As Exception
            extd.errmsg(ex, frmtxt._dbc4 & x, String.Empty)
        End Try

    End Function
    ''' <summary>
    ''' Asks about unsaved changes: Yes saves and stops if the save fails, No drops the changes,
    ''' Cancel stops. When t is set and this is the last tab, an empty tab is made first so the
    ''' control is never left without a page.
    ''' </summary>
    Public Function closeT(ByVal t As Boolean) As Boolean
        Dim tp As TabPage
        Dim oldtp As Integer
        tp = editTabs.SelectedTab
        Tracer(frmtxt._dbc6, 0)
        Try
            Dim lp As tabdata
            lp = tp.Tag
            If Not lp.unchanged Then
                Dim bb As DialogResult
                bb = MessageBox.Show(Me, String.Format("Save changes in {0} ?", lp.nick), "Close", MessageBoxButtons.YesNoCancel)
                Select Case bb
                    Case Windows.Forms.DialogResult.Yes
                        If saveifnec() = 0 Then Return False
                    Case Windows.Forms.DialogResult.No
                    Case Windows.Forms.DialogResult.Cancel
                        Return False
                End Select
            End If

        Catch ex As Exception
            Tracer(frmtxt._dbc5 & ex.Message, 1)
        End Try

        If editTabs.TabPages.Count = 1 And t Then
            mdbg.newtab(Nothing, String.Empty)
        End If

        Try
            oldtp = editTabs.TabPages.IndexOf(tp)
            ' Selects a neighbour before removing the page: closing index 3 selects index 2, and
            ' closing index 0 selects index 1.
            If oldtp = 0 Then oldtp = 1 Else oldtp -= 1
            editTabs.SelectTab(editTabs.TabPages(oldtp))
            editTabs.TabPages.Remove(tp)
            Tracer(frmtxt._dbcd, 0)
        Catch ex As Exception
            Tracer(frmtxt._dbce & ex.Message, 1)

        End Try
        Tracer(frmtxt._dbc7, 0)
        Return True
    End Function

    ''' <summary>
    ''' Selects the first tab whose tabdata.fn equals n exactly and reports whether one was found.
    ''' </summary>
    Public Function selectname(ByVal n As String) As Boolean
        For Each tp As TabPage In editTabs.TabPages
            Dim bb As tabdata
            bb = tp.Tag
            Dim s As String = bb.fn
            If s = n Then
                editTabs.SelectedTab = tp
                Return True
            End If
        Next
        Return False
    End Function
#End Region
    ''' <summary>
    ''' Shows a compile error. A bare file name must be the current file or an open tab, or only a
    ''' message is shown. A full path that differs from the current file is opened or selected with
    ''' selectFile. Errors in runout are marked in the current editor.
    ''' </summary>
    Public Sub showbug(ByVal ce2 As compilerC.CompileErr)
        ' True for any non-empty file name.
        If ce2.Filename > String.Empty Then
            If ce2.Filename <> runout Then
                If Path.GetFileName(ce2.Filename) = ce2.Filename Then
                    If ce2.Filename <> Path.GetFileName(mEditor.mdata.fn) And Not selectname(ce2.Filename) Then
                        extd.msg(ce2.Error & " in empty file " & ce2.Filename, "Compiler error")
                        Return
                    End If
                Else
                    If ce2.Filename <> mEditor.mdata.fn Then
                        'This is the wrong file, select it
                        selectFile(ce2.Filename, mobjects.side())
                    End If

                End If
            End If

            Try
                ' ByteStart is 1-based, so ByteStart 1 marks from offset 0 for ByteLength
                ' characters. A failure to place the indicator is ignored and the message still
                ' shows.
                mEditor.addIndicator(1, ce2.ByteStart - 1, ce2.ByteLength)
            Catch ex As Exception

            End Try

        End If
        extd.msg(ce2.Error, "Compiler error")
        mEditor.Focus()

    End Sub

    ''' <summary>
    ''' Last debug mode applied. It starts at 0, so an early setdbgmode(0) changes nothing.
    ''' </summary>
    Dim previous As Integer

    ''' <summary>
    ''' Applies the mode as a bit mask over the split tree, then resizes. Mode 0 also stops
    ''' animation, removes the indicator and leaves only play enabled.
    ''' </summary>
    Sub setdbgmode(ByVal b As Integer)
        If b = previous Then Return
        Tracer("setdbgmode", 0)
        mf.SuspendLayout()
        previous = b
        mdbg.chdebugmode(mdbg.splitroot, b)
        mdbg.splitroot.doResize()

        If b > 0 Then
            stopb.Enabled = True
        Else
            animate = False

            mEditor.rmIndicator()
            stopb.Enabled = False
            stepoutb.Enabled = False
            stepoverb.Enabled = False
            stepintob.Enabled = False
            pauseb.Enabled = False
            playb.Enabled = True
        End If
        mf.ResumeLayout()
    End Sub

#Region "selectTab"
    Public Sub closeTab()
        adb.DoStop()
    End Sub



    Public Sub selectFile(ByVal fn As String, ByVal side As String)
        ' An empty name is ignored unless there are no tabs; then newtab makes an untitled tab,
        ' because File.Exists fails for it.
        If fn = String.Empty And editTabs.TabCount > 0 Then Return
        For Each tb As TabPage In editTabs.TabPages
            If CType(tb.Tag, tabdata).fn = fn Then

                If editTabs.SelectedTab IsNot tb Then
                    editTabs.SelectedTab = tb
                    tb.Select()
                End If
                Return

            End If
        Next
        newtab(fn, side).Select()
    End Sub
#End Region
    Public Sub enterTab()
        mobjects.upd()
        mEditor.np.Focus()

    End Sub

    Function licensed() As Boolean
        Return True
    End Function


    ''' <summary>
    ''' Writes each location and percentage with req._layoutitem and joins them with req._layoutsep.
    ''' parselayout reads this back with req._layoutreg, so the three must agree.
    ''' </summary>
    Private Function dumplayouts() As String
        Dim sl As New List(Of String)
        For Each kp As KeyValuePair(Of String, Integer) In layouts
            sl.Add((String.Format(req._layoutitem, kp.Key, kp.Value)))

        Next
        Return joinc(sl, req._layoutsep)

    End Function

    ''' <summary>
    ''' Pieces that do not match are skipped. Group 1 is the location and group 2 the value, and a
    ''' later duplicate key overwrites an earlier one.
    ''' </summary>
    Private Sub parselayout(ByVal x As String)

        Dim m As Match
        Dim [single] As String
        For Each [single] In vpwidget.globals.split(x, req._layoutsep)
            m = Regex.Match([single], req._layoutreg)
            If m.Success Then
                layouts(m.Groups(1).Value) = vali(m.Groups(2).Value)
            End If
        Next

    End Sub


    ''' <summary>
    ''' A missing or nonexistent file gives an untitled tab named by noname; an existing file is
    ''' added to the recent list. For the first tab, edittabs_selected is called directly so the
    ''' editor and debugger setup runs for it.
    ''' </summary>
    Public Function newtab(ByVal fn As String, ByVal side As String) As ExtData.TPage
        Dim l As ExtData.TPage = New ExtData.TPage

        l.ToolTipText = fn
        Dim firsttab As Boolean = editTabs.TabCount = 0
        If fn Is Nothing OrElse Not File.Exists(fn) Then
            editTabs.TabPages.Add(l)
            init(side, l, noname("Noname"), True, Nothing)
        Else

            editTabs.TabPages.Add(l)
            extd.addrecent(fn)


            init(side, l, fn, False, Nothing)

        End If
        If firsttab Then edittabs_selected(Nothing, Nothing)
        Return l
    End Function

    ''' <summary>
    ''' For a req._gcc project the project is parsed, its first source file is opened and the
    ''' project path is stored in tabdata.prj; any other file is opened as given, with prj set to
    ''' side. The tab starts unchanged and becomes selected.
    ''' </summary>
    Public Sub init(ByVal side As String, ByVal tp As TabPage, ByVal fn As String, ByVal noname As Boolean, ByVal s As String)
        If Path.GetExtension(fn) = req._gcc Then
            Dim gg As New cPropGCC
            gg.parse(fn)
            mEditor.init(tp, gg.srcf(0), False, Nothing)
            DirectCast(tp.Tag, tabdata).prj = fn
        Else
            mEditor.init(tp, fn, noname, s)
            DirectCast(tp.Tag, tabdata).prj = side
        End If
        mEditor.mdata.unchanged = True
        editTabs.SelectedTab = tp
    End Sub

    ''' <summary>
    ''' Keeps the file's last write time, as a string, in the page's Name. The prompt appears only
    ''' when that stamp differs, and the stamp is updated before asking, so answering No is not
    ''' asked again until the file changes once more. On reload, tabs become four spaces.
    ''' </summary>
    Private Sub hfwselect()
        Dim fi As FileInfo
        Dim fn, stamp As String
        Dim tp As TabPage
        Try
            tp = editTabs.SelectedTab
            fn = CType(tp.Tag, tabdata).fn
            If Not File.Exists(fn) Then
                Return
            End If
            fi = New FileInfo(fn)
            stamp = fi.LastWriteTime.ToString()
            If stamp = tp.Name Then
                Return
            End If
            tp.Name = stamp
            CType(extd.mainform, Form).Activate()
            If MessageBox.Show(Me, "The file has been changed outside the editor. Reload it?", "File changed " & tp.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                With mEditor
                    Dim t As String = gettext(fn)
                    ' gettext gives "" when it can't read the file: the editor then keeps its text.
                    If t = String.Empty AndAlso fi.Length > 0 Then Return
                    .np.Text = t.Replace(vpwidget.globals.vbtab, "    ")
                    .mdata.unchanged = True
                    .Refresh()
                End With
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The editor is one control moved between pages. The previous page's only child is moved onto
    ''' the new page and sized to fit it, and then the tab's tabdata is loaded into it.
    ''' </summary>
    Private Sub edittabs_selected(ByVal sender As Object, ByVal e As EventArgs)
        Tracer("tab selected", 0)
        Dim td As tabdata
        Dim tp As TabPage = editTabs.SelectedTab
        If tp Is Nothing Then
            Tracer("no tab selected", 0)
            Return
        End If
        td = tp.Tag
        If td Is Nothing Then
            td = New tabdata
        End If
        Dim c As Control
        If oldtab IsNot Nothing AndAlso oldtab.Controls.Count = 1 Then
            c = oldtab.Controls(0)
            c.Parent = tp
            c.Size = tp.Size
        End If
        oldtab = tp
        mEditor.updateMD(td)
        Dim tv As TextView = mEditor.np.ActiveTextAreaControl.TextArea.TextView
        ' A zero rectangle resets the text view's drawing position for the new content.
        tv.DrawingPosition = New Rectangle(0, 0, 0, 0)
        extd.disconnectProp()
        setdbgmode(0)
        mfiles.upd()
        If File.Exists(td.fn) Then
            mobjects.upd()
        End If
        ' .catalina and .spin files each get a new debugger object; any other extension keeps the
        ' current adb. Breakpoints are then synced to whichever one is current.
        If mEditor.mdata.ext = ".catalina" Then
            adb = New CatDll.CatalinaDebuggerForm(extd, d)
        End If
        If mEditor.mdata.ext = ".spin" Then
            adb = New debuglogic
        End If
        adb.SyncBreakPoints(0, mEditor.mdata.bkpt)
        extd.setdevice(td.ext)
        If mEditor.mdata.prj.EndsWith(req._gcc) Then
            Dim gg As New cPropGCC
            gg.parse(mEditor.mdata.prj)
        End If
        extd.dir = extd.getdir(mEditor.mdata.fn)
        Tracer("tab selected done", 0)
    End Sub

    ''' <summary>
    ''' Recurses through nested mysplit controls. A split with enab under 255 collapses panel2 when
    ''' enab AND m is 0: enab 1 shows with m 1 and hides with m 0. A split with enab 255 is never
    ''' changed.
    ''' </summary>
    Public Sub chdebugmode(ByVal c As Control, ByVal m As Integer)
        If c IsNot Nothing Then
            If Not TypeOf c Is mysplit Then
                Return
            End If
            With DirectCast(c, mysplit)
                If .enab < 255 Then
                    .panel2collapsed = (.enab And m) = 0
                End If
                chdebugmode(.panel1, m)
                chdebugmode(.panel2, m)
            End With
        End If
    End Sub

    ''' <summary>
    ''' Builds controls recursively from the layout XML. Children 0 and 1 of a split get loc &amp;
    ''' "1" and loc &amp; "2", so root "r" gives "r1" and then "r12", and a saved percentage for
    ''' that key wins over the XML split attribute.
    ''' </summary>
    Private Function createcontrols(ByVal x As XmlElement, ByVal loc As String) As Control
        Dim di As DebItem = Nothing
        Me.Cursor = Cursors.Default
        Dim title As String
        Dim f As Font = str2font(sets.font)
        Dim p As Panel
        Dim xoff As Integer
        Dim toff As Integer
        Select Case x.Name
            Case "split"
                Dim sp As New mysplit
                sp.loc = loc
                xoff = pvali(x.GetAttribute("enable"))
                ' A missing or zero enable attribute becomes 255 (always shown); any other mask
                ' starts with panel2 collapsed until setdbgmode opens it.
                If xoff = 0 Then
                    xoff = 255
                Else
                    sp.panel2collapsed = True
                End If
                sp.enab = xoff
                sp.orientation = x.GetAttribute("orientation") = "vertical"
                sp.splitper = If(layouts.ContainsKey(loc), layouts(loc), vali(x.GetAttribute("split")))
                sp.panel1 = createcontrols(x.ChildNodes(0), loc & "1")
                sp.panel2 = createcontrols(x.ChildNodes(1), loc & "2")
                sp.Controls.Add(sp.panel1)
                sp.Controls.Add(sp.panel2)
                Return sp
            ' Each pane type also sets its shared reference (mcall, mwatch and the rest) that
            ' watch and setrun use. The files and objects panes reuse existing instances.
            Case "call"
                di = New callP
                mcall = di
            Case "watch"
                di = New watchP
                mwatch = di
            Case "pins"
                di = New pinsP
                mpins = di
            Case "profiler"
                di = New profilerp
                mprof = di
            Case "files"
                di = mfiles
            Case "objects"
                di = mobjects
            Case "interpreter"
                di = New interpreterP
                mintp = di
            Case "terminal"
                di = New terminalP(f)
                mtermp = di
            Case "memory"
                di = New MemP
                mmem = di
            Case "tabs"
                editTabs = New TabControl
                editTabs.ShowToolTips = True
                editTabs.Cursor = Cursors.Default
                With editTabs
                    Dim cm As New ContextMenu
                    ' The context menu items are dispatched by their text in doctxtmenu, so these
                    ' labels must match the cases there.
                    For Each item As String In (req._filesave & "," & req._fileexit & "," & req._filenew & ",Save All,Close All,Cut,Copy,Paste").Split(","c)
                        Dim mi As New MenuItem
                        mi.Text = item
                        AddHandler mi.Click, AddressOf doctxtmenu
                        cm.MenuItems.Add(mi)
                    Next
                    editTabs.ContextMenu = cm
                    AddHandler .Selected, AddressOf edittabs_selected
                    p = New Panel
                    p.Controls.Add(editTabs)
                    .Padding = New Point(0, 0)
                    .Margin = New Padding(0)
                    ' The tab control is moved out by one pixel and made a few pixels larger than
                    ' its panel, so it overlaps the panel edges.
                    .Location = New Point(-1, -1)
                    .Size = p.Size
                    .Width += 4
                    .Height += 3
                    .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
                End With
                Return p
        End Select
        p = New Panel
        title = x.GetAttribute("title")
        xoff = 0
        ' A title adds a vertical label docked on the left, and the pane starts at its right edge.
        If title > String.Empty Then
            Dim lb As Label = New VerticalLabel
            lb.Text = title
            lb.BackColor = Color.Beige
            lb.Height -= 8
            lb.Dock = DockStyle.Left
            p.Controls.Add(lb)
            xoff = lb.Right
        End If
        di.Font = f
        di.Width = p.Width - xoff
        di.Left = xoff
        di.Top = toff
        di.Height = p.Height - toff
        di.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        di.BackColor = Color.White
        ' "auto" wraps the pane in an auto-scrolling Scroller; "bar" adds a right-docked scroll
        ' bar (maximum 4096) that feeds updscroll; otherwise the pane is added as is.
        If x.GetAttribute("scroll") = "auto" Then
            Dim sc As New Scroller(di)
            di.Left = 0
            di.Anchor = AnchorStyles.Top Or AnchorStyles.Left
            p.Controls.Add(sc)
            sc.Left = xoff
            sc.Width = p.Width - xoff
            sc.Left = xoff
            sc.Height = p.Height
            sc.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
            sc.AutoScroll = True
        ElseIf x.GetAttribute("scroll") = "bar" Then
            di.Width -= 20
            p.Controls.Add(di)
            Dim vs As New VScrollBar
            vs.Dock = DockStyle.Right
            AddHandler vs.ValueChanged, AddressOf di.updscroll
            p.Controls.Add(vs)
            vs.Maximum = 4096
        Else
            p.Controls.Add(di)
        End If
        Return p
    End Function

    ''' <summary>
    ''' Save All selects each tab before saving, because selecting moves the shared editor onto that
    ''' tab's document.
    ''' </summary>
    Public Sub doctxtmenu(ByVal sender As Object, ByVal e As EventArgs)
        Dim s As String = TryCast(sender, MenuItem).Text
        Select Case s
            Case req._filesave, req._fileexit, req._filenew
                doMenu(s)
            Case "Save All"
                For Each tp As TabPage In editTabs.TabPages
                    editTabs.SelectTab(tp)
                    doMenu(req._filesave)
                Next
            Case "Close All"
                closeall("+"c)
            Case "Copy"
                mEditor.doop(769)
            Case "Cut"
                mEditor.doop(768)
            Case "Paste"
                mEditor.doop(770)
        End Select
    End Sub

    ''' <summary>
    ''' Works on a copy of the pages, because each close removes one. It stops at the first close
    ''' that is cancelled or fails.
    ''' </summary>
    Public Function closeall(ByVal c As Char) As Boolean
        For Each tp As TabPage In editTabs.TabPages.Cast(Of TabPage).ToArray
            Dim ok As Boolean
            editTabs.SelectTab(tp)
            ok = doMenu(req._fileexit)
            If Not ok Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Registers itself in extd.obj, loads the embedded layout XML from the plugin folder, restores
    ''' saved sizes and builds the tree from the first child of the first req._allwindowxml element.
    ''' Layout errors are reported, but the watch thread still starts; as a background thread it
    ''' does not keep the process alive.
    ''' </summary>
    Public Sub New()
        Tracer("init workspace", 0)
        CType(extd.obj, Dictionary(Of String, Object)).Item(req._extdui) = Me

        initworkbench() 'because panel2 maybe used by designer

        Try
            mdbg = Me

            mEditor.register()
            Dim xx As XmlDocument = New XmlDocument()
            xx.Load(pcmb2(extd.plugindir, req._extdui, req._embeddxml))
            BackColor = Color.White
            mf.SuspendLayout()
            parselayout(sets.windowsizes)
            Me.splitroot = createcontrols(xx.GetElementsByTagName(req._allwindowxml).Item(0).ChildNodes(0), req._value)
            Me.Controls.Add(splitroot)
            Me.splitroot.Dock = DockStyle.Fill

            mf.ResumeLayout()

            ' mintp is set only if the layout had an interpreter pane.
            If mintp IsNot Nothing Then
                mintp.upd()
                mfiles.upd()
                mmem.upd()
            End If

        Catch ex As Exception
            extd.errmsg(ex, frmtxt._dbcc, String.Empty)
        End Try
        buildthread = New Threading.Thread(AddressOf watch)
        With buildthread
            .Priority = Threading.ThreadPriority.BelowNormal
            .IsBackground = True
            .Start()
        End With


        Tracer("Workspace end", 0)

    End Sub
    Private Sub DoResize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        If splitroot Is Nothing Then
            Return
        End If
        splitroot.doResize()
    End Sub
    Private Sub initworkbench()
        AaaToolStripMenuItem = New ToolStripMenuItem()

        Me.SuspendLayout()

        AaaToolStripMenuItem.Name = "AaaToolStripMenuItem"
        AaaToolStripMenuItem.Size = New System.Drawing.Size(32, 19)

        Me.Name = "allW"
        Me.Size = New System.Drawing.Size(255, 150)
        Me.ResumeLayout(False)

    End Sub

End Class
