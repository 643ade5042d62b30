Partial Public Class genEdit
    ''' <summary>
    ''' Shows the generator's wave (mgen.b, 601 samples of 0..255, the inverse of customEEnd) with
    ''' the samples at x 20..620. As the wave repeats, its end is also drawn left of x 20 and its
    ''' start right of x 620.
    ''' </summary>
    Private Sub customEStart()
        For i As Integer = 0 To 600
            pl(i) = New Point(i + 20, 255 - mgen.b(i))
        Next
        For i As Integer = 0 To 20
            pls(i).X = i
            plf(i).X = 620 + i
        Next
        ptssuppl()
        customE.Refresh()
    End Sub
End Class
