' Draws a hex dump of the 32768-byte memory image extd.allmem, eight bytes per row, with each
' row's four-digit hex address, its bytes in hex and a character column. Painting goes to an
' off-screen bitmap, which resiz keeps at the control's size, and that bitmap is copied to the
' screen in one step. The top row comes from the parent's third control, a VScrollBar whose value
' counts rows of eight bytes. scrollto moves that bar and marks a run of bytes that stays
' highlighted only while the scroll row is unchanged.
Imports System.Text
Imports System.Windows.Forms
Imports System.Drawing
Imports vpwidget.globals
Imports vplib.globals
Imports Microsoft.VisualBasic

Public Class MemP
    Inherits DebItem
    ''' <summary>
    ''' Off-screen buffer; it starts at 1x1 and resiz replaces it on every resize.
    ''' </summary>
    Dim graph As Image = New Bitmap(1, 1)
    ''' <summary>
    ''' scoffset is the first address of the highlighted run and scendadr its length in bytes; a
    ''' length of zero means no highlight.
    ''' </summary>
    Dim scoffset, scendadr As Integer

    Public Sub New()
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        InitializeComponent()
    End Sub

    Public Overrides Sub updscroll(ByVal sender As Object, ByVal e As EventArgs)
        upd()
    End Sub

    Public Overrides Sub upd()
        Invalidate()
    End Sub

    ''' <summary>
    ''' a is the first byte and b the count to highlight; the bar takes row a \ 8, so the run begins
    ''' on the top visible row.
    ''' </summary>
    Public Sub scrollto(ByVal a As Integer, ByVal b As Integer)
        Dim vs As VScrollBar = Parent.Controls(2)
        vs.Value = a \ 8
        scoffset = a
        scendadr = b
        Invalidate()
    End Sub

    Private Sub doit(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim sc As Integer
        Dim nr As Integer
        Dim i, j, k As Integer
        Dim g As Graphics
        Try
            g = Graphics.FromImage(graph)

            g.Clear(Color.White)
            Dim sb As StringBuilder = New StringBuilder()
            sc = CType(Parent.Controls(2), VScrollBar).Value
            ' Scrolling to another row drops the highlight, because its rectangles are always laid
            ' out from the top of the view.
            If scoffset \ 8 <> sc Then scendadr = 0
            sc = sc * 8
            nr = (Height \ Font.Height) * 8
            ' Keeps the last row inside the image: with 20 visible rows (160 bytes) the top
            ' address is at most 32608.
            If sc + nr > 32768 Then
                sc = 32768 - nr
            End If
            Dim cl As Integer = 50
            Dim chrlft As Integer = 240
            Dim j1 As Integer = 0
            If scendadr > 0 Then
                Dim ammm As Graphics = extd.gfxnull
                Dim r1 As SizeF = ammm.MeasureString("00", Font)
                Dim r0 As SizeF = ammm.MeasureString("1", Font)
                ' The width of "00" minus that of "1" gives one hex digit's width; three of them
                ' match each "xx " entry.
                r1.Width -= r0.Width
                r1.Width *= 3
                Dim jcl As Single = cl + (scoffset Mod 8) * r1.Width

                For i = 0 To scendadr - 1
                    g.FillRectangle(Brushes.LightBlue, jcl, j1, r1.Width, r1.Height)
                    jcl += r1.Width
                    ' Wraps after the byte that ends a row: scrollto(13, 5) fills columns 5, 6 and
                    ' 7 of the top row, then columns 0 and 1 of the next.
                    If (scoffset + i + 1) Mod 8 = 0 Then
                        j1 += CInt(r1.Height)
                        jcl = cl
                    End If

                Next
                j1 = 0
            End If
            For i = 0 To (Height \ Font.Height) - 1
                Dim st As String = String.Format("{0:x4} ", sc)
                g.DrawString(st, Font, Brushes.Blue, 0, j1)
                sb.Length = 0
                For j = 0 To 7
                    sb.AppendFormat("{0:x2} ", extd.allmem(j + sc))
                Next
                g.DrawString(sb.ToString, Font, Brushes.Black, cl, j1)
                sb.Length = 0
                For j = 0 To 7
                    k = extd.allmem(j + sc)
                    ' Only bytes 33 to 139 are drawn as characters; all others, including the
                    ' space, show as ~.
                    If k > 32 And k < 140 Then
                        sb.AppendFormat("{0} ", vpwidget.globals.chr(k))
                    Else
                        sb.AppendFormat("~ ")
                    End If
                Next
                g.DrawString(sb.ToString, Font, Brushes.Green, chrlft, j1)
                sc += 8
                j1 += FontHeight
            Next
            g.FillRectangle(Brushes.Blue, 0, j1, Width, 50)
            e.Graphics.DrawImage(graph, 0, 0)
        Catch ex As Exception
            Tracer("in doit " & ex.Message, 0)
        Finally
            If g IsNot Nothing Then g.Dispose()
        End Try
    End Sub

    Public Overrides Sub resiz()
        Dim t As Image = graph
        Try
            ' The new bitmap is made before the old one is disposed, and it is kept at least 1x1
            ' because Bitmap rejects a zero size.
            graph = New Bitmap(Math.Max(1, Width), Math.Max(1, Height))
            t.Dispose()
        Catch ex As Exception
            Tracer("in resiz " & ex.Message, 0)
        End Try
    End Sub

    ''' <summary>
    ''' Left empty so the background is never erased before the bitmap is drawn; together with
    ''' AllPaintingInWmPaint this avoids flicker.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal pevent As PaintEventArgs)

    End Sub

    Private Sub resz(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
        resiz()
    End Sub

    Private Sub upbut(ByVal sender As Object, ByVal e As EventArgs) Handles updm.Click
        d.com.Sendcmd(5, True)
    End Sub
End Class
