' Divides its own area between two child controls, either stacked or side by side, with a
' five-pixel bar the user can drag. The split is kept as a distance over a maximum, so it scales
' when the control resizes. The setters fix that ratio, doResize turns it into pixel bounds and
' recurses into nested splitters, and the mouse handlers rewrite it while dragging. During a drag
' the resulting percentage is stored in mdbg.layouts under loc.
Imports gloString = System.String
Public Class mysplit
    Inherits System.Windows.Forms.UserControl

    Public WriteOnly Property panel2collapsed() As Boolean
        Set(ByVal value As Boolean)
            ' Only the flag is recorded here; the panels change on the next doResize call.
            If m_panel2collapsed = value Then Return
            m_panel2collapsed = value
        End Set
    End Property
    Private m_splitdist As Integer
    Private m_splitmax As Integer
    Private m_splitper As Integer
    Private m_splitpos As Integer

    Private m_dragging As Boolean
    Private m_vertical As Boolean
    Private m_panel2collapsed As Boolean

    Public panel1 As System.Windows.Forms.Control
    Public panel2 As System.Windows.Forms.Control
    Public loc As gloString
    ''' <summary>
    ''' The percentage is stored against the current extent, or over 100 if the control has no size
    ''' yet. For example, value 30 with Height 0 stores 30/100, and a later Height of 400 makes
    ''' doResize place the bar at 30*400\100 = 120.
    ''' </summary>
    Public WriteOnly Property splitper() As Integer
        Set(ByVal value As Integer)
            If m_vertical Then
                m_splitdist = If(Me.Height = 0, value, (value * Me.Height) \ 100)
                m_splitmax = If(Me.Height = 0, 100, Me.Height)
            Else
                m_splitdist = If(Me.Width = 0, value, (value * Me.Width) \ 100)
                m_splitmax = If(Me.Width = 0, 100, Me.Width)
            End If
        End Set
    End Property

    Private m_bar As Integer = 5
    Private m_halfbar As Integer = m_bar \ 2
    Public enab As Integer

    ''' <summary>
    ''' True places the panels side by side and splits along X; False stacks them and splits along
    ''' Y.
    ''' </summary>
    Public WriteOnly Property orientation() As Boolean
        Set(ByVal value As Boolean)
            m_vertical = Not value
        End Set
    End Property

    Private Sub mysplit_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        m_dragging = True
        If m_vertical Then
            ' The offset between the pointer and panel1's edge keeps the bar from jumping to the
            ' pointer on the first move.
            m_deltapos = panel1.Height - e.Y
        Else
            m_deltapos = panel1.Width - e.X
        End If
    End Sub
    Private m_deltapos As Integer
    Private Sub mysplit_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub mysplit_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If m_dragging Then
            mdbg.layoutdrag = True
            If m_vertical Then
                ' Setting the maximum to the current extent makes doResize use splitdist directly
                ' as pixels, and the layoutdrag flag around the call makes it save the percentage.
                m_splitdist = e.Y + m_deltapos
                m_splitmax = Me.Height
                doResize()
            Else
                m_splitdist = e.X + m_deltapos
                m_splitmax = Me.Width
                doResize()
            End If
            mdbg.layoutdrag = False
            Me.Invalidate()
        End If
        If m_vertical Then
            If Math.Abs(e.Y - 2 - panel1.Bottom) < 2 Then
            End If
            Me.Cursor = Cursors.HSplit
        Else
            If Math.Abs(e.X - 2 - panel1.Right) < 2 Then
            End If
            Me.Cursor = Cursors.VSplit
        End If
    End Sub

    Private Sub mysplit_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        m_dragging = False
    End Sub
    Public Sub doResize()
        ' does child sizing and locations for the splitter
        Dim panel1size As System.Drawing.Size
        Dim splitpix As Integer
        Dim pan1 As System.Windows.Forms.Control = panel1
        pan1 = Nothing
        Dim pan2 As System.Windows.Forms.Control = panel2
        pan2 = Nothing
        Try
            ' In collapsed mode panel1 takes the whole area and panel2 is hidden, so panel2 is
            ' neither positioned nor recursed into.
            If m_panel2collapsed Then
                panel1size = New System.Drawing.Size(Me.Width, Me.Height)
                panel1.Size = panel1size
                panel2.Visible = False
            Else
                panel2.Visible = True
                If m_vertical Then
                    panel1.Left = 0
                    panel1.Top = 0
                    panel1.Width = Me.Width
                    panel2.Left = 0
                    panel2.Width = Me.Width

                    ' The stored ratio is scaled to the current height, so splitdist 120 over a
                    ' maximum of 400 at height 600 gives 180; panel2 then starts after the bar.
                    splitpix = If(Me.Height = 0, 0, (m_splitdist * Me.Height) \ m_splitmax)
                    If mdbg.layoutdrag Then
                        ' The split is saved as a whole percentage, so 180 of 600 becomes 30.
                        mdbg.layouts.Item(loc) = (splitpix * 100) \ Me.Height
                    End If
                    panel1.Height = splitpix
                    panel2.Top = splitpix + m_bar
                    panel2.Height = Me.Height - panel2.Top
                Else

                    panel1.Left = 0
                    panel1.Top = 0
                    panel1.Height = Me.Height
                    panel2.Top = 0
                    panel2.Height = Me.Height
                    splitpix = If(Me.Width = 0, 0, (m_splitdist * Me.Width) \ m_splitmax)
                    If mdbg.layoutdrag Then
                        mdbg.layouts.Item(loc) = (splitpix * 100) \ Me.Width
                    End If
                    panel1.Width = splitpix
                    panel2.Left = splitpix + m_bar
                    panel2.Width = Me.Width - panel2.Left
                End If
                ' A nested splitter is laid out after its own bounds are set, so it works from its
                ' new size.
                If TypeOf panel2 Is mysplit Then
                    DirectCast(panel2, mysplit).doResize()
                End If

            End If
            If TypeOf panel1 Is mysplit Then
                DirectCast(panel1, mysplit).doResize()
            End If
        Catch ex As Exception
            Dim e = ex
        End Try
    End Sub

    Private Sub mysplit_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        If m_vertical Then
            ' The line sits inside the bar gap: with a bar of 5, halfbar is 2, so it is drawn two
            ' pixels past panel1's edge.
            e.Graphics.DrawLine(Pens.Gray, 0, panel1.Bottom + m_halfbar, Me.Width, panel1.Bottom + m_halfbar)
        Else
            e.Graphics.DrawLine(Pens.Gray, panel1.Right + m_halfbar, 0, panel1.Right + m_halfbar, Me.Height)
        End If
    End Sub
End Class
