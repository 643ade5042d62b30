' Routes the main form's menu commands to the parts that carry them out. Edit commands go to
' whichever text box, Editor or allW view holds focus. File commands go to the allW on the first
' page of TabControl2, and Run and Debug commands go to mdbg, either as numeric codes or through
' its button handlers. Several modal dialogs are shown with inmsg set True before and False after.
' The form also implements vpwidget.mform: poke and request do nothing, while settitle sets the
' caption.
Imports System.Runtime.InteropServices
Imports System.IO.Ports
Imports System.Windows.Forms
Imports vpwidget.globals
Imports vplib.globals
Imports Microsoft.VisualBasic

Partial Public Class m1
    Inherits System.Windows.Forms.Form
    Implements vpwidget.mform

    ''' <summary>
    ''' Returns False, doing nothing, only while a screen is being edited (extd.editing with gr
    ''' set), so the caller can act instead; otherwise it returns True whether or not a target was
    ''' found. op takes the Edit menu codes: 768 cut, 769 copy, 770 paste, 772 undo, 773 redo.
    ''' </summary>
    Private Function mdproute(ByVal op As Integer) As Boolean
        If extd.editing And gr IsNot Nothing Then Return False
        Dim c As Control = ActiveControl
        ' Walks down the focus chain. A TabControl is replaced by its selected tab, a TPage by its
        ' first child, and any other container by its ActiveControl. The walk stops at an allW, at
        ' an Editor, or at a control with no children.
        Do While c IsNot Nothing AndAlso c.Controls.Count > 0
            If TypeOf c Is allW Then Exit Do
            If TypeOf c Is TabControl Then c = CType(c, TabControl).SelectedTab
            If TypeOf c Is Editor Then Exit Do
            If TypeOf c Is vpwidget.ExtData.TPage Then c = c.Controls.Item(0)
            ' A control that is not a ContainerControl cannot name an active child, so routing
            ' ends here with True and no edit applied.
            Try
                c = CType(c, ContainerControl).ActiveControl
            Catch
                Return True
            End Try
        Loop
        Dim tb As TextBox = TryCast(c, TextBox)
        If tb IsNot Nothing Then
            Select Case op
                Case 769
                    tb.Copy()
                Case 768
                    tb.Cut()
                Case 772
                    If Not tb.CanUndo Then Exit Select
                    tb.Undo()
                ' A TextBox has no redo, so code 773 does nothing for it.
                Case 773
                Case 770
                    tb.Paste()
                Case 771
            End Select
        Else
            Dim rtb As RichTextBox = TryCast(c, RichTextBox)
            If rtb IsNot Nothing Then
                Select Case op
                    Case 769
                        rtb.Copy()
                    Case 768
                        rtb.Cut()
                    Case 772
                        If Not rtb.CanUndo Then Exit Select
                        rtb.Undo()
                    Case 773
                        If Not rtb.CanRedo Then Exit Select
                        rtb.Redo()
                    Case 770
                        rtb.Paste()
                    Case 771
                End Select
            Else
                ' An Editor handles each code itself; when an allW has focus, the command goes to
                ' mEditor instead of the view.
                Dim ed As Editor = TryCast(c, Editor)
                If ed IsNot Nothing Then
                    ed.doop(op)
                Else
                    Dim aw As allW = TryCast(c, allW)
                    If aw IsNot Nothing Then
                        mEditor.doop(op)
                    End If
                End If
            End If
        End If
        Return True
    End Function
    Private Sub doviewroute(ByVal item As String)
        TabControl2.SelectedIndex = 0
        If TabControl2 Is Nothing OrElse TabControl2.TabPages.Count = 0 Then Exit Sub
        ' The first page's first child has to be an allW; every File menu item reaches the IDE
        ' through this cast.
        CType(TabControl2.TabPages.Item(0).Controls.Item(0), allW).doMenu(item)
    End Sub

    Public Sub poke(ByVal item As String, ByVal valu As String) Implements vpwidget.mform.poke

    End Sub

    ''' <summary>
    ''' No item is answered; callers always get an empty string.
    ''' </summary>
    Public Function request(ByVal item As String) As String Implements vpwidget.mform.request
        Return String.Empty
    End Function

    Public Function setv(ByVal varp As Integer, ByVal v As Double) As Boolean Implements vpwidget.mform.setv

    End Function

    Private Sub openit(ByVal sender As Object, ByVal e As EventArgs)
        ' The menu item's text is the stored path, so it is handed straight to mEditor.open.
        mEditor.open(CType(sender, ToolStripMenuItem).Text)
    End Sub
    Private Sub recordrecent(ByVal sender As Object, ByVal e As EventArgs)
        ' The list is cleared first so that repeated calls do not pile up entries.
        recentmenu.DropDownItems.Clear()
        ' cb.recent holds the paths joined by "||"; blank entries are skipped, so "a||  ||b"
        ' yields two items.
        For Each tr As String In vpwidget.globals.split(cb.recent, "||")
            Dim nm As New ToolStripMenuItem(tr, Nothing, AddressOf openit)
            If tr.Trim > "" Then
                recentmenu.DropDownItems.Add(nm)
            End If
        Next
    End Sub
#Region "menu"
    ' Each File, Edit, View, PlugIn, Run, Debug and Help item calls the code that does its job: the
    ' IDE tab's allW (through doviewroute and mdbg), mdproute, the dialogs, linkG and extd. Exit,
    ' Recent Files and the connection label are hooked in InitializeComponent.
    Private Sub newclicked(ByVal b As Object, ByVal c As EventArgs) Handles NewToolStripMenuItem1.Click
        doviewroute(req._filenew)
    End Sub
    Private Sub openclicked(ByVal b As Object, ByVal c As EventArgs) Handles OpenToolStripMenuItem1.Click
        doviewroute(req._fileopen)
    End Sub
    Private Sub templateclicked(ByVal b As Object, ByVal c As EventArgs) Handles OpenTemplateToolStripMenuItem.Click
        doviewroute(req._filetemplate)
    End Sub
    Private Sub saveclicked(ByVal b As Object, ByVal c As EventArgs) Handles SaveToolStripMenuItem1.Click
        doviewroute(req._filesave)
    End Sub
    Private Sub saveasclicked(ByVal b As Object, ByVal c As EventArgs) Handles SaveAsToolStripMenuItem.Click
        doviewroute(req._filesaveas)
    End Sub
    Private Sub closefileclicked(ByVal b As Object, ByVal c As EventArgs) Handles CloseToolStripMenuItem.Click
        doviewroute(req._fileclosefile)
    End Sub
    ''' <summary>
    ''' An instrument screen is printed as a picture; on the IDE tab the source is printed.
    ''' </summary>
    Private Sub printclicked(ByVal b As Object, ByVal c As EventArgs) Handles PrintToolStripMenuItem.Click
        If gr IsNot Nothing Then WidgetBgnd.doPrint(0, String.Empty) Else doviewroute(req._fileprint)
    End Sub
    ''' <summary>
    ''' The text the wizard builds opens in a new untitled tab of the IDE, as a template does.
    ''' </summary>
    Private Sub wizardclicked(ByVal b As Object, ByVal c As EventArgs) Handles WizardToolStripMenuItem.Click
        Using w As New newwiz
            ' inmsg is True only while the modal wizard is open.
            inmsg = True
            Dim r As DialogResult = w.ShowDialog(Me)
            inmsg = False
            If r <> DialogResult.OK Then Return
            ' The IDE tab is brought up first; the new page is added to mdbg.tabs before
            ' mEditor.init fills it with w.res, and it is selected afterwards.
            switchTo(0)
            Dim p As New vpwidget.ExtData.TPage()
            mdbg.tabs.TabPages.Add(p)
            ' The tab title passes through mdbg.noname, using the wizard's file name without its
            ' folder, or Noname when no name was given.
            mEditor.init(p, mdbg.noname(If(w.fname > String.Empty, IO.Path.GetFileName(w.fname), "Noname")), True, w.res)
            mdbg.tabs.SelectedTab = p
        End Using
    End Sub
    Private Sub savedataclicked(ByVal b As Object, ByVal c As EventArgs) Handles SaveCurrentDataToolStripMenuItem.Click
        fileio.doSavedial(0)
    End Sub
    Private Sub opendataclicked(ByVal b As Object, ByVal c As EventArgs) Handles OpenDataToolStripMenuItem.Click
        fileio.doOpen()
    End Sub
    Private Sub streamclicked(ByVal b As Object, ByVal c As EventArgs) Handles StreamToolStripMenuItem.Click
        inmsg = True
        stream.ShowDialog(Me)
        inmsg = False
    End Sub
    Private Sub undoclicked(ByVal b As Object, ByVal c As EventArgs) Handles UndoToolStripMenuItem.Click
        ' While a screen is edited, undo takes back the last widget edit (the snapshot of mouse down).
        If Not mdproute(772) Then extd.reset()
    End Sub
    Private Sub redoclicked(ByVal b As Object, ByVal c As EventArgs) Handles RedoToolStripMenuItem.Click
        mdproute(773)
    End Sub
    Private Sub cutclicked(ByVal b As Object, ByVal c As EventArgs) Handles CutToolStripMenuItem.Click
        mdproute(768)
    End Sub
    Private Sub copyclicked(ByVal b As Object, ByVal c As EventArgs) Handles CopyToolStripMenuItem1.Click
        mdproute(769)
    End Sub
    Private Sub pasteclicked(ByVal b As Object, ByVal c As EventArgs) Handles PasteToolStripMenuItem.Click
        mdproute(770)
    End Sub
    Private Sub prefsclicked(ByVal b As Object, ByVal c As EventArgs) Handles ProgramPreferencesToolStripMenuItem.Click
        Try
            inmsg = True
            ' firstView runs after the preferences dialog closes, whatever result the dialog
            ' returned.
            Using form As New PreferencesC : form.ShowDialog(Me) : End Using
            firstView()
            inmsg = False
        Catch ex As Exception
            extd.errmsg(ex, "Preferences", String.Empty)
        End Try
    End Sub
    Private Sub copyimageclicked(ByVal b As Object, ByVal c As EventArgs) Handles CopyToolStripMenuItem.Click
        Try
            extd.doevent() : extd.saveimgtoclip(makepic)
        Catch ex As Exception
            extd.errmsg(ex, "Copy image", String.Empty)
        End Try
    End Sub
    Private Sub findclicked(ByVal b As Object, ByVal c As EventArgs) Handles FindToolStripMenuItem.Click
        mEditor.searchFindMenuItem_Click()
    End Sub
    Private Sub findnextclicked(ByVal b As Object, ByVal c As EventArgs) Handles NextSearchResultToolStripMenuItem.Click
        mEditor.searchIncrementalSearchMenuItem_Click()
    End Sub
    Private Sub findprevclicked(ByVal b As Object, ByVal c As EventArgs) Handles PreviousSearchResultToolStripMenuItem.Click
        mEditor.searchrevIncrementalSearchMenuItem_Click()
    End Sub
    Private Sub fullscreenclicked(ByVal b As Object, ByVal c As EventArgs) Handles FullScreenToolStripMenuItem.Click
        fullscreen()
    End Sub
    Private Sub designerclicked(ByVal b As Object, ByVal c As EventArgs) Handles DesignerModeToolStripMenuItem.Click
        ' Toggles designer mode by passing the opposite of extd.editing.
        changeeditmode(Not extd.editing)
    End Sub
    Private Sub viewinstclicked(ByVal b As Object, ByVal c As EventArgs) Handles ViewInstrumentedCodeToolStripMenuItem.Click
        ' switchTo(0) shows the IDE tab before mdbg.viewInst; False selects the instrumented code
        ' and True the code with debug support, matching the two menu items.
        switchTo(0) : mdbg.viewInst(False)
    End Sub
    Private Sub viewdbgclicked(ByVal b As Object, ByVal c As EventArgs) Handles ViewCodeWithDebugSupportToolStripMenuItem.Click
        switchTo(0) : mdbg.viewInst(True)
    End Sub
    Private Sub pluginaddclicked(ByVal b As Object, ByVal c As EventArgs) Handles AddToolStripMenuItem.Click
        Plugins.downloadnew()
    End Sub
    Private Sub pluginmanageclicked(ByVal b As Object, ByVal c As EventArgs) Handles ManageToolStripMenuItem.Click
        Using form As New Plugins : form.ShowDialog(Me) : End Using
    End Sub
    Private Sub identifyclicked(ByVal b As Object, ByVal c As EventArgs) Handles IdentifyT.Click
        ' Passes linkG.getversion and linkG.gotversion to vpwidget.ProgressD.run with the caption
        ' "Identifying ...".
        vpwidget.ProgressD.run(md, "Identifying ...", 30000, AddressOf linkG.getversion, String.Empty, AddressOf linkG.gotversion)
    End Sub
    ' The Run items are the codes of allW.dothis: 19 compile to the image file, 16 build with debug
    ' support, 21 load RAM, 24 load EEPROM, 20 run RAM, 22 run EEPROM.
    Private Sub compileclicked(ByVal b As Object, ByVal c As EventArgs) Handles CompileToolStripMenuItem.Click
        mdbg.dothis(19)
    End Sub
    Private Sub compilevpclicked(ByVal b As Object, ByVal c As EventArgs) Handles CompileWithViewPortSupportToolStripMenuItem.Click
        mdbg.dothis(16)
    End Sub
    Private Sub loadramclicked(ByVal b As Object, ByVal c As EventArgs) Handles LoadRam.Click
        mdbg.dothis(21)
    End Sub
    Private Sub loadeepclicked(ByVal b As Object, ByVal c As EventArgs) Handles LoadEEPROM.Click
        mdbg.dothis(24)
    End Sub
    Private Sub runramclicked(ByVal b As Object, ByVal c As EventArgs) Handles runRam.Click
        mdbg.dothis(20)
    End Sub
    Private Sub runeepclicked(ByVal b As Object, ByVal c As EventArgs) Handles runEEPROM.Click
        mdbg.dothis(22)
    End Sub
    Private Sub connectclicked(ByVal b As Object, ByVal c As EventArgs) Handles ConnectToolStripMenuItem.Click
        extd.connectProp(False)
    End Sub
    Private Sub disconnectclicked(ByVal b As Object, ByVal c As EventArgs) Handles DisconnectM.Click
        extd.disconnectProp()
    End Sub
    Private Sub portclicked(ByVal b As Object, ByVal c As EventArgs) Handles SetCOMPortToolStripMenuItem.Click
        PortManager.showports(String.Empty)
    End Sub
    Private Sub uploadclicked(ByVal b As Object, ByVal c As EventArgs) Handles UploadDataToolStripMenuItem.Click
        arrayupload.doup()
    End Sub
    Private Sub downloadclicked(ByVal b As Object, ByVal c As EventArgs) Handles DownloadDataToolStripMenuItem.Click
        inmsg = True
        Using form As New download : form.ShowDialog(Me) : End Using
        inmsg = False
    End Sub
    Private Sub debugclicked(ByVal b As Object, ByVal c As EventArgs) Handles StartDebugM.Click
        switchTo(0) : mdbg.dorun()
    End Sub
    Private Sub pauseclicked(ByVal b As Object, ByVal c As EventArgs) Handles PauseM.Click
        ' Pause, Stop and the step items reuse mdbg's button handlers and pass this menu item on
        ' as the sender.
        mdbg.pauseB_Click(b, c)
    End Sub
    Private Sub stopclicked(ByVal b As Object, ByVal c As EventArgs) Handles StopM.Click
        mdbg.stopB_Click(b, c)
    End Sub
    Private Sub stepintoclicked(ByVal b As Object, ByVal c As EventArgs) Handles StepIntoM.Click
        mdbg.stepIntoB_Click(b, c)
    End Sub
    Private Sub stepoverclicked(ByVal b As Object, ByVal c As EventArgs) Handles StepOverM.Click
        mdbg.stepOverB_Click(b, c)
    End Sub
    Private Sub stepoutclicked(ByVal b As Object, ByVal c As EventArgs) Handles StepOutM.Click
        mdbg.stepoutB_Click(b, c)
    End Sub
    Private Sub helpclicked(ByVal b As Object, ByVal c As EventArgs) Handles HelpToolStripMenuItem1.Click
        Try
            ' Any error opening help is reported through extd.errmsg instead of leaving the
            ' handler.
            Help.ShowHelp(Me, ag.co(1280453489))
        Catch ex As Exception
            extd.errmsg(ex, "Help", String.Empty)
        End Try
    End Sub
    Private Sub updatesclicked(ByVal b As Object, ByVal c As EventArgs) Handles CheckForUpdatesToolStripMenuItem.Click
        ' The format string from ag.co is filled with an empty first argument and the major, minor
        ' and build parts of the program version; the result is appended to another ag.co string
        ' and opened with getURL.
        Dim qr As String = String.Format(ag.co(1280453780), String.Empty, My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build)
        getURL(ag.co(1280453854) & qr)
    End Sub
    Private Sub registerclicked(ByVal b As Object, ByVal c As EventArgs) Handles RegisterProductToolStripMenuItem.Click
        extd.showreg(String.Empty)
    End Sub
    Private Sub aboutclicked(ByVal b As Object, ByVal c As EventArgs) Handles AboutToolStripMenuItem.Click
        Using dlg As New About : dlg.ShowDialog(Me) : End Using
    End Sub
#End Region
    Public Sub settitle(ByVal t As String) Implements vpwidget.mform.settitle
        ' Lets callers that hold only the vpwidget.mform interface set the window caption.
        Text = t
    End Sub
End Class
