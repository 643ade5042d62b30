' Modal message dialog: the shared Show method builds an instance, fills in the title, body text
' and an optional link, shows it owned by form m, and disposes it when it closes. The Ignore, OK
' and Abort buttons each set the matching DialogResult and close, but Show does not return that
' result.
Imports vp = vpwidget.globals

Public Class LMsg

    Private Sub lMsg_Ignore(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ignore_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Ignore
        Me.Close()
    End Sub

    Private Sub lMsg_OK(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub lMsg_Abort(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Abort_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Abort
        Me.Close()
    End Sub

    Public Shared Sub Show(ByVal m As System.Windows.Forms.Form, ByVal s As String, ByVal l As String, ByVal t As String)
        Using dlg As New LMsg
            dlg.Text = t
            dlg.TextBox1.Text = s
            ' VB string comparison treats Nothing as empty, so a Nothing or empty l hides both the
            ' link and its label. Any other value is appended to the query that is formatted into
            ' vp.extd.weburl.
            If l > String.Empty Then
                dlg.LinkLabel1.Text = String.Format(vp.extd.weburl, "?type=lsc&content=" & l)
            Else
                dlg.LinkLabel1.Visible = False
                dlg.Label1.Visible = False
            End If
            dlg.Label1.Select()
            dlg.ShowDialog(m)
        End Using
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        vp.extd.openDos(Me.LinkLabel1.Text)
    End Sub

End Class
