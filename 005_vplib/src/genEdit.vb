' Lets the user draw a custom waveform for a generator object and edit its voltage and frequency
' settings. Left-button drags on customE fill the 601-point curve pl, joining successive mouse
' samples with straight segments, and customEEnd turns that curve into byte values in mgen.b. OK,
' Update and Load then push those bytes into device memory through updateGen, while Save writes
' them to a file. The text boxes are checked when they lose focus, sent to channels 2 to 4, and
' redisplayed from those channels by disptxt, with nosend suppressing the Leave handler while text
' is being set.
Imports vpwidget.globals
Public Class genEdit
    ''' <summary>
    ''' pl holds one point per drawable column, indexed by X minus 20, so indices 0 to 600 cover X
    ''' 20 to 620. pls and plf mirror the Y values of the last and first 21 columns for the gray
    ''' overlay traces. op is the previous sample and mdwn is true while the left button is held.
    ''' </summary>
    Dim pl(600), pls(20), plf(20) As Point, op As Point, mdwn As Boolean
    Public mgen As generator
    Dim vmax, vmin, vofs, vamp, vfrq, vprd As Double
    Dim nosend As Boolean
    Public Sub New(ByVal g As generator)


        InitializeComponent()
        ' The 640 by 256 size matches the coordinates used in show and CustomE_Paint, so each Y
        ' from 0 to 255 maps to one byte level.
        customE.Width = 640 : customE.Height = 256
        mgen = g
        disptxt()
        customEStart()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        updateGen()
        customEEnd()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        customEEnd()
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    Private Sub CustomE_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles customE.MouseDown
        Dim bc As Integer = e.Button And Windows.Forms.MouseButtons.Left
        If bc > 0 Then
            show(e.Location)
            mdwn = True
        End If

    End Sub
    ''' <summary>
    ''' Handles a sample only when Y is in 0 to 255 and clamps X into 20 to 620. On MouseDown mdwn
    ''' is still false, so the first point only sets op and does not join up with a stale point from
    ''' an earlier drag.
    ''' </summary>
    Private Sub show(ByVal pt As Point)
        If pt.Y >= 0 And pt.Y < 256 Then
            If pt.X < 20 Then
                pt.X = 20
            ElseIf pt.X > 620 Then
                pt.X = 620
            End If

            pl(pt.X - 20) = pt
            If mdwn Then
                ' Equal X values skip interpolation, which keeps spline from dividing by a zero
                ' width.
                If pt.X > op.X Then
                    spline(op.X - 20, pt.X - 20, op.Y, pt.Y)
                ElseIf op.X > pt.X Then
                    spline(pt.X - 20, op.X - 20, pt.Y, op.Y)
                End If

            End If
            op = pt
            ptssuppl()
            customE.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Fills columns i1 to i2 by linear interpolation, which requires i2 &gt; i1. For i1=0, i2=4,
    ''' y1=0 and y2=100, column 2 gets 2/4*0 + 2/4*100 = 50, and assigning the result to an Integer
    ''' rounds it.
    ''' </summary>
    Private Sub spline(ByVal i1 As Integer, ByVal i2 As Integer, ByVal y1 As Integer, ByVal y2 As Integer)
        Dim i As Integer, wdth As Integer
        wdth = i2 - i1
        For i = 0 To wdth
            pl(i + i1).Y = (wdth - i) / wdth * y1 + i / wdth * y2
        Next
    End Sub

    Private Sub CustomE_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles customE.MouseMove
        Dim bc As Integer = e.Button And Windows.Forms.MouseButtons.Left
        If bc > 0 Then
            show(e.Location)
        End If
    End Sub

    Private Sub CustomE_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles customE.MouseUp
        mdwn = False
    End Sub
    Private Sub CustomE_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles customE.Paint
        Dim g As Graphics = e.Graphics
        ' Exceptions thrown while drawing are ignored, so a failed paint leaves the box partly
        ' drawn and does not raise an error.
        Try
            g.DrawLine(Pens.Gray, 0, 128, 640, 128)
            g.DrawLine(Pens.Gray, 20, 0, 20, 256)
            g.DrawLine(Pens.Gray, 620, 0, 620, 256)
            g.DrawLines(Pens.Black, pl)
            g.DrawLines(Pens.Gray, pls)
            g.DrawLines(Pens.Gray, plf)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Inverts Y so the top of the box is the highest level: Y=0 gives 255, Y=255 gives 0, and
    ''' Y=128 gives 127.
    ''' </summary>
    Private Sub customEEnd()

        Dim i As Integer
        For i = 0 To 600
            mgen.b(i) = 255 - pl(i).Y
        Next
    End Sub
    Private Sub ptssuppl()
        Dim i As Integer
        For i = 0 To 20
            pls(i).Y = pl(580 + i).Y
            plf(i).Y = pl(i).Y
        Next
    End Sub
    Private Sub loadB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles loadB.Click
        ' Reloads the curve from the newly loaded generator and pushes it to the device straight
        ' away.
        mgen.load(getFile(extd.datadir, mgen.genfile, "*.gen", True))
        customEStart()
        updateGen()
    End Sub


    Private Sub saveB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles saveB.Click
        ' Copies the drawing into mgen.b first, so the saved file matches what is on screen.
        Me.customEEnd()
        mgen.save(savefile(extd.datadir, mgen.genfile, "*.gen" + Chr(0) + ".gen", True))

    End Sub

    Private Sub updateB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UpdateB.Click
        updateGen()
    End Sub

    Private Sub updateGen()
        Dim ptr As Integer
        ' boffset is shifted left by 2, which multiplies it by 4, so boffset 10 puts ptr 40 bytes
        ' past varptr.
        ptr = d.cfg.varptr + (d.dat.lookup("dspbuf", True).boffset << 2)
        Me.customEEnd()
        ' The order is fixed: 2 is written at ptr, then 600 values of mgen.b are written from
        ' ptr+12, then 4 is written at ptr.
        extd.send(ptr, 2, True)
        extd.send(ptr + 12, Me.mgen.b, 600, False, True)
        extd.send(ptr, 4, True)
    End Sub


    Private Sub CustomMsg(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'don't forget to clear the pointer in the main form to this form.
        mpscope.geneditD = Nothing
    End Sub
    'this function allows the form to pick up which other control has focus and capture special keys.
    'it also resets it in the case of the enter key.
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Walks down nested container controls to reach the innermost focused control.
        Dim c As Windows.Forms.Control = Me.ActiveControl
        While (Not c Is Nothing AndAlso (c.GetType().IsSubclassOf(GetType(System.Windows.Forms.ContainerControl)))) : c = CType(c, Windows.Forms.ContainerControl).ActiveControl : End While
        If TypeOf (c) Is System.Windows.Forms.TextBox Then
            Select Case keyData
                Case Keys.Enter
                    Dim tb As Windows.Forms.TextBox = CType(c, Windows.Forms.TextBox)
                    If tb.Multiline And tb.AcceptsReturn Then
                        Return MyBase.ProcessCmdKey(msg, keyData)
                    Else
                        'load focus back to start
                        Me.Controls(0).Focus()
                        Return True
                    End If
            End Select
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)

    End Function

    Private Sub Textbox1_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles max.Leave, min.Leave, ofs.Leave, amp.Leave, frq.Leave, prd.Leave
        ' nosend is true while disptxt or the error path below rewrites the box text.
        If nosend Then Exit Sub
        Dim tb As Windows.Forms.TextBox = CType(sender, TextBox)
        Dim v As Double = vpwidget.globals.val(tb.Text), oval As Double
        Try
            Select Case tb.Name
                Case "max"
                    oval = vmax
                    ' Max may reach 5 when min is 0 or above, but only 1.5 when min is negative.
                    ' For example, vmin=0.5 and v=2.5 give vamp=2 and vofs=1.5.
                    If vmin >= 0 And v > 5 Then Throw New Exception("max voltage must be <= 5")
                    If vmin < 0 And v > 1.5 Then Throw New Exception("max voltage must be <= 1.5")
                    If v <= vmin Then Throw New Exception("max voltage must be > min voltage")
                    vmax = v
                    vamp = vmax - vmin
                    vofs = (vmax + vmin) / 2
                    extd.sendStrToCh(d.dat.ch(4), vamp.ToString)
                    extd.sendStrToCh(d.dat.ch(3), vofs.ToString)

                Case "min"
                    oval = vmin
                    If vmax <= 1.5 And v < -1.5 Then Throw New Exception("min voltage must be >= -1.5")
                    If vmax > 1.5 And v < 0 Then Throw New Exception("min voltage must be >= 0 (positive)")
                    If v >= vmax Then Throw New Exception("min voltage must be < max voltage")
                    vmin = v
                    vamp = vmax - vmin
                    vofs = (vmax + vmin) / 2
                    extd.sendStrToCh(d.dat.ch(4), vamp.ToString)
                    extd.sendStrToCh(d.dat.ch(3), vofs.ToString)

                Case "amp"
                    oval = vamp
                    ' Accepts either the range -1.5 to 1.5 or the range 0 to 4.7, measured from
                    ' the current offset.
                    If Not ((vofs - v / 2 >= -1.5 And vofs + v / 2 <= 1.5) Or (vofs - v / 2 >= 0 And vofs + v / 2 <= 4.7)) Then Throw New Exception("amplitude out of range!")
                    vamp = v
                    vmax = vofs + vamp / 2
                    vmin = vofs - vamp / 2
                    extd.sendStrToCh(d.dat.ch(4), vamp.ToString)
                    extd.sendStrToCh(d.dat.ch(3), vofs.ToString)

                Case "ofs"
                    oval = vofs
                    If Not ((v - vamp / 2 >= -1.5 And v + vamp / 2 <= 1.5) Or (v - vamp / 2 >= 0 And v + vamp / 2 <= 4.7)) Then Throw New Exception("amplitude out of range!")
                    vofs = v
                    vmax = vofs + vamp / 2
                    vmin = vofs - vamp / 2
                    extd.sendStrToCh(d.dat.ch(4), vamp.ToString)
                    extd.sendStrToCh(d.dat.ch(3), vofs.ToString)

                Case "frq"
                    oval = vfrq
                    ' The limits 1 and 12500000 Hz match the period limits of 1 and 0.00000008 s
                    ' used in the prd case.
                    If v < 1 Or v > 12500000 Then Throw New Exception("frequency out of range!")
                    vfrq = v
                    vprd = 1 / v
                    extd.sendStrToCh(d.dat.ch(2), vfrq.ToString)

                Case "prd"
                    oval = vprd
                    If v > 1 Or v < 0.00000008 Then Throw New Exception("period out of range!")
                    vfrq = 1 / v : vprd = v
                    extd.sendStrToCh(d.dat.ch(2), vfrq.ToString)

            End Select
            ' After a successful change, the displayed values are reloaded from the channels
            ' rather than taken from the local fields.
            disptxt()
        Catch ee As Exception
            ' Restores the previous value without triggering a send, and sets inmsg for as long as
            ' the message box is open.
            nosend = True : tb.Text = oval.ToString : nosend = False
            inmsg = True : MessageBox.Show(ee.Message, "Error") : inmsg = False
        End Try
    End Sub

    Public Sub disptxt()
        nosend = True
        ' The channel values are scaled down, with frequency divided by 10 and offset and
        ' amplitude divided by 100, so a ch(4) value of 150 reads as 1.5. A zero frequency gives
        ' an infinite period.
        vfrq = d.dat.ch(2).getdbl / 10
        vofs = d.dat.ch(3).getdbl / 100
        vamp = d.dat.ch(4).getdbl / 100
        vmin = vofs - vamp / 2
        vmax = vofs + vamp / 2
        vprd = 1 / vfrq
        ' Each value is right-aligned in 11 characters with 7 decimal places.
        Me.max.Text = String.Format("{0,11:0.0000000}", vmax)
        Me.min.Text = String.Format("{0,11:0.0000000}", vmin)
        Me.frq.Text = String.Format("{0,11:0.0000000}", vfrq)
        Me.prd.Text = String.Format("{0,11:0.0000000}", vprd)
        Me.amp.Text = String.Format("{0,11:0.0000000}", vamp)
        Me.ofs.Text = String.Format("{0,11:0.0000000}", vofs)
        nosend = False

    End Sub

End Class
