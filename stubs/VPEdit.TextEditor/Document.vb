' Stand-in for the document model of the VPEdit.TextEditor control library (an outside library
' that cannot be had here): IDocument and Document with their text, line segments,
' offset/position conversion, insert/remove and undo, the breakpoint list, the current-line
' arrow, and the breakpoint and file-drop events the editor listens to.
Imports System.Text

Namespace Document

    Public Enum DocumentSelectionMode
        Normal
        Additive
    End Enum

    ''' <summary>A line and column pair; X is the column and Y the line, both from zero.</summary>
    Public Structure TextLocation
        Public X As Integer
        Public Y As Integer
        Public Sub New(ByVal column As Integer, ByVal line As Integer)
            X = column
            Y = line
        End Sub
        Public Property Line() As Integer
            Get
                Return Y
            End Get
            Set(ByVal value As Integer)
                Y = value
            End Set
        End Property
        Public Property Column() As Integer
            Get
                Return X
            End Get
            Set(ByVal value As Integer)
                X = value
            End Set
        End Property
    End Structure

    Public Class DocumentEventArgs
        Inherits EventArgs
        Private _doc As IDocument, _offset, _length As Integer, _text As String
        Public Sub New(ByVal document As IDocument, ByVal offset As Integer, ByVal length As Integer, ByVal text As String)
            _doc = document : _offset = offset : _length = length : _text = text
        End Sub
        Public ReadOnly Property Document() As IDocument
            Get
                Return _doc
            End Get
        End Property
        Public ReadOnly Property Offset() As Integer
            Get
                Return _offset
            End Get
        End Property
        Public ReadOnly Property Length() As Integer
            Get
                Return _length
            End Get
        End Property
        Public ReadOnly Property Text() As String
            Get
                Return _text
            End Get
        End Property
    End Class

    ''' <summary>One line of the document: Length leaves out the line break, TotalLength holds it.</summary>
    Public Class LineSegment
        Private _offset, _length, _delim As Integer
        Friend Sub New(ByVal offset As Integer, ByVal length As Integer, ByVal delimiterLength As Integer)
            _offset = offset : _length = length : _delim = delimiterLength
        End Sub
        Public ReadOnly Property Offset() As Integer
            Get
                Return _offset
            End Get
        End Property
        Public ReadOnly Property Length() As Integer
            Get
                Return _length
            End Get
        End Property
        Public ReadOnly Property DelimiterLength() As Integer
            Get
                Return _delim
            End Get
        End Property
        Public ReadOnly Property TotalLength() As Integer
            Get
                Return _length + _delim
            End Get
        End Property
        ''' <summary>Splits text into lines; a line ends at CR LF, LF or a lone CR.</summary>
        Friend Shared Function Split(ByVal text As String) As List(Of LineSegment)
            Dim l As New List(Of LineSegment)
            Dim start As Integer = 0, i As Integer = 0
            While i < text.Length
                Dim c As Char = text(i)
                If c = vbCr OrElse c = vbLf Then
                    Dim d As Integer = If(c = vbCr AndAlso i + 1 < text.Length AndAlso text(i + 1) = vbLf, 2, 1)
                    l.Add(New LineSegment(start, i - start, d))
                    i += d
                    start = i
                Else
                    i += 1
                End If
            End While
            l.Add(New LineSegment(start, text.Length - start, 0))
            Return l
        End Function
    End Class

    Public Interface ITextEditorProperties
        Property ShowVerticalRuler() As Boolean
        Property IndentationSize() As Integer
        Property DocumentSelectionMode() As DocumentSelectionMode
    End Interface

    Public Class DefaultTextEditorProperties
        Implements ITextEditorProperties
        Private _ruler As Boolean = True, _indent As Integer = 4, _mode As DocumentSelectionMode = DocumentSelectionMode.Normal
        Public Property ShowVerticalRuler() As Boolean Implements ITextEditorProperties.ShowVerticalRuler
            Get
                Return _ruler
            End Get
            Set(ByVal value As Boolean)
                _ruler = value
            End Set
        End Property
        Public Property IndentationSize() As Integer Implements ITextEditorProperties.IndentationSize
            Get
                Return _indent
            End Get
            Set(ByVal value As Integer)
                _indent = value
            End Set
        End Property
        Public Property DocumentSelectionMode() As DocumentSelectionMode Implements ITextEditorProperties.DocumentSelectionMode
            Get
                Return _mode
            End Get
            Set(ByVal value As DocumentSelectionMode)
                _mode = value
            End Set
        End Property
    End Class

    Public Interface IDocument
        Property TextEditorProperties() As ITextEditorProperties
        ReadOnly Property MarkerStrategy() As MarkerStrategy
        Property HighlightingStrategy() As IHighlightingStrategy
        ReadOnly Property BookmarkManager() As BookmarkManager
        ReadOnly Property TotalNumberOfLines() As Integer
        ReadOnly Property TextLength() As Integer
        ''' <summary>Pixel y of the current-line arrow in the gutter; -1 hides it.</summary>
        Property arrowy() As Integer
        ''' <summary>Lines (from zero) drawn with a breakpoint dot in the gutter.</summary>
        ReadOnly Property breakpoints() As List(Of Integer)
        Function OffsetToPosition(ByVal offset As Integer) As TextLocation
        Function GetLineSegment(ByVal line As Integer) As LineSegment
        Sub Insert(ByVal offset As Integer, ByVal text As String)
        Sub Remove(ByVal offset As Integer, ByVal length As Integer)
        ''' <summary>Raised by a click in the gutter; Offset is the clicked line.</summary>
        Event BreakpointToggled(ByVal sender As Object, ByVal e As DocumentEventArgs)
        Event FileDropped(ByVal sender As Object, ByVal e As DragEventArgs)
    End Interface

    Public Class DocumentFactory
        Public Function CreateDocument() As IDocument
            Return New Document
        End Function
    End Class

    Public Class Document
        Implements IDocument

        Private content As String = String.Empty
        Private lines As List(Of LineSegment) = LineSegment.Split(String.Empty)
        Private _props As ITextEditorProperties = New DefaultTextEditorProperties
        Private _markers As MarkerStrategy
        Private _hl As IHighlightingStrategy = HighlightingStrategyFactory.CreateHighlightingStrategy()
        Private _bookmarks As BookmarkManager
        Private _arrowy As Integer = -1
        Private _breakpoints As New List(Of Integer)
        ' Each edit is kept as (offset, removed text, inserted text, the editor update it was made in).
        Private undoList As New List(Of String())
        ''' <summary>Number of the editor update (BeginUpdate to EndUpdate) now open, 0 if none; its edits are one undo step.</summary>
        Friend update As Integer
        Private redoList As New List(Of String())

        Public Event BreakpointToggled(ByVal sender As Object, ByVal e As DocumentEventArgs) Implements IDocument.BreakpointToggled
        Public Event FileDropped(ByVal sender As Object, ByVal e As DragEventArgs) Implements IDocument.FileDropped
        ''' <summary>Raised after every change of the text, for the view.</summary>
        Friend Event Changed(ByVal sender As Object, ByVal e As DocumentEventArgs)

        Friend Sub New()
            _markers = New MarkerStrategy(Me)
            _bookmarks = New BookmarkManager(Me)
        End Sub

        Public Property TextEditorProperties() As ITextEditorProperties Implements IDocument.TextEditorProperties
            Get
                Return _props
            End Get
            Set(ByVal value As ITextEditorProperties)
                _props = value
            End Set
        End Property
        Public ReadOnly Property MarkerStrategy() As MarkerStrategy Implements IDocument.MarkerStrategy
            Get
                Return _markers
            End Get
        End Property
        Public Property HighlightingStrategy() As IHighlightingStrategy Implements IDocument.HighlightingStrategy
            Get
                Return _hl
            End Get
            Set(ByVal value As IHighlightingStrategy)
                _hl = value
                RaiseEvent Changed(Me, New DocumentEventArgs(Me, -1, 0, Nothing))
            End Set
        End Property
        Public ReadOnly Property BookmarkManager() As BookmarkManager Implements IDocument.BookmarkManager
            Get
                Return _bookmarks
            End Get
        End Property
        Public Property arrowy() As Integer Implements IDocument.arrowy
            Get
                Return _arrowy
            End Get
            Set(ByVal value As Integer)
                _arrowy = value
            End Set
        End Property
        Public ReadOnly Property breakpoints() As List(Of Integer) Implements IDocument.breakpoints
            Get
                Return _breakpoints
            End Get
        End Property
        Public ReadOnly Property TotalNumberOfLines() As Integer Implements IDocument.TotalNumberOfLines
            Get
                Return lines.Count
            End Get
        End Property
        Public ReadOnly Property TextLength() As Integer Implements IDocument.TextLength
            Get
                Return content.Length
            End Get
        End Property

        ''' <summary>The whole text; setting it starts a fresh undo history.</summary>
        Friend Property TextContent() As String
            Get
                Return content
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then value = String.Empty
                undoList.Clear() : redoList.Clear()
                SetText(0, content.Length, value)
            End Set
        End Property

        Friend Function GetText(ByVal offset As Integer, ByVal length As Integer) As String
            Return content.Substring(offset, length)
        End Function

        Public Function GetLineSegment(ByVal line As Integer) As LineSegment Implements IDocument.GetLineSegment
            Return lines(line)
        End Function

        Friend Function GetLineNumberForOffset(ByVal offset As Integer) As Integer
            Dim lo As Integer = 0, hi As Integer = lines.Count - 1
            While lo < hi
                Dim m As Integer = (lo + hi + 1) \ 2
                If lines(m).Offset <= offset Then lo = m Else hi = m - 1
            End While
            Return lo
        End Function

        Public Function OffsetToPosition(ByVal offset As Integer) As TextLocation Implements IDocument.OffsetToPosition
            offset = Math.Max(0, Math.Min(offset, content.Length))
            Dim ln As Integer = GetLineNumberForOffset(offset)
            Return New TextLocation(Math.Min(offset - lines(ln).Offset, lines(ln).Length), ln)
        End Function

        Friend Function PositionToOffset(ByVal p As TextLocation) As Integer
            If p.Y >= lines.Count Then Return content.Length
            Dim seg As LineSegment = lines(Math.Max(0, p.Y))
            Return seg.Offset + Math.Max(0, Math.Min(p.X, seg.Length))
        End Function

        Public Sub Insert(ByVal offset As Integer, ByVal text As String) Implements IDocument.Insert
            Replace(offset, 0, text)
        End Sub

        Public Sub Remove(ByVal offset As Integer, ByVal length As Integer) Implements IDocument.Remove
            Replace(offset, length, String.Empty)
        End Sub

        ''' <summary>Replaces length characters at offset by text, as one step of the undo history (with the update's other edits).</summary>
        Friend Sub Replace(ByVal offset As Integer, ByVal length As Integer, ByVal text As String)
            If text Is Nothing Then text = String.Empty
            If length = 0 AndAlso text.Length = 0 Then Return
            undoList.Add(New String() {CStr(offset), content.Substring(offset, length), text, CStr(update)})
            redoList.Clear()
            SetText(offset, length, text)
        End Sub

        ''' <summary>Takes back the last edit; returns the offset after the restored text, or -1.</summary>
        Friend Function Undo() As Integer
            Return Replay(undoList, redoList, 1, 2)
        End Function

        Friend Function Redo() As Integer
            Return Replay(redoList, undoList, 2, 1)
        End Function

        Private Function Replay(ByVal src As List(Of String()), ByVal dst As List(Of String()), ByVal oldi As Integer, ByVal newi As Integer) As Integer
            If src.Count = 0 Then Return -1
            Dim op As String() = src(src.Count - 1)
            src.RemoveAt(src.Count - 1)
            dst.Add(op)
            Dim off As Integer = CInt(op(0))
            SetText(off, op(newi).Length, op(oldi))
            If op(3) <> "0" AndAlso src.Count > 0 AndAlso src(src.Count - 1)(3) = op(3) Then Return Replay(src, dst, oldi, newi)
            Return off + op(oldi).Length
        End Function

        Private Sub SetText(ByVal offset As Integer, ByVal length As Integer, ByVal text As String)
            Dim firstLine As Integer = GetLineNumberForOffset(offset)
            Dim before As Integer = lines.Count
            content = content.Substring(0, offset) & text & content.Substring(offset + length)
            lines = LineSegment.Split(content)
            _bookmarks.Shift(firstLine, lines.Count - before)
            RaiseEvent Changed(Me, New DocumentEventArgs(Me, offset, length, text))
        End Sub

        Friend Sub OnBreakpointToggled(ByVal line As Integer)
            RaiseEvent BreakpointToggled(Me, New DocumentEventArgs(Me, line, 0, Nothing))
        End Sub

        Friend Sub OnFileDropped(ByVal sender As Object, ByVal e As DragEventArgs)
            RaiseEvent FileDropped(sender, e)
        End Sub
    End Class

End Namespace
