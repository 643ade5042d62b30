' Stand-in for the marker and bookmark parts of the VPEdit.TextEditor control library (an
' outside library that cannot be had here): coloured text markers and line bookmarks.

Namespace Document

    Public Enum TextMarkerType
        Invisible
        ''' <summary>The text gets the marker colour as its background.</summary>
        SolidBlock
        ''' <summary>The text is underlined in the marker colour.</summary>
        Underlined
        ''' <summary>The text is underlined and drawn in the marker colour (errors).</summary>
        WaveLine
    End Enum

    Public Class TextMarker
        Private _offset, _length As Integer, _type As TextMarkerType, _color As Color
        Public Sub New(ByVal offset As Integer, ByVal length As Integer, ByVal textMarkerType As TextMarkerType, ByVal color As Color)
            _offset = offset : _length = length : _type = textMarkerType : _color = color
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
        Public ReadOnly Property TextMarkerType() As TextMarkerType
            Get
                Return _type
            End Get
        End Property
        Public ReadOnly Property Color() As Color
            Get
                Return _color
            End Get
        End Property
    End Class

    ''' <summary>The markers of one document; the view draws them on its next Refresh.</summary>
    Public Class MarkerStrategy
        Private _doc As IDocument
        Friend ReadOnly Markers As New List(Of TextMarker)
        Friend Sub New(ByVal document As IDocument)
            _doc = document
        End Sub
        Public ReadOnly Property Document() As IDocument
            Get
                Return _doc
            End Get
        End Property
        Public Sub InsertMarker(ByVal index As Integer, ByVal item As TextMarker)
            Markers.Insert(index, item)
        End Sub
        ''' <summary>Removes every marker; True when there was one to remove.</summary>
        Public Function Clear() As Boolean
            Dim had As Boolean = Markers.Count > 0
            Markers.Clear()
            Return had
        End Function
    End Class

    Public Class Bookmark
        Private _doc As IDocument
        Friend _line As Integer
        Friend Sub New(ByVal document As IDocument, ByVal line As Integer)
            _doc = document : _line = line
        End Sub
        Public ReadOnly Property Document() As IDocument
            Get
                Return _doc
            End Get
        End Property
        Public ReadOnly Property LineNumber() As Integer
            Get
                Return _line
            End Get
        End Property
    End Class

    ''' <summary>The bookmarks of one document, one per line at most, kept in line order.</summary>
    Public Class BookmarkManager
        Private _doc As IDocument
        Private _marks As New List(Of Bookmark)
        Friend Sub New(ByVal document As IDocument)
            _doc = document
        End Sub
        Public ReadOnly Property Marks() As List(Of Bookmark)
            Get
                Return _marks
            End Get
        End Property
        Friend Sub ToggleMarkAt(ByVal line As Integer)
            Dim i As Integer = _marks.FindIndex(Function(b) b._line = line)
            If i >= 0 Then
                _marks.RemoveAt(i)
            Else
                _marks.Add(New Bookmark(_doc, line))
                _marks.Sort(Function(a, b) a._line.CompareTo(b._line))
            End If
        End Sub
        ''' <summary>The nearest fitting mark after (forward) or before the line, wrapping round
        ''' the end of the document; Nothing when no mark fits.</summary>
        Friend Function FindMark(ByVal line As Integer, ByVal forward As Boolean, ByVal fits As Predicate(Of Bookmark)) As Bookmark
            Dim c As List(Of Bookmark) = _marks.FindAll(fits)
            If c.Count = 0 Then Return Nothing
            If forward Then
                Dim n As Bookmark = c.Find(Function(b) b._line > line)
                Return If(n, c(0))
            Else
                Dim p As Bookmark = c.FindLast(Function(b) b._line < line)
                Return If(p, c(c.Count - 1))
            End If
        End Function
        ''' <summary>Keeps marks on their text when lines are added or removed after line first.</summary>
        Friend Sub Shift(ByVal first As Integer, ByVal delta As Integer)
            If delta = 0 Then Return
            For Each b As Bookmark In _marks
                If b._line > first Then b._line = Math.Max(first, b._line + delta)
            Next
            For i As Integer = _marks.Count - 1 To 1 Step -1
                If _marks(i)._line = _marks(i - 1)._line Then _marks.RemoveAt(i)
            Next
        End Sub
    End Class

End Namespace
