' Draws an XY plot, with channel 1 on the horizontal axis and channel 0 on the vertical axis, and
' does nothing with fewer than two channels. _doGrid sets the grid rectangle inside scrR.
' drawGraph fills pts from samples leftx to rightx, clamped to that grid, and joins them with a
' red line.
Imports System.Drawing
Imports System.Windows.Forms
Imports Microsoft.VisualBasic

Public Class xyV : Inherits vpwidget.baseGraphV
    Public Sub New()
        MyBase.New("XY", "Space Views", "xypos", True, True)
    End Sub
    Public Overrides Sub _doGrid(g As System.Drawing.Graphics)
        'virtual to do special grid
        If mygraph.numch < 2 Then Return
        Dim ptextoffset As Integer = fontP.Height
        ' With a font height of 12, the grid starts 24 pixels right of scrR and is 27 narrower and
        ' 12 shorter.
        grid.X = scrR.X + ptextoffset * 2
        grid.Y = scrR.Y
        grid.Width = scrR.Width - ptextoffset * 2 - 3
        grid.Height = scrR.Height - ptextoffset
        drawChX(g, 1)   'horizontal
        drawChY(g, 0, -1) 'vertical
    End Sub

    Public Overrides Sub drawGraph(ByVal tgfx As System.Drawing.Graphics)
        If mygraph.numch < 2 Then Return 'doesn't need inrange 
        Try
            Dim g As vpwidget.graphV = mygraph
            ' pts is reallocated only when its length differs from xl + 1.
            If pts.Length - 1 <> g.xl Then
                ReDim pts(g.xl)
            End If
            Dim xstep, xo, ystep, yo As Double
            getxfactors(xstep, xo, grid.Width, grid.Left + grid.Width \ 2, g.ch(1))

            For i As Integer = g.leftx To g.rightx
                pts(i - g.leftx).X = vpwidget.globals.inrange(mygraph.ch(1).forx(i) * xo + xstep, grid.Left, grid.Right)
                pts(i - g.leftx).Y = vpwidget.globals.inrange(vscroffset(0) - mygraph.ch(0).forx(i) * vscrscale(0), grid.Top, grid.Bottom)
            Next
            tgfx.DrawLines(Pens.Red, pts)
        Catch
        End Try
    End Sub
    Public Overrides Function gettooltip(x As Integer, y As Integer) As String
        Return String.Empty
    End Function
End Class
