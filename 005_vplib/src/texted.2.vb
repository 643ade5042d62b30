Partial Public Class texted
    ''' <summary>
    ''' A terminal area in font f (the control's own font when Nothing): rows are f's height, and
    ''' every character is as wide as an "M" of f; keys typed into it go to the device.
    ''' </summary>
    Public Sub New(ByVal f As Font)
        If f IsNot Nothing Then Font = f
        bft = Font
        lines = New List(Of linec)
        vs1 = New VScrollBar
        linehgt = bft.Height
        cwid = vpwidget.globals.extd.gfxnull.MeasureString("M", bft, New PointF(0, 0), StringFormat.GenericTypographic).Width
        caretrect.Size = New Size(Math.Max(1, CInt(cwid)), 2)
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint, True)
        AddHandler Paint, AddressOf tt_Paint
        AddHandler KeyPress, AddressOf tt_KeyPress1
    End Sub
End Class
