Imports System.Text.RegularExpressions
Imports VPEdit.TextEditor
Imports VPEdit.TextEditor.Document

''' <summary>
''' The editor's find and replace dialog. One form serves one editor and is hidden, not closed,
''' so the last search text stays in LookFor for the incremental (F3) searches.
''' </summary>
Public Class FindAndReplaceForm
    Inherits System.Windows.Forms.Form

    Private editor As TextEditorControl
    Private WithEvents txtLookFor As New TextBox
    Private txtReplaceWith As New TextBox
    Private lblReplaceWith As New Label
    Private chkMatchCase As New CheckBox
    Private chkMatchWholeWord As New CheckBox
    Private WithEvents btnFindNext As New Button
    Private WithEvents btnFindPrevious As New Button
    Private WithEvents btnReplace As New Button
    Private WithEvents btnReplaceAll As New Button
    Private WithEvents btnClose As New Button

    Public Sub New()
        Dim lblLookFor As New Label
        Me.SuspendLayout()
        lblLookFor.Text = "Find what:"
        lblLookFor.SetBounds(8, 11, 80, 20)
        txtLookFor.SetBounds(90, 8, 220, 20)
        lblReplaceWith.Text = "Replace with:"
        lblReplaceWith.SetBounds(8, 37, 80, 20)
        txtReplaceWith.SetBounds(90, 34, 220, 20)
        chkMatchCase.Text = "Match case"
        chkMatchCase.SetBounds(90, 60, 110, 20)
        chkMatchWholeWord.Text = "Match whole word"
        chkMatchWholeWord.SetBounds(200, 60, 130, 20)
        btnFindNext.Text = "Find next"
        btnFindNext.SetBounds(320, 6, 100, 23)
        btnFindPrevious.Text = "Find previous"
        btnFindPrevious.SetBounds(320, 32, 100, 23)
        btnReplace.Text = "Replace"
        btnReplace.SetBounds(320, 58, 100, 23)
        btnReplaceAll.Text = "Replace all"
        btnReplaceAll.SetBounds(320, 84, 100, 23)
        btnClose.Text = "Close"
        btnClose.SetBounds(320, 110, 100, 23)
        Me.Controls.AddRange(New Control() {lblLookFor, txtLookFor, lblReplaceWith, txtReplaceWith, chkMatchCase, chkMatchWholeWord,
                                            btnFindNext, btnFindPrevious, btnReplace, btnReplaceAll, btnClose})
        Me.AcceptButton = btnFindNext
        Me.CancelButton = btnClose
        Me.ClientSize = New Size(428, 140)
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' The text searched for; the incremental searches reuse it.
    ''' </summary>
    Public Property LookFor() As String
        Get
            Return txtLookFor.Text
        End Get
        Set(ByVal value As String)
            txtLookFor.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Shows the form for editor, owned by owner. A selection within one line becomes the search
    ''' text. The replace fields are shown only in replace mode.
    ''' </summary>
    Public Sub ShowFor(ByVal owner As Form, ByVal editor As TextEditorControl, ByVal replaceMode As Boolean)
        Me.editor = editor
        With editor.ActiveTextAreaControl.SelectionManager
            If .HasSomethingSelected Then
                Dim s As ISelection = .SelectionCollection(0)
                Dim t As String = editor.Text.Substring(s.Offset, s.Length)
                If t.IndexOfAny(New Char() {ChrW(13), ChrW(10)}) < 0 Then LookFor = t
            End If
        End With
        lblReplaceWith.Visible = replaceMode
        txtReplaceWith.Visible = replaceMode
        btnReplace.Visible = replaceMode
        btnReplaceAll.Visible = replaceMode
        Me.Text = If(replaceMode, "Find and replace", "Find")
        If Not Me.Visible Then
            If owner IsNot Nothing Then Me.Owner = owner
            Me.Show()
        End If
        Me.Activate()
        txtLookFor.Focus()
        txtLookFor.SelectAll()
    End Sub

    Private Function pattern() As Regex
        Dim p As String = Regex.Escape(LookFor)
        If chkMatchWholeWord.Checked Then p = "\b" & p & "\b"
        Return New Regex(p, If(chkMatchCase.Checked, RegexOptions.None, RegexOptions.IgnoreCase))
    End Function

    ''' <summary>
    ''' Selects the next match after the caret, or with searchBackward the last one before the
    ''' selection, going round the end of the text. With nothing found, messageIfNotFound is shown
    ''' unless it is Nothing. With no search text the form is shown instead; viaF3 only says that
    ''' the search came from a key rather than from this form. Returns True when a match was
    ''' selected.
    ''' </summary>
    Public Function FindNext(ByVal viaF3 As Boolean, ByVal searchBackward As Boolean, ByVal messageIfNotFound As String) As Boolean
        If editor Is Nothing Then Return False
        If LookFor = String.Empty Then
            If viaF3 Then ShowFor(Me.Owner, editor, txtReplaceWith.Visible)
            Return False
        End If
        Dim text As String = editor.Text
        Dim area As TextAreaControl = editor.ActiveTextAreaControl
        Dim m As Match = Nothing
        If searchBackward Then
            Dim limit As Integer = area.Caret.Offset
            If area.SelectionManager.HasSomethingSelected Then limit = area.SelectionManager.SelectionCollection(0).Offset
            Dim all As MatchCollection = pattern().Matches(text)
            For Each c As Match In all
                If c.Index < limit Then m = c
            Next
            If m Is Nothing AndAlso all.Count > 0 Then m = all(all.Count - 1)
        Else
            m = pattern().Match(text, Math.Min(area.Caret.Offset, text.Length))
            If Not m.Success Then m = pattern().Match(text)
            If Not m.Success Then m = Nothing
        End If
        If m Is Nothing Then
            If messageIfNotFound IsNot Nothing Then MessageBox.Show(messageIfNotFound, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If
        Dim d As IDocument = editor.Document
        area.SelectionManager.SetSelection(d.OffsetToPosition(m.Index), d.OffsetToPosition(m.Index + m.Length))
        area.CenterViewOn(d.OffsetToPosition(m.Index).Y, 2)
        area.Caret.UpdateCaretPosition()
        Return True
    End Function

    Private Sub btnFindNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFindNext.Click
        FindNext(False, False, "Search text not found.")
    End Sub

    Private Sub btnFindPrevious_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFindPrevious.Click
        FindNext(False, True, "Search text not found.")
    End Sub

    ''' <summary>
    ''' Replaces the selection when it is a match, then moves on to the next match.
    ''' </summary>
    Private Sub btnReplace_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReplace.Click
        If editor Is Nothing OrElse LookFor = String.Empty Then Return
        With editor.ActiveTextAreaControl.SelectionManager
            If .HasSomethingSelected Then
                Dim s As ISelection = .SelectionCollection(0)
                Dim m As Match = pattern().Match(editor.Text, s.Offset)
                If m.Success AndAlso m.Index = s.Offset AndAlso m.Length = s.Length Then
                    editor.BeginUpdate()
                    editor.Document.Remove(s.Offset, s.Length)
                    editor.Document.Insert(s.Offset, txtReplaceWith.Text)
                    editor.EndUpdate()
                    editor.ActiveTextAreaControl.Caret.Offset = s.Offset + txtReplaceWith.Text.Length
                End If
            End If
        End With
        FindNext(False, False, "Search text not found.")
    End Sub

    ''' <summary>
    ''' Replaces every match, as one removal and one insertion of the span from the first match to
    ''' the last, and tells how many were replaced.
    ''' </summary>
    Private Sub btnReplaceAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReplaceAll.Click
        If editor Is Nothing OrElse LookFor = String.Empty Then Return
        Dim text As String = editor.Text
        Dim all As MatchCollection = pattern().Matches(text)
        If all.Count > 0 Then
            Dim first As Integer = all(0).Index
            Dim last As Match = all(all.Count - 1)
            Dim span As String = text.Substring(first, last.Index + last.Length - first)
            Dim replaced As String = pattern().Replace(span, txtReplaceWith.Text.Replace("$", "$$"))
            editor.BeginUpdate()
            Try
                editor.Document.Remove(first, span.Length)
                editor.Document.Insert(first, replaced)
            Finally
                editor.EndUpdate()
            End Try
        End If
        MessageBox.Show(String.Format("{0} occurrence(s) replaced.", all.Count), Me.Text)
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Closing only hides the form, so it keeps its search text for the next use.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(ByVal e As FormClosingEventArgs)
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
        MyBase.OnFormClosing(e)
    End Sub
End Class
