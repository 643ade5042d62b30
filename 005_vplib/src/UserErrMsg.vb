' Dialog whose handlers close it with a chosen DialogResult: the OK_Button click gives Ignore, the
' other two handlers give OK and Abort, and clicking the link label passes the label's text to
' extd.openDos.
Partial Public Class UserErrMsg
  Inherits Form

  Private Sub OKButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
    Me.DialogResult = Windows.Forms.DialogResult.Ignore
    Me.Close()
  End Sub
  Private Sub OKButton_Click1(ByVal sender As Object, ByVal e As System.EventArgs)
    Me.DialogResult = Windows.Forms.DialogResult.OK
    Me.Close()
  End Sub
  Private Sub OKButton_Click2(ByVal sender As Object, ByVal e As System.EventArgs)
    Me.DialogResult = Windows.Forms.DialogResult.Abort
    Me.Close()
  End Sub

  Private Sub link_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles link.LinkClicked

    vpwidget.globals.extd.openDos(link.Text)
  End Sub

End Class
