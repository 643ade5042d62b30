' Stand-in for the editor control of the VPEdit.TextEditor control library (an outside library
' that cannot be had here). TextEditorControl shows one IDocument at a time in a RichTextBox
' (TextArea) with a gutter on its left for breakpoints, bookmarks and the current-line arrow.
' The document holds the text; the box shows it, and edits typed in the box go back into the
' document, so undo, markers and line numbers always follow the document.
Imports System.Drawing.Printing
Imports VPEdit.TextEditor.Document
Imports DocModel = VPEdit.TextEditor.Document.Document

Public Class TextEditorControl
    Inherits UserControl

    Private doc As DocModel
    Private area As TextAreaControl
    Private props As ITextEditorProperties = New DefaultTextEditorProperties
    Private _fileName As String
    Private _tabsToSpaces As Boolean
    Private updateLevel As Integer
    Private Shared updates As Integer
    ''' <summary>Printed at the top of each page.</summary>
    Public hdr As String = String.Empty
    ''' <summary>Printed at the bottom of each page.</summary>
    Public bot As String = String.Empty

    Public Sub New()
        area = New TextAreaControl(Me)
        area.Dock = DockStyle.Fill
        Controls.Add(area)
        changeDoc(New DocumentFactory().CreateDocument())
    End Sub

    Public Property Document() As IDocument
        Get
            Return doc
        End Get
        Set(ByVal value As IDocument)
            changeDoc(value)
        End Set
    End Property

    ''' <summary>Shows another document, with its own text, undo history, marks and breakpoints.</summary>
    Public Sub changeDoc(ByVal d As IDocument)
        If d Is Nothing OrElse d Is doc Then Return
        If doc IsNot Nothing Then RemoveHandler doc.Changed, AddressOf docChanged
        doc = DirectCast(d, DocModel)
        doc.TextEditorProperties = props
        AddHandler doc.Changed, AddressOf docChanged
        area.TextArea.ShowDocument(0, False)
    End Sub

    Private Sub docChanged(ByVal sender As Object, ByVal e As DocumentEventArgs)
        If e.Offset < 0 Then
            ' Only the highlighting changed.
            area.TextArea.ShowDocument(area.TextArea.Caret.Offset)
            Return
        End If
        If Not area.TextArea.FromView Then area.TextArea.ShowDocument(Math.Min(area.TextArea.Caret.Offset, doc.TextLength))
        OnTextChanged(EventArgs.Empty)
    End Sub

    Public Overrides Property Text() As String
        Get
            Return doc.TextContent
        End Get
        Set(ByVal value As String)
            doc.TextContent = value
        End Set
    End Property

    Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
        MyBase.OnFontChanged(e)
        area.TextArea.Font = Font
        area.TextArea.ShowDocument(area.TextArea.Caret.Offset)
    End Sub

    Public Property FileName() As String
        Get
            Return _fileName
        End Get
        Set(ByVal value As String)
            _fileName = value
        End Set
    End Property

    ''' <summary>When set, the Tab key inserts spaces up to the next indentation stop.</summary>
    Public Property ConvertTabsToSpaces() As Boolean
        Get
            Return _tabsToSpaces
        End Get
        Set(ByVal value As Boolean)
            _tabsToSpaces = value
        End Set
    End Property

    Public Property IsIconBarVisible() As Boolean
        Get
            Return area.Gutter.Visible
        End Get
        Set(ByVal value As Boolean)
            area.Gutter.Visible = value
        End Set
    End Property

    Public Property TextEditorProperties() As ITextEditorProperties
        Get
            Return props
        End Get
        Set(ByVal value As ITextEditorProperties)
            props = value
            doc.TextEditorProperties = value
        End Set
    End Property

    Public ReadOnly Property ActiveTextAreaControl() As TextAreaControl
        Get
            Return area
        End Get
    End Property

    ''' <summary>The document's edits until the outermost update ends are undone as one step.</summary>
    Public Sub BeginUpdate()
        updateLevel += 1
        If updateLevel = 1 Then updates += 1 : doc.update = updates
    End Sub

    ''' <summary>Repaints once the outermost update ends.</summary>
    Public Sub EndUpdate()
        updateLevel = Math.Max(0, updateLevel - 1)
        If updateLevel = 0 Then doc.update = 0 : Refresh()
    End Sub

    Public Overrides Sub Refresh()
        area.TextArea.Refresh()
        MyBase.Refresh()
    End Sub

    Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
        MyBase.OnGotFocus(e)
        area.TextArea.Focus()
    End Sub

    ''' <summary>Prints the document's lines in the editor font, hdr at the top and bot at the
    ''' bottom of every page.</summary>
    Public ReadOnly Property PrintDocument() As PrintDocument
        Get
            Dim pd As New PrintDocument
            Dim nextLine As Integer = 0
            pd.DocumentName = If(_fileName, String.Empty)
            AddHandler pd.BeginPrint, Sub(s, e) nextLine = 0
            AddHandler pd.PrintPage,
                Sub(s As Object, e As PrintPageEventArgs)
                    Dim f As Font = area.TextArea.Font
                    Dim r As Rectangle = e.MarginBounds
                    Dim lh As Single = f.GetHeight(e.Graphics)
                    e.Graphics.DrawString(hdr, f, Brushes.Black, r.Left, r.Top - 2 * lh)
                    e.Graphics.DrawString(bot, f, Brushes.Black, r.Left, r.Bottom + lh)
                    Dim y As Single = r.Top
                    While nextLine < doc.TotalNumberOfLines AndAlso y + lh <= r.Bottom
                        Dim seg As LineSegment = doc.GetLineSegment(nextLine)
                        Dim t As String = doc.GetText(seg.Offset, seg.Length).Replace(vbTab, New String(" "c, props.IndentationSize))
                        e.Graphics.DrawString(t, f, Brushes.Black, r.Left, y)
                        y += lh
                        nextLine += 1
                    End While
                    e.HasMorePages = nextLine < doc.TotalNumberOfLines
                End Sub
            Return pd
        End Get
    End Property
End Class

''' <summary>The text area with its gutter, and the scrolling of the view.</summary>
Public Class TextAreaControl
    Inherits Panel

    Private _mother As TextEditorControl
    Private _area As TextArea
    Friend Gutter As IconBar

    Friend Sub New(ByVal mother As TextEditorControl)
        _mother = mother
        _area = New TextArea(Me)
        _area.Dock = DockStyle.Fill
        Gutter = New IconBar(_area)
        Gutter.Dock = DockStyle.Left
        Controls.Add(_area)
        Controls.Add(Gutter)
    End Sub

    Friend ReadOnly Property MotherTextEditorControl() As TextEditorControl
        Get
            Return _mother
        End Get
    End Property
    Public ReadOnly Property TextArea() As TextArea
        Get
            Return _area
        End Get
    End Property
    Public ReadOnly Property Document() As IDocument
        Get
            Return _mother.Document
        End Get
    End Property
    Public ReadOnly Property SelectionManager() As SelectionManager
        Get
            Return _area.SelectionManager
        End Get
    End Property
    Public ReadOnly Property Caret() As Caret
        Get
            Return _area.Caret
        End Get
    End Property

    ''' <summary>Scrolls so the line is in the middle of the view, unless it is already shown
    ''' at least treshold lines away from the top and bottom edges.</summary>
    Public Sub CenterViewOn(ByVal line As Integer, ByVal treshold As Integer)
        Dim visible As Integer = Math.Max(1, _area.ClientSize.Height \ _area.TextView.FontHeight)
        Dim top As Integer = _area.FirstVisibleLine
        If line >= top + treshold AndAlso line < top + visible - treshold Then Return
        _area.ScrollToLine(Math.Max(0, line - visible \ 2), line)
    End Sub

    ''' <summary>Scrolls so that VirtualTop.Y becomes pos.</summary>
    Public Sub SetVScroll(ByVal pos As Integer)
        _area.ScrollToLine(Math.Max(0, pos) \ _area.TextView.FontHeight)
    End Sub
End Class

''' <summary>Line metrics of the text area.</summary>
Public Class TextView
    Private _area As TextArea
    Private _drawing As Rectangle
    Friend Sub New(ByVal area As TextArea)
        _area = area
    End Sub
    Public ReadOnly Property FontHeight() As Integer
        Get
            Return Math.Max(1, _area.Font.Height)
        End Get
    End Property
    ''' <summary>Where the text is drawn; setting it lays the view out and repaints it.</summary>
    Public Property DrawingPosition() As Rectangle
        Get
            If _drawing.IsEmpty Then Return _area.ClientRectangle
            Return _drawing
        End Get
        Set(ByVal value As Rectangle)
            _drawing = value
            _area.PerformLayout()
            _area.Invalidate()
        End Set
    End Property
End Class

Public Class Caret
    Private _area As TextArea
    Friend Sub New(ByVal area As TextArea)
        _area = area
    End Sub
    ''' <summary>The document offset of the caret (the end of a selection).</summary>
    Public Property Offset() As Integer
        Get
            Return _area.ViewToDoc(_area.SelectionStart + _area.SelectionLength)
        End Get
        Set(ByVal value As Integer)
            _area.Select(_area.DocToView(value), 0)
        End Set
    End Property
    Public Property Position() As TextLocation
        Get
            Return _area.Doc.OffsetToPosition(Offset)
        End Get
        Set(ByVal value As TextLocation)
            Offset = _area.Doc.PositionToOffset(value)
        End Set
    End Property
    Public ReadOnly Property Line() As Integer
        Get
            Return Position.Y
        End Get
    End Property
    Public ReadOnly Property Column() As Integer
        Get
            Return Position.X
        End Get
    End Property
    ''' <summary>Scrolls the caret into view.</summary>
    Public Sub UpdateCaretPosition()
        _area.ScrollToCaret()
        _area.MotherTextAreaControl.Gutter.Invalidate()
    End Sub
End Class

Public Interface ISelection
    ReadOnly Property Offset() As Integer
    ReadOnly Property Length() As Integer
End Interface

Public Class DefaultSelection
    Implements ISelection
    Private _offset, _length As Integer
    Friend Sub New(ByVal offset As Integer, ByVal length As Integer)
        _offset = offset : _length = length
    End Sub
    Public ReadOnly Property Offset() As Integer Implements ISelection.Offset
        Get
            Return _offset
        End Get
    End Property
    Public ReadOnly Property Length() As Integer Implements ISelection.Length
        Get
            Return _length
        End Get
    End Property
End Class

''' <summary>The selection of the text area, in document offsets.</summary>
Public Class SelectionManager
    Private _area As TextArea
    Friend Sub New(ByVal area As TextArea)
        _area = area
    End Sub
    Public ReadOnly Property HasSomethingSelected() As Boolean
        Get
            Return _area.SelectionLength > 0
        End Get
    End Property
    Public ReadOnly Property SelectionCollection() As List(Of ISelection)
        Get
            Dim l As New List(Of ISelection)
            If HasSomethingSelected Then
                Dim s As Integer = _area.ViewToDoc(_area.SelectionStart)
                l.Add(New DefaultSelection(s, _area.ViewToDoc(_area.SelectionStart + _area.SelectionLength) - s))
            End If
            Return l
        End Get
    End Property
    Friend ReadOnly Property SelectedText() As String
        Get
            If Not HasSomethingSelected Then Return String.Empty
            Dim s As ISelection = SelectionCollection(0)
            Return _area.Doc.GetText(s.Offset, s.Length)
        End Get
    End Property
    Public Sub ClearSelection()
        _area.Select(_area.SelectionStart + _area.SelectionLength, 0)
    End Sub
    Public Sub SetSelection(ByVal startPosition As TextLocation, ByVal endPosition As TextLocation)
        Dim s As Integer = _area.DocToView(_area.Doc.PositionToOffset(startPosition))
        Dim e As Integer = _area.DocToView(_area.Doc.PositionToOffset(endPosition))
        _area.Select(Math.Min(s, e), Math.Abs(e - s))
    End Sub
End Class
