' Edits the two probe gains. The boxes start from cb.pgain1 and cb.pgain2, each entry is clamped
' to 0.01 through 10000 when its box loses focus, and OK passes both values to mpscope.changegain.
Imports System.Windows.Forms
Imports vpwidget.globals
Imports vplib.globals
Imports Microsoft.VisualBasic

Public Class manageprobes

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK_Button.Click
        DialogResult = Windows.Forms.DialogResult.OK
        Try
            ' Any error from parsing or from changegain is ignored; the dialog still closes with
            ' OK.
            mpscope.changegain(vpwidget.globals.val(pGain1.Text), vpwidget.globals.val(pgain2.Text))
        Catch
        End Try
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel_Button.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub manageprobes_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        pGain1.Text = cb.pgain1.ToString
        pgain2.Text = cb.pgain2.ToString
    End Sub

    Private Sub pGain1_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles pGain1.Leave
        ' Out-of-range entries are clamped: 0 becomes 0.01 and 50000 becomes 10000.
        Dim gain As String = Math.Min(10000.0, Math.Max(0.01, vpwidget.globals.val(pGain1.Text))).ToString
        pGain1.Text = gain
    End Sub

    Private Sub pgain2_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles pgain2.Leave
        Dim gain As String = Math.Min(10000.0, Math.Max(0.01, vpwidget.globals.val(pgain2.Text))).ToString
        pgain2.Text = gain
    End Sub
End Class
