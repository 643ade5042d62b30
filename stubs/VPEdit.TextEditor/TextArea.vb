' Stand-in for the text area and icon bar of the VPEdit.TextEditor control library (an outside
' library that cannot be had here). TextArea is a RichTextBox that shows the document with its
' highlighting and markers; IconBar is the gutter that shows bookmarks, breakpoints and the
' current-line arrow, and toggles a breakpoint on a click.
Imports VPEdit.TextEditor.Document
Imports DocModel = VPEdit.TextEditor.Document.Document

Public Class TextArea
    Inherits RichTextBox

    Private _mother As TextAreaControl
    Private _caret As Caret
    Private _selection As SelectionManager
    Private _view As TextView
    Private _autoClear As Boolean
    ' The text as the box holds it, and its lines; a box may keep other line breaks than the
    ' document, so offsets are carried over by line and column.
    Private shown As String = String.Empty
    Private shownLines As List(Of LineSegment) = LineSegment.Split(String.Empty)
    Private syncing As Boolean
    ' Box ranges last drawn with a marker colour, to be drawn plain again.
    Private painted As New List(Of Point)
    ''' <summary>True while an edit typed in the box is handed to the document.</summary>
    Friend FromView As Boolean

    Friend Sub New(ByVal mother As TextAreaControl)
        _mother = mother
        _caret = New Caret(Me)
        _selection = New SelectionManager(Me)
        _view = New TextView(Me)
        WordWrap = False
        AcceptsTab = True
        HideSelection = False
        DetectUrls = False
        BorderStyle = Windows.Forms.BorderStyle.None
        ScrollBars = RichTextBoxScrollBars.Both
        AllowDrop = True
        Font = New Font(FontFamily.GenericMonospace, 10)
    End Sub

    Public ReadOnly Property MotherTextAreaControl() As TextAreaControl
        Get
            Return _mother
        End Get
    End Property
    Public ReadOnly Property Document() As IDocument
        Get
            Return _mother.Document
        End Get
    End Property
    Friend ReadOnly Property Doc() As DocModel
        Get
            Return DirectCast(_mother.Document, DocModel)
        End Get
    End Property
    Public ReadOnly Property Caret() As Caret
        Get
            Return _caret
        End Get
    End Property
    Public ReadOnly Property SelectionManager() As SelectionManager
        Get
            Return _selection
        End Get
    End Property
    Public ReadOnly Property TextView() As TextView
        Get
            Return _view
        End Get
    End Property
    ''' <summary>When set, an edit action clears the selection it leaves behind.</summary>
    Public Property AutoClearSelection() As Boolean
        Get
            Return _autoClear
        End Get
        Set(ByVal value As Boolean)
            _autoClear = value
        End Set
    End Property
    ''' <summary>Y is the scroll position in pixels: the first shown line times the font height.</summary>
    Public ReadOnly Property VirtualTop() As Point
        Get
            Return New Point(0, FirstVisibleLine * _view.FontHeight)
        End Get
    End Property

    Friend ReadOnly Property FirstVisibleLine() As Integer
        Get
            Return LineOfView(GetCharIndexFromPosition(New Point(1, 1)))
        End Get
    End Property

    Private Function LineOfView(ByVal viewOffset As Integer) As Integer
        Dim lo As Integer = 0, hi As Integer = shownLines.Count - 1
        While lo < hi
            Dim m As Integer = (lo + hi + 1) \ 2
            If shownLines(m).Offset <= viewOffset Then lo = m Else hi = m - 1
        End While
        Return lo
    End Function

    Friend Function DocToView(ByVal offset As Integer) As Integer
        If shown.Length = Doc.TextLength AndAlso shown = Doc.TextContent Then Return Math.Max(0, Math.Min(offset, shown.Length))
        Dim p As TextLocation = Doc.OffsetToPosition(offset)
        If p.Y >= shownLines.Count Then Return shown.Length
        Return shownLines(p.Y).Offset + Math.Min(p.X, shownLines(p.Y).Length)
    End Function

    Friend Function ViewToDoc(ByVal offset As Integer) As Integer
        If shown.Length = Doc.TextLength AndAlso shown = Doc.TextContent Then Return Math.Max(0, Math.Min(offset, shown.Length))
        offset = Math.Max(0, Math.Min(offset, shown.Length))
        Dim l As Integer = LineOfView(offset)
        Return Doc.PositionToOffset(New TextLocation(Math.Min(offset - shownLines(l).Offset, shownLines(l).Length), l))
    End Function

    ''' <summary>Line breaks typed or pasted become CR LF, as in the program's files.</summary>
    Friend Shared Function Normalize(ByVal s As String) As String
        Return s.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Replace(vbLf, vbCrLf)
    End Function

    ''' <summary>Loads the whole document into the box, keeping the scroll position unless
    ''' keepTop is False, and puts the caret at the document offset.</summary>
    Friend Sub ShowDocument(ByVal caretOffset As Integer, Optional ByVal keepTop As Boolean = True)
        Dim top As Integer = If(keepTop AndAlso shown.Length > 0, FirstVisibleLine, 0)
        syncing = True
        Try
            Rtf = BuildRtf(Doc.TextContent)
            shown = Text
            shownLines = LineSegment.Split(shown)
            painted.Clear()
            DrawMarkers()
            Caret.Offset = Math.Min(caretOffset, Doc.TextLength)
            ScrollToLine(top, -2)
        Finally
            syncing = False
        End Try
        _mother.Gutter.Invalidate()
    End Sub

    ''' <summary>Hands an edit typed in the box to the document, as the part between the common
    ''' start and the common end of the old and new text.</summary>
    Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
        MyBase.OnTextChanged(e)
        If syncing Then Return
        Dim now As String = Text
        If now = shown Then Return
        Dim p As Integer = 0
        Dim n As Integer = Math.Min(now.Length, shown.Length)
        While p < n AndAlso now(p) = shown(p)
            p += 1
        End While
        Dim s As Integer = 0
        While s < n - p AndAlso now(now.Length - 1 - s) = shown(shown.Length - 1 - s)
            s += 1
        End While
        Dim dStart As Integer = ViewToDoc(p)
        Dim dEnd As Integer = ViewToDoc(shown.Length - s)
        Dim inserted As String = Normalize(now.Substring(p, now.Length - s - p))
        shown = now
        shownLines = LineSegment.Split(shown)
        FromView = True
        Try
            Doc.Replace(dStart, dEnd - dStart, inserted)
        Finally
            FromView = False
        End Try
        ' Only the lines around the edit are coloured again.
        Dim a As Integer = shownLines(LineOfView(p)).Offset
        Dim lb As LineSegment = shownLines(LineOfView(now.Length - s))
        Dim top As Integer = FirstVisibleLine
        syncing = True
        Try
            Restyle(a, lb.Offset + lb.Length)
            ScrollToLine(top, -2)
        Finally
            syncing = False
        End Try
        _mother.Gutter.Invalidate()
    End Sub

    ''' <summary>The text as RTF in the box's font, coloured by the highlighting: one load for the
    ''' whole text is much faster than colouring it piece by piece.</summary>
    Private Function BuildRtf(ByVal text As String) As String
        Dim spans As New List(Of KeyValuePair(Of Point, Color))
        Dim h As DefaultHighlightingStrategy = TryCast(Doc.HighlightingStrategy, DefaultHighlightingStrategy)
        If h IsNot Nothing Then spans = h.GetSpans(text)
        Dim colors As New List(Of Color)
        Dim body As New System.Text.StringBuilder
        Dim si As Integer = 0, spanEnd As Integer = -1
        For i As Integer = 0 To text.Length - 1
            If i = spanEnd Then body.Append("}") : spanEnd = -1
            If spanEnd < 0 AndAlso si < spans.Count AndAlso spans(si).Key.X = i Then
                If Not colors.Contains(spans(si).Value) Then colors.Add(spans(si).Value)
                body.Append("{\cf").Append(colors.IndexOf(spans(si).Value) + 1).Append(" ")
                spanEnd = i + spans(si).Key.Y
                si += 1
            End If
            Dim c As Char = text(i)
            Select Case c
                Case "\"c, "{"c, "}"c
                    body.Append("\"c).Append(c)
                Case ChrW(13)
                    If i + 1 >= text.Length OrElse text(i + 1) <> ChrW(10) Then body.Append("\par" & vbLf)
                Case ChrW(10)
                    body.Append("\par" & vbLf)
                Case ChrW(9)
                    body.Append("\tab ")
                Case Else
                    Dim n As Integer = AscW(c)
                    If n > 127 Then body.Append("\u").Append(If(n > 32767, n - 65536, n)).Append("?") Else body.Append(c)
            End Select
        Next
        If spanEnd >= 0 Then body.Append("}")
        Dim head As New System.Text.StringBuilder("{\rtf1\ansi\deff0{\fonttbl{\f0\fmodern " & Font.Name & ";}}{\colortbl ;")
        For Each c As Color In colors
            head.AppendFormat("\red{0}\green{1}\blue{2};", c.R, c.G, c.B)
        Next
        head.Append("}\f0\fs").Append(CInt(Font.SizeInPoints * 2)).Append(" ")
        Return head.Append(body).Append("}").ToString
    End Function

    ''' <summary>Draws the box range [a, b) plain, then in its highlighting colours.</summary>
    Private Sub Restyle(ByVal a As Integer, ByVal b As Integer)
        If b <= a Then Return
        Dim ss As Integer = SelectionStart, sl As Integer = SelectionLength
        Me.Select(a, b - a)
        SelectionColor = ForeColor
        SelectionBackColor = BackColor
        SelectionFont = Font
        Dim h As DefaultHighlightingStrategy = TryCast(Doc.HighlightingStrategy, DefaultHighlightingStrategy)
        If h IsNot Nothing Then
            For Each sp As KeyValuePair(Of Point, Color) In h.GetSpans(shown)
                Dim s As Integer = Math.Max(a, sp.Key.X), e As Integer = Math.Min(b, sp.Key.X + sp.Key.Y)
                If e > s Then
                    Me.Select(s, e - s)
                    SelectionColor = sp.Value
                End If
            Next
        End If
        Me.Select(ss, sl)
    End Sub

    ''' <summary>Draws the document's markers, the first in the list on top.</summary>
    Private Sub DrawMarkers()
        Dim ss As Integer = SelectionStart, sl As Integer = SelectionLength
        Dim ms As List(Of TextMarker) = Doc.MarkerStrategy.Markers
        For i As Integer = ms.Count - 1 To 0 Step -1
            Dim m As TextMarker = ms(i)
            Dim a As Integer = DocToView(m.Offset), b As Integer = DocToView(m.Offset + m.Length)
            If b <= a OrElse m.TextMarkerType = TextMarkerType.Invisible Then Continue For
            Me.Select(a, b - a)
            Select Case m.TextMarkerType
                Case TextMarkerType.SolidBlock
                    SelectionBackColor = m.Color
                Case TextMarkerType.Underlined
                    SelectionFont = New Font(Font, FontStyle.Underline)
                Case Else
                    SelectionFont = New Font(Font, FontStyle.Underline)
                    SelectionColor = m.Color
            End Select
            painted.Add(New Point(a, b))
        Next
        Me.Select(ss, sl)
    End Sub

    ''' <summary>Draws the markers again as the document now holds them, and the gutter.</summary>
    Public Overrides Sub Refresh()
        If Doc IsNot Nothing Then
            Dim top As Integer = FirstVisibleLine
            syncing = True
            Try
                For Each r As Point In painted
                    Dim a As Integer = Math.Min(r.X, shown.Length), b As Integer = Math.Min(r.Y, shown.Length)
                    Dim lb As LineSegment = shownLines(LineOfView(b))
                    Restyle(shownLines(LineOfView(a)).Offset, lb.Offset + lb.Length)
                Next
                painted.Clear()
                DrawMarkers()
                ScrollToLine(top, -2)
            Finally
                syncing = False
            End Try
        End If
        MyBase.Refresh()
        _mother.Gutter.Invalidate()
    End Sub

    ''' <summary>Scrolls so that the line is the first one shown. The box always keeps its caret in
    ''' view, so the selection stays only when its caret is shown there or is on caretLine (or
    ''' always, when caretLine is -2, and the box then scrolls on to the caret); otherwise the caret
    ''' goes to the start of caretLine (the top line when -1).</summary>
    Friend Sub ScrollToLine(ByVal line As Integer, Optional ByVal caretLine As Integer = -1)
        If line < 0 OrElse line >= shownLines.Count Then Return
        Dim ss As Integer = SelectionStart, sl As Integer = SelectionLength
        Me.Select(shown.Length, 0)
        ScrollToCaret()
        Me.Select(shownLines(line).Offset, 0)
        ScrollToCaret()
        Dim top As Integer = FirstVisibleLine
        Dim visible As Integer = Math.Max(1, ClientSize.Height \ _view.FontHeight - 1)
        Dim cl As Integer = LineOfView(ss + sl)
        If caretLine = -2 OrElse cl = caretLine OrElse (cl >= top AndAlso cl < top + visible) Then
            Me.Select(ss, sl)
        Else
            Me.Select(shownLines(If(caretLine >= 0 AndAlso caretLine < shownLines.Count, caretLine, top)).Offset, 0)
        End If
        _mother.Gutter.Invalidate()
    End Sub

    ''' <summary>Top of a line in box pixels, or Nothing when it lies outside the box.</summary>
    Friend Function LineTop(ByVal line As Integer) As Integer?
        If line < 0 OrElse line >= shownLines.Count Then Return Nothing
        Dim y As Integer = GetPositionFromCharIndex(shownLines(line).Offset).Y
        If y < -_view.FontHeight OrElse y > ClientSize.Height Then Return Nothing
        Return y
    End Function

    ''' <summary>The line drawn at box pixel y, or -1 below the last line.</summary>
    Friend Function LineAt(ByVal y As Integer) As Integer
        Dim l As Integer = LineOfView(GetCharIndexFromPosition(New Point(1, Math.Max(0, y))))
        Dim t As Integer? = LineTop(l)
        If t.HasValue AndAlso y > t.Value + _view.FontHeight + 1 Then Return -1
        Return l
    End Function

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        Select Case keyData
            Case Keys.Tab
                If _mother.MotherTextEditorControl.ConvertTabsToSpaces Then
                    Dim size As Integer = Math.Max(1, Doc.TextEditorProperties.IndentationSize)
                    SelectedText = New String(" "c, size - Caret.Column Mod size)
                    Return True
                End If
            Case Keys.Control Or Keys.Z
                Execute(New Actions.Undo)
                Return True
            Case Keys.Control Or Keys.Y
                Execute(New Actions.Redo)
                Return True
        End Select
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

    Private Sub Execute(ByVal action As Actions.IEditAction)
        action.Execute(Me)
        Caret.UpdateCaretPosition()
    End Sub

    Protected Overrides Sub OnVScroll(ByVal e As EventArgs)
        MyBase.OnVScroll(e)
        _mother.Gutter.Invalidate()
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal e As DragEventArgs)
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then e.Effect = DragDropEffects.Copy Else MyBase.OnDragEnter(e)
    End Sub

    ''' <summary>Files dropped on the text are handed to the document's FileDropped event.</summary>
    Protected Overrides Sub OnDragDrop(ByVal e As DragEventArgs)
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then Doc.OnFileDropped(Me, e) Else MyBase.OnDragDrop(e)
    End Sub
End Class

''' <summary>The gutter left of the text: bookmarks, breakpoints, the current-line arrow and a
''' band for block markers. A left click on a line raises the document's BreakpointToggled for
''' that line.</summary>
Friend Class IconBar
    Inherits Control

    Private _area As TextArea

    Friend Sub New(ByVal area As TextArea)
        _area = area
        Width = 20
        BackColor = SystemColors.Control
        DoubleBuffered = True
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim d As IDocument = _area.Document
        If d Is Nothing Then Return
        Dim fh As Integer = _area.TextView.FontHeight
        Dim size As Integer = Math.Min(Width - 4, fh - 2)
        ' A band at the right edge in each block marker's colour, for boxes that draw no back colour.
        For Each m As TextMarker In d.MarkerStrategy.Markers
            If m.TextMarkerType <> TextMarkerType.SolidBlock Then Continue For
            For l As Integer = d.OffsetToPosition(m.Offset).Y To d.OffsetToPosition(m.Offset + m.Length).Y
                Dim y As Integer? = _area.LineTop(l)
                If y.HasValue Then
                    Using b As New SolidBrush(m.Color)
                        e.Graphics.FillRectangle(b, Width - 4, y.Value, 4, fh)
                    End Using
                End If
            Next
        Next
        For Each b As Bookmark In d.BookmarkManager.Marks
            Dim y As Integer? = _area.LineTop(b.LineNumber)
            If y.HasValue Then e.Graphics.FillRectangle(Brushes.SteelBlue, 2, y.Value + 1, Width - 4, fh - 2)
        Next
        For Each l As Integer In d.breakpoints
            Dim y As Integer? = _area.LineTop(l)
            If y.HasValue Then e.Graphics.FillEllipse(Brushes.Firebrick, 2, y.Value + 1, size, size)
        Next
        If d.arrowy >= 0 Then
            Dim y As Integer? = _area.LineTop(d.arrowy \ fh)
            If y.HasValue Then
                Dim t As Integer = y.Value
                e.Graphics.FillPolygon(Brushes.Gold, New Point() {New Point(3, t + 2), New Point(Width - 3, t + fh \ 2), New Point(3, t + fh - 2)})
                e.Graphics.DrawPolygon(Pens.Black, New Point() {New Point(3, t + 2), New Point(Width - 3, t + fh \ 2), New Point(3, t + fh - 2)})
            End If
        End If
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        If e.Button <> MouseButtons.Left Then Return
        Dim l As Integer = _area.LineAt(e.Y)
        If l >= 0 AndAlso l < _area.Document.TotalNumberOfLines Then _area.Doc.OnBreakpointToggled(l)
    End Sub
End Class
