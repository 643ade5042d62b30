''' <summary>
''' Lists debugger watch variables from xd.wl, one font-height row each, with the name in the first
''' 70 pixels, the address from x 70 and the value from x 120. Painting goes to the offscreen bitmap
''' mybm, which resiz rebuilds when the row count changes, and the bitmap is then copied onto the
''' control. Clicking the address column scrolls the memory view to the variable. Clicking the value
''' column opens tb over that row, and pressing Enter or leaving the box sends the new value through
''' DoUpdateVar.
''' </summary>
Public Class watchP
    Inherits DebItem
    Private mybm As Image = New Bitmap(1, 1)
    Private currvar As vpwidget.DebuggerVar
    Private hoverrow As Int32
    Friend WithEvents tb As System.Windows.Forms.TextBox
    Public Sub New()
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.tb = New System.Windows.Forms.TextBox
        Me.tb.Visible = False
        Me.tb.Parent = Me
    End Sub

    Private Sub Enter_press(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tb.KeyDown
        ' Enter commits through the same path as losing focus.
        If e.KeyCode = Windows.Forms.Keys.Enter Then Enter_press(sender, CType(e, System.EventArgs))
    End Sub
    Private Sub Enter_press(ByVal sender As Object, ByVal e As System.EventArgs) Handles tb.Leave
        ' An edit already sent by Enter is not sent again when the box later loses focus.
        If Me.currvar.name Is Nothing Then Exit Sub
        xd.theDebugger.DoUpdateVar(Me.currvar.name, Me.tb.Text, xd.wl)
        Me.currvar = Nothing
        tb.Visible = False
    End Sub
    Public Overrides Sub upd()
        Me.Invalidate()
    End Sub
    Private Sub _doclick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        ' Row index from the click height; with a font height of 13, a click at Y = 30 selects row
        ' 2.
        Dim small As Int32 = e.Y \ Me.Font.Height
        Dim vl As vpwidget.DebuggerVars = xd.wl
        If e.X < 70 Then
            tb.Visible = False
        ElseIf e.X < 120 Then
            tb.Visible = False
            If small >= vl.ll.Count Then Exit Sub
            With vl.ll(small)
                ' A hub of -1 means the variable has no memory location to scroll to.
                If .hub > -1 Then
                    CType(xd.theMem, MemP).scrollto(.hub, .length)
                End If
            End With
        Else
            If small >= vl.ll.Count Then Exit Sub
            tb.Visible = True
            ' Remembering the variable here lets the commit handler name it after the box is
            ' edited.
            Me.currvar = vl.ll(small)
            tb.Location = New Point(120, small * Me.Font.Height)
            tb.Size = New Size(Me.Width - 120, Me.Font.Height)
            tb.Text = Me.currvar.value
            tb.Focus()
            tb.AcceptsReturn = False
        End If
        vl = Nothing
    End Sub
    Private Sub mouseMoveW(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Me.Cursor = Windows.Forms.Cursors.Default
    End Sub
    Private Sub _myPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Try
            Dim vl As vpwidget.DebuggerVars = xd.wl
            Dim curh As Int32 = vl.ll.Count * Me.FontHeight
            ' A change in the number of variables resizes the bitmap before drawing.
            If curh <> Me.mybm.Height Then Me.resiz()
            Dim g As Graphics = Graphics.FromImage(Me.mybm)
            g.Clear(Color.White)
            Dim w As Int32
            Dim y As Int32
            For Each i As vpwidget.DebuggerVar In vl.ll
                ' An exception on one row is swallowed, so the remaining rows are still drawn.
                Try
                    Using sf As New StringFormat()
                        sf.Trimming = StringTrimming.EllipsisCharacter
                        ' Names are clipped to the 70-pixel column with an ellipsis; w stays 0.
                        Dim r As New Rectangle(w, y, 70 - w, Me.Font.Height)
                        g.DrawString(i.name, Me.Font, Brushes.Black, r, sf)
                    End Using
                    g.DrawString(i.address, Me.Font, Brushes.Blue, 70, y)
                    g.DrawString(i.value, Me.Font, Brushes.Red, 120, y)
                    y += Me.Font.Height
                Catch
                End Try
            Next
            vl = Nothing
            g.Dispose()
            e.Graphics.DrawImage(Me.mybm, 0, 0)
        Catch ex As Exception
            vpwidget.globals.Tracer("xp paint " & ex.Message, 0)
        End Try
    End Sub
    Public Overrides Sub newfw()
        resiz()
    End Sub
    Public Overrides Sub resiz()
        Try
            Dim oldbm As Image = Me.mybm
            Dim bmw As Int32 = Math.Max(Me.Parent.Width, 1)
            Dim bmh As Int32 = Math.Max(1, xd.wl.ll.Count * Me.FontHeight)
            ' bmw differs from the parent width only when the parent is zero wide, so a list
            ' taller than its parent narrows the bitmap by 22 pixels. For example, a 300 by 200
            ' parent with 260 pixels of rows gives a width of 278.
            If bmh > Me.Parent.Height And bmw = Me.Parent.Width Then
                bmw -= 22
            End If
            Me.mybm = New Bitmap(bmw, bmh)
            Me.Size = Me.mybm.Size
            ' The old bitmap is disposed only after its replacement is assigned.
            oldbm.Dispose()
        Catch ex As Exception
            vpwidget.globals.Tracer("xp resize " & ex.Message, 0)
        End Try
    End Sub
    ''' <summary>
    ''' Left empty so that the background is never erased, since every paint covers the control with
    ''' the bitmap.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
    End Sub
End Class
