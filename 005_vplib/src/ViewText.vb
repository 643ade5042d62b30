' Dialog form showing text in TextBox1; Button1 copies that text to the clipboard through
' extd.setclipboardtxt, and the OK and Cancel routines set DialogResult before closing the form.
Imports System.Windows.Forms
Imports vpwidget

Public Class viewText

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        extd.setclipboardtxt(TextBox1.Text)
    End Sub

    Private Sub viewText_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub
End Class
