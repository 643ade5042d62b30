' Stand-in for the edit actions of the VPEdit.TextEditor control library (an outside library
' that cannot be had here): clipboard, undo and redo, and bookmarks, each run on a TextArea.
Imports VPEdit.TextEditor.Document

Namespace Actions

    Public Interface IEditAction
        Sub Execute(ByVal textArea As TextArea)
    End Interface

    Public Class Copy
        Implements IEditAction
        Public Sub Execute(ByVal textArea As TextArea) Implements IEditAction.Execute
            If textArea.SelectionManager.HasSomethingSelected Then Clipboard.SetText(textArea.SelectionManager.SelectedText)
        End Sub
    End Class

    Public Class Cut
        Implements IEditAction
        Public Sub Execute(ByVal textArea As TextArea) Implements IEditAction.Execute
            If Not textArea.SelectionManager.HasSomethingSelected Then Return
            Dim s As ISelection = textArea.SelectionManager.SelectionCollection(0)
            Clipboard.SetText(textArea.SelectionManager.SelectedText)
            textArea.Doc.Remove(s.Offset, s.Length)
            textArea.Caret.Offset = s.Offset
        End Sub
    End Class

    ''' <summary>Puts the clipboard text in place of the selection, or at the caret.</summary>
    Public Class Paste
        Implements IEditAction
        Public Sub Execute(ByVal textArea As TextArea) Implements IEditAction.Execute
            If Not Clipboard.ContainsText Then Return
            Dim t As String = TextArea.Normalize(Clipboard.GetText)
            Dim off As Integer = textArea.Caret.Offset, len As Integer = 0
            If textArea.SelectionManager.HasSomethingSelected Then
                Dim s As ISelection = textArea.SelectionManager.SelectionCollection(0)
                off = s.Offset : len = s.Length
            End If
            textArea.Doc.Replace(off, len, t)
            textArea.Caret.Offset = off + t.Length
        End Sub
    End Class

    Public Class Undo
        Implements IEditAction
        Public Sub Execute(ByVal textArea As TextArea) Implements IEditAction.Execute
            Dim off As Integer = textArea.Doc.Undo()
            If off >= 0 Then textArea.Caret.Offset = off
        End Sub
    End Class

    Public Class Redo
        Implements IEditAction
        Public Sub Execute(ByVal textArea As TextArea) Implements IEditAction.Execute
            Dim off As Integer = textArea.Doc.Redo()
            If off >= 0 Then textArea.Caret.Offset = off
        End Sub
    End Class

    ''' <summary>Sets or removes the bookmark on the caret's line.</summary>
    Public Class ToggleBookmark
        Implements IEditAction
        Public Sub Execute(ByVal textArea As TextArea) Implements IEditAction.Execute
            textArea.Doc.BookmarkManager.ToggleMarkAt(textArea.Caret.Line)
            textArea.MotherTextAreaControl.Gutter.Invalidate()
        End Sub
    End Class

    ''' <summary>Moves the caret to the start of the nearest earlier bookmark that fits,
    ''' going round to the last one from the top.</summary>
    Public Class GotoPrevBookmark
        Implements IEditAction
        Private fits As Predicate(Of Bookmark)
        Public Sub New(ByVal predicate As Predicate(Of Bookmark))
            fits = predicate
        End Sub
        Public Sub Execute(ByVal textArea As TextArea) Implements IEditAction.Execute
            Dim b As Bookmark = textArea.Doc.BookmarkManager.FindMark(textArea.Caret.Line, False, fits)
            If b IsNot Nothing Then textArea.Caret.Position = New TextLocation(0, b.LineNumber)
        End Sub
    End Class

    Public Class GotoNextBookmark
        Implements IEditAction
        Private fits As Predicate(Of Bookmark)
        Public Sub New(ByVal predicate As Predicate(Of Bookmark))
            fits = predicate
        End Sub
        Public Sub Execute(ByVal textArea As TextArea) Implements IEditAction.Execute
            Dim b As Bookmark = textArea.Doc.BookmarkManager.FindMark(textArea.Caret.Line, True, fits)
            If b IsNot Nothing Then textArea.Caret.Position = New TextLocation(0, b.LineNumber)
        End Sub
    End Class

End Namespace
