Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports vplib
Imports VPEdit.TextEditor
Imports VPEdit.TextEditor.Document

''' <summary>The source editor's jobs through Editor (the program's mEditor): open, edit, save and
''' reopen; find next and previous; Replace all; bookmarks; a breakpoint set in the gutter for the debugger;
''' undo and redo.</summary>
<Collection("vplib globals")>
Public Class EditorTests
    Implements IDisposable

    Private ReadOnly leftAsFound As New ProgramGlobals

    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), "vpedtest" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(dir)
        vpwidget.globals.extd = New MExtData With {.appdir = dir, .dir = dir}
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(dir, True)
        leftAsFound.Dispose()
    End Sub

    ''' <summary>Opens text as a file in a new tab, as the program opens a file.</summary>
    Private Function open(ByVal text As String) As String
        Dim fn As String = Path.Combine(dir, "main.spin")
        File.WriteAllText(fn, text)
        mEditor.init(New TabPage, fn, False, Nothing)
        Return fn
    End Function

    Private ReadOnly Property area As TextAreaControl
        Get
            Return mEditor.np.ActiveTextAreaControl
        End Get
    End Property

    ''' <summary>Types s at the document offset, as a key press in the editor does.</summary>
    Private Sub type(ByVal offset As Integer, ByVal s As String)
        area.Caret.Offset = offset
        area.TextArea.SelectedText = s
    End Sub

    Private Function button(ByVal name As String) As ToolStripItem
        Return CType(GetType(Editor).GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(mEditor), ToolStripItem)
    End Function

    <Fact>
    Public Sub OpenEditSaveAndReopen()
        Dim fn = open("PUB main" & vbCrLf & "  x := 1" & vbCrLf)
        Assert.Equal("PUB main" & vbCrLf & "  x := 1" & vbCrLf, mEditor.np.Text)
        Assert.True(mEditor.mdata.unchanged)
        type(mEditor.np.Document.GetLineSegment(2).Offset, "  y := 2" & vbLf)
        Assert.False(mEditor.mdata.unchanged)
        Assert.True(mEditor.save(False))
        Assert.True(mEditor.mdata.unchanged)
        Assert.Equal("PUB main" & vbCrLf & "  x := 1" & vbCrLf & "  y := 2" & vbCrLf, File.ReadAllText(fn))
        mEditor.init(New TabPage, fn, False, Nothing)
        Assert.Equal(File.ReadAllText(fn), mEditor.np.Text)
    End Sub

    <Fact>
    Public Sub FindNextAndPreviousGoRound()
        open("beta" & vbCrLf & "alpha beta" & vbCrLf & "Beta gamma")
        area.SelectionManager.SetSelection(New TextLocation(0, 0), New TextLocation(4, 0))
        mEditor.searchFindMenuItem_Click()
        mEditor.searchIncrementalSearchMenuItem_Click()
        Assert.Equal(12, area.SelectionManager.SelectionCollection(0).Offset)
        mEditor.searchIncrementalSearchMenuItem_Click()
        Assert.Equal(18, area.SelectionManager.SelectionCollection(0).Offset)
        mEditor.searchIncrementalSearchMenuItem_Click()
        Assert.Equal(0, area.SelectionManager.SelectionCollection(0).Offset)
        mEditor.searchrevIncrementalSearchMenuItem_Click()
        Assert.Equal(18, area.SelectionManager.SelectionCollection(0).Offset)
        mEditor.searchrevIncrementalSearchMenuItem_Click()
        Assert.Equal(12, area.SelectionManager.SelectionCollection(0).Offset)
    End Sub

    <Fact>
    Public Sub BookmarksToggleAndStepBothWays()
        open("a" & vbCrLf & "b" & vbCrLf & "c" & vbCrLf & "d" & vbCrLf)
        Assert.False(button("nextB").Enabled)
        For Each l In {1, 3}
            area.Caret.Position = New TextLocation(0, l)
            button("toggleB").PerformClick()
        Next
        Assert.True(button("nextB").Enabled)
        area.Caret.Position = New TextLocation(0, 2)
        button("nextB").PerformClick()
        Assert.Equal(3, area.Caret.Line)
        button("nextB").PerformClick()
        Assert.Equal(1, area.Caret.Line)
        button("prevB").PerformClick()
        Assert.Equal(3, area.Caret.Line)
        button("toggleB").PerformClick()
        Assert.Equal(1, mEditor.np.Document.BookmarkManager.Marks.Count)
    End Sub

    <Fact>
    Public Sub GutterClickSetsTheDebuggersOneBreakpoint()
        open("PUB main" & vbCrLf & "  x := 1" & vbCrLf & "  y := 2" & vbCrLf & "  z := 3" & vbCrLf)
        vpwidget.globals.d = New PropellerC
        adb = New debuglogic
        Dim ta As TextArea = area.TextArea
        Dim gutter As Control = area.Controls.Cast(Of Control).First(Function(c) c IsNot ta)
        Dim click = Sub(line As Integer)
                        Dim y As Integer = ta.GetPositionFromCharIndex(ta.GetFirstCharIndexFromLine(line)).Y + 2
                        GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(gutter, {New MouseEventArgs(MouseButtons.Left, 1, 3, y, 0)})
                    End Sub
        click(1)
        Assert.Equal({1}, mEditor.mdata.bkpt)
        click(3)
        Assert.Equal({3}, mEditor.mdata.bkpt)
        Assert.Equal({3}, mEditor.np.Document.breakpoints)
        click(3)
        Assert.Empty(mEditor.mdata.bkpt)
        Assert.Empty(mEditor.np.Document.breakpoints)
    End Sub

    <Fact>
    Public Sub ErrorAndCurrentLineMarksClearOnTheNextEdit()
        open("PUB main" & vbCrLf & "  x := 1" & vbCrLf & "  y := 2" & vbCrLf)
        Dim doc As IDocument = mEditor.np.Document
        mEditor.addIndicator(Editor.indicator.compile, doc.GetLineSegment(2).Offset + 2, 1)
        Assert.Equal(2, area.Caret.Line)
        mEditor.addIndicator(Editor.indicator.current, 1)
        Assert.Equal(area.TextArea.TextView.FontHeight, doc.arrowy)
        type(0, "x")
        Assert.Equal(-1, doc.arrowy)
        Assert.False(doc.MarkerStrategy.Clear())
    End Sub

    <Fact>
    Public Sub UndoAndRedoAnEdit()
        open("PUB main" & vbCrLf)
        type(3, "LIC")
        Assert.Equal("PUBLIC main" & vbCrLf, mEditor.np.Text)
        mEditor.doop(772)
        Assert.Equal("PUB main" & vbCrLf, mEditor.np.Text)
        mEditor.doop(773)
        Assert.Equal("PUBLIC main" & vbCrLf, mEditor.np.Text)
    End Sub

    <Fact>
    Public Sub ReplaceAndReplaceAllAreEachUndoneInOneStep()
        open("x := a" & vbCrLf & "y := a + b" & vbCrLf)
        mEditor.searchFindMenuItem_Click()
        Dim fr As FindAndReplaceForm = Application.OpenForms.OfType(Of FindAndReplaceForm).First
        fr.LookFor = "a"
        fr.Controls.OfType(Of TextBox)()(1).Text = "c"
        ' Replace selects the next match, then replaces it.
        Dim replace As Button = fr.Controls.OfType(Of Button).First(Function(b) b.Text = "Replace")
        replace.PerformClick()
        replace.PerformClick()
        Assert.Equal("x := c" & vbCrLf & "y := a + b" & vbCrLf, mEditor.np.Text)
        mEditor.doop(772)
        Assert.Equal("x := a" & vbCrLf & "y := a + b" & vbCrLf, mEditor.np.Text)
        ' The count of replacements is shown in a message box, answered as a user would.
        Dim tm As New Timer With {.Interval = 50}
        AddHandler tm.Tick, Sub()
                                For Each m In Application.OpenForms.Cast(Of Form).Where(Function(x) x.GetType.Name = "MessageBoxForm").ToArray
                                    m.DialogResult = DialogResult.OK
                                Next
                            End Sub
        tm.Start()
        fr.Controls.OfType(Of Button).First(Function(b) b.Text = "Replace all").PerformClick()
        tm.Stop()
        fr.Hide()
        Assert.Equal("x := c" & vbCrLf & "y := c + b" & vbCrLf, mEditor.np.Text)
        mEditor.doop(772)
        Assert.Equal("x := a" & vbCrLf & "y := a + b" & vbCrLf, mEditor.np.Text)
    End Sub
End Class
