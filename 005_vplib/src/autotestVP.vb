' Drives automatic test runs: while the check box is ticked, each timer tick sends a keyboard
' shortcut to the main form and appends d.lresult.overview to the outT log.
Imports vpwidget.globals

Public Class autotestVP

    Sub New(ByVal at As vpwidget.test)
        Me.InitializeComponent()
        Me.at = at
    End Sub
    Dim at As vpwidget.test
    Dim cnt As Integer



    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick

        If CheckBox1.Checked Then

            d.lresult.auto = True

            Timer1.Stop()
            mf.Focus()
            ' Without a test, cnt cycles through Ctrl+R, Alt+G, Alt+D and Alt+E on successive
            ' ticks; with a test, only Alt+D is sent.
            If at Is Nothing Then
                Select Case cnt
                    Case 0
                        SendKeys.Send("^r")
                    Case 1
                        SendKeys.Send("%g")
                    Case 2
                        SendKeys.Send("%d")
                    Case 3
                        SendKeys.Send("%e")

                End Select
            Else
                SendKeys.Send("%d")
            End If
            outT.Text &= d.lresult.overview & vbCrLf
            outT.SelectionStart = outT.TextLength
            outT.ScrollToCaret()
            cnt = (cnt + 1) Mod 4
            Timer1.Start()
            d.lresult.auto = False
        End If
    End Sub

End Class
