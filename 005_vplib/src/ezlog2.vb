' Dialog form that closes with an OK or Cancel result, and passes its link label's text to
' extd.openDos when the link is clicked.
Imports vpwidget.globals

Public Class ezlog2

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' The label's displayed Text is what gets passed, not any link data.
        extd.openDos(LinkLabel1.Text)
    End Sub


End Class
