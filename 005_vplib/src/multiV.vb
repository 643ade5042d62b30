' Draws a row of toggleable circles, each bound to one bit of an integer read through getFunc and
' written back through setFunc. _updateRect parses each label into a bit position and display text
' and sizes the row. _doMove hit-tests the pointer into a column index, which _doclick reads back
' from extd.hovmode to flip the matching bit. The arrays are filled only in _updateRect, so it
' must run before the click and paint methods that index them.
Imports vpwidget, vpwidget.widgetMgr
Imports System.Text.RegularExpressions

Public Class multiV
    Inherits wc

    Sub New()
        MyBase.New("", "", "", False, False)
    End Sub
    Dim alabels() As String
    Dim aindex() As Integer
    Dim bmask As Integer
    Public Overrides Function _updateRect(ByVal clip As Drawing.Rectangle, Optional ByVal recurse As Boolean = True) As Boolean
        If (nlabels = 0) Then
            scrR.Width = 1
            Return True
        End If
        ' Arrays hold nlabels+1 entries because the loops run 0 To nlabels inclusive; a label that
        ' fails the pattern keeps bit index 0 and no text.
        ReDim alabels(nlabels)
        ReDim aindex(nlabels)
        bmask = 0
        For i = 0 To nlabels
            Dim m = Regex.Match(labels(i), "^Name=(.*),val=(.*)")
            If m.Success Then
                aindex(i) = vali(m.Groups(1).Value)
                alabels(i) = m.Groups(2).Value
                ' bmask gathers every declared bit, so indices 0 and 2 give 5.
                bmask = bmask Or (1 << aindex(i))
            End If
        Next
        MyBase._updateRect(clip, recurse)
        Dim fs = fontP.Height * 2
        Dim sz = scrR.Height - fontP.Height - 2
        ' With nlabels 2, font height 10 and height 30: fs is 20, sz is 18, and the width is
        ' 3*20+18 = 78.
        scrR.Width = (1 + nlabels) * fs + sz
        Return True
    End Function
    Public Overrides Function _doMove(ByVal p As Drawing.Point) As moveres
        Dim res = MyBase._doMove(p)
        If res IsNot Nothing Then Return res
        If Not scrR.Contains(p) Then Return Nothing
        Dim fs = fontP.Height * 2
        Dim r As New Rectangle(scrR.X, scrR.Y, fs, scrR.Height)
        For i = 0 To nlabels
            If r.Contains(p) Then Return New moveres(Cursors.Hand, Me, i)
            r.Offset(fs, 0)
        Next
        Return Nothing
    End Function
    Private Function getIndex(ByVal idx As Integer) As Integer
        Return aindex(idx)
    End Function
    Public Overrides Sub _doclick(ByVal p As System.Drawing.Point)
        Dim val = CInt(getFunc.Invoke(vvarp, 1))
        ' Masking drops bits that no label owns; with val 7, mask 5 and hovered index 2, the
        ' stored value becomes 5 Xor 4 = 1.
        val = val And bmask
        val = val Xor (1 << getIndex(extd.hovmode))
        setFunc.Invoke(varp, val.ToString)
    End Sub
    Public Overrides Sub _PaintF(ByVal tgfx As Drawing.Graphics)
        If (nlabels = 0) Then Return
        Dim val = CInt(getFunc.Invoke(vvarp, 1))
        Dim fs = fontP.Height * 2
        Dim sz = scrR.Height - fontP.Height - 2
        Dim x = scrR.X + (fs \ 2)
        For i = 0 To nlabels
            Dim flag = (val And 1 << getIndex(i)) > 0
            If flag Then
                CheckCircle.draw(tgfx, br, x, scrR.Y + 2, sz)
            Else
                Using b As New SolidBrush(color2)
                    CheckCircle.draw(tgfx, b, x, scrR.Y + 2, sz)
                End Using
            End If
            x += fs
        Next
    End Sub
    Public Overrides Sub _Paint(ByVal tgfx As Drawing.Graphics)
        If (nlabels = 0) Then Return
        Dim val = CInt(getFunc.Invoke(vvarp, 1))
        Dim fs = fontP.Height * 2
        Dim sz = scrR.Height - fontP.Height - 2
        Dim x = scrR.X + (fs \ 2)
        For i = 0 To nlabels
            Dim flag As Boolean
            CheckCircle.drawctb(tgfx, flag, br, x, scrR.Y + 2, sz, alabels(i), fontP)
            x += fs
        Next
    End Sub
End Class
