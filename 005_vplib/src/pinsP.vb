' Shows a 32-pin chip diagram whose pins light up from the bits of the "PropLin" channel, looked
' up again on every newfw. upd reads the channel as an integer, using 0 when it is absent, and
' invalidates only when the value changes. Painting draws the whole picture into the off-screen
' bmp, sized by the Resize handler, and then copies it to the control in one call. Pins 0 to 15
' run down the left side and 31 to 16 down the right, so bit 31 sits opposite bit 0.
Imports vpwidget
Public Class pinsP : Inherits DebItem
    'Pin Number start at Zero bit

    Public state As Integer
    Public pname(31) As String
    Private img2 As Image
    Private ch As extch
    ''' <summary>
    ''' Starts at 1x1 so painting has a bitmap before the first resize.
    ''' </summary>
    Private bmp As Image = New Bitmap(1, 1)

    Public Sub New()
        ' Image.FromFile throws when the bitmap file is absent, so construction fails in that
        ' case.
        img2 = Image.FromFile(pcmb2(extd.plugindir, "extra", "pic8.bmp"))
    End Sub
    Private Sub uosresize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
        Try
            Dim x As Image = Me.bmp
            ' The replacement bitmap is never smaller than 1x1, and the old one is disposed only
            ' after the field points at the new one.
            Me.bmp = New Bitmap(Math.Max(1, Me.Width), Math.Max(1, Me.Height))

            x.Dispose()
        Catch ex As Exception
            Tracer("Pins Resize Error : " + ex.Message, 0)
        End Try
    End Sub
    ''' <summary>
    ''' Left empty so the background is not erased before drawpic, which clears and redraws the
    ''' whole bitmap.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal pevent As PaintEventArgs)
    End Sub

    Public Overrides Sub newfw()

        'get the pic attribute
        ch = d.dat.lookup("PropLin", False)
    End Sub
    Public Overrides Sub upd()
        Dim c As Integer
        If ch Is Nothing Then
            c = 0
        Else
            c = ch.getint
        End If
        If c = state Then Exit Sub
        state = c
        Invalidate()
    End Sub
    Private Sub drawpic(ByVal tgfx As Graphics)
        Dim d As Integer
        Dim f As Font
        Dim w As Integer = mpins.Width
        d = mpins.Height
        ' Sizes come from mpins, not from the control; below 10 pixels in either direction nothing
        ' is drawn, not even the blit.
        If w < 10 Or d < 10 Then Exit Sub

        ' The font size is a height over 18, clamped to 1 to 10, so a height of 180 gives 10 and
        ' 90 gives 5.
        f = New Font(Me.Font.Name, Math.Max(1, Math.Min(10, d \ 18)))
        Dim j, space, iy, ih, xl, xo As Integer
        Dim sfl, sfr As StringFormat
        'pic graphic is an image
        'need to figure out where the pins are
        Dim gx, xpr As Integer
        ' For a width of 160 the body spans x 40 to 120, left pads start at 20 and right pads at
        ' 130, both 10 wide. Left labels start at 40, and right labels end at 119 because they are
        ' right-aligned.
        gx = w * 2 \ 8
        xpr = w * 6 \ 8
        space = d \ 20
        '-- New stuff
        xl = w \ 8
        Dim gpr As Integer = (w * 2) \ 8
        ih = (gpr - xl) \ 2
        xo = (w * 7 \ 8) - ih

        Dim gpl As Integer = (w * 6 \ 8) - 1

        Dim iyo, iys As Integer
        ' Each row is 1/17 of the height; pads are centred on the label line by starting half a
        ' pad height above it.
        iys = d \ 17
        iyo = iys
        iy = iyo - space \ 2

        sfl = New StringFormat
        sfr = New StringFormat
        sfl.LineAlignment = StringAlignment.Center
        sfr.LineAlignment = StringAlignment.Center
        sfr.Alignment = StringAlignment.Far
        Using g As Graphics = Graphics.FromImage(Me.bmp)
            With g

                .Clear(Color.White)
                .DrawRectangle(Pens.Black, gx, iys \ 2, xpr - gx, iys * 16 - 0)
                For j = 0 To 15
                    ' Any set bit makes the And nonzero, which VB treats as True.
                    If state And (1 << j) Then
                        .FillRectangle(Brushes.Red, xl, iy, ih, space)
                    Else
                        .DrawRectangle(Pens.Black, xl, iy, ih, space)
                    End If
                    .DrawString(j.ToString, f, Brushes.Blue, gpr, iyo, sfl)

                    'Do right hand side
                    If state And 1 << 31 - j Then
                        .FillRectangle(Brushes.Red, xo, iy, ih, space)
                    Else
                        .DrawRectangle(Pens.Black, xo, iy, ih, space)
                    End If
                    .DrawString((31 - j).ToString, f, Brushes.Blue, gpl, iyo, sfr)

                    iyo += iys
                    iy += iys
                Next


                'add the pic logo
                .DrawImage(img2, w * 3 \ 8, d * 2 \ 8, w \ 4, w \ 4)

            End With
        End Using
        f.Dispose()
        sfl.Dispose()
        sfr.Dispose()

        tgfx.DrawImage(Me.bmp, 0, 0)
    End Sub

    Private Sub uos(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
        Handles MyBase.Paint
        Try
            drawpic(e.Graphics)
        Catch ex As Exception
            Tracer("Pins Paint Error : " + ex.Message, 0)
        End Try

    End Sub

    ''' <summary>
    ''' Draws the same 32 pins with x and y roles swapped, labelled 1 to 32, directly on tgfx
    ''' without the off-screen bitmap.
    ''' </summary>
    Private Sub DP2(ByVal tgfx As Graphics)
        Dim f As Font
        Dim d As Integer = mpins.Height
        Dim w As Integer = mpins.Width
        f = New Font(Me.Font.Name, d \ 8)
        Dim j, space, iy, ih, xr, xo, iyo, iys As Integer
        Dim sf As StringFormat
        'pic graphic is an image
        'need to figure out where the pins are
        Dim gx, xpr As Integer
        gx = d * 2 \ 8
        xpr = d * 6 \ 8
        space = d \ 10
        ih = space
        xo = d \ 8
        '-- New stuff
        Dim gpr As Integer = d * 2 \ 8
        xr = (d * 7 \ 8) - space
        Dim gpl As Integer = (d * 5 \ 8) - 1
        iys = w \ 17
        iyo = iys
        iy = iyo - ih \ 2
        sf = New StringFormat
        sf.Alignment = StringAlignment.Center
        With tgfx
            .DrawRectangle(Pens.Black, iys \ 2, gx, iys * 16, xpr - gx)
            For j = 0 To 15
                If state And (1 << j) Then
                    .FillRectangle(Brushes.Red, iy, xo, ih, space)
                Else
                    .DrawRectangle(Pens.Black, iy, xo, ih, space)
                End If
                .DrawString((1 + j).ToString, f, Brushes.Blue, iyo, gpr, sf)

                'Do right hand side
                If state And 1 << 31 - j Then
                    .FillRectangle(Brushes.Red, iy, xr, ih, space)
                Else
                    .DrawRectangle(Pens.Black, iy, xr, ih, space)
                End If
                .DrawString((32 - j).ToString, f, Brushes.Blue, iyo, gpl, sf)

                iyo += iys
                iy += iys
            Next

            'add the pic logo
            .DrawImage(img2, w \ 2, d * 3 \ 8, d \ 4, d \ 4)
        End With
    End Sub

End Class
