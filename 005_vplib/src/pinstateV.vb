' Paints the selected graph channel's integer value as two columns of 16 bars, bits 0 to 15 on the
' left from the top and bits 31 to 16 on the right, red when set and blue when clear.
Imports vpwidget
Public Class pinstateV : Inherits wc

    Sub New()
        MyBase.New( _
            "Pin State Display", _
            "User selectable depends on binary", _
            "Binary Graph Display", False, False)
    End Sub
    Private Sub hilo(ByVal tgfx As Graphics, _
        ByVal chstate As Integer, ByVal bit As Integer, _
        ByVal rect As Rectangle)

        Dim j As Integer = 1 << bit
        If (chstate And j) <> 0 Then
            tgfx.FillRectangle(Brushes.Red, rect)
        Else
            tgfx.FillRectangle(Brushes.Blue, rect)
        End If

    End Sub
    Public Overrides Sub _PaintF(ByVal tgfx As System.Drawing.Graphics)
        _Paint(tgfx)
    End Sub
    Public Overrides Sub _Paint(ByVal tgfx As System.Drawing.Graphics)
        Dim i, iys, j As Integer
        Dim left, right As Integer
        Dim ystart As Double
        Dim iysd As Double
        Dim w As Integer = scrP(1).X - scrP(0).X
        ' The height less one column width is split into 19 pitches, and each bar is half a pitch
        ' tall, e.g. height 400 and width 20 give a pitch of 20 and a bar of 10.
        iysd = (scrP(1).Y - scrP(0).Y - w) / 19
        iys = iysd / 2

        ystart = scrP(0).Y
        left = scrP(0).X
        right = scrP(2).X

        Dim vi As Integer = 0
        Dim vir As Integer = 31

        If mygraph Is Nothing Then Exit Sub
        If mygraph.numch < 1 Then Exit Sub

        j = mygraph.selch.ext.getint
        For i = 0 To 19
            ' Of the 20 slots, 8 to 11 are left empty as a gap, so exactly 16 slots consume bits.
            If i < 8 Or i > 11 Then
                hilo(tgfx, j, vi, New Rectangle(left, ystart, w, iys))
                hilo(tgfx, j, vir, New Rectangle(right, ystart, w, iys))
                vi += 1
                vir -= 1
            End If
            ystart += iysd
        Next

    End Sub

End Class
