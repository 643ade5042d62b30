Partial Public Class texted
    ''' <summary>
    ''' A terminal in the fixed-width font f (the default font when Nothing): one empty row, the
    ''' scroll bar, and the caret the size of a character cell. It paints itself and sends typed keys
    ''' to the device (tt_Paint, tt_KeyPress1).
    ''' </summary>
    Public Sub New(ByVal f As Font)
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint, True)
        BackColor = Color.White
        bft = If(f, New Font(FontFamily.GenericMonospace, 9))
        Font = bft
        lines = New List(Of linec) From {New linec}
        vs1 = New VScrollBar
        Using g As Graphics = CreateGraphics()
            Dim sz As SizeF = g.MeasureString(New String("M"c, 10), bft, 10000, StringFormat.GenericTypographic)
            cwid = sz.Width / 10
            linehgt = Math.Max(1, CInt(Math.Ceiling(bft.GetHeight(g))))
        End Using
        caretrect = New Rectangle(0, 0, Math.Max(1, CInt(cwid)), 2)
        AddHandler Paint, AddressOf tt_Paint
        AddHandler KeyPress, AddressOf tt_KeyPress1
    End Sub
End Class
