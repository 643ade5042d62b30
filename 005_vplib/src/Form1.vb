''' <summary>
''' Drives a texted instance from buttons: typed text, a single 'A' keypress and a cursor move are
''' each applied, followed by a call to r. Button2 replays a fixed 45-byte sequence on a background
''' thread, one byte per 200 ms while CheckBox1 is checked. The field da hands the sequence from the
''' click handler to the worker.
''' </summary>
Public Class Form1
    Public WithEvents t As texted
    Private Sub addB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles addB.Click
        t.add(TextBox1.Text).r()
    End Sub
    Private Sub addcr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles addcr.Click
        t.tt_KeyPress2("A"c)
        t.r()
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        t.goxy(vpwidget.globals.vali(TextBox2.Text), vpwidget.globals.vali(TextBox3.Text)).r()
    End Sub
    Sub addr()
        t.r()
    End Sub
    Private thr As System.Threading.Thread
    Private da() As Byte
    Private Sub addr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim s(44) As Byte
        s(0) = 16 '   10H
        s(1) = 2
        s(2) = 2
        s(3) = 2
        s(4) = &H61 '  a
        s(5) = 6
        s(6) = 4
        s(7) = &H62 ' b
        s(8) = 17
        s(9) = 2
        s(10) = 1
        s(11) = &H63 ' c
        s(12) = 13
        s(13) = 9
        s(14) = &H64 ' d
        s(15) = 15
        s(16) = 2
        s(17) = &H65 ' e
        s(18) = 14
        s(19) = 2
        s(20) = &H66 ' f

        s(21) = 3
        s(22) = 11
        s(23) = 12
        s(24) = 8
        s(25) = 8
        s(26) = 8
        s(27) = 8
        s(28) = 8
        s(29) = &H63
        s(30) = 13
        s(31) = &H63
        s(32) = 13
        s(33) = &H63
        s(34) = 13
        s(35) = &H63
        s(36) = 13
        s(37) = &H63
        s(38) = 13
        s(39) = &H63
        s(40) = 13
        s(41) = &H63
        s(42) = 13
        s(43) = &H63
        s(44) = 13

        ' Aborting any running replay first keeps two workers from interleaving bytes into t.
        If thr IsNot Nothing Then
            If thr.IsAlive Then thr.Abort()
        End If
        da = s
        thr = New System.Threading.Thread(AddressOf add)
        thr.IsBackground = True
        thr.Start()
    End Sub
    Private Sub addc(ByVal dat As Byte)
        t.add(vpwidget.globals.chr(dat))
    End Sub
    Private Sub add()
        For Each dat As Byte In da
            ' Polling every 50 ms holds the current byte while CheckBox1 is unchecked, so the
            ' replay resumes where it stopped.
            While Me.CheckBox1.Checked = False
                Threading.Thread.Sleep(50)
            End While
            ' Invoke blocks until addc has run on the UI thread, so each byte is added before r is
            ' posted.
            Me.Invoke(New Action(Of Byte)(AddressOf addc), dat)
            Me.BeginInvoke(New MethodInvoker(AddressOf addr))
            Threading.Thread.Sleep(200)
        Next
    End Sub
End Class
