' Keeps one shared text editor control and switches it between tab pages, each of which has its
' own document and tabdata record. init builds a document for a tab page and stores the tabdata in
' the page's Tag. updateMD saves the scroll position and selection of the outgoing document and
' restores those of the incoming one. Edits go through DoEditAction, and any text change marks the
' current tabdata as modified and clears debug highlights. addIndicator draws breakpoints, the
' compile-error line and the current line, using activeTextArea, which is set only by updateMD, so
' one of init or updateMD must run first. Opening, saving and templates use file dialogs and then
' hand off to mdbg, extd and mfiles.
Imports vpwidget
Imports System.ComponentModel
Imports System.Threading
Imports System.Text
Imports System.IO
Imports VPEdit.TextEditor
Imports VPEdit.TextEditor.Actions
Imports VPEdit.TextEditor.Document

''' <summary>
''' Editor surface that is parented into a tab page by init. Its np control is reused for every file
''' rather than creating a new control per tab.
''' </summary>
Public Class Editor
    ''' <summary>
    ''' The one TextEditorControl for all tabs. updateMD and init change its Document instead of
    ''' replacing the control, so handlers attached to np itself in the constructor survive tab
    ''' switches.
    ''' </summary>
    Public np As TextEditorControl
    ''' <summary>
    ''' code returns codebk instead of the live editor text whenever txtIsDbgorSrc is greater than
    ''' zero, so saving writes codebk in that state.
    ''' </summary>
    Public codebk As String = String.Empty
    Public txtIsDbgorSrc As Integer = 0
    Private statusPanel1 As System.Windows.Forms.StatusBarPanel
    Private mainStatusBar As System.Windows.Forms.StatusBar
    Private statusMessagePanel As System.Windows.Forms.StatusBarPanel
    Private openDialog As System.Windows.Forms.OpenFileDialog
    ''' <summary>
    ''' While this is True, the first text change flips mdata.unchanged to False. Setting it False
    ''' lets text be replaced without marking the tab as modified.
    ''' </summary>
    Public testchanged As Boolean = True
    Private findForm As FindAndReplaceForm
    ''' <summary>
    ''' Record for the document currently shown. updateMD replaces this reference with the incoming
    ''' tab's record, and init stores the same object in the tab page's Tag.
    ''' </summary>
    Public mdata As New tabdata
    ''' <summary>
    ''' Assigned only in updateMD. The marker, caret and refresh code below dereferences it, so it
    ''' must be set before those methods run.
    ''' </summary>
    Private activeTextArea As TextArea
    Private saveDialog As System.Windows.Forms.SaveFileDialog
    Private statusPanel2 As System.Windows.Forms.StatusBarPanel
    Private statusPanel3 As System.Windows.Forms.StatusBarPanel
    Private toolsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private textBox1 As System.Windows.Forms.TextBox
    Private propGrid As System.Windows.Forms.PropertyGrid
    Private panel1 As System.Windows.Forms.Panel
    Private searchMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private fileMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents windowMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents outliningMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public toolsMacrosMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents fileOpenMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents fileNewMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents fileSaveMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents fileExitMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents filePrintMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents editMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editRedoMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editNextBookmarkMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editClearBookmarksMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editDeleteMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editCopyMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editPasteMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editUndoMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editCutMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editToggleBookmarkMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editPreviousBookmarkMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editMakeUppercaseMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editMakeLowercaseMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editIndentMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editOutdentMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editCommentSelectionMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editUncommentSelectionMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editDeleteHorizontalWhitespaceMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editMarkLineModificationsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private bookmarksMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editHighlightCurrentLineMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editEnableBookmarkMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editInsertCodeSnippetMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editShowColumnGuideMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editInsertFileAsTextMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editCutAndAppendMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editCopyAndAppendMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editTrimTrailingWhitespaceMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private advancedMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editDuplicateLineMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editToggleCaseMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents languageSimpleAddonMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editCapitalizeMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editDeleteLineMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editTransposeLinesMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editTransposeWordsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editTransposeCharactersMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editDeleteBlankLinesMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editConvertTabsToSpacesMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editConvertSpacesToTabsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editTabifySelectedLinesMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents editUntabifySelectedLinesMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents searchFindMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents searchGoToLineMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents searchIncrementalSearchMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents searchReverseIncrementalSearchMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents toolsHighlightingStyleEditorMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents windowSplitHorizontallyMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents windowSplitVerticallyMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents windowSplitFourWayMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents windowNoSplitsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents outliningToggleAllOutliningMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents outliningStopOutliningMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents outliningHideSelectionMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents outliningToggleOutliningExpansionMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents outliningStopHidingCurrentMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents outliningStartAutomaticOutliningMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents toolsMacrosRunMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents toolsMacrosRecordMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents toolsMacrosPauseMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents toolsMacrosCancelMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private toolButton As System.Windows.Forms.ToolBarButton
    Private WithEvents toolsSpellCheckMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private splitter1 As System.Windows.Forms.Splitter
    Private splitter2 As System.Windows.Forms.Splitter

    ''' <summary>
    ''' The members take the values 0, 1 and 2. addIndicator compares its integer argument against
    ''' them, and any other value takes the current-line branch.
    ''' </summary>
    Enum indicator
        bkpt
        compile
        current
    End Enum

    ''' <summary>
    ''' Builds the designer parts and the context strip first, because the editor control is
    ''' positioned relative to editorToolStrip, which must already exist.
    ''' </summary>
    Public Sub New()
        Dim ex As Exception
        Call InitializeComponent()
        Call InitContextStrip()
        saveenc.Visible = False
        Try
            np = New TextEditorControl
            With np
                ' The editor starts one pixel below the toolstrip and fills the remaining height.
                ' For example, a toolstrip bottom of 25 gives Top 26 and Height equal to Me.Height
                ' minus 26.
                .Location = New Point(-1, Me.editorToolStrip.Bottom + 1)
                .Size = New Size(Me.Width, Me.Height - .Top)
                .ConvertTabsToSpaces = True
                ' Anchoring to all four sides makes the editor resize with this control, which
                ' init in turn sizes and anchors to the tab page.
                .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
                .Parent = Me

                findForm = New FindAndReplaceForm

                ' Attached once to the control, so the handler stays in force for every document
                ' later swapped in by updateMD or init.
                AddHandler .TextChanged, AddressOf nptextchanged
            End With
        Catch ex
            ' Any construction failure is reported through extd.errmsg rather than thrown, which
            ' can leave np or findForm unset.
            extd.errmsg(ex, co(1280474796), String.Empty)
        End Try

    End Sub

    ''' <summary>
    ''' Runs an editor action chosen by an integer code. Copy and cut run only when the editor has a
    ''' selection, while undo, paste and redo always run. Any code not listed, such as 771, does
    ''' nothing.
    ''' </summary>
    Sub doop(ByVal op As Integer)
        Select Case op
            Case 769 'copy
                If selection() Then mEditor.DoEditAction(New Copy)
            Case 768 'cut
                If selection() Then mEditor.DoEditAction(New Cut)
            Case 772 'undo
                mEditor.DoEditAction(New Undo)
            Case 770 'paste
                mEditor.DoEditAction(New Paste)
            Case 773 'redo
                mEditor.DoEditAction(New Redo)
        End Select
    End Sub
    ''' <summary>
    ''' Reads the selection state from mEditor's np rather than from this instance's np. doop also
    ''' sends its actions to mEditor.
    ''' </summary>
    Private Function selection() As Boolean
        Return mEditor.np.ActiveTextAreaControl.TextArea.SelectionManager.HasSomethingSelected
    End Function

    ''' <summary>
    ''' Shows a print preview of the current document. The Using block disposes the dialog when
    ''' preview closes.
    ''' </summary>
    Sub print()
        Using prev As New PrintPreviewDialog
            ' The header and footer are set on the control before its PrintDocument is taken, so
            ' the preview pages carry the current file name and the time at which print was
            ' called.
            np.hdr = String.Format(co(1280474705), Path.GetFileName(mdata.fn))
            np.bot = String.Format(co(1280474688), DateTime.Now.ToString(co(1280474814)), co(1280474790))
            prev.Document = np.PrintDocument
            prev.ShowDialog(mf)
        End Using
    End Sub
    ''' <summary>
    ''' Gives mdbg the debugger and run buttons on this editor's toolstrip, then the toolstrip
    ''' itself, so mdbg can enable or disable them.
    ''' </summary>
    Sub register()
        With mdbg
            .regButtons(New ToolStripItem() _
                                  {playB, pauseB, stop2B, stepIntoB, stepOverB, stepOutB, loadB, runB, debugB})

            mdbg.edittoolstrip = editorToolStrip
        End With
    End Sub
    ''' <summary>
    ''' TextChanged handler for np. It marks the current tab modified and drops debug highlighting,
    ''' because edits can shift the text those markers point at.
    ''' </summary>
    Private Sub nptextchanged(ByVal t As Object, ByVal e As EventArgs)
        With np

            ' Only a transition from unchanged to changed is made here. Saving, loading and
            ' template creation are what set the flag back to True.
            If mdata.unchanged AndAlso testchanged Then
                mdata.unchanged = False
            End If
            ' The arrow is reset and the view repainted only when Clear returns True. If it
            ' returns False, no repaint happens on each keystroke.
            If .Document.MarkerStrategy.Clear() Then
                .Document.arrowy = -1
                activeTextArea.Refresh()
            End If
        End With

    End Sub
    ''' <summary>
    ''' Clears all text markers and the current-line arrow, then optionally scrolls so line ili is
    ''' centred. Line numbers are zero-based document lines.
    ''' </summary>
    Public Sub rmhl(ByVal ili As Integer)
        With np
            .Document.MarkerStrategy.Clear()
            .Document.arrowy = -1
            ' A negative ili skips scrolling. rmIndicator passes -1 to clear markers without
            ' moving the view.
            If ili > -1 Then activeTextArea.MotherTextAreaControl.CenterViewOn(ili, 2)
            If activeTextArea IsNot Nothing Then activeTextArea.Refresh()
        End With
    End Sub
    ''' <summary>
    ''' Converts a character offset in the current document to a line and column pair. updateMD and
    ''' addIndicator use it to turn stored offsets back into positions.
    ''' </summary>
    Function offtoloc(ByVal i As Integer) As TextLocation
        Return np.Document.OffsetToPosition(i)
    End Function
    ''' <summary>
    ''' Switches the shared editor from the current tab to md. It first writes the outgoing view
    ''' state into the old mdata, then loads md.sedoc and restores md's saved caret or selection and
    ''' scroll position. Any exception is caught and discarded, and the method returns normally.
    ''' </summary>
    Sub updateMD(ByVal md As tabdata)
        Dim t As TextAreaControl
        Try

            t = np.ActiveTextAreaControl
            With mdata
                ' Saves the pixel scroll offset of the outgoing document so SetVScroll can restore
                ' it later when this tab comes back.
                .pos = t.TextArea.VirtualTop.Y
                If t.SelectionManager.HasSomethingSelected Then
                    ' selend holds a length, not an end offset. A selection from offset 40 to 45
                    ' is stored as selstart 40 and selend 5, and restored with SetSelection from
                    ' 40 to 40 plus 5.
                    mdata.selstart = t.SelectionManager.SelectionCollection(0).Offset
                    mdata.selend = t.SelectionManager.SelectionCollection(0).Length
                Else
                    ' With no selection, the caret offset is kept and selend 0 marks the "caret
                    ' only" case that the restore branch below checks.
                    mdata.selstart = t.Caret.Offset
                    mdata.selend = 0
                End If

                With md
                    ' The document must be switched before positions are restored, because
                    ' offtoloc converts offsets against np's current document.
                    np.changeDoc(.sedoc)
                    With np.ActiveTextAreaControl
                        mdata = md
                        md.unchanged = mdata.unchanged
                        .SelectionManager.ClearSelection()

                        ' A zero length means only a caret was saved, so no selection is made.
                        If md.selend = 0 Then
                            .Caret.Position = offtoloc(md.selstart)
                        Else
                            .SelectionManager.SetSelection(offtoloc(md.selstart), offtoloc(md.selstart + md.selend))
                        End If
                        activeTextArea = .TextArea
                        ' activeTextArea is refreshed here because the text area may differ after
                        ' changeDoc. Every later marker call depends on this assignment.
                        activeTextArea.MotherTextAreaControl.SetVScroll(md.pos)
                    End With
                    updateprop()
                End With
            End With
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Enables the next and previous bookmark buttons only when the current document has at least
    ''' one bookmark.
    ''' </summary>
    Private Sub bug()
        With np.Document.BookmarkManager
            Dim h As Boolean = Not (.Marks.Count = 0)
            nextB.Enabled = h : prevB.Enabled = h
        End With
    End Sub
    ''' <summary>
    ''' Refreshes toolbar state that depends on the current document. Callers run it after
    ''' switching, loading or saving a document.
    ''' </summary>
    Public Sub updateprop()
        bug()
        With Me
            .mdata.unchanged = .mdata.unchanged
        End With
    End Sub
    ''' <summary>
    ''' FileDrop handler for the document. Each dropped path is passed in order to mdbg.open, and
    ''' the cast assumes the drop carries a FileDrop string array.
    ''' </summary>
    Private Sub dropped(ByVal t As Object, ByVal d As DragEventArgs)
        Dim files() As String = DirectCast(d.Data.GetData(DataFormats.FileDrop), String())
        Dim file As String
        For Each file In files

            Call mdbg.open(file)

        Next
    End Sub

    ''' <summary>
    ''' Creates a new document and tabdata for tab page tp and makes it current. If noname is False,
    ''' text is read from file fn. If noname is True and s is not Nothing, s is used. Otherwise the
    ''' document starts empty.
    ''' </summary>
    Sub init(ByVal tp As TabPage, ByVal fn As String, ByVal noname As Boolean, ByVal s As String)
        Dim md As New tabdata
        md = New tabdata
        Dim fi As IO.FileInfo

        Dim ex As Exception
        With md
            ' Each tab gets its own document object, so switching tabs swaps documents and keeps
            ' each file's undo history and markers separate.
            .sedoc = (New DocumentFactory).CreateDocument
            .mtab = tp
            .nick = Path.GetFileName(fn)
            .ext = Path.GetExtension(fn)
            ' The switch happens before any text is loaded. This saves the outgoing tab's view
            ' into its own record, and the load below goes into the new document rather than the
            ' previous one.
            updateMD(md)
            ' Called with the new file's extension.
            extd.setdevice(.ext)

            Try
                Dim m, l As Integer
                l = 0 : m = 0
                ' With l and m both zero, the editor fills the tab page exactly, starting at its
                ' top-left corner.
                Me.Width = tp.Width - l
                Me.Left = l
                Me.Top = m
                Me.Height = tp.Height - m
                Me.Anchor = (CType((((System.Windows.Forms.AnchorStyles.Top _
                    Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
                Me.BackColor = Color.White

                ' Parenting into tp places this editor inside that tab page.
                Me.Parent = tp

                mdata.noname = noname
                mdata.fn = fn
                np.Document = mdata.sedoc
                np.FileName = fn

                ' Syntax highlighting is picked from the file name, so a noname tab gets whatever
                ' fn resolves to.
                np.Document.HighlightingStrategy = HighlightingStrategyFactory.CreateHighlightingStrategyForFile(np.FileName)
                np.TextEditorProperties.ShowVerticalRuler = False
                ' The indentation width comes from the ae.cb.tabs setting.
                np.TextEditorProperties.IndentationSize = ae.cb.tabs
                If Not mdata.noname Then
                    ' Each vpwidget.globals.vbtab character in the file text is replaced by the
                    ' looked-up string, and NUL characters are removed, before the text enters the
                    ' document.
                    np.Text = gettext(mdata.fn).Replace(CStr(vpwidget.globals.vbtab), co(1280470258)).Replace(Convert.ToChar(0), String.Empty)
                    fi = New IO.FileInfo(mdata.fn)
                    ' The tab page's Name holds the file's last write time as text. save rewrites
                    ' it after each save. A noname tab gets an empty Name.
                    tp.Name = fi.LastWriteTime.ToString
                ElseIf s IsNot Nothing Then
                    ' Template and noname text gets the same tab replacement but no NUL stripping.
                    np.Text = s.Replace(CStr(vpwidget.globals.vbtab), co(1280470258))
                    tp.Name = String.Empty
                End If

                ' No current-line arrow is shown in a freshly loaded document.
                np.Document.arrowy = -1


                np.IsIconBarVisible = True
                ' These handlers are attached to this specific document, so every new document
                ' built by init gets its own subscription.
                AddHandler np.Document.BreakpointToggled, AddressOf breaktogled
                AddHandler np.Document.FileDropped, AddressOf dropped
                ' Setting np.Text above fires nptextchanged, which sets unchanged to False.
                ' Resetting it here makes a just-loaded file count as unmodified.
                mdata.unchanged = True

                ' Links the tab page to its record. Code outside this class that holds only the
                ' TabPage reaches the tabdata through Tag.
                tp.Tag = mdata
                ' The font comes from the ae.cb.font setting through str2font.
                np.Font = str2font(ae.cb.font)

                updateprop()

            Catch ex
                ' A failure anywhere in loading is reported through extd.errmsg. The tab page may
                ' already have been sized and parented when this happens.
                extd.errmsg(ex, co(1280474758), String.Empty)
            End Try

        End With

    End Sub
    ''' <summary>
    ''' Adds a coloured marker of length l starting at offset o. The integer t is cast directly to
    ''' TextMarkerType. Inserting at index 0 puts the new marker first in the marker list, and
    ''' Refresh repaints it.
    ''' </summary>
    Sub hlline(ByVal o As Integer, ByVal l As Integer, ByVal t As Integer, ByVal c As Drawing.Color)
        Dim ar As New TextMarker(o, l, CType(t, TextMarkerType), c)
        np.Document.MarkerStrategy.InsertMarker(0, ar)
        np.Refresh()
    End Sub
    ''' <summary>
    ''' Places a debug indicator. When l is 0, i is a zero-based line number and the whole line is
    ''' marked. Otherwise i is a character offset and l a length, and the line is found from the
    ''' offset.
    ''' </summary>
    Sub addIndicator(ByVal t As Integer, ByVal i As Integer, Optional ByVal l As Integer = 0)
        Dim len As Integer
        Dim li As Integer
        Dim off As Integer
        If l = 0 Then
            'handle -2 (return) and -1 (return offset of -1)
            If i > np.Document.TotalNumberOfLines - 1 Or i < 0 Then
                ' Out-of-range lines mark one character near the end of the text on the last line.
                ' With 10 lines and TextLength 200, i of -1 gives off 198, len 1 and li 9.
                off = np.Document.TextLength - 2
                len = 1
                li = np.Document.TotalNumberOfLines - 1
            Else
                With np.Document.GetLineSegment(i)
                    off = .Offset
                    len = .Length
                    li = i
                End With
            End If
        Else
            ' Offset mode: off 120 with l 8 marks characters 120 to 127, and li becomes the line
            ' that contains offset 120.
            off = i
            len = l
            li = offtoloc(off).Y
        End If

        Select Case t
            Case indicator.bkpt
                ' Toggles i in the breakpoint set. A second toggle with the same value removes it,
                ' so repeated calls alternate and never create duplicates.
                If mdata.bkpt.Contains(i) Then
                    mdata.bkpt.Remove(i)
                Else
                    mdata.bkpt.Add(i)
                End If

                ' The updated set is passed to adb.SyncBreakPoints first and then copied into the
                ' document, so both see the same list.
                adb.SyncBreakPoints(0, mdata.bkpt)

                syncBreakPoints()

            Case indicator.compile
                ' Earlier highlights are removed and the view is centred on the target line before
                ' the new red marker is drawn, so only one error highlight shows.
                rmhl(li)

                Try

                    ' A failure to place the caret, for example at an offset past the end of the
                    ' text, is ignored so the highlight is still drawn.
                    activeTextArea.Caret.Position = offtoloc(off)

                Catch

                End Try


                hlline(off, len, 3, Drawing.Color.Red)
            Case Else 'current
                ' The current line clears any previous highlight first, so only one current-line
                ' marker exists at a time.
                rmhl(li)

                np.Document.arrowy = li * activeTextArea.TextView.FontHeight
                hlline(off, len, 1, Drawing.Color.Yellow)
        End Select
    End Sub
    ''' <summary>
    ''' Replaces the document's breakpoint list with a copy of mdata.bkpt and repaints, so the icon
    ''' bar matches the set exactly.
    ''' </summary>
    Sub syncBreakPoints()
        np.Document.breakpoints.Clear()
        np.Document.breakpoints.AddRange(mdata.bkpt.ToArray)
        activeTextArea.Refresh()
    End Sub
    ''' <summary>
    ''' Removes all indicators without scrolling the view.
    ''' </summary>
    Sub rmIndicator()
        rmhl(-1)
    End Sub

    ''' <summary>
    ''' BreakpointToggled handler. It passes e.Offset with length 0, so addIndicator treats the
    ''' value as a line number and toggles that exact value in mdata.bkpt.
    ''' </summary>
    Private Sub breaktogled(ByVal sender As Object, ByVal e As DocumentEventArgs)
        addIndicator(indicator.bkpt, e.Offset, 0)
    End Sub

    ''' <summary>
    ''' Right-clicks on this control open ContextMenuStrip1 at the click point, relative to mEditor.
    ''' </summary>
    Private Sub showpopup(ByVal t As Object, ByVal e As MouseEventArgs) Handles Me.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ContextMenuStrip1.Show(mEditor, e.Location)
        End If
    End Sub
    ''' <summary>
    ''' Text that save and backup write to disk. It is codebk while txtIsDbgorSrc is positive, and
    ''' otherwise mEditor's live editor text.
    ''' </summary>
    ReadOnly Property code() As String
        Get
            If txtIsDbgorSrc > 0 Then
                Return codebk
            Else
                Return mEditor.np.Text
            End If

        End Get


    End Property
    ''' <summary>
    ''' Passes the looked-up command string to mdbg.doMenu, which decides what "new" does.
    ''' </summary>
    Private Sub NewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click
        mdbg.doMenu(co(1280470737))
    End Sub


    ''' <summary>
    ''' Passes the looked-up save command to mdbg.doMenu rather than calling save directly.
    ''' </summary>
    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        mdbg.doMenu(co(1280470326))
    End Sub


    ''' <summary>
    ''' Passes the looked-up close command to mdbg.doMenu.
    ''' </summary>
    Private Sub CloseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseToolStripMenuItem.Click
        mdbg.doMenu(co(1280470671))
    End Sub
    ''' <summary>
    ''' Passes keys to the base class unchanged, so the standard command-key handling applies.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean

        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
    ''' <summary>
    ''' Lets the user pick a template file and opens its text in a new, unnamed tab. Returns False
    ''' if the dialog is cancelled and True once the tab is created and selected.
    ''' </summary>
    Function template() As Boolean
        Using ofd As New OpenFileDialog
            With ofd
                .Filter = co(1280474871)
                .InitialDirectory = extd.appdir
                If .ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Return False
            End With
            Dim p As New ExtData.TPage()
            Dim file As String
            With mdbg
                ' The page is added to mdbg's tab control before init runs, because init sizes the
                ' editor from the page and parents the editor into it.
                .tabs.TabPages.Add(p)

                file = ofd.FileName
                Dim s As String = IO.File.ReadAllText(file)
                ' noname is True, so init uses the file's text s instead of reading from a path.
                ' The tab's file name comes from mdbg.noname applied to the lower-cased base name.
                init(p, .noname(Path.GetFileNameWithoutExtension(file).ToLower), True, s)
                ' After init, the new tab's record is cleared of any project and marked
                ' unmodified, so the template text is not treated as a pending edit.
                With mEditor.mdata
                    .prj = String.Empty
                    .unchanged = True
                End With

                .tabs.SelectedTab = p
            End With
        End Using
        Return True

    End Function
    ''' <summary>
    ''' An empty or missing path opens a file dialog instead. An existing path is accepted only if
    ''' its lower-cased extension is in the whitespace-separated list (when that list is not empty);
    ''' otherwise nothing is opened and False is returned.
    ''' </summary>
    Function open(ByVal fn As String) As Boolean
        If fn = String.Empty OrElse (Not IO.File.Exists(fn)) Then
            Using ofd As New OpenFileDialog
                With ofd
                    .Filter = co(1280474841)
                    .InitialDirectory = extd.dir
                    If .ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Return False
                End With
                fn = ofd.FileName
            End Using
        Else
            ' The extension is lower-cased before the lookup, so the entries in the list must be
            ' lower case to match. A list that reads empty restricts nothing.
            Dim exts As String = co(1280474120)
            If exts > "" AndAlso Array.IndexOf(exts.Split(), Path.GetExtension(fn).ToLower) = -1 Then Return False

        End If
        ' Paths chosen in the dialog skip the extension check above. Either way, the file is
        ' recorded as recent and becomes the default folder for the next dialog.
        extd.addrecent(fn)
        extd.dir = extd.getdir(fn)
        ' The file browser is pointed at the opened file's folder and refreshed before the tab is
        ' entered.
        mfiles.newDir(Path.GetDirectoryName(fn))
        mfiles.upd()
        With mdbg
            ' mdbg.enterTab is called before mdbg.selectFile for the file, with an empty second
            ' argument.
            .enterTab()
            .selectFile(fn, String.Empty)
        End With
        Return True
    End Function
    ''' <summary>
    ''' Builds the save-dialog filter with the entry for the current file's extension first, so the
    ''' dialog proposes that type by default.
    ''' </summary>
    Function getfilter() As String
        Dim ext As String() = co(1280474177).Split(","c)
        Dim items As String() = co(1280474281).Split(":"c)
        Dim filters As New List(Of String)
        ' The two lists are matched by index. With extensions ".a,.b,.c", items "A:B:C" and
        ' mdata.ext ".b", cindex is 1 and the order becomes B, A, C. An extension not in the list
        ' gives -1, which Math.Max turns into 0, leaving the order as stored.
        Dim cindex As Integer = Math.Max(0, Array.IndexOf(ext, mdata.ext))
        filters.Add(items(cindex))
        For i As Integer = 0 To items.Length - 1
            If i <> cindex Then filters.Add(items(i))
        Next
        ' One more fixed entry always goes last, after every type-specific item, and the entries
        ' are joined with the looked-up separator.
        filters.Add(co(1280473959))
        Return joinc(filters, co(1280473940))
    End Function
    ''' <summary>
    ''' Writes the current text beside the file, under the same name with a different extension.
    ''' Only named files that exist on disk are backed up, and an unnamed or missing file returns
    ''' without writing.
    ''' </summary>
    Sub backup()

        Dim fn As String = mdata.fn
        If Not mdata.noname Then
            If Not IO.File.Exists(fn) Then Exit Sub
            saveutf8(Path.ChangeExtension(fn, co(1280473948)))


        End If
    End Sub
    ''' <summary>
    ''' Saves the current text, asking for a path when saveas is True or the tab has never been
    ''' named. Returns True on success. Returns False on cancel or on any write error, which is the
    ''' function's default value when no Return runs.
    ''' </summary>
    Function save(ByVal saveas As Boolean) As Boolean

        Dim fn As String = mdata.fn
        If saveas Or mdata.noname Then
            Using sfd As New SaveFileDialog
                With sfd
                    .Filter = Me.getfilter
                    .InitialDirectory = extd.dir
                    ' If the configured dialog throws when shown, a fresh SaveFileDialog without
                    ' the filter or initial folder is tried. If that also throws, a message is
                    ' shown and the save is abandoned.
                    Try

                        If .ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Return False
                        fn = .FileName
                    Catch
                        Try
                            With New SaveFileDialog
                                If .ShowDialog(mf) <> Windows.Forms.DialogResult.OK Then Return False
                                fn = .FileName
                            End With
                        Catch ex As Exception
                            extd.msg(co(1280473930), co(1280470877))
                            Return False
                        End Try

                    End Try


                End With

            End Using

        End If
        ' From here fn is the final target path, so recent files and the default folder follow it
        ' even for a plain save.
        extd.addrecent(fn)
        extd.dir = extd.getdir(fn)
        ' Highlighting is recomputed because Save As may change the extension.
        np.Document.HighlightingStrategy = HighlightingStrategyFactory.CreateHighlightingStrategyForFile(fn)
        Try
            ' When the moveOld option is set, an existing file is renamed to the backup extension
            ' before writing, replacing any older backup. If the rename fails, the save still
            ' continues and overwrites the file.
            If ae.cb.moveOld And IO.File.Exists(fn) Then
                Try
                    Dim backfile As String = Path.ChangeExtension(fn, co(1280474001))
                    If IO.File.Exists(backfile) Then IO.File.Delete(backfile)
                    IO.File.Move(fn, backfile)
                Catch ex As Exception
                End Try
            End If
            ' Written through saveutf8, whose encoding depends on the target extension.
            saveutf8(fn)

            Dim fi As New IO.FileInfo(fn)
            ' The containing tab page's Name gets the new write time, the same convention init
            ' uses for freshly loaded files.
            Me.Parent.Name = fi.LastWriteTime.ToString
            mdata.noname = False
            mdata.fn = fn
            mdata.nick = Path.GetFileName(fn)
            ' The record now names the saved file and is marked unmodified, so a later save
            ' without saveas writes straight to fn with no dialog.
            mdata.unchanged = True

            mfiles.newDir(System.IO.Path.GetDirectoryName(fn))
            mfiles.upd()
            Me.updateprop()
            Return True
        Catch ex As Exception
            ' The message carries the exception text, and the function then ends without Return
            ' True.
            extd.msg(co(1280474015), ex.Message)
        End Try


    End Function
    ''' <summary>
    ''' Overwrites fn with the code property's text. The encoding is chosen by lower-cased
    ''' extension: UTF-16 little-endian for one looked-up extension, code page 1252 for every other.
    ''' </summary>
    Private Sub saveutf8(ByVal fn As String)
        Dim ext As String = Path.GetExtension(fn).ToLower
        Dim s As StreamWriter
        If ext = co(1280470564) Then
            s = New StreamWriter(fn, False, System.Text.Encoding.Unicode)
        Else
            s = New StreamWriter(fn, False, System.Text.Encoding.GetEncoding(1252))
        End If

        ' Writes code, not np.Text, so codebk is saved instead whenever txtIsDbgorSrc is positive.
        s.Write(Me.code)
        s.Close()
    End Sub
    ''' <summary>
    ''' Writes s to a file in extd.dir, named by a lookup, and returns that path. The file is
    ''' truncated or created each time, so only the latest text is kept.
    ''' </summary>
    Private Function buh(ByVal s As String) As String
        Dim ho As String = (extd.dir + co(1280474085))
        Dim hoop As FileStream = System.IO.File.Open(ho, IO.FileMode.Create, System.IO.FileAccess.Write)
        ' Each vpwidget.globals.vblf character is replaced by vpwidget.globals.vbCrLF before
        ' encoding.
        s = s.Replace(CStr(vpwidget.globals.vblf), vpwidget.globals.vbCrLF)
        Dim n As New System.Text.UTF8Encoding
        ' The bytes are written directly from UTF8Encoding.GetBytes, so no byte order mark is
        ' added.
        Dim h As Byte() = n.GetBytes(s)
        hoop.Write(h, 0, h.Length)
        hoop.Close()
        Return ho
    End Function

#Region "Editor Menu Handlers"


    ''' <summary>
    ''' Opens the find-and-replace form for np. The early return covers the case where the
    ''' constructor failed before np was created.
    ''' </summary>
    Public Sub searchFindMenuItem_Click()
        Dim ddtc As TextEditorControl = np
        If ddtc Is Nothing Then Return
        findForm.ShowFor(mf, ddtc, True)
    End Sub

    ''' <summary>
    ''' Runs the find form's FindNext again with the current search text formatted into the
    ''' looked-up message.
    ''' </summary>
    Public Sub searchIncrementalSearchMenuItem_Click()
        With findForm
            .FindNext(True, False, String.Format(co(1280474069), .LookFor))
        End With
    End Sub
    ''' <summary>
    ''' Identical to the forward version except for the second FindNext argument.
    ''' </summary>
    Public Sub searchrevIncrementalSearchMenuItem_Click()
        With findForm
            .FindNext(True, True, String.Format(co(1280474069), .LookFor))
        End With
    End Sub
    ''' <summary>
    ''' The panel is created in InitContextStrip, so this works only after the constructor has run
    ''' it.
    ''' </summary>
    Public Sub SetStatusMessage(ByVal text As String)
        statusMessagePanel.Text = text
    End Sub
    Public Sub WriteLine(ByVal text As String)
    End Sub

#End Region

    ''' <summary>
    ''' Creates the menu items, status bar and panels used by this class. It sets their texts from
    ''' lookups, their shortcuts and their image indices, and fills the drop-down menus.
    ''' </summary>
    Private Sub InitContextStrip()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mform))
        Me.fileOpenMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.fileMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.fileNewMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.fileSaveMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.filePrintMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.fileExitMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.statusPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.mainStatusBar = New System.Windows.Forms.StatusBar
        Me.statusPanel2 = New System.Windows.Forms.StatusBarPanel
        Me.statusPanel3 = New System.Windows.Forms.StatusBarPanel
        Me.statusMessagePanel = New System.Windows.Forms.StatusBarPanel
        Me.editRedoMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editNextBookmarkMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.openDialog = New System.Windows.Forms.OpenFileDialog
        Me.editClearBookmarksMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editDeleteMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editCopyMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editPasteMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editUndoMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editCutMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editCutAndAppendMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editCopyAndAppendMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editMarkLineModificationsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editHighlightCurrentLineMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editShowColumnGuideMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.advancedMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editIndentMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editOutdentMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editConvertTabsToSpacesMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editConvertSpacesToTabsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editTabifySelectedLinesMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editUntabifySelectedLinesMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editCommentSelectionMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editUncommentSelectionMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editMakeUppercaseMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editMakeLowercaseMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editToggleCaseMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editCapitalizeMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editDeleteHorizontalWhitespaceMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editTrimTrailingWhitespaceMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editDeleteLineMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editDuplicateLineMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editDeleteBlankLinesMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editTransposeLinesMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editTransposeWordsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editTransposeCharactersMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.bookmarksMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editToggleBookmarkMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editEnableBookmarkMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editPreviousBookmarkMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editInsertFileAsTextMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editInsertCodeSnippetMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.outliningMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.outliningHideSelectionMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.outliningToggleOutliningExpansionMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.outliningToggleAllOutliningMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.outliningStopOutliningMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.outliningStopHidingCurrentMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.outliningStartAutomaticOutliningMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.searchMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.searchFindMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.searchIncrementalSearchMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.searchReverseIncrementalSearchMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.searchGoToLineMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolsHighlightingStyleEditorMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolsSpellCheckMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolsMacrosMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolsMacrosRunMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolsMacrosRecordMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolsMacrosPauseMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolsMacrosCancelMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.windowMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.windowSplitHorizontallyMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.windowSplitVerticallyMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.windowSplitFourWayMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.windowNoSplitsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.saveDialog = New System.Windows.Forms.SaveFileDialog
        Me.panel1 = New System.Windows.Forms.Panel
        Me.splitter2 = New System.Windows.Forms.Splitter
        Me.textBox1 = New System.Windows.Forms.TextBox
        Me.propGrid = New System.Windows.Forms.PropertyGrid
        Me.splitter1 = New System.Windows.Forms.Splitter
        Me.toolButton = New System.Windows.Forms.ToolBarButton
        ' Panels are held in BeginInit until all properties are set, and layout is suspended, so
        ' everything is applied in one pass at the matching EndInit and ResumeLayout.
        CType(Me.statusPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.statusPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.statusPanel3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.statusMessagePanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'fileOpenMenuItem
        '
        Me.fileOpenMenuItem.ImageIndex = 1
        Me.fileOpenMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.fileOpenMenuItem.Text = co(1280472770)
        '
        'fileMenuItem
        '
        Me.fileMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.fileNewMenuItem, Me.fileOpenMenuItem, Me.fileSaveMenuItem, New System.Windows.Forms.ToolStripSeparator, Me.filePrintMenuItem, New System.Windows.Forms.ToolStripSeparator, Me.fileExitMenuItem})
        Me.fileMenuItem.Text = co(1280472371)
        '
        'fileNewMenuItem
        '
        Me.fileNewMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.fileNewMenuItem.Text = co(1280472383)
        '
        'fileSaveMenuItem
        '
        Me.fileSaveMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.fileSaveMenuItem.Text = co(1280472356)
        '
        'filePrintMenuItem
        '
        Me.filePrintMenuItem.Text = co(1280472336)
        '
        'fileExitMenuItem
        '
        Me.fileExitMenuItem.Text = co(1280472320)
        '
        'statusPanel1
        '
        Me.statusPanel1.Width = 150
        '
        'mainStatusBar
        '
        Me.mainStatusBar.Location = New System.Drawing.Point(0, 516)
        Me.mainStatusBar.Name = co(1280472332)
        Me.mainStatusBar.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.statusPanel1, Me.statusPanel2, Me.statusPanel3, Me.statusMessagePanel})
        Me.mainStatusBar.ShowPanels = True
        Me.mainStatusBar.Size = New System.Drawing.Size(800, 21)
        Me.mainStatusBar.TabIndex = 3
        '
        'statusPanel2
        '
        Me.statusPanel2.Width = 150
        '
        'statusPanel3
        '
        Me.statusPanel3.Width = 250
        '
        'statusMessagePanel
        '
        Me.statusMessagePanel.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.statusMessagePanel.Text = co(1280472444)
        Me.statusMessagePanel.Width = 158
        '
        'editRedoMenuItem
        '
        Me.editRedoMenuItem.Enabled = False
        Me.editRedoMenuItem.ImageIndex = 10
        Me.editRedoMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Y), System.Windows.Forms.Keys)
        Me.editRedoMenuItem.Text = co(1280472424)
        '
        'editNextBookmarkMenuItem
        '
        Me.editNextBookmarkMenuItem.ImageIndex = 20
        Me.editNextBookmarkMenuItem.Text = co(1280472404)
        '
        'editClearBookmarksMenuItem
        '
        Me.editClearBookmarksMenuItem.ImageIndex = 21
        Me.editClearBookmarksMenuItem.Text = co(1280472392)
        '
        'editDeleteMenuItem
        '
        Me.editDeleteMenuItem.ImageIndex = 8
        Me.editDeleteMenuItem.Text = co(1280472482)
        '
        'editCopyMenuItem
        '
        Me.editCopyMenuItem.ImageIndex = 6
        Me.editCopyMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.editCopyMenuItem.Text = co(1280472492)
        '
        'editPasteMenuItem
        '
        Me.editPasteMenuItem.ImageIndex = 7
        Me.editPasteMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.editPasteMenuItem.Text = co(1280472472)
        '
        'editMenuItem
        '
        Me.editMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.searchFindMenuItem, Me.searchIncrementalSearchMenuItem, Me.searchReverseIncrementalSearchMenuItem})
        Me.editMenuItem.Text = co(1280472459)
        '
        'editUndoMenuItem
        '
        Me.editUndoMenuItem.Enabled = False
        Me.editUndoMenuItem.ImageIndex = 9
        Me.editUndoMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.editUndoMenuItem.Text = co(1280472567)
        '
        'editCutMenuItem
        '
        Me.editCutMenuItem.ImageIndex = 5
        Me.editCutMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.editCutMenuItem.Text = co(1280472547)
        '
        'editCutAndAppendMenuItem
        '
        Me.editCutAndAppendMenuItem.Text = co(1280472552)
        '
        'editCopyAndAppendMenuItem
        '
        Me.editCopyAndAppendMenuItem.Text = co(1280472543)
        '
        'editMarkLineModificationsMenuItem
        '
        Me.editMarkLineModificationsMenuItem.Checked = True
        Me.editMarkLineModificationsMenuItem.CheckOnClick = True
        Me.editMarkLineModificationsMenuItem.Text = co(1280472525)
        '
        'editHighlightCurrentLineMenuItem
        '
        Me.editHighlightCurrentLineMenuItem.Text = co(1280472111)
        '
        'editShowColumnGuideMenuItem
        '
        Me.editShowColumnGuideMenuItem.Text = co(1280472074)
        '
        'advancedMenuItem
        '
        Me.advancedMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.editIndentMenuItem, Me.editOutdentMenuItem, New System.Windows.Forms.ToolStripSeparator, Me.editConvertTabsToSpacesMenuItem, Me.editConvertSpacesToTabsMenuItem, Me.editTabifySelectedLinesMenuItem, Me.editUntabifySelectedLinesMenuItem, New System.Windows.Forms.ToolStripSeparator, Me.editMakeUppercaseMenuItem, Me.editMakeLowercaseMenuItem, Me.editToggleCaseMenuItem, Me.editCapitalizeMenuItem, New System.Windows.Forms.ToolStripSeparator, Me.editDeleteHorizontalWhitespaceMenuItem, Me.editTrimTrailingWhitespaceMenuItem, Me.editDeleteLineMenuItem, Me.editDuplicateLineMenuItem, Me.editDeleteBlankLinesMenuItem, New System.Windows.Forms.ToolStripSeparator, Me.editTransposeLinesMenuItem, Me.editTransposeWordsMenuItem, Me.editTransposeCharactersMenuItem})
        Me.advancedMenuItem.Text = co(1280472167)
        '
        'editIndentMenuItem
        '
        Me.editIndentMenuItem.ImageIndex = 14
        Me.editIndentMenuItem.Text = co(1280472144)
        '
        'editOutdentMenuItem
        '
        Me.editOutdentMenuItem.ImageIndex = 13
        Me.editOutdentMenuItem.Text = co(1280472131)
        '
        'editConvertTabsToSpacesMenuItem
        '
        Me.editConvertTabsToSpacesMenuItem.Text = co(1280472141)
        '
        'editConvertSpacesToTabsMenuItem
        '
        Me.editConvertSpacesToTabsMenuItem.Text = co(1280472232)
        '
        'editTabifySelectedLinesMenuItem
        '
        Me.editTabifySelectedLinesMenuItem.Text = co(1280472203)
        '
        'editUntabifySelectedLinesMenuItem
        '
        Me.editUntabifySelectedLinesMenuItem.Text = co(1280472295)
        '
        'editCommentSelectionMenuItem
        '
        Me.editCommentSelectionMenuItem.ImageIndex = 15
        Me.editCommentSelectionMenuItem.Text = co(1280472257)
        '
        'editUncommentSelectionMenuItem
        '
        Me.editUncommentSelectionMenuItem.ImageIndex = 16
        Me.editUncommentSelectionMenuItem.Text = co(1280471865)
        '
        'editMakeUppercaseMenuItem
        '
        Me.editMakeUppercaseMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) Or System.Windows.Forms.Keys.U), System.Windows.Forms.Keys)
        Me.editMakeUppercaseMenuItem.Text = co(1280471831)
        '
        'editMakeLowercaseMenuItem
        '
        Me.editMakeLowercaseMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.U), System.Windows.Forms.Keys)
        Me.editMakeLowercaseMenuItem.Text = co(1280471818)
        '
        'editToggleCaseMenuItem
        '
        Me.editToggleCaseMenuItem.Text = co(1280471933)
        '
        'editCapitalizeMenuItem
        '
        Me.editCapitalizeMenuItem.Text = co(1280471891)
        '
        'editDeleteHorizontalWhitespaceMenuItem
        '
        Me.editDeleteHorizontalWhitespaceMenuItem.Text = co(1280471874)
        '
        'editTrimTrailingWhitespaceMenuItem
        '
        Me.editTrimTrailingWhitespaceMenuItem.Text = co(1280471975)
        '
        'editDeleteLineMenuItem
        '
        Me.editDeleteLineMenuItem.Text = co(1280471936)
        '
        'editDuplicateLineMenuItem
        '
        Me.editDuplicateLineMenuItem.Text = co(1280472054)
        '
        'editDeleteBlankLinesMenuItem
        '
        Me.editDeleteBlankLinesMenuItem.Text = co(1280472041)
        '
        'editTransposeLinesMenuItem
        '
        Me.editTransposeLinesMenuItem.Text = co(1280472000)
        '
        'editTransposeWordsMenuItem
        '
        Me.editTransposeWordsMenuItem.Text = co(1280471610)
        '
        'editTransposeCharactersMenuItem
        '
        Me.editTransposeCharactersMenuItem.Text = co(1280471596)
        '
        'bookmarksMenuItem
        '
        Me.bookmarksMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripMenuItem() {Me.editToggleBookmarkMenuItem, Me.editEnableBookmarkMenuItem, Me.editPreviousBookmarkMenuItem, Me.editNextBookmarkMenuItem, Me.editClearBookmarksMenuItem})
        Me.bookmarksMenuItem.Text = co(1280471561)
        '
        'editToggleBookmarkMenuItem
        '
        Me.editToggleBookmarkMenuItem.ImageIndex = 17
        Me.editToggleBookmarkMenuItem.Text = co(1280471673)
        '
        'editEnableBookmarkMenuItem
        '
        Me.editEnableBookmarkMenuItem.ImageIndex = 18
        Me.editEnableBookmarkMenuItem.Text = co(1280471635)
        '
        'editPreviousBookmarkMenuItem
        '
        Me.editPreviousBookmarkMenuItem.ImageIndex = 19
        Me.editPreviousBookmarkMenuItem.Text = co(1280471621)
        '
        'editInsertFileAsTextMenuItem
        '
        Me.editInsertFileAsTextMenuItem.Text = co(1280471741)
        '
        'editInsertCodeSnippetMenuItem
        '
        Me.editInsertCodeSnippetMenuItem.Text = co(1280471704)
        '
        'outliningMenuItem
        '
        Me.outliningMenuItem.Text = co(1280471798)
        '
        'outliningHideSelectionMenuItem
        '
        Me.outliningHideSelectionMenuItem.Text = co(1280471782)
        '
        'outliningToggleOutliningExpansionMenuItem
        '
        Me.outliningToggleOutliningExpansionMenuItem.Text = co(1280471769)
        '
        'outliningToggleAllOutliningMenuItem
        '
        Me.outliningToggleAllOutliningMenuItem.Text = co(1280471352)
        Me.outliningToggleAllOutliningMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.T), System.Windows.Forms.Keys)
        '
        'outliningStopOutliningMenuItem
        '
        Me.outliningStopOutliningMenuItem.Text = co(1280471313)
        '
        'outliningStopHidingCurrentMenuItem
        '
        Me.outliningStopHidingCurrentMenuItem.Text = co(1280471300)
        '
        'outliningStartAutomaticOutliningMenuItem
        '
        Me.outliningStartAutomaticOutliningMenuItem.Text = co(1280471394)
        '
        'searchFindMenuItem
        '
        Me.searchFindMenuItem.ImageIndex = 11
        Me.searchFindMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.searchFindMenuItem.Text = co(1280471362)
        '
        'searchIncrementalSearchMenuItem
        '
        Me.searchIncrementalSearchMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.I), System.Windows.Forms.Keys)
        Me.searchIncrementalSearchMenuItem.Text = co(1280471483)
        '
        'searchReverseIncrementalSearchMenuItem
        '
        Me.searchReverseIncrementalSearchMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) Or System.Windows.Forms.Keys.I), System.Windows.Forms.Keys)
        Me.searchReverseIncrementalSearchMenuItem.Text = co(1280471441)
        '
        'searchGoToLineMenuItem
        '
        Me.searchGoToLineMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.searchGoToLineMenuItem.Text = co(1280471543)
        '
        'toolsHighlightingStyleEditorMenuItem
        '
        Me.toolsHighlightingStyleEditorMenuItem.Text = co(1280471530)
        '
        'toolsSpellCheckMenuItem
        '
        Me.toolsSpellCheckMenuItem.ImageIndex = 12
        Me.toolsSpellCheckMenuItem.Text = co(1280471502)
        '
        'toolsMacrosMenuItem
        '
        Me.toolsMacrosMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripMenuItem() {Me.toolsMacrosRunMenuItem, Me.toolsMacrosRecordMenuItem, Me.toolsMacrosPauseMenuItem, Me.toolsMacrosCancelMenuItem})
        Me.toolsMacrosMenuItem.Text = co(1280471100)
        '
        'toolsMacrosRunMenuItem
        '
        Me.toolsMacrosRunMenuItem.Enabled = False
        Me.toolsMacrosRunMenuItem.ImageIndex = 22
        Me.toolsMacrosRunMenuItem.Text = co(1280471087)
        '
        'toolsMacrosRecordMenuItem
        '
        Me.toolsMacrosRecordMenuItem.ImageIndex = 23
        Me.toolsMacrosRecordMenuItem.Text = co(1280471071)
        '
        'toolsMacrosPauseMenuItem
        '
        Me.toolsMacrosPauseMenuItem.Enabled = False
        Me.toolsMacrosPauseMenuItem.ImageIndex = 25
        Me.toolsMacrosPauseMenuItem.Text = co(1280471052)
        '
        'toolsMacrosCancelMenuItem
        '
        Me.toolsMacrosCancelMenuItem.Enabled = False
        Me.toolsMacrosCancelMenuItem.ImageIndex = 26
        Me.toolsMacrosCancelMenuItem.Text = co(1280471142)
        '
        'windowMenuItem
        '
        Me.windowMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripMenuItem() {Me.windowSplitHorizontallyMenuItem, Me.windowSplitVerticallyMenuItem, Me.windowSplitFourWayMenuItem, Me.windowNoSplitsMenuItem})
        Me.windowMenuItem.Text = co(1280471135)
        '
        'windowSplitHorizontallyMenuItem
        '
        Me.windowSplitHorizontallyMenuItem.Checked = True
        Me.windowSplitHorizontallyMenuItem.Text = co(1280471113)
        '
        'windowSplitVerticallyMenuItem
        '
        Me.windowSplitVerticallyMenuItem.Checked = True
        Me.windowSplitVerticallyMenuItem.Text = co(1280471207)
        '
        'windowSplitFourWayMenuItem
        '
        Me.windowSplitFourWayMenuItem.Checked = True
        Me.windowSplitFourWayMenuItem.Text = co(1280471199)
        '
        'windowNoSplitsMenuItem
        '
        Me.windowNoSplitsMenuItem.Checked = True
        Me.windowNoSplitsMenuItem.Checked = True
        Me.windowNoSplitsMenuItem.Text = co(1280471281)
        ' Ends the initialisation started at the top, in the same order the panels were begun.
        CType(Me.statusPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.statusPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.statusPanel3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.statusMessagePanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' A plain save that shows a dialog only when the tab has never been named.
    ''' </summary>
    Private Sub saveclick(sender As System.Object, e As System.EventArgs) Handles saveb.Click
        Me.save(False)
    End Sub
    ''' <summary>
    ''' Runs one editor action on the active text area, with painting suspended and the document
    ''' locked, then clears the selection when the editor's settings call for it.
    ''' </summary>
    Sub DoEditAction(ByVal action As IEditAction)
        Dim ta As TextEditorControl = np

        If ta IsNot Nothing Then
            ' A Nothing action returns before BeginUpdate, so there is never an update without a
            ' matching EndUpdate.
            If action Is Nothing Then Return
            Dim area As TextArea = ta.ActiveTextAreaControl.TextArea
            ' BeginUpdate batches repainting until EndUpdate in the outer Finally, so a multi-step
            ' action is shown once.
            ta.BeginUpdate()
            Try

                Dim doc As IDocument = ta.Document
                ' The document object is the lock. Other code that locks the same document waits
                ' until the action finishes.
                Monitor.Enter(doc)
                Try

                    action.Execute(area)
                    ' The selection is cleared only when all three hold: something is selected,
                    ' the area auto-clears selections, and the selection mode is Normal.
                    If area.SelectionManager.HasSomethingSelected AndAlso area.AutoClearSelection AndAlso area.Document.TextEditorProperties.DocumentSelectionMode = DocumentSelectionMode.Normal Then
                        area.SelectionManager.ClearSelection()
                    End If

                Finally
                    ' The lock is released even if the action throws, and the outer Finally still
                    ' ends the update.
                    Monitor.Exit(doc)
                End Try
            Finally
                ' EndUpdate runs before the caret is updated, so the caret is placed against the
                ' final text.
                ta.EndUpdate()
                area.Caret.UpdateCaretPosition()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' After toggling, bug recomputes whether any bookmarks exist, so the next and previous buttons
    ''' enable or disable at once.
    ''' </summary>
    Private Sub add2toggle(sender As System.Object, e As System.EventArgs) Handles toggleB.Click
        DoEditAction(New ToggleBookmark())
        bug()
    End Sub

    Private Sub prevclick(sender As System.Object, e As System.EventArgs) Handles prevB.Click
        ' The predicate accepts every bookmark, so navigation moves to the nearest one regardless
        ' of its kind.
        DoEditAction(New GotoPrevBookmark(Function(bm As Bookmark) True))
    End Sub

    Private Sub nextclick(sender As System.Object, e As System.EventArgs) Handles nextB.Click
        DoEditAction(New GotoNextBookmark(Function(bm As Bookmark) True))
    End Sub

    ''' <summary>
    ''' Asks mdbg to close the tab, passing True.
    ''' </summary>
    Private Sub add2close(sender As System.Object, e As System.EventArgs) Handles close1b.Click
        mdbg.closeT(True)
    End Sub


End Class
