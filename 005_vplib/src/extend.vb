' loadHandler scans console output for a build-number banner. lsa_vertV is a legend widget that
' turns the mouse height into a bit row of the selected channel. Its move and paint overrides use
' the same row layout, and its paint and click overrides read the hover state held in vp.extd.
Imports vpwidget
Imports vp = vpwidget.globals
Imports System.Text.RegularExpressions

'==================================================================
Public Class loadHandler
    Inherits propgccHandler

    Sub New(ByVal o As Object)
        MyBase.New(o)
    End Sub


    Public Overrides Sub console(ByVal s As String)
        ' For example, "  Build System ... with build number 1234" captures 1234. Lines without
        ' this pattern are ignored.
        Dim m As Match = Regex.Match(s, "^\s*Build System.*with\s+build\s+number\s+(\S+)")
        If m.Success Then
            vp.d.lresult.build = m.Groups(1).Value
            fail(vp.d.lresult.build)
        End If
    End Sub

End Class


'==================================================================
Public Class lsa_vertV
    Inherits wc

    Sub New()
        MyBase.New("Legend of Selected Channel (Lined)", "lsa_vert", "legend line", False, False)
    End Sub
    Overrides Function _doMove(ByVal p As Point) As moveres
        _doMove = MyBase._doMove(p)
        If Not _doMove Is Nothing Then Exit Function
        If Not scrR.Contains(p) Then Exit Function
        If mygraph.selch Is Nothing Then Exit Function

        ' The height is split into 2*numbits+1 slots, and rows start one slot down and step two
        ' slots. With height 90, top 0 and 4 bits: dy=10, x0=10, step 20, and p.Y=55 gives
        ' CInt(2.25)=2. The index is passed through vp.inrange with bounds 0 and numbits-1.
        Dim dy As Double = scrR.Height / (mygraph.selch.bits.numbits * 2 + 1)
        Dim x0 As Double = scrR.Y + dy
        dy *= 2
        Dim ml As Integer = CInt((p.Y - x0) / dy)
        Return New moveres(Cursors.Hand, Me, vp.inrange(ml, 0, mygraph.selch.bits.numbits - 1))

    End Function

    Overrides Sub _doclick(ByVal p As Point)
        ' If hovmode is outside 0..numbits inclusive, the click goes to the base widget instead of
        ' the LSA click handler.
        If vp.extd.hovmode >= 0 AndAlso vp.extd.hovmode <= mygraph.numbits Then
            mygraph.tr.doLSAClick(vp.extd.hovmode)
        Else
            MyBase._doclick(p)
        End If
    End Sub

    Overrides Sub _PaintF(ByVal gfx As Graphics)
        If Not mygraph Is Nothing Then
            If mygraph.numch < 1 Then Exit Sub
            If Not vp.extd.hovctrl Is Me Then Exit Sub
            Dim dy As Double = scrR.Height / (mygraph.selch.bits.numbits * 2 + 1)
            Dim x0 As Double = scrR.Y + dy
            dy *= 2
            ' With the example from _doMove and hovmode 2, the 12-pixel circle is drawn at y 50.
            x0 += vp.extd.hovmode * dy
            gfx.DrawEllipse(Pens.White, scrR.X + 20, CInt(x0), 12, 12)
        End If
    End Sub

    Overrides Sub _Paint(ByVal gfx As Graphics)

        ' When there are no channels, neither the legend nor the hover circle is drawn.
        If mygraph.numch < 1 Then Return
        mygraph.tr.legendLSA(gfx, fontP, scrR, mygraph.selch)

    End Sub

End Class
